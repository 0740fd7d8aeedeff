Imports System.ComponentModel
Imports CalreVo.Controls
Imports CalreVo.Kernel

''' <summary>
''' Dialog editing one cube column: a configurable axis (type 0), a simple measure (1) or an ERP
''' measure (2). It writes into the RowMesure and dt_Req objects it is given, and only when OK
''' passes validation.
''' </summary>
Public Class frmCubeMajAvanceColonne


#Region " Declarations "

    ' ============================================ '
    '
    '           D E C L A R A T I O N S
    '
    ' ============================================ '

    ' Liens DLL
    Private _oBag As Common.claBag
    Private _App_cube As AppLayer.claAppCubeAbstract

    ' Membres privés
    Private _TypeCube As eTypeCube
    ''' <summary>
    ''' Edited in place: a successful save writes straight into this row.
    ''' </summary>
    Private _RowMesure As Common.dsMesureConfig.dtMesureRow
    Private _dt_MesuERP As Common.dsMesureConfig.dtMesureDataTable
    Private _IndexCol As Integer = 0                         ' Index de la colonne 
    Private _NomCol As String = ""                           ' Nom interne de la colonne = FieldName de la ligne dtMesure (ex: "cedant_1" ou "MontantHT_1")
    Private _LibCol As String = ""                           ' Libellé de la colonne (= Nom technique (dans ctx courant) ou si vide le LongName (toutes langues)
    Private _GroupName As String
    Private _FormulaireCharge As Boolean = False                 ' = True quand le formulaire est complètement initialisé            
    Private _ModeSaisie As eModeSaisie
    Private _SaisieEnregistree As Boolean = False
    Private _TypeSaisie As Byte = 0                           ' 0=axe personnalisable ; 1=axe mesure simple; 2=axe mesure ERP
    Private _RacineMesuERP As String = String.Empty

    ' Combos
    Private _Btn_OK_clic As Boolean = False
    Private _Btn_Escape_clic As Boolean = False
    Private _Picker_Groupe_Verrouille As Boolean = False
    Private _dt_Style As New DataTable

    ' Grille
    Private _dtReq As DataTable
    Private _dvReq As DataView
    Private _NbReq_Origine As Integer

    ''' <summary>
    ''' Name at load time, restored when a deletion is refused or not confirmed and no erased name
    ''' was kept.
    ''' </summary>
    Private _NomColonne_Origine As String
    ''' <summary>
    ''' Name held just before the erase button cleared it; takes priority when restoring.
    ''' </summary>
    Private _NomColonne_Efface As String

#End Region

#Region " Properties "

    ' Mesure ERP
    Public Property dt_MesuERP() As Common.dsMesureConfig.dtMesureDataTable
        Get
            Return _dt_MesuERP
        End Get
        Set(ByVal value As Common.dsMesureConfig.dtMesureDataTable)
            _dt_MesuERP = value
        End Set
    End Property
    Public Property RowMesure() As Common.dsMesureConfig.dtMesureRow
        Get
            Return _RowMesure
        End Get
        Set(ByVal value As Common.dsMesureConfig.dtMesureRow)
            _RowMesure = value
        End Set
    End Property

    ' Données prm
    Public Property dt_Req() As DataTable
        Get
            ' Required for types 0 and 1, with columns num_ordre, val, cond, l1_val and l1_cond.
            ' Query changes go straight into this table.
            Return _dtReq
        End Get
        Set(ByVal Value As DataTable)
            _dtReq = Value
        End Set
    End Property
    Public Property LibCol() As String
        Get
            Return _LibCol
        End Get
        Set(ByVal Value As String)
            _LibCol = Value
        End Set
    End Property
    ''' <summary>
    ''' Passed to the query entry form for every create, edit and duplicate.
    ''' </summary>
    Public Property NomCol() As String
        Get
            Return _NomCol
        End Get
        Set(ByVal Value As String)
            _NomCol = Value
        End Set
    End Property
    ''' <summary>
    ''' Shown in the title and the number box; when creating an ERP measure the number actually
    ''' saved is read back from the box.
    ''' </summary>
    Public Property IndexCol() As Integer
        Get
            Return _IndexCol
        End Get
        Set(ByVal Value As Integer)
            _IndexCol = Value
        End Set
    End Property
    Public Property TypeSaisie() As Byte
        Get
            Return _TypeSaisie
        End Get
        Set(ByVal value As Byte)
            _TypeSaisie = value
        End Set
    End Property
    ''' <summary>
    ''' Forwarded to the group picker.
    ''' </summary>
    Public Property Picker_Groupe_Verrouille() As Boolean
        Get
            Return _Picker_Groupe_Verrouille
        End Get
        Set(ByVal value As Boolean)
            _Picker_Groupe_Verrouille = value
        End Set
    End Property
    ''' <summary>
    ''' Must be non-empty when creating an ERP measure; it prefixes the new key root.
    ''' </summary>
    Public Property RacineMesuERP() As String
        Get
            Return _RacineMesuERP
        End Get
        Set(ByVal value As String)
            _RacineMesuERP = value
        End Set
    End Property
#End Region


#Region " Constructeur "

    ' =============================================================================================================== '
    '                                                                                                                 '
    '                                          C O N S T R U C T E U R                                                '
    '                                                                                                                 '
    ' =============================================================================================================== '

    ' --------------------------------------------------------------------------------------------------------------- '
    ' Sub New : Constructeur de la classe                                                                             '
    ' --------------------------------------------------------------------------------------------------------------- '

    Public Sub New()
        InitializeComponent()
        ' Formulaire_Initialiser does nothing; setup happens in Formulaire_Configurer.
        Formulaire_Initialiser()
    End Sub

    ' --------------------------------------------------------------------------------------------------------------- '
    ' Touches de fonction                                                                                             '
    ' --------------------------------------------------------------------------------------------------------------- '

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        ' KeyPreview is on, so Escape reaches the form even when a child control has focus.
        Select Case e.KeyCode
            Case Keys.Escape : _Btn_Escape_clic = True : Me.Close()
        End Select
    End Sub

    ' --------------------------------------------------------------------------------------------------------------- '
    ' Fermeture du formulaire                                                                                         '
    ' --------------------------------------------------------------------------------------------------------------- '

    Protected Overrides Sub OnClosing(ByVal e As CancelEventArgs)
        ' Every close that is not a successful OK ends with DialogResult.Abort. That covers
        ' Annuler, Escape and the window's X. The Cancel set on btn_Annuler in the designer is
        ' overwritten here, so callers never see Cancel.
        If _Btn_OK_clic = True Then
            ' Reaching the OK branch here means Formulaire_Saisie_Enregistrer returned True, which
            ' always sets _SaisieEnregistree, so the result is OK. On a refused save the close is
            ' cancelled and _Btn_OK_clic is reset, so a later Escape or X-close does not run the
            ' save again.
            If Formulaire_Saisie_Enregistrer() = True Then Requete_Deconnecter_Evenements() : Me.DialogResult = CType(IIf(_SaisieEnregistree, DialogResult.OK, DialogResult.Abort), System.Windows.Forms.DialogResult) Else _Btn_OK_clic = False : e.Cancel = True
        Else
            Requete_Deconnecter_Evenements()
            Me.DialogResult = System.Windows.Forms.DialogResult.Abort
        End If
    End Sub

