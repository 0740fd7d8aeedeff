' Dialog that edits the status, closing date and closing reason held in the first row of the
' dataset the caller assigns to ds_cloture before calling Formulaire_Configurer. The constructor
' sets the labels and fills the combo boxes from the application cache, and Formulaire_Configurer
' then binds the controls to that row and fills in defaults. Every close goes through OnClosing.
' Escape or Cancel rejects the changes and returns Abort, while OK or any other close validates
' and saves according to the input mode, and cancels the close if that fails. The result is OK
' only after a save has set _SaisieEnregistree.
Imports ReflexClient.AppLayer
Imports ReflexClient.Common
Imports CalreVo.Kernel
Imports CalreVo.Controls

Public Class frmDialogOpportCloture

#Region "Declarations"

    ''' <summary>
    ''' Must be filled by the caller before Formulaire_Configurer, which reads Rows(0) of
    ''' crmd_opport_info.
    ''' </summary>
    Public ds_cloture As dsOpport0
    Private _oBag As claBag
    Private _App_Opport As claAppOpport

    Private row_Cloture As dsOpport0.crmd_opport_infoRow

    Private _FormulaireCharge As Boolean = False
    ''' <summary>
    ''' Set only by a successful create or update, and read by OnClosing to choose between OK and
    ''' Abort.
    ''' </summary>
    Private _SaisieEnregistree As Boolean = False
    Private _ModeSaisie As eModeSaisie
    'Déclaration de variables nécessaires au traitement de certains évènements
    Private _Btn_OK_clic As Boolean = False    ' Indique si le bouton "OK" a été cliqué
    ''' <summary>
    ''' Set by the Escape key or the Cancel button, so that OnClosing abandons the entry instead of
    ''' saving it.
    ''' </summary>
    Private _Btn_Escape_clic As Boolean = False
    Private _ToolTip As New ToolTip
    'Déclaration des listes de controle manager
    Private _oVSCtlManager As New VSCtlManager

#End Region

