' Runs a modal dialog that creates, edits or deactivates one ERP database record, working on the
' single crmx_base row held in a typed dataset. Formulaire_Configurer must be called after
' App_Serveur (and Id_base for an edit) are set: it localizes, binds the text fields, builds the
' ERP and engine lists, then either prepares a new row or loads the stored one. The ERP, engine,
' Oracle driver and traceability checklist are not data-bound, so they are copied into the row or
' the server table at save time. Closing the form decides between abandon, silent save and
' confirmed save in OnClosing, which can cancel the close when saving fails. Save and test
' operations switch the global application layer's connection to the ERP base and then reconnect
' it as the admin user.
Imports System.ComponentModel
Imports Microsoft.VisualBasic.Interaction
Imports ReflexClient.AppLayer
Imports ReflexClient.Common
Imports ReflexClient.Univers
Imports CalreVo.Controls

Public Class frmDialogBaseERP
    Inherits System.Windows.Forms.Form

#Region "Variables"
    ''' <summary>
    ''' Key of the record to load in update mode; Base_Saisie_Charger fills the dataset by this
    ''' value, so it must be set before Formulaire_Configurer.
    ''' </summary>
    Private _Id_base As Integer = 0
    ''' <summary>
    ''' Server-side object that creates, fills and updates the base row and owns the traceability
    ''' table; it must be assigned before Formulaire_Configurer, which dereferences it.
    ''' </summary>
    Private _App_Serveur As claAppBaseServeur
    Private _oBag As claBag

    Private ds_DetailBase As dsBase0
    ''' <summary>
    ''' Always Rows(0) of ds_DetailBase.crmx_base; the bound controls edit this same row through
    ''' binding position 0.
    ''' </summary>
    Private row_DetailBase As dsBase0.crmx_baseRow

    Private dt_ERP As DataTable
    Private dt_Moteur As DataTable

    ''' <summary>
    ''' Gate for cbo_ERP_SelectedIndexChanged: kept False while the code itself changes selections
    ''' or rejects changes, so those changes do not rebuild the engine list or reset the checklist.
    ''' </summary>
    Private _FormulaireCharge As Boolean = False
    ''' <summary>
    ''' Set inside Base_Saisie_Initialiser or Base_Saisie_Charger, not from the mode passed to
    ''' Formulaire_Configurer, so it reflects whichever path actually ran.
    ''' </summary>
    Private _ModeSaisie As eModeSaisie
    ''' <summary>
    ''' True only after a server write succeeds; OnClosing turns it into DialogResult OK, otherwise
    ''' Cancel.
    ''' </summary>
    Private _SaisieEnregistree As Boolean = False

    ''' <summary>
    ''' The checklist lives outside the dataset, so dataset HasChanges cannot see its edits; this
    ''' flag lets an update with only checklist changes still be saved.
    ''' </summary>
    Private _Flag_Chklis_Retour_modifie As Boolean = False
    Private _Flag_Desactivation_demandee As Boolean = False
    ''' <summary>
    ''' The two click flags tell OnClosing how the close was requested; any other close (the
    ''' window's close box) leaves both False.
    ''' </summary>
    Private _Btn_OK_clic As Boolean = False
    Private _Btn_Escape_clic As Boolean = False

    Private _ToolTip As New ToolTip

    Private _oVSCtlManager As New VSCtlManager
#End Region

#Region "Initialisation de la Forme"
    Public Sub New()

        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Formulaire_Initialiser()
    End Sub

    Public Property Id_base() As Integer
        Get
            Return _Id_base
        End Get
        Set(ByVal Value As Integer)
            _Id_base = Value
        End Set
    End Property

    Public Property App_Serveur() As claAppBaseServeur
        Get
            Return _App_Serveur
        End Get
        Set(ByVal Value As claAppBaseServeur)
            _App_Serveur = Value
        End Set
    End Property

#Region "Gestion des Touches du Clavier"
    ''' <summary>
    ''' Escape is handled as an abandon: the flag makes OnClosing discard all edits instead of
    ''' saving.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Escape Then
            _Btn_Escape_clic = True
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Three outcomes. Escape or Cancel: discard and Abort. Closed without OK while creating:
    ''' discard and Abort. Otherwise save, asking for confirmation only when OK was not used; for
    ''' example the close box in update mode passes True and shows the Yes/No prompt. If the save
    ''' fails, the close is cancelled so the user can correct the entry.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        If _Btn_Escape_clic Then
            Base_Saisie_Abandonner()
            Me.DialogResult = Windows.Forms.DialogResult.Abort
        ElseIf _Btn_OK_clic = False AndAlso _ModeSaisie = eModeSaisie.Create Then
            Base_Saisie_Abandonner()
            Me.DialogResult = Windows.Forms.DialogResult.Abort
        ElseIf Base_Saisie_Enregistrer((_Btn_OK_clic = False)) Then
            ' Saving can return True without writing (the user answered No, or nothing changed),
            ' so the result depends on _SaisieEnregistree rather than on the return value.
            Me.DialogResult = IIf(_SaisieEnregistree, Windows.Forms.DialogResult.OK, Windows.Forms.DialogResult.Cancel)
        Else
            ' Reset so the next close attempt is judged afresh, for example through the close box
            ' with a confirmation prompt.
            _Btn_OK_clic = False
            e.Cancel = True
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Called once from the constructor; creates the empty dataset that Formulaire_Plug_Champs
    ''' later binds to.
    ''' </summary>
    Private Sub Formulaire_Initialiser()

        _ToolTip.AutomaticDelay = 300
        _ToolTip.ShowAlways = True

        ds_DetailBase = New dsBase0
    End Sub

    ''' <summary>
    ''' Each GetText call looks up a resource key and falls back to the French text given as its
    ''' third argument.
    ''' </summary>
    Private Sub Formulaire_Localiser()
        With [Global].g_Local
            Me.ong_General.Text = .GetText(Asy.IdRes, "_#0125", "Général")
            Me.ong_Options.Text = .GetText(Asy.IdRes, "_#0126", "Options")

            Me.cbo_ERP.LabelText = .GetText(Asy.IdRes, "_#0127", "Nom de l'ERP")
            Me.cbo_Moteur.LabelText = .GetText(Asy.IdRes, "_#0128", "Moteur de la base")

            Me.txt_Nom_machine.LabelText = .GetText(Asy.IdRes, "_#0116", "Nom de la machine")
            Me.txt_Nom_proprietaire.LabelText = .GetText(Asy.IdRes, "_#0117", "Nom de l'utilisateur")

            Me.chk_Actif.LabelText = .GetText(Asy.IdRes, "_#0119", "Base active")
            Me.chk_Sync_a_distance.LabelText = .GetText(Asy.IdRes, "_#0120", "Base autorisée à se synchroniser")

            Me.txt_Id_session_sync.LabelText = .GetText(Asy.IdRes, "_#0121", "Id dernière session")
            Me.dat_date_session_sync.LabelText = .GetText(Asy.IdRes, "_#0122", "Date dernière session")

            Me.lbl_Oracle_Driver.Text = .GetText(Asy.IdRes, "_#0183", "Driver Oracle") & " :"
            Me.rad_Oracle_Driver_omda.Text = String.Format("ODP.NET Managed Driver ({0})", .GetText(Asy.IdRes, "_#0155", "recommandé"))
            Me.rad_Oracle_Driver_odp.Text = String.Format("ODP.NET Unmanaged ({0})", .GetText(Asy.IdRes, "_#0156", "nécessite ODAC"))
            Me.box_Connexion.Text = .GetText(Asy.IdRes, "_#0176", "Paramètres de connexion")


            Me.lbl_Tracabilite.Text = .GetText(Asy.IdRes, "_#0129", "Tracabilité de retour vers l'ERP")

            Me.btn_OK.Text = .GetText(Asy.IdRes, "_#0123", "Valider")
            Me.btn_Annuler.Text = .GetText(Asy.IdRes, "_#0124", "Annuler")
            Me.btn_Administrer.Text = .GetText(Asy.IdRes, "_#0130", "Administrer la base")
            Me.btn_TesterConnexion.Text = .GetText(Asy.IdRes, "_#0131", "Tester la connexion")
        End With
    End Sub

    ''' <summary>
    ''' The order matters: the lists must exist before Base_Saisie_Charger selects the stored ERP
    ''' and engine in them. Returns False only when the record to edit is not found, and in that
    ''' case the caller should not show the dialog.
    ''' </summary>
    Public Function Formulaire_Configurer(ByVal p_oBag As claBag, ByVal p_Mode As eModeSaisie) As Boolean
        _oBag = p_oBag
        _SaisieEnregistree = False
        Formulaire_Localiser()
        Formulaire_Plug_Champs()
        Init_Combobox_ERP()
        Init_Combobox_Moteurs()

        If p_Mode = eModeSaisie.Create Then
            Formulaire_Configurer = Base_Saisie_Initialiser()
        Else
            Formulaire_Configurer = Base_Saisie_Charger()
        End If
    End Function

    ''' <summary>
    ''' Binds to table paths rather than to a row, so the controls follow whichever row sits at
    ''' binding position 0 after New_Detail_Base or Fill_Detail_Base fill the same dataset.
    ''' </summary>
    Private Sub Formulaire_Plug_Champs()

        txt_Nom_machine.BindData(ds_DetailBase, "crmx_base.nom_machine")
        txt_Nom_proprietaire.BindData(ds_DetailBase, "crmx_base.nom_proprietaire")
        chk_Actif.BindData(ds_DetailBase, "crmx_base.actif")
        chk_Sync_a_distance.BindData(ds_DetailBase, "crmx_base.sync_a_distance")
        txt_Id_session_sync.BindData(ds_DetailBase, "crmx_base.id_session_sync")
        dat_date_session_sync.BindData(ds_DetailBase, "crmx_base.date_session_sync")

        txt_Datasourcename.BindData(ds_DetailBase, "crmx_base.datasourcename")
        txt_Databasename.BindData(ds_DetailBase, "crmx_base.databasename")
        txt_Login.BindData(ds_DetailBase, "crmx_base.login")
        txt_Password.BindData(ds_DetailBase, "crmx_base.password")


    End Sub
#End Region

#Region "Gestion du Formulaire"

    ''' <summary>
    ''' An inactive base makes every field read-only. chk_Actif is usable only for an active,
    ''' existing base whose engine is not "sql". For example, update mode with actif True and engine
    ''' "ora" enables it, while create mode never does, so deactivation can only happen on a saved
    ''' base and cannot be undone here.
    ''' </summary>
    Private Sub Formulaire_Agencer()
        Me.cbo_ERP.Enabled = row_DetailBase.actif
        Me.cbo_Moteur.Enabled = row_DetailBase.actif
        Me.chk_Actif.Enabled = row_DetailBase.actif And _ModeSaisie = eModeSaisie.Update And row_DetailBase.type_moteur <> "sql"

        Me.chk_Sync_a_distance.Enabled = row_DetailBase.actif
        Me.txt_Datasourcename.ReadOnly = Not row_DetailBase.actif
        Me.txt_Databasename.ReadOnly = Not row_DetailBase.actif
        Me.pan_Oracle_Driver.Enabled = row_DetailBase.actif
        Me.txt_Login.ReadOnly = Not row_DetailBase.actif
        Me.txt_Password.ReadOnly = Not row_DetailBase.actif
        Me.btn_Administrer.Enabled = row_DetailBase.actif
        Me.btn_TesterConnexion.Enabled = row_DetailBase.actif
    End Sub

    ''' <summary>
    ''' The Oracle driver choice is shown only when the selected engine id is "ora".
    ''' </summary>
    Private Sub Formulaire_Agencer_Moteur()
        Select Case CType(Me.cbo_Moteur.SelectedValueMember, String)
            Case "ora"
                Me.txt_Datasourcename.Visible = True
                Me.txt_Databasename.Visible = True
                Me.pan_Oracle_Driver.Visible = True
            Case Else
                Me.txt_Datasourcename.Visible = True
                Me.txt_Databasename.Visible = True
                Me.pan_Oracle_Driver.Visible = False
        End Select
    End Sub

    ''' <summary>
    ''' Rebuilding the DataTable replaces any earlier list, so this also serves as a reset of the
    ''' ERP choice.
    ''' </summary>
    Public Sub Init_Combobox_ERP()
        Dim NewRow As DataRow
        dt_ERP = New DataTable
        With dt_ERP
            .Columns.Add("id", GetType(String))
            .Columns.Add("libelle", GetType(String))
            'Ajout de la base prileza sur la forme, puisqu'elle n'est pas accessible par les éléments qui suivent
            NewRow = .NewRow()
            NewRow.Item("id") = "prileza"
            NewRow.Item("libelle") = "PrileZa / ObvoRio"
            .Rows.Add(NewRow)
        End With
        With Me.cbo_ERP
            .DataSource = dt_ERP
            .DisplayMember = "libelle"
            .ValueMember = "id"
            ' With this one-row list, index 0 is always "prileza".
            .SelectedIndex = 0
        End With
    End Sub

    ''' <summary>
    ''' Rebuilding the source resets the engine to the first entry, so any earlier engine choice is
    ''' lost. For "prileza" the only entry is "ora".
    ''' </summary>
    Public Sub Init_Combobox_Moteurs()
        Dim NewRow As DataRow
        dt_Moteur = New DataTable
        With dt_Moteur
            .Columns.Add("id", GetType(String))
            .Columns.Add("libelle", GetType(String))
            ' The engine list depends on the selected ERP id, so cbo_ERP must be populated and
            ' selected before this runs.
            If Me.cbo_ERP.SelectedValueMember.ToString = "prosper" Then
                NewRow = .NewRow()
                NewRow.Item("id") = "sql"
                NewRow.Item("libelle") = "SQL Server"
                .Rows.Add(NewRow)
            ElseIf Me.cbo_ERP.SelectedValueMember.ToString = "prileza" Then
                NewRow = .NewRow()
                NewRow.Item("id") = "ora"
                NewRow.Item("libelle") = "Oracle"
                .Rows.Add(NewRow)
            Else
                NewRow = .NewRow()
                NewRow.Item("id") = "sql"
                NewRow.Item("libelle") = "SQL Server"
                .Rows.Add(NewRow)
                NewRow = .NewRow()
                NewRow.Item("id") = "ora"
                NewRow.Item("libelle") = "Oracle"
                .Rows.Add(NewRow)
            End If
        End With
        With Me.cbo_Moteur
            .DataSource = dt_Moteur
            .DisplayMember = "libelle"
            .ValueMember = "id"
            .SelectedIndex = 0
        End With

        ' Called directly so the driver panel matches the newly selected first entry even if no
        ' selection-change event is raised.
        Formulaire_Agencer_Moteur()
    End Sub

#Region "Gestion des événements"
    ''' <summary>
    ''' Only user changes after loading get through. Changing the ERP rebuilds the engine list and
    ''' restores the default checklist, discarding the checks the user had made.
    ''' </summary>
    Private Sub cbo_ERP_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbo_ERP.SelectedIndexChanged
        If _FormulaireCharge Then
            Init_Combobox_Moteurs()
            Tracabilite_Init_Checklist()
        End If
    End Sub

    ''' <summary>
    ''' Not gated by _FormulaireCharge; it only changes visibility, so running it during loading
    ''' does no harm.
    ''' </summary>
    Private Sub cbo_Moteur_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbo_Moteur.SelectedIndexChanged
        Formulaire_Agencer_Moteur()
    End Sub

#End Region

#End Region

#Region "Gestion de la Base"

    ''' <summary>
    ''' Asks the server object for a fresh row and pre-fills the connection fields. _ModeSaisie is
    ''' set to Create before Formulaire_Agencer, so chk_Actif comes out disabled. The gate flag is
    ''' raised only after the selections are made, so the handler does not run twice.
    ''' </summary>
    Private Function Base_Saisie_Initialiser() As Boolean
        _FormulaireCharge = False
        _App_Serveur.New_Detail_Base(ds_DetailBase)
        row_DetailBase = ds_DetailBase.crmx_base.Rows(0)
        Me.cbo_ERP.SelectedIndex = 0
        Init_Combobox_Moteurs()
        Me.cbo_Moteur.SelectedIndex = 0
        Me.rad_Oracle_Driver_omda.Checked = True
        Me.row_DetailBase.datasourcename = "server:1521/database"
        Me.row_DetailBase.databasename = "atlas"
        Me.row_DetailBase.login = "atlas"
        Me.row_DetailBase.password = "PASSWORD_PLACEHOLDER"
        Tracabilite_Init_Checklist()
        _ModeSaisie = eModeSaisie.Create
        _FormulaireCharge = True
        Formulaire_Agencer_Moteur()
        Formulaire_Agencer()
        BindingContext(ds_DetailBase.crmx_base).Position = 0
        Me.Text = [Global].g_Local.GetText(Asy.IdRes, "_#0083", "Nouvelle base ERP")
        Me.ActiveControl = cbo_ERP
        Return True
    End Function

    ''' <summary>
    ''' On a missing record it reports the error, hides the form if shown and returns False.
    ''' Otherwise it restores the stored selections, checklist and driver, then accepts changes so
    ''' that only the user's later edits count as changes.
    ''' </summary>
    Private Function Base_Saisie_Charger() As Boolean
        _FormulaireCharge = False
        _App_Serveur.Fill_Detail_Base(ds_DetailBase, _Id_base)
        If ds_DetailBase.crmx_base.Rows.Count = 0 Then
            MsgBox("Internal Error : 'Base' Not Found", MsgBoxStyle.Critical)
            If Me.Visible Then Me.Hide()
            Return False
        Else
            row_DetailBase = ds_DetailBase.crmx_base.Rows(0)
            Try
                ' Setting a value absent from the list can throw or leave SelectedValue as
                ' Nothing; either case falls back to the first entry.
                Me.cbo_ERP.SelectedValue = row_DetailBase.type_client
            Catch
                Me.cbo_ERP.SelectedIndex = 0
            End Try
            If cbo_ERP.SelectedValue Is Nothing Then Me.cbo_ERP.SelectedIndex = 0
            ' Must follow the ERP selection, because the engine list is built from it.
            Init_Combobox_Moteurs()
            Try
                Me.cbo_Moteur.SelectedValue = row_DetailBase.type_moteur
            Catch
                Me.cbo_Moteur.SelectedIndex = 0
            End Try
            If cbo_Moteur.SelectedValue Is Nothing Then Me.cbo_Moteur.SelectedIndex = 0
            ' Only the unmanaged driver constant selects the unmanaged radio; any other stored
            ' name, and every non-Oracle engine, selects the managed one.
            Select Case row_DetailBase.type_moteur
                Case "ora"
                    If row_DetailBase.drivername = CalreVo.Data.claDataObjectProvider.ctOracleDriver_ODP Then
                        Me.rad_Oracle_Driver_odp.Checked = True
                    Else
                        Me.rad_Oracle_Driver_omda.Checked = True
                    End If
                Case Else
                    Me.rad_Oracle_Driver_omda.Checked = True
            End Select
            Tracabilite_Charger_Checklist()
            _ModeSaisie = eModeSaisie.Update
            _FormulaireCharge = True
            Formulaire_Agencer_Moteur()
            Formulaire_Agencer()
            ' Without this, the programmatic edits above would make HasChanges True and trigger a
            ' save prompt on a plain close.
            ds_DetailBase.AcceptChanges()
            BindingContext(ds_DetailBase.crmx_base).Position = 0
            Me.Text = [Global].g_Local.GetText(Asy.IdRes, "_#0084", "Base ERP") & " #" & CType(row_DetailBase.id_base, String)
            Return True
        End If
    End Function

    ''' <summary>
    ''' Copies the unbound choices into the row. drivername is set only for "ora" and emptied for
    ''' every other engine, so a base switched away from Oracle keeps no stale driver.
    ''' </summary>
    Private Sub Base_Saisie_Completer()
        With row_DetailBase
            .type_client = CType(Me.cbo_ERP.SelectedValueMember, String)
            .type_moteur = CType(Me.cbo_Moteur.SelectedValueMember, String)
            If Me.cbo_Moteur.SelectedValueMember = "ora" Then
                If Me.rad_Oracle_Driver_odp.Checked Then
                    row_DetailBase.drivername = CalreVo.Data.claDataObjectProvider.ctOracleDriver_ODP
                Else
                    row_DetailBase.drivername = CalreVo.Data.claDataObjectProvider.ctOracleDriver_ManagedDataAccess
                End If
            Else
                row_DetailBase.drivername = ""
            End If
        End With
    End Sub

    Private Function Base_Saisie_Valider() As Boolean
        '-- Vérifier si la base de données est correctement renseignée
        '-- Vérifier qu'on n'est pas sur le serveur
        If Not _oVSCtlManager.Valider_Saisie_VSTextBox(Me.Controls) Then Return False
        If txt_Datasourcename.Visible Then
            Dim vSource As String = txt_Datasourcename.BoxText.Trim.ToLower
            If vSource.StartsWith("local") Or vSource.StartsWith("(local)") Or vSource.StartsWith(".") Or vSource.StartsWith("127.0.0.1") Then
                MsgBox([Global].g_Local.GetText(Asy.IdRes, "_#0102", "Le nom de la machine ne peut pas être '%1'.", New String() {txt_Datasourcename.BoxText}), , "ReflexClient-Administration")
                Return False
            End If
        End If
        Select Case CType(Me.cbo_Moteur.SelectedValueMember, String)
            Case "ora"
                If row_DetailBase.IsdatasourcenameNull() Then row_DetailBase.nom_base = "" Else row_DetailBase.nom_base = row_DetailBase.datasourcename
            Case Else
                If row_DetailBase.IsdatabasenameNull Then row_DetailBase.nom_base = "" Else row_DetailBase.nom_base = row_DetailBase.databasename
        End Select
        Return True
    End Function

    ''' <summary>
    ''' Deactivation means the row's original actif was True and the box is now unchecked. A new row
    ''' has no Original version, so create mode always skips this and goes to the connection test.
    ''' </summary>
    Private Function Base_Saisie_Controler() As Boolean
        _Flag_Desactivation_demandee = False
        '-- Vérifier si la désactivation est demandée
        If row_DetailBase.HasVersion(DataRowVersion.Original) _
        AndAlso (CType(row_DetailBase("actif", DataRowVersion.Original), Boolean) _
        And Not chk_Actif.Checked) Then
            Dim vCaption As String = [Global].g_Local.GetText(Asy.IdRes, "_#0076", "Désactivation d'une base")

            Select Case MsgBox([Global].g_Local.GetText(Asy.IdRes, "_#0077", "Vous êtes sur le point de désactiver la base %1sur la machine %2.", New String() {"#" & CType(_Id_base, String) & " '" & row_DetailBase.nom_base & "'" & vbCrLf, "'" & row_DetailBase.nom_machine & "'"}) & vbCrLf & vbCrLf & _
                       [Global].g_Local.GetText(Asy.IdRes, "_#0078", "ATTENTION, cette désactivation est IRREVERSIBLE.") & vbCrLf & vbCrLf & [Global].g_Local.GetText(Asy.IdRes, "_#0079", "Pour réactiver cette base, il faudra la reconstruire à partir du serveur.") & vbCrLf & _
                       [Global].g_Local.GetText(Asy.IdRes, "_#0080", "Les éventuelles modifications apportées dans cette base qui n'ont%1pas été synchronisées avec le serveur seront définitivement%2perdues.", New String() {vbCrLf, vbCrLf}) & vbCrLf & vbCrLf & _
                       [Global].g_Local.GetText(Asy.IdRes, "_#0081", "Voulez-vous continuer et désactiver cette base ?") _
                       , MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.Question, vCaption)
                ' Refusing restores actif both in the row and in the checkbox and stops the save,
                ' leaving the dialog open.
                Case MsgBoxResult.No
                    'Dans ce cas, je n'ai pas de message, on annule juste la désactivation
                    row_DetailBase.actif = True
                    chk_Actif.Checked = True
                    Return False
                ' Confirming also turns off remote sync and returns without a connection test,
                ' since the base is being taken out of use.
                Case Else
                    chk_Sync_a_distance.Checked = False
                    row_DetailBase.sync_a_distance = False
                    _Flag_Desactivation_demandee = True
                    Return True
            End Select
        End If

        ' Vérifier si la base peut se connecter
        If Not Base_Tester_Connexion(False) Then Return False

        Return True
    End Function

    ''' <summary>
    ''' Validates, commits the pending binding edit, completes the row, optionally confirms, checks
    ''' and then writes. Answering No rejects every change and returns True, so the dialog closes
    ''' with Cancel. For an update with neither dataset nor checklist changes it returns True
    ''' without contacting the server.
    ''' </summary>
    Private Function Base_Saisie_Enregistrer(ByVal p_Confirmer As Boolean) As Boolean
        '-- Validation de la saisie
        If Not Base_Saisie_Valider() Then Return False
        ' Committing here pushes the last edited text box value into the row before it is
        ' completed and written.
        BindingContext(ds_DetailBase.crmx_base).EndCurrentEdit()
        '-- Compléter la saisie 
        Base_Saisie_Completer()
        If _ModeSaisie = eModeSaisie.Create Then
            If p_Confirmer Then
                Dim vCaption As String = [Global].g_Local.GetText(Asy.IdRes, "_#0111", "Création d'une base")
                Select Case MsgBox([Global].g_Local.GetText(Asy.IdRes, "_#0112", "Voulez-vous enregistrer la nouvelle base ?"), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, vCaption)
                    Case MsgBoxResult.No
                        Base_Data_Annuler()
                        Return True
                    Case Else
                End Select
            End If
            '-- Contrôler la saisie
            If Not Base_Saisie_Controler() Then Return False
            '-- Enregistrer la saisie
            Return Base_Data_Creer()
        Else
            If Not CalreVo.Kernel.DatasetTools.HasChanges(ds_DetailBase) _
            AndAlso Not _Flag_Chklis_Retour_modifie Then

                Return True
            End If
            If p_Confirmer Then
                Dim vCaption As String = [Global].g_Local.GetText(Asy.IdRes, "_#0074", "Modification d'une base")

                Select Case MsgBox([Global].g_Local.GetText(Asy.IdRes, "_#0075", "Voulez-vous enregistrer les modifications apportées à cette base ?"), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, vCaption)
                    Case MsgBoxResult.No
                        Base_Data_Annuler()
                        Return True
                    Case Else
                End Select
            End If
            '-- Contrôler la saisie
            If Not Base_Saisie_Controler() Then Return False
            '-- Enregistrer la saisie
            If _Flag_Desactivation_demandee Then
                Return Base_Data_Desactiver()
            Else
                Return Base_Data_Modifier()
            End If
        End If
    End Function

    ''' <summary>
    ''' Cancels the edit in progress first, then rejects everything in the dataset, including values
    ''' set in code such as the create-mode defaults.
    ''' </summary>
    Private Sub Base_Saisie_Abandonner()
        BindingContext(ds_DetailBase.crmx_base).CancelCurrentEdit()
        Base_Data_Annuler()
    End Sub

    ''' <summary>
    ''' The ERP base is connected with the create flag first. If that fails, the dialog stays open
    ''' with an error. On success the record is added, its traceability choices saved, and base
    ''' information stored through the application layer; the admin connection is then restored
    ''' whatever the outcome.
    ''' </summary>
    Private Function Base_Data_Creer() As Boolean
        _FormulaireCharge = False
        Dim vCaption As String = [Global].g_Local.GetText(Asy.IdRes, "_#0085", "Création d'une base ERP")

        ' On doit d'abord creer cette base pour que l'utilisateur y ait acces.
        If Not [Global].g_AppLayer.Connexion_Base_ERP(row_DetailBase, True, False) Then
            MsgBox([Global].g_AppLayer.ErrorMsg, MsgBoxStyle.Critical, vCaption)
            If Not [Global].g_AppLayer.ReConnexion_Admin_User_ReflexClient Then
                MsgBox([Global].g_AppLayer.ErrorMsg, MsgBoxStyle.Critical, vCaption)
            End If
            _FormulaireCharge = True
            Return False
        End If

        Dim vResultat As Boolean = _App_Serveur.Add_Detail_base_ERP(ds_DetailBase, [Global].g_AppLayer)
        If vResultat Then
            ' Si tout se passe bien, On met à jour la table des tracabilite
            Tracabilite_Update_Checklist()
            ' maj du pid courant au cas où l'on est sur la bonne base
            [Global].g_AppLayer.SauvegarderInfoBase(_App_Serveur.Srv_Host, _App_Serveur.Srv_DataBaseName, row_DetailBase.nom_proprietaire, False, _App_Serveur.Srv_Base_Description, False)
            [Global].g_AppLayer.SauvegarderBaseDescription(_App_Serveur.Srv_Base_Description)
            ' The id is stored only when the add produced a positive key.
            If row_DetailBase.id_base > 0 Then
                [Global].g_AppLayer.SauvegarderIDBase(row_DetailBase.id_base)
            End If
            ds_DetailBase.AcceptChanges()
            _SaisieEnregistree = True
        Else
            MsgBox([Global].g_Local.GetText(Asy.IdRes, "_#0058", "Création impossible") & " : " & _App_Serveur.ErrorMsg, MsgBoxStyle.Critical, vCaption)
        End If
        If Not [Global].g_AppLayer.ReConnexion_Admin_User_ReflexClient Then
            MsgBox([Global].g_AppLayer.ErrorMsg, MsgBoxStyle.Critical, vCaption)
        End If
        _FormulaireCharge = True
        Return vResultat
    End Function

    ''' <summary>
    ''' Updates the server record first. Only then does it connect to the ERP base to clear the
    ''' stored base information (empty strings and id -1). If that connection fails, it shows a
    ''' warning, yet the result still counts as saved because the server update succeeded.
    ''' </summary>
    Private Function Base_Data_Desactiver() As Boolean
        _FormulaireCharge = False
        Dim vCaption As String = [Global].g_Local.GetText(Asy.IdRes, "_#0076", "Désactivation d'une base")

        Dim vResultat As Boolean = _App_Serveur.Update_Detail_base(ds_DetailBase)
        If vResultat Then
            ' On vient de desactiver la base sur le serveur adminClient, maintenant il faut locellement la rendre inutilisable
            ' Il faut donc vider ICM pour les informations de Pid Timestamp et Base-id qui lui servaient pour fonctionner
            If [Global].g_AppLayer.Connexion_Base_ERP(row_DetailBase, False, False) Then
                [Global].g_AppLayer.SauvegarderInfoBase("", "", "", False, "", False)
                [Global].g_AppLayer.SauvegarderBaseDescription("")
                [Global].g_AppLayer.SauvegarderIDBase(-1)
                If [Global].g_AppLayer.ReConnexion_Admin_User_ReflexClient = False Then
                    MsgBox([Global].g_AppLayer.ErrorMsg, MsgBoxStyle.Critical, vCaption)
                End If
            Else
                MsgBox([Global].g_AppLayer.ErrorMsg, MsgBoxStyle.Exclamation, vCaption)
                If [Global].g_AppLayer.ReConnexion_Admin_User_ReflexClient = False Then
                    MsgBox([Global].g_AppLayer.ErrorMsg, MsgBoxStyle.Critical, vCaption)
                End If
            End If
            ds_DetailBase.AcceptChanges()
            _SaisieEnregistree = True
            MsgBox([Global].g_Local.GetText(Asy.IdRes, "_#0082", "La base %1 sur la machine %2 a été désactivée.", New String() {"#" & CType(_Id_base, String), "'" & row_DetailBase.nom_machine & "'"}), MsgBoxStyle.Information, vCaption)
        Else
            MsgBox([Global].g_Local.GetText(Asy.IdRes, "_#0059", "Modification impossible") & " : " & _App_Serveur.ErrorMsg, MsgBoxStyle.Critical, vCaption)
        End If

        _FormulaireCharge = True
        Return vResultat
    End Function

    ''' <summary>
    ''' Writes the row; the traceability table is written only when the checklist was touched. On
    ''' failure it reports the server error and returns False, which keeps the dialog open.
    ''' </summary>
    Private Function Base_Data_Modifier() As Boolean
        _FormulaireCharge = False
        If _App_Serveur.Update_Detail_base(ds_DetailBase) Then
            If _Flag_Chklis_Retour_modifie Then Tracabilite_Update_Checklist()
            ds_DetailBase.AcceptChanges()
            _SaisieEnregistree = True
            _FormulaireCharge = True
            Return True
        Else
            Dim vCaption As String = [Global].g_Local.GetText(Asy.IdRes, "_#0074", "Modification d'une base")

            MsgBox([Global].g_Local.GetText(Asy.IdRes, "_#0059", "Modification impossible") & " : " & _App_Serveur.ErrorMsg, MsgBoxStyle.Critical, vCaption)
            _FormulaireCharge = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' The gate is lowered while rejecting, because restoring values can refresh bound controls and
    ''' raise their change events.
    ''' </summary>
    Private Sub Base_Data_Annuler()
        _FormulaireCharge = False
        ds_DetailBase.RejectChanges()
        _FormulaireCharge = True
    End Sub

    ''' <summary>
    ''' Needs every visible connection field filled, then repeats the local-name check, because the
    ''' test button reaches here without Base_Saisie_Valider. p_Mode_test True is the explicit test
    ''' and shows a success message; False is the silent check made before saving.
    ''' </summary>
    Private Function Base_Tester_Connexion(ByVal p_Mode_test As Boolean) As Boolean
        Dim vSource As String

        Dim vCaption As String = [Global].g_Local.GetText(Asy.IdRes, "_#0114", "Connexion")
        If ((txt_Datasourcename.Visible AndAlso txt_Datasourcename.BoxText.Length = 0) OrElse (txt_Databasename.Visible AndAlso txt_Databasename.BoxText.Length = 0) OrElse (txt_Login.BoxText.Length = 0) OrElse (txt_Password.BoxText.Length = 0)) Then
            MsgBox([Global].g_Local.GetText(Asy.IdRes, "_#0086", "Veuillez renseigner tous les champs avant de tester la connexion."), MsgBoxStyle.Exclamation, Me.Text)
            Return False
        End If

        If txt_Datasourcename.Visible Then
            vSource = txt_Datasourcename.BoxText.Trim.ToLower
            If vSource.StartsWith("local") Or vSource.StartsWith("(local)") Or vSource.StartsWith(".") Or vSource.StartsWith("127.0.0.1") Then
                MsgBox([Global].g_Local.GetText(Asy.IdRes, "_#0102", "Le nom de la machine ne peut pas être '%1'.", New String() {txt_Datasourcename.BoxText}), , "ReflexClient-Administration")
                Return False
            End If
        End If

        Me.Cursor = Cursors.WaitCursor
        ' Reads row_DetailBase, so the unbound choices must already have been copied in by
        ' Base_Saisie_Completer.
        Dim vResultat As Boolean = [Global].g_AppLayer.Tester_connexion_ERP(row_DetailBase, _ModeSaisie = eModeSaisie.Create, p_Mode_test)
        Me.Cursor = Cursors.Default
        If vResultat Then
            If p_Mode_test Then
                MsgBox([Global].g_Local.GetText(Asy.IdRes, "_#0242", "La connexion avec la base ERP a été réalisée avec succès."), MsgBoxStyle.Information, vCaption)
            End If
        Else
            MsgBox([Global].g_AppLayer.ErrorMsg, MsgBoxStyle.Critical, vCaption)
        End If
        Return vResultat
    End Function

    ''' <summary>
    ''' Connects the global application layer to this ERP base, with the create flag when the row is
    ''' new, and on success opens the admin form. That form is disposed once it closes or fails to
    ''' configure.
    ''' </summary>
    Private Sub Base_Administrer()
        If Not [Global].g_AppLayer.Connexion_Base_ERP(row_DetailBase, _ModeSaisie = eModeSaisie.Create, False) Then
            MsgBox([Global].g_AppLayer.ErrorMsg, MsgBoxStyle.Critical, [Global].g_Local.GetText(Asy.IdRes, "_#0114", "Connexion"))
            Exit Sub
        End If
        '-- Ouverture de l'écran d'administration de la base    
        Dim f_Admin As New frmAdminClient
        If f_Admin.Formulaire_Configurer(_oBag, [Global].g_AppLayer) Then f_Admin.ShowDialog()
        f_Admin.Dispose()
        f_Admin = Nothing
    End Sub

#Region "Gestion des Tracabilitées"

    ''' <summary>
    ''' Restores the defaults. Ids 1 and 2 are checked for every ERP, and id 3 too for "prileza".
    ''' List index i must match table index i, which Tracabilite_Update_Checklist relies on. An
    ''' empty table gives an upper bound of -1 and adds nothing.
    ''' </summary>
    Private Sub Tracabilite_Init_Checklist()
        chklis_Retour.Items.Clear()
        _App_Serveur.Init_Table_Tracabilite_ERP()
        For i As Integer = 0 To _App_Serveur.Tracabilite_ERP_Table.GetUpperBound(0)
            chklis_Retour.Items.Add(_App_Serveur.Tracabilite_ERP_Table(i))
            If Val(_App_Serveur.Tracabilite_ERP_Table(i).Id) = 1.0 Then ' p-a-pr sav par défaut
                chklis_Retour.SetItemChecked(i, True)
            ElseIf Val(_App_Serveur.Tracabilite_ERP_Table(i).Id) = 2.0 Then ' ticket par défaut
                chklis_Retour.SetItemChecked(i, True)
            End If
            If Me.cbo_ERP.SelectedValueMember.ToString = "prileza" Then
                If Val(_App_Serveur.Tracabilite_ERP_Table(i).Id) = 3.0 Then ' ordres retournés par défaut (enfin, pour la prileza)
                    chklis_Retour.SetItemChecked(i, True)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Loads the saved checked state for this base, then clears the change flag so the freshly
    ''' loaded list counts as unmodified.
    ''' </summary>
    Private Sub Tracabilite_Charger_Checklist()
        chklis_Retour.Items.Clear()
        With _App_Serveur
            .Fill_Table_Tracabilite_ERP(row_DetailBase.id_base)
            For i As Integer = 0 To .Tracabilite_ERP_Table.GetUpperBound(0)
                chklis_Retour.Items.Add(.Tracabilite_ERP_Table(i), .Tracabilite_ERP_Table(i).Checked)
            Next
        End With
        _Flag_Chklis_Retour_modifie = False
    End Sub

    ''' <summary>
    ''' Copies the checks back by index, which relies on the list and the table keeping the same
    ''' order and length, then writes them to the server under the row's id_base.
    ''' </summary>
    Private Sub Tracabilite_Update_Checklist()
        With _App_Serveur
            For i As Integer = 0 To .Tracabilite_ERP_Table.GetUpperBound(0)
                .Tracabilite_ERP_Table(i).Checked = chklis_Retour.GetItemChecked(i)
            Next
            .Update_Table_Tracabilite_ERP(row_DetailBase.id_base)
        End With
    End Sub

    ''' <summary>
    ''' Raised for every check change, including SetItemChecked calls made while the defaults are
    ''' restored.
    ''' </summary>
    Private Sub chklis_Retour_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles chklis_Retour.ItemCheck
        _Flag_Chklis_Retour_modifie = True
    End Sub
#End Region

#Region "Gestion des Evènements"
    ''' <summary>
    ''' Copies the ERP, engine and driver into the row first, because the connection test reads them
    ''' from the row.
    ''' </summary>
    Private Sub btn_TesterConnexion_Click(ByVal P_Sender As Object, ByVal p_e As System.EventArgs) Handles btn_TesterConnexion.Click
        Base_Saisie_Completer()
        Base_Tester_Connexion(True)
    End Sub

    Private Sub btn_Administrer_Click(ByVal P_Sender As Object, ByVal p_e As System.EventArgs) Handles btn_Administrer.Click
        Base_Administrer()
    End Sub

    ''' <summary>
    ''' OnClosing saves without a confirmation prompt when this flag is set.
    ''' </summary>
    Private Sub btn_OK_Click(ByVal p_Sender As Object, ByVal p_e As System.EventArgs) Handles btn_OK.Click
        _Btn_OK_clic = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Shares the Escape flag, so Cancel discards every change exactly as Escape does.
    ''' </summary>
    Private Sub btn_Annuler_Click(ByVal p_Sender As Object, ByVal p_e As System.EventArgs) Handles btn_Annuler.Click
        _Btn_Escape_clic = True
        Me.Close()
    End Sub
#End Region


#End Region

End Class