#End Region

#Region " Localiser "

    ' =============================================================================================================== '
    '                                                                                                                 '
    '                                                L O C A L I S E R                                                '
    '                                                                                                                 '
    ' =============================================================================================================== '

    ' --------------------------------------------------------------------------------------------------------------- '
    ' Formulaire_Localiser : Pour localiser le formulaire                                                             '
    ' --------------------------------------------------------------------------------------------------------------- '

    Private Sub Formulaire_Localiser()
        txt_IndexCol.LabelText = g_Local.GetText(Asy.IdRes, "_#0998", "Numéro de la colonne")
        txt_LongName.LabelText = g_Local.GetText(Asy.IdRes, "_#0908", "Nom de la colonne")
        txt_ShortName.LabelText = g_Local.GetText(Asy.IdRes, "_#0999", "Nom court")
        txt_GroupName.LabelText = g_Local.GetText(Asy.IdRes, "_#0016", "Groupe")
        chk_Confidentiel.Text = g_Local.GetText(Asy.IdRes, "_#1352", "Confidentiel")
        cbo_Style.LabelText = g_Local.GetText(Asy.IdRes, "_#0900", "Type de donnée")

        lbl_ts_Requete_Titre.Text = g_Local.GetText(Asy.IdRes, "_#0904", "Liste des requêtes")
        btn_ts_Requete_Nouveau.Text = g_Local.GetText(Asy.IdRes, "_#0905", "Nouvelle")
        btn_ts_Requete_Modifier.Text = g_Local.GetText(Asy.IdRes, "_#0605", "Modifier")
        btn_ts_Requete_Dupliquer.Text = g_Local.GetText(Asy.IdRes, "_#0906", "Dupliquer")
        btn_ts_Requete_Supprimer.Text = g_Local.GetText(Asy.IdRes, "_#0948", "Supprimer")

        btn_OK.Text = g_Local.GetText(Asy.IdRes, "_#0368", "OK")
        btn_Annuler.Text = g_Local.GetText(Asy.IdRes, "_#0426", "Annuler")
    End Sub

#End Region

#Region " Affichage du Formulaire "

    ' =============================================================================================================== '
    '                                                                                                                 '
    '                                    A F F I C H A G E   D U   F O R M U L A I R E                                '
    '                                                                                                                 '
    ' =============================================================================================================== '

    ' --------------------------------------------------------------------------------------------------------------- '
    ' Formulaire_Initialiser : Pour initialiser le formulaire                                                         '
    ' --------------------------------------------------------------------------------------------------------------- '

    Private Sub Formulaire_Initialiser()
    End Sub

    ' --------------------------------------------------------------------------------------------------------------- '
    ' Formulaire_Configurer : Pour configurer le formulaire                                                           '
    ' --------------------------------------------------------------------------------------------------------------- '

    Public Sub Formulaire_Configurer(ByVal p_oBag As Common.claBag, ByRef p_AppCube As AppLayer.claAppCubeAbstract)
        ' Entry point that the caller must invoke before ShowDialog. RowMesure, TypeSaisie, LibCol
        ' and IndexCol must already be set; dt_Req is needed for types 0 and 1, and dt_MesuERP and
        ' RacineMesuERP for creating an ERP measure.
        _oBag = p_oBag
        _App_cube = p_AppCube
        _TypeCube = CType(p_AppCube.Info.TypeCube, eTypeCube)

        ' Traduire
        Formulaire_Localiser()

        ' Initialiser le panelConfigMesure
        pan_ConfigMesure.Initialiser(_oBag)

        ' Titre
        Me.Text = g_Local.GetText(Asy.IdRes, "_#0907", "Configuration de la colonne %1 numéro %2 du cube %3", New String() {_LibCol, CStr(_IndexCol), _App_cube.Info.NomCube})

        ' Initialiser la grille des requêtes
        Requete_InitGrille()

        Select Case _TypeSaisie
            Case 1 ' Type = mesure simple (donc pas d'onglet)
                grp_Proprietes.Text = g_Local.GetText(Asy.IdRes, "_#1004", "Propriétés de la mesure simple")
                txt_GroupName.Visible = True
                cbo_Style.Visible = True
                ' Must run before Formulaire_Saisie_Charger, because SelectedValue only selects a
                ' row once the combo is bound.
                Formulaire_Charger_Combo_Styles()
                pan_ConfigMesure.Visible = True
                pan_Requetes.Visible = True
            Case 2 ' Type = mesure ERP
                grp_Proprietes.Text = g_Local.GetText(Asy.IdRes, "_#1005", "Propriétés de la mesure ERP")
                txt_GroupName.Visible = True
                cbo_Style.Visible = True
                Formulaire_Charger_Combo_Styles()
                pan_ConfigMesure.Visible = True
                pan_Requetes.Visible = False ' Les mesures ERP n'ont pas de requetes
                ' The form is shrunk by the height of the panel hidden for this type.
                Me.Height = Me.Height - pan_Requetes.Height
            Case Else ' Info, préparation ou liste
                grp_Proprietes.Text = g_Local.GetText(Asy.IdRes, "_#1006", "Propriétés de l'axe configurable")
                txt_GroupName.Visible = False ' Les axes de configuration évolué n'ont pas de groupe       default gère les autres cas
                cbo_Style.Visible = False
                pan_ConfigMesure.Visible = False
                pan_Requetes.Visible = True
                Me.Height = Me.Height - pan_ConfigMesure.Height
        End Select

        ' Importer les données           (Les données des dataTables dans les champs écran)
        Formulaire_Saisie_Charger()

        ' Grille des requetes            (Si le type de dimension n'est pas configurable, la grille de requetes n'est pas gérée)
        If (_TypeSaisie = 0 OrElse _TypeSaisie = 1) Then
            ' For type 2 the query view is never built and the query panel stays hidden.
            Requete_Charger_Grille()
        End If

        ' Mettre à jour l'écran         (Le disable des champs, des panels, etc...)
        Formulaire_Agencer()

        ' Set last on purpose. Binding the style combo and assigning SelectedValue both raise
        ' SelectedIndexChanged, and that handler would overwrite the stored decimal counts with
        ' style defaults while the row is still being loaded.
        _FormulaireCharge = True

    End Sub

    ' --------------------------------------------------------------------------------------------------------------- '
    ' Formulaire_Agencer : Pour agencer le formulaire                                                                 '
    ' --------------------------------------------------------------------------------------------------------------- '

    Private Sub Formulaire_Agencer()
        ' The column number is editable only while creating an ERP measure; in every other case it
        ' identifies an existing column and stays read-only.
        If _TypeSaisie = 2 Then
            If _ModeSaisie = eModeSaisie.Insert Then
                Me.txt_IndexCol.ReadOnly = False
            Else
                Me.txt_IndexCol.ReadOnly = True
            End If
        Else
            Me.txt_IndexCol.ReadOnly = True
        End If
        pan_ConfigMesure.Agencer()
    End Sub

