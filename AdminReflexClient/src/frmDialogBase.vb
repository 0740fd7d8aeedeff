' Edits one crmx_base record through a bound dialog. The caller sets Id_base and App_Serveur, then
' calls Formulaire_Configurer before showing the form. Outside creation mode, that call loads the
' row from the server into ds_DetailBase, which all the controls are bound to. On closing,
' OnClosing reads the flags set by OK, Annuler or Escape and either discards edits or runs
' Base_Saisie_Enregistrer. That method validates the entry, asks for confirmation where needed,
' with an extra warning when the base is deactivated, and sends the update. A failed or refused
' save cancels the close and keeps the dialog open.
Imports ReflexClient.Common
Imports ReflexClient.AppLayer

Public Class frmDialogBase

	''' <summary>
	''' Id of the record to load. It must be set before Formulaire_Configurer is called in a
	''' non-creation mode, and it is also shown in the deactivation messages.
	''' </summary>
	Private m_Id_base As Integer = 0
	Private m_App_Serveur As claAppBaseServeur
	Private ds_DetailBase As dsBase0
	''' <summary>
	''' Set only by a successful load, as the first row of crmx_base, and read by the save path.
	''' </summary>
	Private row_DetailBase As dsBase0.crmx_baseRow

	''' <summary>
	''' Set False while the dataset is refilled, updated or rolled back, and True again afterwards.
	''' </summary>
	Private m_FormulaireCharge As Boolean = False
	Private m_ModeSaisie As eModeSaisie
	Private m_SaisieEnregistree As Boolean = False
	''' <summary>
	''' Close-reason flags set just before Close() and read by OnClosing.
	''' </summary>
	Private m_Btn_OK_clic As Boolean = False
	Private m_Btn_Escape_clic As Boolean = False

	Private m_ToolTip As New System.Windows.Forms.ToolTip
	Private m_oVSCtlManager As New CalreVo.Controls.VSCtlManager

	Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		'Add any initialization after the InitializeComponent() call
		Formulaire_Initialiser()
	End Sub

	Public Property Id_base() As Integer
		Get
			Return m_Id_base
		End Get
		Set(ByVal Value As Integer)
			m_Id_base = Value
		End Set
	End Property
	Public Property App_Serveur() As claAppBaseServeur
		Get
			Return m_App_Serveur
		End Get
		Set(ByVal Value As claAppBaseServeur)
			m_App_Serveur = Value
		End Set
	End Property
	''' <summary>
	''' Escape behaves like Annuler: it flags the close so OnClosing discards the edits.
	''' </summary>
	Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
		If e.KeyCode = Keys.Escape Then
			m_Btn_Escape_clic = True
			Me.Close()
		End If
	End Sub
	''' <summary>
	''' For example, closing with the title bar in Modif mode sets neither flag, so
	''' Base_Saisie_Enregistrer(True) runs and asks before saving. Abandon is used for Escape,
	''' Annuler, or any close in creation mode without OK.
	''' </summary>
	Protected Overrides Sub OnClosing(e As System.ComponentModel.CancelEventArgs)
		If m_Btn_Escape_clic Then
			Base_Saisie_Abandonner()
			Me.DialogResult = Windows.Forms.DialogResult.Abort
		ElseIf Not m_Btn_OK_clic AndAlso m_ModeSaisie = eModeSaisie.Creation Then
			Base_Saisie_Abandonner()
			Me.DialogResult = Windows.Forms.DialogResult.Abort
		Else
			If Me.Base_Saisie_Enregistrer(Not m_Btn_OK_clic) Then
				' OK only if data was actually written. No changes, or a declined confirmation,
				' gives Cancel.
				Me.DialogResult = IIf(m_SaisieEnregistree, DialogResult.OK, DialogResult.Cancel)
			Else
				' Cleared so that a later close by another route is not treated as an OK click.
				m_Btn_OK_clic = False
				e.Cancel = True
			End If
		End If
	End Sub
	Private Sub Formulaire_Initialiser()
		m_ToolTip.AutomaticDelay = 300
		m_ToolTip.ShowAlways = True

		Formulaire_Localiser()
		' The dataset must exist before Formulaire_Plug_Champs binds the controls to it.
		Me.ds_DetailBase = New dsBase0
		Formulaire_Plug_Champs()
	End Sub
	Private Sub Formulaire_Localiser()
		txt_Nom_machine.LabelText = g_Local.GetText(Asy.IdRes, "_#0116", "Nom de la machine")
		txt_Nom_proprietaire.LabelText = g_Local.GetText(Asy.IdRes, "_#0117", "Nom de l'utilisateur")
		txt_Nom_base.LabelText = g_Local.GetText(Asy.IdRes, "_#0118", "Nom de la base")
		chk_Actif.LabelText = g_Local.GetText(Asy.IdRes, "_#0119", "Base active")
		chk_Sync_a_distance.LabelText = g_Local.GetText(Asy.IdRes, "_#0120", "Base autorisée à se synchroniser")
		txt_Id_session_sync.LabelText = g_Local.GetText(Asy.IdRes, "_#0121", "Id dernière session")
		dat_date_session_sync.LabelText = g_Local.GetText(Asy.IdRes, "_#0122", "Date dernière session")
		dat_date_dern_sync_cube.LabelText = g_Local.GetText(Asy.IdRes, "_#0282", "Date dernière synchronisation Cubes")
		txt_host_sync_cube.LabelText = g_Local.GetText(Asy.IdRes, "_#0283", "Machine hôte synchronisation Cubes")
		txt_num_version_rfx.LabelText = g_Local.GetText(Asy.IdRes, "_#0284", "Version ReflexClient")
		txt_id_env.LabelText = g_Local.GetText(Asy.IdRes, "_#0285", "Environnement unique")

		btn_OK.Text = g_Local.GetText(Asy.IdRes, "_#0123", "Valider")
		btn_Annuler.Text = g_Local.GetText(Asy.IdRes, "_#0124", "Annuler")
	End Sub
	''' <summary>
	''' Resets the saved flag for a new session. It returns False when the record to edit cannot be
	''' found.
	''' </summary>
	Public Function Formulaire_Configurer(ByVal p_Mode As eModeSaisie) As Boolean
		m_SaisieEnregistree = False
		m_ModeSaisie = p_Mode
		If p_Mode <> eModeSaisie.Creation Then
			Return Base_Saisie_Charger()
		End If
		Return True
	End Function
	''' <summary>
	''' Every control binds to the same crmx_base table, so one BindingContext entry tracks the
	''' current row for all of them.
	''' </summary>
	Private Sub Formulaire_Plug_Champs()
		Me.txt_Nom_machine.BindData(ds_DetailBase, "crmx_base.nom_machine")
		Me.txt_Nom_proprietaire.BindData(ds_DetailBase, "crmx_base.nom_proprietaire")
		Me.txt_Nom_base.BindData(ds_DetailBase, "crmx_base.nom_base")
		Me.txt_Id_session_sync.BindData(ds_DetailBase, "crmx_base.id_session_sync")
		Me.dat_date_session_sync.BindData(ds_DetailBase, "crmx_base.date_session_sync")
		Me.chk_Actif.BindData(ds_DetailBase, "crmx_base.actif")
		Me.chk_Sync_a_distance.BindData(ds_DetailBase, "crmx_base.sync_a_distance")

		Me.dat_date_dern_sync_cube.BindData(ds_DetailBase, "crmx_base.date_dern_sync_cube")
		Me.txt_host_sync_cube.BindData(ds_DetailBase, "crmx_base.host_sync_cube")
		Me.txt_num_version_rfx.BindData(ds_DetailBase, "crmx_base.num_version_rfx")
		Me.txt_id_env.BindData(ds_DetailBase, "crmx_base.id_env")
	End Sub

	Private Function Base_Saisie_Charger() As Boolean
		m_FormulaireCharge = False
		' The server fills the dataset for m_Id_base. An empty result is treated as a missing
		' record.
		m_App_Serveur.Fill_Detail_Base(ds_DetailBase, m_Id_base)
		If ds_DetailBase.crmx_base.Rows.Count = 0 Then
			MsgBox("Internal Error : 'Base' Not Found", MsgBoxStyle.Critical)
			If Me.Visible Then Me.Hide()
			Return False
		Else
			Me.row_DetailBase = ds_DetailBase.crmx_base.Rows(0)
			m_ModeSaisie = eModeSaisie.Modif
			m_FormulaireCharge = True
			' Marks the loaded values as original, so HasChanges and the Original row version
			' later reflect only the user's edits.
			ds_DetailBase.AcceptChanges()
			Me.BindingContext(ds_DetailBase.crmx_base).Position = 0
			' When the base is inactive, both checkboxes stay disabled, so an inactive base cannot
			' be reactivated from this dialog.
			Me.chk_Actif.Enabled = row_DetailBase.actif
			Me.chk_Sync_a_distance.Enabled = row_DetailBase.actif
			Me.Text = g_Local.GetText(Asy.IdRes, "_#0073", "Base") + " #" & row_DetailBase.id_base
			Return True
		End If
	End Function
	Private Function Base_Saisie_Valider() As Boolean
		' Validation is delegated to the control manager over the form's Controls collection.
		If Not m_oVSCtlManager.Valider_Saisie_VSTextBox(Me.Controls) Then
			Return False
		End If

		Return True
	End Function
	''' <summary>
	''' p_Confirmer is True when closing without OK. A True result lets the dialog close, and False
	''' keeps it open.
	''' </summary>
	Private Function Base_Saisie_Enregistrer(ByVal p_Confirmer As Boolean) As Boolean
		Dim Ok As Boolean
		Dim Msg As String
		Dim Desactivation As Boolean = False
		If Not Base_Saisie_Valider() Then
			Return False
		End If
		' Pushes pending control values into the row before changes are checked.
		Me.BindingContext(Me.ds_DetailBase.crmx_base).EndCurrentEdit()
		If Me.m_ModeSaisie <> eModeSaisie.Creation Then
			If Not CalreVo.Kernel.DatasetTools.HasChanges(ds_DetailBase) Then
				' Aucun changement : OK, on s'en va
				Return True
			End If
			If p_Confirmer Then
				Msg = g_Local.GetText(Asy.IdRes, "_#0074", "Modification d'une base")
				If MsgBox(g_Local.GetText(Asy.IdRes, "_#0075", "Voulez-vous enregistrer les modifications apportées à cette base ?"), MsgBoxStyle.Question + MsgBoxStyle.YesNo, Msg) = MsgBoxResult.No Then
					' The user declined: edits are reverted, and True still lets the dialog close.
					Base_Data_Annuler()
					Return True
				End If
			End If

			If Me.row_DetailBase.HasVersion(DataRowVersion.Original) Then
				' Deactivation means the loaded value of actif was True and the box is now
				' unchecked.
				If CBool(row_DetailBase("actif", DataRowVersion.Original)) And Not Me.chk_Actif.Checked Then
					' Confirmation si la base est désactivée
					Msg = g_Local.GetText(Asy.IdRes, "_#0076", "Désactivation d'une base")
					If MsgBox(g_Local.GetText(Asy.IdRes, "_#0077", "Vous êtes sur le point de désactiver la base %1sur la machine %2.", New String() {"#" + m_Id_base.ToString + " '" + row_DetailBase.nom_base + "'" & vbCrLf, "'" + row_DetailBase.nom_machine + "'"}) & vbCrLf & vbCrLf & g_Local.GetText(Asy.IdRes, "_#0078", "ATTENTION, cette désactivation est IRREVERSIBLE.") & vbCrLf & vbCrLf & g_Local.GetText(Asy.IdRes, "_#0079", "Pour réactiver cette base, il faudra la reconstruire à partir du serveur.") & vbCrLf & g_Local.GetText(Asy.IdRes, "_#0080", "Les éventuelles modifications apportées dans cette base qui n'ont%1pas été synchronisées avec le serveur seront définitivement%2perdues.", New String() {vbCrLf, vbCrLf}) & vbCrLf & vbCrLf & g_Local.GetText(Asy.IdRes, "_#0081", "Voulez-vous continuer et désactiver cette base ?"), MsgBoxStyle.Question + MsgBoxStyle.Critical + MsgBoxStyle.YesNo, Msg) = MsgBoxResult.No Then
						' Restores the row and checkbox. Returning False makes OnClosing cancel
						' the close.
						row_DetailBase.actif = True
						Me.chk_Actif.Checked = True
						Return False
					End If
					' A deactivated base also loses remote sync permission in the same update.
					Me.chk_Sync_a_distance.Checked = False
					row_DetailBase.sync_a_distance = False
					Desactivation = True
				End If
			End If

			Ok = Base_Data_Modifier()
			If Ok And Desactivation Then
				Msg = g_Local.GetText(Asy.IdRes, "_#0076", "Désactivation d'une base")
				MsgBox(g_Local.GetText(Asy.IdRes, "_#0082", "La base %1 sur la machine %2 a été désactivée.", New String() {"#" + m_Id_base.ToString, "'" + row_DetailBase.nom_machine + "'"}), MsgBoxStyle.Information, Msg)
			End If
		End If
		Return Ok
	End Function
	''' <summary>
	''' CancelCurrentEdit drops uncommitted control values, and then RejectChanges reverts edits
	''' already pushed into the row.
	''' </summary>
	Private Sub Base_Saisie_Abandonner()
		Me.BindingContext(ds_DetailBase.crmx_base).CancelCurrentEdit()
		Base_Data_Annuler()
	End Sub
	Private Function Base_Data_Modifier() As Boolean
		m_FormulaireCharge = False
		' On success, AcceptChanges makes the saved values the new originals, and
		' m_SaisieEnregistree lets OnClosing report OK. On failure, the server's ErrorMsg is
		' shown.
		If m_App_Serveur.Update_Detail_base(ds_DetailBase) Then
			' Confirmation de modification
			ds_DetailBase.AcceptChanges()
			m_SaisieEnregistree = True
			m_FormulaireCharge = True
			Return True
		Else
			Dim msg As String = g_Local.GetText(Asy.IdRes, "_#0074", "Modification d'une base")
			MsgBox(g_Local.GetText(Asy.IdRes, "_#0059", "Modification impossible") & " : " & m_App_Serveur.ErrorMsg, MsgBoxStyle.Critical, msg)
			m_FormulaireCharge = True
			Return False
		End If
	End Function
	Private Sub Base_Data_Annuler()
		m_FormulaireCharge = False
		' Rolls back to the values from the last AcceptChanges, meaning the loaded or last saved
		' state.
		ds_DetailBase.RejectChanges()
		m_FormulaireCharge = True
	End Sub
	Private Sub btn_OK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_OK.Click
		' OnClosing will save without asking for confirmation.
		m_Btn_OK_clic = True
		Me.Close()
	End Sub
	Private Sub btn_Annuler_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Annuler.Click
		' Annuler shares the Escape flag, so OnClosing abandons the edits.
		m_Btn_Escape_clic = True
		Me.Close()
	End Sub
End Class
