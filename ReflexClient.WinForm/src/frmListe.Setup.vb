' Sets up the list form: the work fields, the groups of designer controls, the shared default
' instance, keyboard shortcuts, saving the window placement, and the configuration step that must
' run before the form is usable. The constructor registers the instance, fills the control arrays
' and copies the filter button images. The caller then sets the Contexte_ properties and calls
' Formulaire_Configurer. That call binds the bag, user and application layer, restores the window
' placement, loads the combos, grid and document in a fixed order, and only then marks the form as
' loaded.
Imports ReflexClient.AppLayer
Imports ReflexClient.Common
Imports ReflexClient.Common.UIToolKit
Imports CalreVo.Controls
Imports CalreVo.Kernel


Partial Public Class frmListe
    Inherits System.Windows.Forms.Form

    'Structures de travail
    Private _Msg_Erreur As String = ""
    Private _Contexte_IdContact As Integer = -1
    Private _Contexte_AxeTemporel As Boolean = False
    Private _Contexte_TypeRelation As Boolean = False
    ''' <summary>
    ''' A VB bound of 2 gives three slots, the same count as the three sort combos and their
    ''' ascending and descending radio buttons.
    ''' </summary>
    Private _dt_Sort(2) As DataTable
    Private _oVSCtlManager As New VSCtlManager

    'Données de travail sur le DataSet
    Private _Phase_Tableur As String = ""
    Private _Filtre_ColCalculees As String = ""

    ''' <summary>
    ''' Stays False until Formulaire_Configurer succeeds. Setting Top, Left and Width while the
    ''' saved placement is restored fires LocationChanged, and this flag stops those partial values
    ''' from overwriting the saved rectangle.
    ''' </summary>
    Private _FormulaireCharge As Boolean = False
    Private _RecalculerListe As Boolean = False
    Private _ChargementListeEnCours As Boolean = False
    Private _Max_Rows_Accepte As Integer = 10000
    Private _XScaleFactor As Single = 1.0F
    Private _YScaleFactor As Single = 1.0F
    Private _EventHandle(0) As System.Threading.EventWaitHandle
    ''' <summary>
    ''' A bound of 9 gives ten slots. Formulaire_Grouper_Controles fills them from txt_Select0 to
    ''' txt_Select9 and txt_Filtre0 to txt_Filtre9, so index i always maps to the control with
    ''' suffix i.
    ''' </summary>
    Private _tab_txt_Select(9) As VSFilterTextBox
    Private _tab_txt_Filtre(9) As VSFilterTextBox
    Private _tab_cbo_Sort(2) As VSComboBox
    Private _tab_rad_SortAsc(2) As System.Windows.Forms.RadioButton
    Private _tab_rad_SortDesc(2) As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' Formulaire_Configurer replaces this whole array with the result of
    ''' Switch_Get_SelectFieldName.
    ''' </summary>
    Private _tab_FieldName_Select(9) As String

#Region "Propriétés"

    Public Property Activer_ComplementSQL As Boolean = True
    Public Property Filtre_ComplementSQL As String = ""
    Public Property Msg_Test_Syntaxe As String = ""
    Public Property Contexte_TableListe As eSchemaTable = eSchemaTable.NotDefined
    Public Property Contexte_TypeCube As eTypeCube = eTypeCube.None
    ''' <summary>
    ''' Formulaire_Configurer reads this through its backing field: a value of 0 or less starts a
    ''' new document, and a positive value loads that document. Set it before that call.
    ''' </summary>
    Public Property Contexte_Id_xmldoc As Integer = -1
    Public Property Contexte_AppelDepuisFicheSociete As Boolean = False
    Public Property Contexte_IdSociete As Integer = -1
    Public Property Contexte_CodeSociete As String = ""

    Public Event Recharger_Liste_Documents As Recharger_Liste_DocumentsEventHandler
    Public Sub Raise_Recharger_Liste_Documents()
        ' Sends the current _Id_doc with an empty text argument, so listeners receive the document
        ' now shown.
        RaiseEvent Recharger_Liste_Documents(Me, New ActionRequestEventArgs(eActionRequest.Recharger_Liste_Documents, Me._Id_doc, ""))
    End Sub

#End Region