#Region "Evènements"

    Public Sub New()
        InitializeComponent()
        'Initialisation obligatoire des controles 
        Formulaire_Initialiser()

    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Escape Then
            _Btn_Escape_clic = True
            Close()
        End If
    End Sub

    ''' <summary>
    ''' A close that comes from neither OK nor Escape/Cancel, such as the title-bar button, calls
    ''' the save with confirmation, so the user is asked before changes are written. If the save
    ''' fails, the OK flag is reset so that a later close asks again, and e.Cancel keeps the dialog
    ''' open.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        If _Btn_Escape_clic Then
            Opport_Saisie_Abandonner()
            DialogResult = DialogResult.Abort
        Else
            If Opport_Saisie_Enregistrer(Not _Btn_OK_clic) Then
                DialogResult = CType(IIf(_SaisieEnregistree, DialogResult.OK, DialogResult.Abort), DialogResult)
            Else
                _Btn_OK_clic = False
                e.Cancel = True
            End If
        End If
    End Sub

#End Region

#Region "Initialisation"

    ''' <summary>
    ''' Runs from the constructor before any bag or dataset is known. Leaving the mode at
    ''' Jamais_Defini makes a close before configuration save nothing.
    ''' </summary>
    Private Sub Formulaire_Initialiser()
        _ToolTip.AutomaticDelay = 300
        _ToolTip.ShowAlways = True
        _ModeSaisie = eModeSaisie.Jamais_Defini

        'Chargement des libéllés propres au controle
        Formulaire_Localiser()

        'Chargement des combo : doivent se baser sur le contenu des cache
        '----------------------------------------------------------------
        Formulaire_Charger_ComboBox()
    End Sub
    ''' <summary>
    ''' Order matters: the row must be taken before the controls are bound and the defaults loaded.
    ''' The returned value is that of Opport_Saisie_Charger, which is True.
    ''' </summary>
    Public Function Formulaire_Configurer(ByVal p_Bag As claBag, ByVal p_Mode As eModeSaisie) As Boolean
        _oBag = p_Bag
        _ModeSaisie = p_Mode
        _SaisieEnregistree = False

        _App_Opport = New claAppOpport(_oBag)

        row_Cloture = ds_cloture.crmd_opport_info.Rows(0)
        Formulaire_Plug_Champs()

        Return Opport_Saisie_Charger()
    End Function

    Private Sub Formulaire_Localiser()
        Me.Text = g_Local.GetText(Asy.IdRes, "_#0441", "Clôturer une opportunité")
        cbo_Etat_opport.LabelText = g_Local.GetText(Asy.IdRes, "_#0132", "Etat")
        dat_date_cloture.LabelText = g_Local.GetText(Asy.IdRes, "_#0442", "Date de clôture")
        cbo_Motif_cloture.LabelText = g_Local.GetText(Asy.IdRes, "_#0443", "Motif clôture")
        btn_OK.Text = g_Local.GetText(Asy.IdRes, "_#0368", "OK")
        btn_Annuler.Text = g_Local.GetText(Asy.IdRes, "_#0426", "Annuler")
    End Sub
    Private Sub Formulaire_Plug_Champs()
        cbo_Etat_opport.BindData(ds_cloture, "crmd_opport_info.id_etat_opport")
        dat_date_cloture.BindData(ds_cloture, "crmd_opport_info.date_cloture")
        cbo_Motif_cloture.BindData(ds_cloture, "crmd_opport_info.id_motif_cloture")
    End Sub

    ''' <summary>
    ''' The lists come from the shared cache. The bound row then stores the selected value member
    ''' (the id), not the displayed label.
    ''' </summary>
    Private Sub Formulaire_Charger_ComboBox()
        With cbo_Etat_opport
            .DataSource = g_AppLayer.Cache.dt_EtatOpport
            .DisplayMember = "libelle"
            .ValueMember = "id"
        End With

        With cbo_Motif_cloture
            .DataSource = g_AppLayer.Cache.ds_MotifCloture.crmp_motif_cloture
            .DisplayMember = "lib_motif_cloture"
            .ValueMember = "id_motif_cloture"
        End With
    End Sub
    ''' <summary>
    ''' A reason can be chosen only when a status above zero is set. With status 0, the reason combo
    ''' goes back to its first item and the row's reason id is cleared to 0.
    ''' </summary>
    Private Sub Formulaire_Agencer()
        cbo_Motif_cloture.Enabled = row_Cloture.id_etat_opport > 0
        If row_Cloture.id_etat_opport = 0 Then
            cbo_Motif_cloture.SelectedIndex = 0
            row_Cloture.id_motif_cloture = 0
        End If
    End Sub
#End Region

#Region "Traitement des saisies"

    ''' <summary>
    ''' The dataset is accepted first, so any defaults written below count as changes. HasChanges
    ''' will therefore see them, and RejectChanges will undo them.
    ''' </summary>
    Private Function Opport_Saisie_Charger() As Boolean
        ds_cloture.AcceptChanges()
        ' A status of 0 is treated as a row not yet closed. It becomes status 5 with today's date
        ' and no reason.
        If row_Cloture.id_etat_opport = 0 Then
            'Etat = 5 : Etat par defaut
            row_Cloture.id_etat_opport = 5
            row_Cloture.date_cloture = Today
            row_Cloture.id_motif_cloture = 0
        End If

        _FormulaireCharge = True
        ' Points the binding at the row so the controls show its values.
        BindingContext(ds_cloture.crmd_opport_info).Position = 0
        Formulaire_Agencer()
        ActiveControl = cbo_Etat_opport

        Return True
    End Function
    ''' <summary>
    ''' For example, status 5 with reason 0 shows the "reason is mandatory" message and returns
    ''' False, so OnClosing keeps the dialog open.
    ''' </summary>
    Private Function Opport_Saisie_Valider() As Boolean

        'Validation de la saisie
        '-----------------------
        If Not (_oVSCtlManager.Valider_Saisie_VSTextBox(Controls)) Then
            Return False
        End If

        If row_Cloture.id_etat_opport = 0 Then
            row_Cloture.id_motif_cloture = 0
        Else
            If row_Cloture.id_motif_cloture = 0 Then
                Dim l_Titre As String = g_Local.GetText(Asy.IdRes, "_#0089", "Cloture d'une opportunité")  'Cloture d'une opportunité
                MsgBox(g_Local.GetText(Asy.IdRes, "_#0726", "Le motif de clôture est obligatoire."),
                    MsgBoxStyle.Exclamation, l_Titre)
                Return False
            End If
        End If

        Return True
    End Function
    ''' <summary>
    ''' Returns True when closing may go on, and False to keep the dialog open.
    ''' </summary>
    Private Function Opport_Saisie_Enregistrer(ByVal p_Confirmer As Boolean) As Boolean

        'Traitement des cas qui ne necessitent pas d'enregistrement
        If (_ModeSaisie = eModeSaisie.Detail) Or (_ModeSaisie = eModeSaisie.Jamais_Defini) Then Return True

        'Validations
        '-----------
        If Not Opport_Saisie_Valider() Then Return False

        'Interruption de l'edition en cours
        '-----------------------------------
        BindingContext(ds_cloture.crmd_opport_info).EndCurrentEdit()

        ' In add mode, nothing is sent through _App_Opport. The dataset changes are only accepted,
        ' and the entry is marked as saved.
        If _ModeSaisie = eModeSaisie.Ajout Then
            Return Opport_Data_Creer()

        Else 'modif
            ' When nothing changed, the close goes on without a question, and the result stays
            ' Abort unless an earlier save succeeded.
            If Not DatasetTools.HasChanges(ds_cloture) Then Return True
            If p_Confirmer Then
                Dim l_Titre As String = g_Local.GetText(Asy.IdRes, "_#0089", "Cloture d'une opportunité")  'Cloture d'une opportunité
                Dim l_Reponse As MsgBoxResult = MsgBox(g_Local.GetText(Asy.IdRes, "_#0110", "Voulez-vous enregistrer les modifications apportées à cette opportunité ?"),
                MsgBoxStyle.Question Or MsgBoxStyle.YesNo, l_Titre)
                ' Answering No discards the edits and still lets the dialog close.
                If l_Reponse = MsgBoxResult.No Then
                    Opport_Data_Annuler()
                    Return True
                End If
            End If
            Return Opport_Data_Modifier()

        End If
    End Function

    ''' <summary>
    ''' Drops the edit pending in the controls, then every row change made since the last
    ''' AcceptChanges.
    ''' </summary>
    Private Sub Opport_Saisie_Abandonner()
        BindingContext(ds_cloture.crmd_opport_info).CancelCurrentEdit()
        Opport_Data_Annuler()
    End Sub