#End Region

#Region " Combos "

    ' =============================================================================================================== '
    '                                                                                                                 '
    '                                                    C O M B O S                                                  '
    '                                                                                                                 '
    ' =============================================================================================================== '

    ' --------------------------------------------------------------------------------------------------------------- '
    ' Formulaire_Charger_Combo_Styles : Compléter le dt_Type                                                          '
    ' --------------------------------------------------------------------------------------------------------------- '

    Private Sub Formulaire_Charger_Combo_Styles()

        ' Runs at most once per form instance: the columns are added unconditionally, and a second
        ' call would try to add "Id" and "Libelle" again.
        Dim l_nrow As DataRow

        ' Colonnes
        _dt_Style.Columns.Add("Id", Type.GetType("System.Int32"))
        _dt_Style.Columns.Add("Libelle", Type.GetType("System.String"))

        ' Remplir la table
        l_nrow = _dt_Style.NewRow()
        ' Format "d" yields the member's underlying number as a string; the Int32 column converts
        ' it. A member whose value is 3 is stored as the integer 3.
        l_nrow.Item("Id") = System.Enum.Format(GetType(Common.eCubeStyleMesure), Common.eCubeStyleMesure.Montant_, "d")
        l_nrow.Item("Libelle") = g_Local.GetText(Asy.IdRes, "_#0165", "Montant")
        _dt_Style.Rows.Add(l_nrow)

        l_nrow = _dt_Style.NewRow()
        l_nrow.Item("Id") = System.Enum.Format(GetType(Common.eCubeStyleMesure), Common.eCubeStyleMesure.Unite_, "d")
        l_nrow.Item("Libelle") = g_Local.GetText(Asy.IdRes, "_#1700", "Quantité (ou sans unité)")
        _dt_Style.Rows.Add(l_nrow)

        l_nrow = _dt_Style.NewRow()
        l_nrow.Item("Id") = System.Enum.Format(GetType(Common.eCubeStyleMesure), Common.eCubeStyleMesure.KG_, "d")
        l_nrow.Item("Libelle") = g_Local.GetText(Asy.IdRes, "_#1007", "Poids (en Kg)")
        _dt_Style.Rows.Add(l_nrow)

        l_nrow = _dt_Style.NewRow()
        l_nrow.Item("Id") = System.Enum.Format(GetType(Common.eCubeStyleMesure), Common.eCubeStyleMesure.Tonnes_, "d")
        l_nrow.Item("Libelle") = g_Local.GetText(Asy.IdRes, "_#0910", "Poids (en Tonnes)")
        _dt_Style.Rows.Add(l_nrow)

        l_nrow = _dt_Style.NewRow()
        l_nrow.Item("Id") = System.Enum.Format(GetType(Common.eCubeStyleMesure), Common.eCubeStyleMesure.M2_, "d")
        l_nrow.Item("Libelle") = g_Local.GetText(Asy.IdRes, "_#0911", "Surface")
        _dt_Style.Rows.Add(l_nrow)

        l_nrow = _dt_Style.NewRow()
        l_nrow.Item("Id") = System.Enum.Format(GetType(Common.eCubeStyleMesure), Common.eCubeStyleMesure.Grammage_, "d")
        l_nrow.Item("Libelle") = g_Local.GetText(Asy.IdRes, "_#0923", "Grammage")
        _dt_Style.Rows.Add(l_nrow)

        l_nrow = _dt_Style.NewRow()
        l_nrow.Item("Id") = System.Enum.Format(GetType(Common.eCubeStyleMesure), Common.eCubeStyleMesure.Pourcentage_, "d")
        l_nrow.Item("Libelle") = g_Local.GetText(Asy.IdRes, "_#0551", "Pourcentage")
        _dt_Style.Rows.Add(l_nrow)

        l_nrow = _dt_Style.NewRow()
        l_nrow.Item("Id") = System.Enum.Format(GetType(Common.eCubeStyleMesure), Common.eCubeStyleMesure.ToMinutes_, "d")
        l_nrow.Item("Libelle") = StringTools.FirstLetterToUpper(g_Local.GetText(Asy.IdRes, "_#1742", "minutes"))
        _dt_Style.Rows.Add(l_nrow)

        l_nrow = _dt_Style.NewRow()
        l_nrow.Item("Id") = System.Enum.Format(GetType(Common.eCubeStyleMesure), Common.eCubeStyleMesure.H_, "d")
        l_nrow.Item("Libelle") = g_Local.GetText(Asy.IdRes, "_#0413", "Heures")
        _dt_Style.Rows.Add(l_nrow)

        l_nrow = _dt_Style.NewRow()
        l_nrow.Item("Id") = System.Enum.Format(GetType(Common.eCubeStyleMesure), Common.eCubeStyleMesure.J_, "d")
        l_nrow.Item("Libelle") = g_Local.GetText(Asy.IdRes, "_#0792", "Jours")
        _dt_Style.Rows.Add(l_nrow)

        ' Initialiser la combo
        cbo_Style.DataSource = _dt_Style
        ' After this, SelectedValue is the numeric style Id that is saved to id_Style.
        cbo_Style.ValueMember = "Id"
        cbo_Style.DisplayMember = "Libelle"

    End Sub

#End Region

