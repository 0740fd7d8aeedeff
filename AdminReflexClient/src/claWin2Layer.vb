' Prepares and runs the administration client around a shared bag and the global application
' layer. Initialiser_Application stores the bag, creates the licence object, builds the product
' version string, creates g_AppLayer, reads command-line flags and then checks the licence; the
' cube licence list is copied only when that check passes. The constructor routes Windows Forms
' thread exceptions to an error dialog that can end the process. Mettre_a_jour_Liste_Bases and
' Terminer both end the application layer.
Imports System.Threading
Imports ReflexClient.AppLayer

Public Class claWin2Layer
	Private _oWinLicence As claWin2Licence
	Private _oBag As ReflexClient.Common.claBag

	Private _oAppBaseMaster As ReflexClient.AppLayer.claAppBaseMaster

	''' <summary>
	''' Becomes True when f_Lire_ArgumentLigneCommande finds "/basedemo" among the arguments.
	''' </summary>
	Private _Argument_Creer_BaseDemo As Boolean = False
	Public Property Argument_Creer_BaseDemo() As Boolean
		Get
			Return _Argument_Creer_BaseDemo
		End Get
		Set(ByVal value As Boolean)
			_Argument_Creer_BaseDemo = value
		End Set
	End Property

	Public Property Licence() As claWin2Licence
		Get
			Return _oWinLicence
		End Get
		Set(ByVal value As claWin2Licence)
			_oWinLicence = value
		End Set
	End Property

	''' <summary>
	''' Reports through OnApplicationError every unhandled exception of the windows.
	''' </summary>
	Public Sub New()
		AddHandler Application.ThreadException, AddressOf OnApplicationError
	End Sub

	Private Sub Evt_Arret_Application()

		'Termine le programme
		frmMainAdmin.DefInstance.Close()

	End Sub


	''' <summary>
	''' Shows the error form for the exception. The process exits with code 0 when the user answers
	''' Abort, or when building or showing the form fails, in which case a plain message box shows
	''' the original exception first.
	''' </summary>
	Public Sub OnApplicationError(ByVal sender As Object, ByVal e As ThreadExceptionEventArgs)
		Dim bFinAppli As Boolean = False

		Try

			Dim oFrm As New CalreVo.Kernel.frmErreur
			oFrm.AppName = "ReflexClient-Administration"
			oFrm.Version = ReflexClient.Common.claGlobalInfo.Version_Produit
			oFrm.Organisation = g_AppLayer.Registry_Srv_Organisation

			oFrm.AdminName = g_AppLayer.Pref_Serveur.AdminName
			oFrm.AdminEmail = g_AppLayer.Pref_Serveur.AdminEmail

			oFrm.SupportEmail = "support@vendor.example"

			' With no g_AppUser the user fields stay empty; otherwise they come from the bag
			' stored by Initialiser_Application.
			If g_AppUser Is Nothing Then
				oFrm.UserName = ""
				oFrm.UserEmail = ""
			Else
				oFrm.UserName = _oBag.UserInfo.Nom_Prenom
				oFrm.UserEmail = _oBag.UserInfo.Email
			End If

			oFrm.Formulaire_Configurer(e.Exception)
			If oFrm.ShowDialog = DialogResult.Abort Then
				bFinAppli = True
			End If
			oFrm = Nothing

		Catch ex As Exception
			Try
				System.Windows.Forms.MessageBox.Show("Application Fatal error : " & e.Exception.ToString, "Fatal error", MessageBoxButtons.OK, MessageBoxIcon.Error)
			Finally
				bFinAppli = True
			End Try
		Finally
			' The exit decision is made here so both the normal and the failure paths reach it.
			If bFinAppli = True Then
				Environment.Exit(0)
			End If
		End Try

	End Sub

	'****************************************************************************************
	'Initialisation de l'application
	'****************************************************************************************
	Public Function Initialiser_Application(ByVal p_oBag As ReflexClient.Common.claBag) As Boolean
		_oBag = p_oBag

		_oWinLicence = New claWin2Licence(_oBag)

		ReflexClient.Common.claGlobalInfo.Version_Produit = String.Format("{0}.{1}.{2}.{3}", My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Resources.Revision, My.Application.Info.Version.Build)

		'initialisation de la couche application pour le serveur
		g_AppLayer = New ReflexClient.AppLayer.ClaAppLayer(_oBag)

		'lire les arguments de la ligne de commande
		Me.f_Lire_ArgumentLigneCommande()

		'On contrôle la présence d'une licence et on la charge.
		If _oWinLicence.Controler_Licence() = False Then Return False

		' Reached only after Controler_Licence returned True.
		g_AppLayer.Liste_Cube_Licence = ReflexCube.claAppCubeProvider.Liste_Cube_Licence

		Return True  'Initialisation réussie
	End Function

	Public Sub Terminer()
		g_AppLayer.Terminer()
	End Sub

	'****************************************************************************************
	'Traite les arguments de la ligne de commande
	'****************************************************************************************
	Private Sub f_Lire_ArgumentLigneCommande()
		For Each argument As String In My.Application.CommandLineArgs
			' The comparison ignores case, so "/BaseDemo" also matches. Repeating the flag changes
			' nothing.
			If argument.ToLower = "/basedemo" Then
				_Argument_Creer_BaseDemo = True
			End If
		Next
	End Sub

	Public Sub Mettre_a_jour_Liste_Bases()

		' The application layer is ended before the base-master object connects, and it is not
		' recreated here.
		g_AppLayer.Terminer()

		_oAppBaseMaster = New ReflexClient.AppLayer.claAppBaseMaster(_oBag)
		If _oAppBaseMaster.Connexion = False Then
			MsgBox(g_Local.GetText(Asy.IdRes, "_#0036", "La mise à jour de la liste des bases a échouée.") + " : " & vbCrLf & _oAppBaseMaster.ErrorMsg, MsgBoxStyle.Exclamation, "")
			Exit Sub
		Else
			' Runs only after a successful connection. Both failures show the same localized
			' message followed by ErrorMsg.
			If _oAppBaseMaster.MAJ_Liste_Bases_Client = False Then MsgBox(g_Local.GetText(Asy.IdRes, "_#0036", "La mise à jour de la liste des bases a échouée.") + " : " & vbCrLf & _oAppBaseMaster.ErrorMsg, MsgBoxStyle.Exclamation, "")
		End If

		_oAppBaseMaster = Nothing

	End Sub

End Class