#End Region

#Region "Traitement des data"
    Private Function Opport_Data_Creer() As Boolean
        ds_cloture.AcceptChanges()
        _SaisieEnregistree = True
        Return True
    End Function
    ''' <summary>
    ''' On success, the accepted dataset matches what was sent. On failure, the message includes
    ''' _App_Opport.ErrorMsg, and False keeps the dialog open.
    ''' </summary>
    Private Function Opport_Data_Modifier() As Boolean
        _FormulaireCharge = False

        'Lancement de la procédure d'update
        If _App_Opport.Update_Cloture_Opport(ds_cloture) Then
            ds_cloture.AcceptChanges()
            _SaisieEnregistree = True
            _FormulaireCharge = True
            Return True
        Else
            Dim l_Titre As String = g_Local.GetText(Asy.IdRes, "_#0112", "Modification d'une opportunité")    'Modification d'une opportunité
            MsgBox(g_Local.GetText(Asy.IdRes, "_#0059", "Modification impossible") & " : " & _App_Opport.ErrorMsg, MsgBoxStyle.Critical, l_Titre)
            _FormulaireCharge = True
            Return False
        End If
    End Function

    Private Sub Opport_Data_Annuler()
        _FormulaireCharge = False
        ds_cloture.RejectChanges()
        _FormulaireCharge = True
    End Sub
#End Region

    ''' <summary>
    ''' Re-applies the reason rule each time a status choice is confirmed.
    ''' </summary>
    Private Sub cbo_Etat_opport_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbo_Etat_opport.Validated
        Formulaire_Agencer()
    End Sub
    Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click
        ' With this flag set, OnClosing saves without asking for confirmation.
        _Btn_OK_clic = True
        Close()
    End Sub
    Private Sub btn_Annuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Annuler.Click
        _Btn_Escape_clic = True
        Close()
    End Sub

End Class