#Region " Mise à jour saisie "

    ' =============================================================================================================== '
    '                                                                                                                 '
    '                                            M I S E   À   J O U R   D ' U N E   S A I S I E                      '
    '                                                                                                                 '
    ' =============================================================================================================== '

    ' --------------------------------------------------------------------------------------------------------------- '
    ' Formulaire_Saisie_Charger : Charger les contrôles avec les valeurs de la mesure passée (le nom de la mesure    '
    '                        elle-même est passée en paramètre au formulaire car elle dépend des contextes)           '
    ' --------------------------------------------------------------------------------------------------------------- '

    Private Sub Formulaire_Saisie_Charger()

        With _RowMesure

            ' LongName = Pivot pour le mode de saisie
            txt_LongName.BoxText = .LongName
            ' An empty LongName on load means a new column (Insert). Otherwise it is Update, and
            ' in Update mode clearing the name later is what asks for deletion on OK.
            If String.IsNullOrEmpty(txt_LongName.BoxText) Then _ModeSaisie = eModeSaisie.Insert Else _ModeSaisie = eModeSaisie.Update

            ' Stocker le LongName d'origine dans une variable privée au formulaire, pour suivre les modifs
            _NomColonne_Origine = txt_LongName.BoxText
            _NomColonne_Efface = ""
            txt_IndexCol.Text = CStr(_IndexCol)

            ' ShortName
            txt_ShortName.BoxText = .ShortName

            ' Groupe 
            _GroupName = .GroupName
            ' The box shows the group's path while _GroupName keeps the name written back on save.
            ' The box is read-only, so the group changes only through the picker.
            txt_GroupName.BoxText = _App_cube.Get_Chemin_Groupe("", _GroupName)

            ' Confidentiel
            chk_Confidentiel.Checked = .Confidentiel

            ' Style, échelles, choix 
            If _TypeSaisie = 1 OrElse _TypeSaisie = 2 Then

                ' Style
                cbo_Style.SelectedValue = .id_Style

                ' Choix
                pan_ConfigMesure.chk_CubeEnabled.Checked = .Cube_Field
                pan_ConfigMesure.chk_Listes.Checked = .List_Field

                ' Colorisation (Le flag SumInverted est renseigné par Dim_Type seulement)
                Select Case .Colorization
                    ' 0 = no colour, -1 = inverted, 1 = normal. Any other stored value leaves the
                    ' radio buttons as they are.
                    Case 0 : pan_ConfigMesure.rad_NoColor.Checked = True
                    Case CShort(-1) : pan_ConfigMesure.rad_ColorInverted.Checked = True
                    Case 1 : pan_ConfigMesure.rad_ColorNormal.Checked = True
                End Select

                ' Décimales
                If .Cube_DecimalDigits = CShort(-1) Then Formulaire_Changer_Style_Cube() Else pan_ConfigMesure.upd_Cube_DecimalDigits.Value = .Cube_DecimalDigits
                ' A cube digit count of -1 (cube hidden) or an unchecked list field falls back to
                ' the style's default digits instead of the stored value. Enregistrer writes -1
                ' and 0 for those two cases.
                If .List_Field = False Then Formulaire_Changer_Style_List() Else pan_ConfigMesure.upd_List_DecimalDigits.Value = .List_DecimalDigits

                ' Disposition
                pan_ConfigMesure.chk_List_SumVisible.Checked = .List_SumVisible
                pan_ConfigMesure.txt_List_Width.BoxText = CStr(.List_Width)

            End If
        End With

        ' Nombre de requêtes d'origine
        If _TypeSaisie = 0 OrElse _TypeSaisie = 1 Then _NbReq_Origine = _dtReq.Rows.Count

    End Sub

    ' --------------------------------------------------------------------------------------------------------------- '
    ' Formulaire_Saisie_Enregistrer : Enregistrer dans dtMesure et gérer les actions sur la méthode d'enregistrement '
    ' --------------------------------------------------------------------------------------------------------------- '

    Public Function Formulaire_Saisie_Enregistrer() As Boolean

        Dim l_Titre_MsgBox As String = ""
        Dim l_Msg_MsgBox As String = ""
        Dim l_Nom_Mesure As String = ""
        Dim l_FieldName_Operande_invalide As String = ""
        Dim l_Suppression_ColonneERP As Boolean = False

        ' E N R E G I S T R E M E N T   C R E A T I O N   M E S U R E   E R P
        If _ModeSaisie = eModeSaisie.Insert Then
            l_Titre_MsgBox = g_Local.GetText(Asy.IdRes, "_#1009", "Création d'une colonne")
            If _TypeSaisie = 2 Then
                ' Val returns 0 for text that is not a number. The index is assigned before the
                ' key root that is built from it.
                _RowMesure.Index = CShort(Val(txt_IndexCol.BoxText))
                _RowMesure.SetFieldName_Mesure_ERP()
                If String.IsNullOrEmpty(_RacineMesuERP) Then
                    MsgBox("Internal Error - RacineMesuERP is empty", MsgBoxStyle.Critical, l_Titre_MsgBox)
                    Return False
                End If
                ' The key root is the ERP root followed by the index: a root of "X" and index 12
                ' give "X12".
                _RowMesure.RacineCle = _RacineMesuERP & CStr(_RowMesure.Index)
                ' Rejects the number if another ERP measure already has this key root, or if the
                ' field name is already a primary key value. Rows.Contains requires dt_MesuERP to
                ' have a primary key.
                If dt_MesuERP.ExistsRacineCle(_RowMesure.RacineCle) OrElse ((CType(dt_MesuERP, DataTable)).Rows.Contains(_RowMesure.FieldName)) Then
                    txt_IndexCol.Focus()
                    l_Msg_MsgBox = g_Local.GetText(Asy.IdRes, "_#1038", "Il existe déjà une mesure ERP avec ce numéro.")
                    l_Msg_MsgBox = l_Msg_MsgBox & Chr(13) + Chr(10) + g_Local.GetText(Asy.IdRes, "_#1594", "Merci de choisir un numéro différent.")
                    MsgBox(l_Msg_MsgBox, MsgBoxStyle.Critical, l_Titre_MsgBox)
                    Return False
                End If
            End If
            ' E N R E G I S T R E M E N T   S U P P R E S S I O N   C O L O N N E
        Else
            ' In Update mode an empty LongName is a deletion request, whether it was cleared by
            ' the erase button or by hand.
            If String.IsNullOrEmpty(txt_LongName.BoxText) Then
                ' Set for every input type, not only ERP measures. It makes the name and duplicate
                ' checks below be skipped.
                l_Suppression_ColonneERP = True
                l_Titre_MsgBox = g_Local.GetText(Asy.IdRes, "_#0913", "Suppression d'une colonne")

                ' SUPPRESSION INTERDITE SI LA MESURE EST ENCORE UTILISEE DANS UN CALCUL
                l_FieldName_Operande_invalide = _App_cube.Mesure_Chercher_Operande(_RowMesure.FieldName)
                ' Any non-Nothing result, even an empty string, blocks the deletion.
                If Not l_FieldName_Operande_invalide Is Nothing Then
                    l_Msg_MsgBox = g_Local.GetText(Asy.IdRes, "_#1255", "Cette mesure est utilisée comme opérande de la mesure calculée '%1'.", l_FieldName_Operande_invalide)
                    l_Msg_MsgBox = l_Msg_MsgBox + Chr(13) + Chr(10) + g_Local.GetText(Asy.IdRes, "_#1254", "Elle ne peut pas être supprimée.")
                    MsgBox(l_Msg_MsgBox, MsgBoxStyle.Critical, l_Titre_MsgBox)
                    '  Remettre le LongName à sa valeur de départ
                    If String.IsNullOrEmpty(_NomColonne_Efface) Then
                        ' _NomColonne_Efface is empty when the name was cleared by hand rather
                        ' than by the erase button, so the name from load time is restored
                        ' instead.
                        txt_LongName.BoxText = _NomColonne_Origine
                    Else
                        txt_LongName.BoxText = _NomColonne_Efface
                    End If
                    Return False
                End If

                ' SUPPRESSION AUTORISEE : DEMANDE DE CONFIRMATION
                If _TypeSaisie = 2 Then
                    ' cas spécial de la mesure ERP : on peu supprimer la colonne sans toucher à la requete vu qu'elle est automatique (1 seule requete par mesure ERP)
                    l_Msg_MsgBox = g_Local.GetText(Asy.IdRes, "_#0624", "Cette colonne va être supprimée.") & Chr(13) & Chr(10) & g_Local.GetText(Asy.IdRes, "_#0044", "Confirmez-vous ?")
                Else
                    ' Non-ERP columns warn that their queries go too; an ERP measure has a single
                    ' automatic query.
                    l_Msg_MsgBox = g_Local.GetText(Asy.IdRes, "_#0912", "Cette colonne va être supprimée ainsi que toutes ses requêtes.") & Chr(13) & Chr(10) & g_Local.GetText(Asy.IdRes, "_#0044", "Confirmez-vous ?")
                End If
                ' Réponse négative => sortir
                If MsgBox(l_Msg_MsgBox, MsgBoxStyle.YesNo + MsgBoxStyle.Critical + MsgBoxStyle.Question, l_Titre_MsgBox) = MsgBoxResult.No Then
                    '  Remettre le LongName à sa valeur de départ
                    If String.IsNullOrEmpty(_NomColonne_Efface) Then
                        txt_LongName.BoxText = _NomColonne_Origine
                    Else
                        txt_LongName.BoxText = _NomColonne_Efface
                    End If
                    Return False
                End If

            Else
                l_Titre_MsgBox = g_Local.GetText(Asy.IdRes, "_#1010", "Sauvegarde d'une colonne")
            End If
        End If

        ' Deletion skips all name checks, since the name is empty by design.
        If Not l_Suppression_ColonneERP Then
            ' CONTROLER QUE LE NOM LONG N'EST PAS VIDE
            If String.IsNullOrEmpty(txt_LongName.BoxText) Then
                txt_LongName.Focus()
                l_Msg_MsgBox = g_Local.GetText(Asy.IdRes, "_#1008", "Le nom de la colonne doit être renseigné.")
                MsgBox(l_Msg_MsgBox, MsgBoxStyle.Critical, l_Titre_MsgBox)
                Return False
            End If

            ' CONTROLER QUE LE NOM COURT N'EST PAS VIDE
            If String.IsNullOrEmpty(txt_ShortName.BoxText) Then txt_ShortName.BoxText = txt_LongName.BoxText

            ' VERIFIER QUE LA MESURE N'EXISTE PAS DEJA
            l_Nom_Mesure = _RowMesure.FieldName
            ' The row's own FieldName is passed with the name; a False result means the name is
            ' taken.
            If Not _App_cube.Controle_Doublon_LongName(txt_LongName.BoxText, l_Nom_Mesure) Then
                txt_LongName.Focus()
                l_Msg_MsgBox = g_Local.GetText(Asy.IdRes, "_#0914", "Il existe déjà une colonne portant ce nom.") & Chr(13) + Chr(10) + g_Local.GetText(Asy.IdRes, "_#1595", "Merci de choisir un nom différent.")
                MsgBox(l_Msg_MsgBox, MsgBoxStyle.Critical, l_Titre_MsgBox)
                Return False
            End If

            ' CONTROLER QUE LE NOM COURT N'EST PAS DEJA UTILISE
            If Not _App_cube.Controle_Doublon_ShortName(txt_ShortName.BoxText, l_Nom_Mesure) Then
                txt_ShortName.Focus()
                l_Msg_MsgBox = g_Local.GetText(Asy.IdRes, "_#1085", "Il existe déjà une colonne portant ce nom court.") & Chr(13) + Chr(10) + g_Local.GetText(Asy.IdRes, "_#1596", "Merci de choisir un nom court différent.")
                MsgBox(l_Msg_MsgBox, MsgBoxStyle.Critical, l_Titre_MsgBox)
                Return False
            End If
        End If

        ' Mettre à jour la ligne de dtMesure
        With _RowMesure

            ' On deletion this still runs and writes an empty LongName along with the other
            ' fields.
            .LongName = txt_LongName.BoxText
            .ShortName = txt_ShortName.BoxText
            .GroupName = _GroupName
            ' The stored path is recomputed from the group name at save time.
            .GroupPath = _App_cube.Get_Chemin_Groupe("", _GroupName)
            .Confidentiel = chk_Confidentiel.Checked

            ' Style, échelles, choix 
            If _TypeSaisie = 1 OrElse _TypeSaisie = 2 Then

                ' The position is recomputed from the current group on every save of a measure,
                ' not only when the group changes.
                .Position = _App_cube.Mesure_Config_GetNewPosition(.GroupName)
                ' Formulaire_Agencer
                .id_Style = CShort(cbo_Style.SelectedValue)

                ' Choix : champs cachés et non choix
                .Cube_Field = Me.pan_ConfigMesure.chk_CubeEnabled.Checked
                .List_Field = Me.pan_ConfigMesure.chk_Listes.Checked

                ' Décimales : si cachées 
                ' NB : contrairement au mode DIM_TYPE on ne met pas les valeurs par défaut des décimales, on les laisse comme elles
                If Me.pan_ConfigMesure.chk_CubeEnabled.Checked Then
                    .Cube_DecimalDigits = Convert.ToInt16(Me.pan_ConfigMesure.upd_Cube_DecimalDigits.Value)
                    If Me.pan_ConfigMesure.rad_ColorNormal.Checked Then : .Colorization = 1
                    ElseIf Me.pan_ConfigMesure.rad_ColorInverted.Checked Then : .Colorization = -1
                    Else : .Colorization = 0
                    End If
                Else
                    ' -1 is the marker Formulaire_Saisie_Charger reads back to recompute the cube
                    ' digits from the style.
                    .Cube_DecimalDigits = -1
                    .Colorization = 1                                    ' Dans ce cas, .DimColorHasSum est déja renseigné par Dim_Type à la valeur naturelle si on le range dans une dimension
                End If

                If Me.pan_ConfigMesure.chk_Listes.Checked Then
                    .List_DecimalDigits = Convert.ToInt16(Me.pan_ConfigMesure.upd_List_DecimalDigits.Value)
                    .List_SumVisible = Me.pan_ConfigMesure.chk_List_SumVisible.Checked
                    .List_Width = CShort(Val(Me.pan_ConfigMesure.txt_List_Width.BoxText))
                Else
                    ' With the list field off, its settings are reset to 0 digits, no sum and a
                    ' width of 75.
                    .List_DecimalDigits = 0
                    .List_SumVisible = False
                    .List_Width = 75
                End If

            End If

        End With

        ' Succés
        ' Marquer le flag saisie enregistrée
        _SaisieEnregistree = True

        ' Fermer le formulaire
        Return True

    End Function

    ' --------------------------------------------------------------------------------------------------------------- '
    ' Formulaire_Changer_Style_Cube : Changer le nombre de décimales en cube lors du changement de style             '
    ' --------------------------------------------------------------------------------------------------------------- '

    Private Sub Formulaire_Changer_Style_Cube()
        ' CByte requires every style Id to fit in 0 to 255.
        Me.pan_ConfigMesure.upd_Cube_DecimalDigits.Value = _App_cube.Get_Default_DecimalDigits(CType(CByte(cbo_Style.SelectedValue), Common.eCubeStyleMesure), False)
    End Sub

    Private Sub Formulaire_Changer_Style_List()
        Me.pan_ConfigMesure.upd_List_DecimalDigits.Value = _App_cube.Get_Default_DecimalDigits(CType(CByte(cbo_Style.SelectedValue), Common.eCubeStyleMesure), True)
    End Sub