#Region "Constructeur/Destructeur & Evènements"

    Public Sub New()
        InitializeComponent()
        Formulaire_Initialiser()
    End Sub

    ''' <summary>
    ''' Disposes the shared instance and clears it, so DefInstance returns Nothing afterwards.
    ''' </summary>
    Public Shared Sub UnloadDefInstance()
        If Not s_DefInstance Is Nothing Then
            s_DefInstance.Dispose()
            s_DefInstance = Nothing
        End If
    End Sub

    Public Shared ReadOnly Property DefInstance() As frmListe
        Get
            ' A disposed form is treated like no form, so callers never get back a closed window.
            If s_DefInstance Is Nothing OrElse s_DefInstance.IsDisposed Then
                Return Nothing
            Else
                Return s_DefInstance
            End If
        End Get
    End Property

    Private Sub frm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Grid event handlers are detached when the form starts closing.
        Grille_Deconnecter_Evenements()
    End Sub


    ''' <summary>
    ''' Escape closes the form. F5 moves focus with Select before the grid reload. Ctrl+F12 copies
    ''' the last request to the clipboard and also shows it in a message box; F12 without Ctrl does
    ''' nothing.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(e As System.Windows.Forms.KeyEventArgs)
        Select Case e.KeyCode
            Case Keys.Escape
                Me.Close()
            Case Keys.F5
                Me.Select(True, True)
                Me.Grille_Charger(False)
            Case Keys.F12
                If e.Control = True Then
                    My.Computer.Clipboard.Clear()
                    My.Computer.Clipboard.SetText(Switch_Get_LastRequest)
                    Dim res = MsgBox(Switch_Get_LastRequest)
                End If
        End Select
    End Sub

    Private Sub frmListe_LocationChanged_OR_ReSizeEnd(sender As System.Object, e As System.EventArgs) Handles Me.LocationChanged, Me.ResizeEnd
        If _FormulaireCharge Then
            ' A minimized state is never saved. The rectangle is saved only in Normal state, so a
            ' maximized window keeps its last normal bounds for the next opening.
            If Me.WindowState <> System.Windows.Forms.FormWindowState.Minimized Then
                _oBaseCliente.UserBaseSettings.frmListe_State = Me.WindowState
                If Me.WindowState = System.Windows.Forms.FormWindowState.Normal Then
                    _oBaseCliente.UserBaseSettings.frmListe_Location = New System.Drawing.Rectangle(Me.Left, Me.Top, Me.Width, Me.Height)
                End If
            End If
        End If
    End Sub

    Protected Sub Formulaire_Initialiser()
        Dim tabSizeFrm(4) As Integer

        ' Each new frmListe becomes the shared default instance, replacing any earlier one without
        ' disposing it.
        s_DefInstance = Me
        _ModeSaisie = eModeSaisie.ReadOnly

        SystemTools.SetScaleFactor(Me, _XScaleFactor, _YScaleFactor)
        ' Must run before Formulaire_Charger_Images, which reads the filter array that this call
        ' fills.
        Formulaire_Grouper_Controles()

        'Pousse l'image des boutons au niveau de l'image des liens
        Formulaire_Charger_Images()

        'Initialise les bar de statut et message
        bar_Status_Id.Text = ""
        bar_Status_Msg.Text = ""

        'Initialise l'indicateur d'attente
        Pan_MessageAttente.Visible = False
    End Sub

    Public Sub Formulaire_Grouper_Controles()
        'Regroupe les pseudo tableau
        _tab_txt_Select(0) = Me.txt_Select0
        _tab_txt_Select(1) = Me.txt_Select1
        _tab_txt_Select(2) = Me.txt_Select2
        _tab_txt_Select(3) = Me.txt_Select3
        _tab_txt_Select(4) = Me.txt_Select4
        _tab_txt_Select(5) = Me.txt_Select5
        _tab_txt_Select(6) = Me.txt_Select6
        _tab_txt_Select(7) = Me.txt_Select7
        _tab_txt_Select(8) = Me.txt_Select8
        _tab_txt_Select(9) = Me.txt_Select9

        _tab_txt_Filtre(0) = Me.txt_Filtre0
        _tab_txt_Filtre(1) = Me.txt_Filtre1
        _tab_txt_Filtre(2) = Me.txt_Filtre2
        _tab_txt_Filtre(3) = Me.txt_Filtre3
        _tab_txt_Filtre(4) = Me.txt_Filtre4
        _tab_txt_Filtre(5) = Me.txt_Filtre5
        _tab_txt_Filtre(6) = Me.txt_Filtre6
        _tab_txt_Filtre(7) = Me.txt_Filtre7
        _tab_txt_Filtre(8) = Me.txt_Filtre8
        _tab_txt_Filtre(9) = Me.txt_Filtre9

        _tab_cbo_Sort(0) = Me.cbo_sort0
        _tab_cbo_Sort(1) = Me.cbo_sort1
        _tab_cbo_Sort(2) = Me.cbo_sort2

        _tab_rad_SortAsc(0) = Me.rad_SortAsc0
        _tab_rad_SortAsc(1) = Me.rad_SortAsc1
        _tab_rad_SortAsc(2) = Me.rad_SortAsc2

        _tab_rad_SortDesc(0) = Me.rad_SortDesc0
        _tab_rad_SortDesc(1) = Me.rad_SortDesc1
        _tab_rad_SortDesc(2) = Me.rad_SortDesc2
    End Sub

    Private Sub Formulaire_Charger_Images()
        Dim i As Integer
        ' The loop indexes _tab_txt_Filtre, so _ctMaxFiltre must not exceed its upper bound of 9.
        ' Each filter box shows its right button image on the left button as well.
        For i = 0 To _ctMaxFiltre
            _tab_txt_Filtre(i).LbtnImage = _tab_txt_Filtre(i).RbtnImage
        Next
    End Sub

#End Region

#Region "Configuration Grille"

    ''' <summary>
    ''' Any failed step shows a message and returns False, leaving _FormulaireCharge False. Later
    ''' steps depend on earlier ones: the local and app layer objects are bound first, the combos
    ''' are filled before the select criteria are laid out, and the grid is initialised before the
    ''' document is loaded.
    ''' </summary>
    Public Function Formulaire_Configurer(ByVal p_Bag As claBag, p_oUser As claWinUser, p_oBaseCliente As ClaAppLayer) As Boolean

        'Récupère les infos principales
        _oBag = p_Bag 'Récupère le Bag
        _oLocal = _oBag.Local
        _oBaseCliente = p_oBaseCliente
        _oUser = p_oUser

        'Prépare le DS de travail
        _ds_DetailDoc = New dsXmldoc0 'Ds de lecture

        'Attention : 
        'ce DS met a jour directement la bdd (non blockstart)
        _ds_DetailDoc.crmd_xmldoc.IdentifyColumns()
        _ds_DetailDoc.crmd_xmldoc_part.IdentifyColumns()

        'Dimension initiale
        With _oBaseCliente.UserBaseSettings
            ' A saved width of 0 means there is no saved placement, so the form is centred and
            ' that position becomes the saved one. For example, a working area 1080 high and a
            ' form 600 high give Top = (1080 - 600) \ 2 = 240.
            If .frmListe_Location.Width = 0 Then
                WindowState = FormWindowState.Normal
                Top = (My.Computer.Screen.WorkingArea.Height - Height) \ 2
                Left = (My.Computer.Screen.WorkingArea.Width - Width) \ 2
                .frmListe_State = WindowState
                .frmListe_Location = New Rectangle(Left, Top, Width, Height)
            Else
                Me.Top = .frmListe_Location.Top
                Me.Left = .frmListe_Location.Left
                Me.Width = .frmListe_Location.Width
                ' A saved height of 0 keeps the designer height. A saved position that lies on no
                ' current screen is moved to (0, 0), so the form cannot open out of view.
                If .frmListe_Location.Height > 0 Then Me.Height = .frmListe_Location.Height
                If Not SystemTools.ScreensContains(Me.Location) Then Me.Location = New System.Drawing.Point(0, 0)
                Me.WindowState = .frmListe_State
            End If
        End With

        'Formetage de l'affichage de la fiche
        Formulaire_Localiser()

        'Initialiser la liste des détails pour la config
        If Not Switch_Initialiser_Liste() Then
            MsgBox("Internal Error : Configuration formulaire frmListe.", MsgBoxStyle.Critical)
            Return False
        End If

        'Création du moteur d'impression Winform
        _oWinPrint = New claWinPrint(PrintDocument1)
        _oWinPrint.AdjustmentVisible = True

        'Vérifie les autorisations
        If Not _oBag.UserInfo.Environnement_Defini Then
            MsgBox(_oLocal.GetText(Asy.IdRes, "_#0620", "Vous devez être connecté avec un utilisateur associé à un environnement."), MsgBoxStyle.Information)
            Return False
        End If

        'Affiche la liste  (Ce formulaire doit rester ouvert même si aucun document n'est chargé dans après le contrôle suivant .. ??)
        If _Contexte_AppelDepuisFicheSociete AndAlso _Contexte_IdSociete = -1 AndAlso _Contexte_CodeSociete.Length = 0 Then
            MsgBox(_oLocal.GetText(Asy.IdRes, "_#0621", "Cette fiche n'est associée à aucun 'code société ERP'."), MsgBoxStyle.Information) : Return False
        End If

        Formulaire_Configurer_Export()

        'Remplie les combobox statiques
        Formulaire_Charger_Combobox_Statiques()

        'Remplie les combobox spécifiques à la Datasource
        If Not Formulaire_Charger_ComboBox_Datasets() Then
            MsgBox("Internal Error : Le formulaire de liste ne peut pas être ouvert.", MsgBoxStyle.Critical)
            Return False
        End If

        'Charger les combobox d'options et agencerm ne voie menbres actifs
        Switch_Charger_Combos_Options()

        'Mémorise le nom des champs "select" pour gérer les notifications de modification en retour d'une édition d'un document
        _tab_FieldName_Select = Switch_Get_SelectFieldName()

        'Agencement des 10 champs critères Select
        For i As Integer = 0 To _tab_txt_Select.GetUpperBound(0)
            Selection_Agencer_Critere(i)
        Next

        'Configuration de liste (Datagrid ou gridcontrol)
        Grille_Initialisation()

        'Recharge le document XML  (UNIQUEMENT SI CE DOCUMENT EST DIFFERENT DE CELUI PRECEDEMMENT CHARGE)
        If _Contexte_Id_xmldoc <= 0 Then
            If Not Document_Nouveau() Then Return False 'Une création de doc commence ....
        Else
            If Not Formulaire_Charger_Document(_Contexte_Id_xmldoc) Then Return False
        End If

        _FormulaireCharge = True 'Le formulaire est opérationnel
        Return True
    End Function

    ''' <summary>
    ''' Adds one Export drop-down entry per export type, with its Id in Tag and its name as the item
    ''' Name. Item 0 is then relabelled and given the icon of the configured spreadsheet software,
    ''' and the spreadsheet export type is selected and laid out on that item.
    ''' </summary>
    Private Sub Formulaire_Configurer_Export()
        Dim menuStandard As ToolStripItem
        _dicTypeExportFichier = New dicTypeExportFichier(_oBag, dicTypeExportFichier.eProfilExportFichier.ALL)
        For Each oTypeExportFichier In _dicTypeExportFichier.Values
            menuStandard = Me.btn_ts_Actions_Export.DropDownItems.Add(oTypeExportFichier.Description)
            menuStandard.Name = oTypeExportFichier.GetName
            menuStandard.ToolTipText = menuStandard.Text
            menuStandard.Image = oTypeExportFichier.Image
            menuStandard.Tag = oTypeExportFichier.Id
        Next

        With _oBag.UserGlobalSettings
            'Icone du bouton standard
            menuStandard = btn_ts_Actions_Export.DropDownItems.Item(0)
            ' The spreadsheet software name fills the %1 placeholder of the localised label.
            menuStandard.Text = _oLocal.GetText(Asy.IdRes, "_#1031", "Export %1", .Tableur.NomLogiciel)
            Select Case .Tableur.Logiciel
                Case eVSLogicielTableur.OpenOffice
                    menuStandard.Image = My.Resources.resImages.OpenOffice_Calc_16
                ' Every spreadsheet software other than OpenOffice gets the Excel icon.
                Case Else
                    menuStandard.Image = My.Resources.resImages.excel
            End Select
        End With

        _dicTypeExportFichier.Select(dicTypeExportFichier.eTypeExportFichier.Tableur)
        Formulaire_Agencer_Export(dicTypeExportFichier.eTypeExportFichier.Tableur, menuStandard)
    End Sub

#End Region

End Class
