' Shows one crmx_session row in a read-only dialog. The constructor localizes the labels and binds
' each control to a column of a new dsSession1. The caller then fills
' ds_DetailSession.crmx_session and calls Formulaire_Configurer with a mode other than creation.
' That call takes row 0, accepts changes, points the bindings at it and titles the window with its
' id. Escape or the OK button closes the form, and each sets its own flag.
#Region " Options Compilation "
Option Explicit On
Option Strict On
#End Region
#Region " Imports "
Imports ReflexClient
Imports ReflexClient.Common
#End Region
Public Class frmDialogSession

#Region " Déclarations "

	''' <summary>
	''' Public so the caller can fill it after construction. The controls stay bound to this
	''' instance, so assigning a new dataset here would leave them showing the old one.
	''' </summary>
	Public ds_DetailSession As dsSession1
	Dim row_DetailSession As dsSession1.crmx_sessionRow

	Private _FormulaireCharge As Boolean = False
	Private _ModeSaisie As eModeSaisie
	Private _SaisieEnregistree As Boolean = False

	Private _Btn_OK_clic As Boolean = False
	Private _Btn_Escape_clic As Boolean = False

	Private _ToolTip As New ToolTip
	Private _oVSCtlManager As New CalreVo.Controls.VSCtlManager

#End Region
#Region " Constructeurs "

	Public Sub New()

		Me.InitializeComponent()
		Me.Formulaire_Initialiser()

	End Sub

#End Region

#Region " Methodes privées "

	''' <summary>
	''' Escape sets a flag separate from the OK button's, so the two ways of closing can be told
	''' apart.
	''' </summary>
	Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
		If e.KeyCode = Keys.Escape Then
			_Btn_Escape_clic = True
			Me.Close()
		End If
	End Sub

	Private Sub Formulaire_Initialiser()

		_ToolTip.AutomaticDelay = 300
		_ToolTip.ShowAlways = True

		Me.Formulaire_Localiser()

		' Must exist before Formulaire_Plug_Champs runs, because every binding points at this
		' instance.
		Me.ds_DetailSession = New dsSession1

		Me.Formulaire_Plug_Champs()

	End Sub

	Private Sub Formulaire_Localiser()
		'Labels
		Me.txt_Id_base.LabelText = g_Local.GetText(Asy.IdRes, "_#0041", "Id Base")
		Me.txt_nom_machine.LabelText = g_Local.GetText(Asy.IdRes, "_#0116", "Nom de la machine")
		Me.txt_Nom_base.LabelText = g_Local.GetText(Asy.IdRes, "_#0118", "Nom de la base")
		Me.txt_type_session.LabelText = g_Local.GetText(Asy.IdRes, "_#0132", "Type de la session")
		Me.txt_Message.LabelText = g_Local.GetText(Asy.IdRes, "_#0051", "Message")
		Me.txt_nb_erreurs.LabelText = g_Local.GetText(Asy.IdRes, "_#0133", "Nombre d'erreurs")
		Me.txt_message_erreur.LabelText = g_Local.GetText(Asy.IdRes, "_#0134", "Message d'erreur")
		Me.txt_nb_modifs_out.LabelText = g_Local.GetText(Asy.IdRes, "_#0135", "Client --> Serveur")
		Me.txt_nb_modifs_in.LabelText = g_Local.GetText(Asy.IdRes, "_#0136", "Serveur --> Client")
		Me.dat_date_debut.LabelText = g_Local.GetText(Asy.IdRes, "_#0137", "Date début session")
		Me.dat_date_fin.LabelText = g_Local.GetText(Asy.IdRes, "_#0138", "Date fin session")
		Me.txt_duree.LabelText = g_Local.GetText(Asy.IdRes, "_#0057", "Durée")
		Me.chk_session_terminee.LabelText = g_Local.GetText(Asy.IdRes, "_#0139", "Session terminée")
		'Boutons
		Me.btn_OK.Text = g_Local.GetText(Asy.IdRes, "_#0145", "Fermer")

	End Sub

#End Region
#Region " Méthodes publiques "

	Public Function Formulaire_Configurer(ByVal p_Mode As eModeSaisie) As Boolean

		' Reset on every call, whatever the mode.
		_SaisieEnregistree = False

		Select Case p_Mode

			' Creation mode does nothing, so the function returns its default value, False.
			Case eModeSaisie.Creation
				'RAF
			Case Else
				Return Me.Session_Saisie_Charger()

		End Select

	End Function

	Private Sub Formulaire_Plug_Champs()

		'Zones textes
		Me.txt_Id_base.BindData(Me.ds_DetailSession, "crmx_session.id_base")
		Me.txt_nom_machine.BindData(Me.ds_DetailSession, "crmx_session.nom_machine")
		Me.txt_Nom_base.BindData(Me.ds_DetailSession, "crmx_session.nom_base")
		Me.txt_type_session.BindData(Me.ds_DetailSession, "crmx_session.lib_type_session")
		Me.txt_Message.BindData(Me.ds_DetailSession, "crmx_session.message")
		Me.txt_nb_erreurs.BindData(Me.ds_DetailSession, "crmx_session.nb_erreurs")
		Me.txt_nb_modifs_in.BindData(Me.ds_DetailSession, "crmx_session.nb_modifs_in")
		Me.txt_nb_modifs_out.BindData(Me.ds_DetailSession, "crmx_session.nb_modifs_out")

		Me.dat_date_debut.BindData(Me.ds_DetailSession, "crmx_session.date_debut")
		Me.dat_date_fin.BindData(Me.ds_DetailSession, "crmx_session.date_fin")
		Me.txt_duree.BindData(Me.ds_DetailSession, "crmx_session.duree")
		Me.chk_session_terminee.BindData(Me.ds_DetailSession, "crmx_session.session_terminee")

		'Zones textes
		Me.txt_message_erreur.BindData(Me.ds_DetailSession, "crmx_session.message_erreur")

	End Sub

	Private Function Session_Saisie_Charger() As Boolean

		Me._FormulaireCharge = False

		' Indexing row 0 fails on an empty table, so the caller must load at least one row first.
		row_DetailSession = ds_DetailSession.crmx_session(0)

		Me._ModeSaisie = eModeSaisie.Consultation

		Me._FormulaireCharge = True

		' Marks the loaded values as unchanged, so the dialog starts with no pending edits.
		Me.ds_DetailSession.AcceptChanges()

		' Position 0 makes every bound control show the same row held in row_DetailSession.
		Me.BindingContext(Me.ds_DetailSession.crmx_session).Position = 0

		' With the default text and an id_session of 42, the title reads "Session #42".
		Me.Text = g_Local.GetText(Asy.IdRes, "_#0088", "Session") & " #" & CStr(Me.row_DetailSession.id_session)

		Return True

	End Function
#End Region
#Region " Evènements Boutons"

	Private Sub btn_OK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_OK.Click
		_Btn_OK_clic = True
		Me.Close()
	End Sub

#End Region

End Class