#End Region

#Region " Grille Requetes "

    ''' <summary>
    ''' Called once per configuration; each call adds another table style and another set of
    ''' CellFormat handlers.
    ''' </summary>
    Public Sub Requete_InitGrille()

        Dim l_Style As New DataGridTableStyle
        Dim l_Col(1) As VSDataGridTextBoxColumn
        Dim i As Integer

        ' Creation tableau de colonnes
        For i = 0 To 1
            l_Col(i) = New VSDataGridTextBoxColumn(i)
            AddHandler l_Col(i).CellFormat, New VSFormatCellEventHandler(AddressOf Requete_FormatterCellules)
        Next i

        ' Rattachement grille et tableau de propriétés
        With gri_Req
            .AllowSorting = False
            .RowSelectionEnabled = False
            .TableStyles.Add(l_Style)
        End With

        ' Initialisations communes
        With l_Style
            .GridColumnStyles.AddRange(l_Col)
            .GridLineColor = Color.White
            .GridLineStyle = DataGridLineStyle.None
            .HeaderBackColor = SystemColors.Control
            .HeaderForeColor = SystemColors.ControlText
            .MappingName = ""
            .ReadOnly = True
            .RowHeadersVisible = False
            .AllowSorting = False
        End With

        ' Premiere Ligne (Valeur requete)
        With l_Col(0)
            .HeaderText = g_Local.GetText(Asy.IdRes, "_#0619", "Valeur")
            ' The grid shows only the first line of each value and condition, taken from the
            ' display columns l1_val and l1_cond.
            .MappingName = "l1_val"
            .Width = 50
            .ReadOnly = True
            .Autosize = True
        End With

        ' Deuxième ligne (Condition requete)
        With l_Col(1)
            .HeaderText = g_Local.GetText(Asy.IdRes, "_#0915", "Condition")
            .MappingName = "l1_cond"
            .Width = 50
            .ReadOnly = True
            .Autosize = True
        End With

        ' Provoquer l'autosize des colonnes
        gri_Req.CalcAutosize()

    End Sub

    Private Sub Requete_Charger_Grille()
        _dvReq = New DataView(_dtReq)
        ' The grid order follows num_ordre, which the move buttons swap.
        _dvReq.Sort = "num_ordre"
        gri_Req.DataSource = _dvReq
        gri_Req.DataMember = ""
    End Sub

    Private Sub Requete_FormatterCellules(ByVal sender As Object, ByVal e As VSFormatCellEventArgs)
        ' Appel à la procédure standard de couleur d'alternance
        gri_Req.SetRowBrushes(e)
    End Sub

    ''' <summary>
    ''' Detaches the CellFormat handlers added in Requete_InitGrille. It runs only when the form is
    ''' really closing, so a refused save keeps grid formatting working. Errors while detaching are
    ''' ignored.
    ''' </summary>
    Private Sub Requete_Deconnecter_Evenements()
        Dim l_Style As DataGridColumnStyle
        Dim l_Col As VSDataGridTextBoxColumn
        Try
            If gri_Req.TableStyles.Count > 0 Then
                For Each l_Style In gri_Req.TableStyles(0).GridColumnStyles
                    If TypeOf l_Style Is VSDataGridTextBoxColumn Then
                        l_Col = CType(l_Style, VSDataGridTextBoxColumn)
                        ' A new delegate to the same method on the same instance compares equal,
                        ' so this removes the handler added earlier.
                        RemoveHandler l_Col.CellFormat, New VSFormatCellEventHandler(AddressOf Requete_FormatterCellules)
                    End If
                Next l_Style
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Opens the query entry form empty and, on OK, appends the new query after the last num_ordre.
    ''' </summary>
    Private Sub Action_Creer_Requete()
        Dim frmSaisie As New frmCubeMajAvanceSaisie
        Dim l_datarow As DataRow

        ' Etape 1 : saisie des données requete
        frmSaisie.txt_Condition.Text = ""
        frmSaisie.txt_Valeur.Text = ""

        ' Configuration formulaire
        If frmSaisie.Formulaire_Configurer(_oBag, _TypeCube, _NomCol) Then
            If frmSaisie.ShowDialog = DialogResult.OK Then
                ' On ajoute une ligne à dt_Req : clonage de la source (Formulaire_Demander_Requete ajoute dIdReq)
                l_datarow = f_Requete_Get_NewRow()
                l_datarow("val") = frmSaisie.txt_Valeur.Text
                l_datarow("cond") = frmSaisie.txt_Condition.Text

                ' Calculer des champs temporaires pour le display (Les valeurs null n'apparaissent pas dans la grille)
                l_datarow("l1_val") = StringTools.Get_1stLine(CStr(l_datarow("val")), True)
                l_datarow("l1_cond") = StringTools.Get_1stLine(CStr(l_datarow("cond")), True)

                ' Ajouter l'enregistrement et valider
                _dtReq.Rows.Add(l_datarow)

            End If
            frmSaisie.Dispose()
        End If
        frmSaisie = Nothing

    End Sub

    ''' <summary>
    ''' Edits the selected query in place, directly in the caller's dt_Req; this form keeps no copy
    ''' to roll back if it is then closed without OK.
    ''' </summary>
    Private Sub Action_Modifier_Requete()

        Dim frmSaisie As frmCubeMajAvanceSaisie
        Dim l_Data_View As DataView
        Dim l_Data_SourceRow As DataRow

        If gri_Req.CurrentRowIndex = -1 Then Exit Sub

        frmSaisie = New frmCubeMajAvanceSaisie

        ' Etape 1 : saisie des données requete (Le forcage permet de select la ligne sur laquelle on a cliqué à la fin)
        l_Data_View = _dvReq
        ' CurrentRowIndex is a position in the sorted view, so the table row is taken through
        ' _dvReq rather than _dtReq.Rows.
        l_Data_SourceRow = _dvReq.Item(gri_Req.CurrentRowIndex).Row

        ' Charger le formulaire
        frmSaisie.txt_Valeur.Text = CStr(l_Data_SourceRow("val"))
        frmSaisie.txt_Condition.Text = CStr(l_Data_SourceRow("cond"))

        ' Configuration formulaire
        If frmSaisie.Formulaire_Configurer(_oBag, _TypeCube, _NomCol) Then
            If frmSaisie.ShowDialog = DialogResult.OK Then

                ' Etape 2 : Mettre à jour l'enregistrement en cours
                l_Data_SourceRow("val") = frmSaisie.txt_Valeur.Text
                l_Data_SourceRow("cond") = frmSaisie.txt_Condition.Text

                ' Calculer des champs temporaires pour le display (Les valeurs null n'apparaissent pas dans la grille)
                l_Data_SourceRow("l1_val") = StringTools.Get_1stLine(CStr(l_Data_SourceRow("val")), True)
                l_Data_SourceRow("l1_cond") = StringTools.Get_1stLine(CStr(l_Data_SourceRow("cond")), True)

            End If
            frmSaisie.Dispose()
        End If
        frmSaisie = Nothing

    End Sub

    ''' <summary>
    ''' Prefills the entry form from the selected query and, on OK, adds the result as a new query
    ''' at the end, leaving the source unchanged.
    ''' </summary>
    Private Sub Action_Dupliquer_Requete()

        Dim frmSaisie As frmCubeMajAvanceSaisie
        Dim l_Data_View As DataView
        Dim l_Data_SourceRow As DataRow
        Dim l_datarow As DataRow

        If gri_Req.CurrentRowIndex = -1 Then Exit Sub

        frmSaisie = New frmCubeMajAvanceSaisie

        ' Etape 1 : saisie des données requete (Le forcage permet de select la ligne sur laquelle on a cliqué à la fin)
        l_Data_View = _dvReq
        l_Data_SourceRow = _dvReq.Item(gri_Req.CurrentRowIndex).Row

        ' Charger le formulaire
        frmSaisie.txt_Valeur.Text = CStr(l_Data_SourceRow("val"))
        frmSaisie.txt_Condition.Text = CStr(l_Data_SourceRow("cond"))

        ' Configuration formulaire
        If frmSaisie.Formulaire_Configurer(_oBag, _TypeCube, _NomCol) Then
            If frmSaisie.ShowDialog = DialogResult.OK Then

                ' Etape 2 : On ajoute une ligne à dt_Req : clonage de la source (Formulaire_Demander_Requete ajoute dIdReq)
                l_datarow = f_Requete_Get_NewRow()
                l_datarow("val") = frmSaisie.txt_Valeur.Text
                l_datarow("cond") = frmSaisie.txt_Condition.Text

                ' Calculer des champs temporaires pour le display (Les valeurs null n'apparaissent pas dans la grille)
                l_datarow("l1_val") = StringTools.Get_1stLine(CStr(l_datarow("val")), True)
                l_datarow("l1_cond") = StringTools.Get_1stLine(CStr(l_datarow("cond")), True)

                ' Ajouter l'enregistrement et valider
                _dtReq.Rows.Add(l_datarow)

            End If
            frmSaisie.Dispose()

        End If
        frmSaisie = Nothing

    End Sub

    Private Sub Action_Supprimer_Requete()
        Dim l_Data_SourceRow As DataRow
        If gri_Req.CurrentRowIndex = -1 Then Exit Sub
        l_Data_SourceRow = _dvReq.Item(gri_Req.CurrentRowIndex).Row
        ' Removes the row immediately, without confirmation, and leaves a gap in num_ordre.
        _dtReq.Rows.Remove(l_Data_SourceRow)
    End Sub

    ''' <summary>
    ''' Only clears the name. The deletion itself is checked, confirmed and applied when OK is
    ''' pressed, and the old name is kept to restore it if refused.
    ''' </summary>
    Private Sub Action_Supprimer_Colonne()

        ' On enregistre le nom actuel au cas où il faudrait restaurer (si suppression interdite)
        _NomColonne_Efface = txt_LongName.BoxText

        ' On met une chaine vide dans le LongName qui va être enregistré
        txt_LongName.BoxText = ""

    End Sub

    Private Sub Action_Ouvrir_Fenetre_Groupe()

        Dim l_Form As frmCubeMajAvanceGroupe

        l_Form = New frmCubeMajAvanceGroupe
        l_Form.flag_Picker_Generique = False
        l_Form.Picker_GroupName = _GroupName

        l_Form.Formulaire_Configurer(_oBag, _App_cube, True, _Picker_Groupe_Verrouille)

        If l_Form.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' An empty group returned by the picker keeps the current group.
            If Not String.IsNullOrEmpty(l_Form.Picker_GroupName) Then
                _GroupName = l_Form.Picker_GroupName
                txt_GroupName.BoxText = _App_cube.Get_Chemin_Groupe("", _GroupName)
            End If
        End If

        l_Form.Dispose()

    End Sub

    ''' <summary>
    ''' Moves the selected query by swapping its num_ordre with its neighbour's. The view sorted on
    ''' num_ordre then reorders itself, and the selection is moved to follow the row. With values 3
    ''' and 7 the rows end up with 7 and 3. Two rows with equal num_ordre would not visibly move.
    ''' </summary>
    Public Sub Action_Echanger_Ordre(ByVal p_Descendre As Boolean)

        Dim l_ind_src As Integer
        Dim l_ind_dest As Integer
        Dim l_row_src As DataRow
        Dim l_row_dest As DataRow
        Dim lNumOrdre As Integer

        If gri_Req.CurrentRowIndex = -1 Then Exit Sub

        If gri_Req.CurrentRowIndex = 0 And Not p_Descendre Then Exit Sub
        ' The bounds use the table row count, which equals the view count because the view has no
        ' filter and deletions remove rows outright.
        If gri_Req.CurrentRowIndex = dt_Req.Rows.Count - 1 And p_Descendre Then Exit Sub

        ' recupérer les données

        l_ind_src = gri_Req.CurrentRowIndex
        l_row_src = _dvReq.Item(l_ind_src).Row

        l_ind_dest = CInt(IIf(p_Descendre, l_ind_src + 1, l_ind_src - 1))
        l_row_dest = _dvReq.Item(l_ind_dest).Row

        ' Echanger les valeurs
        lNumOrdre = CType(l_row_src("num_ordre"), Integer)
        l_row_src("num_ordre") = l_row_dest("num_ordre")
        l_row_dest("num_ordre") = lNumOrdre

        ' Rafraichir la grille & descendre la ligne
        gri_Req.Select(l_ind_dest)

    End Sub

    ' Les apelleurs du formulaire doivent toujours créer une nouvelle requête par cette fonction
    Private Function f_Requete_Get_NewRow() As DataRow
        Dim l_Row As DataRow

        l_Row = _dtReq.NewRow
        ' The row is only created here; the caller must add it to _dtReq.
        If _dtReq.Rows.Count = 0 Then
            l_Row("num_ordre") = 1
        Else
            ' The next order is one past the current maximum, not the row count, so gaps left by
            ' deletions are never reused. Orders 1, 2 and 5 give 6.
            l_Row("num_ordre") = _dtReq.Compute("max(num_ordre)", "") + 1
        End If
        Return l_Row

    End Function

#End Region

#Region " Evènements objets "

    ' =============================================================================================================== '
    '                                                                                                                 '
    '                                            E V E N E M E N T S   O B J E T S                                    '
    '                                                                                                                 '
    ' =============================================================================================================== '

    ' --------------------------------------------------------------------------------------------------------------- '
    ' txt_NomColonne_RightButton2Click : Bouton effacer (dans la zone texte nom de la colonne)                        '
    ' --------------------------------------------------------------------------------------------------------------- '

    Private Sub txt_NomColonne_RightButton2Click() Handles txt_LongName.RightButton2Click
        Action_Supprimer_Colonne()
    End Sub

    Private Sub txt_ShortName_RightButton2Click() Handles txt_ShortName.RightButton2Click
        ' A short name left empty is filled from the long name on save.
        txt_ShortName.BoxText = ""
    End Sub

    ' --------------------------------------------------------------------------------------------------------------- '
    ' txt_GroupName_RightButtonClick : Bouton droit 1 (ouvrir le picker de groupe)                                    '
    ' --------------------------------------------------------------------------------------------------------------- '

    Private Sub txt_GroupName_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_GroupName.RightButtonClick
        Action_Ouvrir_Fenetre_Groupe()
    End Sub

    Private Sub txt_ShortName_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_ShortName.Enter
        ' An empty short name is prefilled from the long name when the field gets focus.
        If String.IsNullOrEmpty(txt_ShortName.BoxText) Then txt_ShortName.BoxText = txt_LongName.BoxText
    End Sub

    ' --------------------------------------------------------------------------------------------------------------- '
    ' cbo_Style_SelectedIndexChanged : Combo des styles (pour actualiser les décimales quand elles sont cachées      '
    ' --------------------------------------------------------------------------------------------------------------- '
    Private Sub cbo_Style_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbo_Style.SelectedIndexChanged
        ' After loading, changing the style resets both decimal counts to that style's defaults,
        ' replacing any values already entered.
        If _FormulaireCharge Then
            Formulaire_Changer_Style_Cube()
            Formulaire_Changer_Style_List()
            Formulaire_Agencer()
        End If
    End Sub

    ' --------------------------------------------------------------------------------------------------------------- '
    ' gri_Req_DoubleClick : Double clic sur la grille des requetes pour modifier les données de la requete            '
    ' --------------------------------------------------------------------------------------------------------------- '

    Private Sub gri_Req_DoubleClick(ByVal sender As Object, ByVal e As VSCellPositionEventArgs) Handles gri_Req.DoubleClick
        Action_Modifier_Requete()
    End Sub

    ' --------------------------------------------------------------------------------------------------------------- '
    ' btn_OK_Click : Clic sur le bouton OK = verif + enregistrement dtMesure + enregistrement dtReq + fermeture      '
    ' --------------------------------------------------------------------------------------------------------------- '

    Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click
        ' OnClosing reads this flag to decide between saving and aborting.
        _Btn_OK_clic = True
        Me.Close()
    End Sub

    ' --------------------------------------------------------------------------------------------------------------- '
    ' btn_Annuler_Click : Clic sur le bouton Annuler = Sortie                                                         '
    ' --------------------------------------------------------------------------------------------------------------- '

    Private Sub btn_Annuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Annuler.Click
        _Btn_Escape_clic = True
        Me.Close()
    End Sub

    ' --------------------------------------------------------------------------------------------------------------- '
    ' btn_ts_Requete_Nouveau_Click : Nouveau dans la toolstrip                                                       '
    ' --------------------------------------------------------------------------------------------------------------- '

    Private Sub btn_ts_Requete_Nouveau_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Requete_Nouveau.Click
        Action_Creer_Requete()
    End Sub

    ' --------------------------------------------------------------------------------------------------------------- '
    ' btn_ts_Requete_Modifier_Click : Modifier dans la toolstrip                                                       '
    ' --------------------------------------------------------------------------------------------------------------- '

    Private Sub btn_ts_Requete_Modifier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Requete_Modifier.Click
        Action_Modifier_Requete()
    End Sub

    ' --------------------------------------------------------------------------------------------------------------- '
    ' btn_ts_Requete_Dupliquer_Click : Dupliquer dans la toolstrip                                                       '
    ' --------------------------------------------------------------------------------------------------------------- '

    Private Sub btn_ts_Requete_Dupliquer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Requete_Dupliquer.Click
        Action_Dupliquer_Requete()
    End Sub

    ' --------------------------------------------------------------------------------------------------------------- '
    ' btn_ts_Requete_Supprimer_Click : Supprimer dans la toolstrip                                                   '
    ' --------------------------------------------------------------------------------------------------------------- '

    Private Sub btn_ts_Requete_Supprimer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Requete_Supprimer.Click
        Action_Supprimer_Requete()
    End Sub

    ' --------------------------------------------------------------------------------------------------------------- '
    ' btn_ts_Requete_Monter_Click : Monter dans la toolstrip                                                       '
    ' --------------------------------------------------------------------------------------------------------------- '

    Private Sub btn_ts_Requete_Monter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Requete_Monter.Click
        Action_Echanger_Ordre(False)
    End Sub

    ' --------------------------------------------------------------------------------------------------------------- '
    ' btn_ts_Requete_Descendre_Click : Descendre dans la toolstrip                                                       '
    ' --------------------------------------------------------------------------------------------------------------- '

    Private Sub btn_ts_Requete_Descendre_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Requete_Descendre.Click
        Action_Echanger_Ordre(True)
    End Sub

#End Region

End Class
