' Lets the user organise a cube's measure groups in a tree: create, rename, delete and reorder
' specific groups, drag specific nodes onto groups, and open the editing dialogs for single
' measures; in picker mode it also hands back the name of a chosen group. Formulaire_Configurer
' must run after construction and before the form is shown: it builds the environment and cube key
' roots, loads the measure configuration table, the measure table and the group table, and gives
' them to the tree control. Tree edits only change node Tags, parents and texts; the group and
' measure rows are brought in line with the tree when the form closes without Escape or Cancel,
' through Groupe_Saisie_Enregistrer. Measure dialogs work differently: each accepted change is
' written through the cube object at once, and the tree node is renamed or moved to match.
Imports ReflexClient.AppLayer
Imports ReflexClient.Common
Imports ReflexClient.Common.dsMesureConfig
Imports ReflexClient.Common.dsCubeConfig
Imports System.ComponentModel
Imports CalreVo.Kernel

Partial Public Class frmCubeMajAvanceGroupe
#Region "Déclarations"
    Private _Id_Env As Integer = 0
    ''' <summary>
    ''' Context supplied by Formulaire_Configurer; its UserInfo.Id_Env is the environment number
    ''' built into every key root below.
    ''' </summary>
    Private _oBag As claBag
    ''' <summary>
    ''' Cube application object that every load, save, position and refresh call in this form goes
    ''' through.
    ''' </summary>
    Private _App_cube As claAppCubeAbstract
    Private _TypeCube As eTypeCube
    ''' <summary>
    ''' True when the form is opened to pick a group; only then does OK require a valid group to be
    ''' selected before closing.
    ''' </summary>
    Private _flag_Mode_Picker As Boolean = False
    ''' <summary>
    ''' Selects which root branch a picked group must sit under. It is read in
    ''' Formulaire_Configurer, so the public property has to be set before that call.
    ''' </summary>
    Private _flag_Picker_Generique As Boolean = False
    ''' <summary>
    ''' Locked picker: hides the toolbar and right panel, hides every popup item and blocks dragging
    ''' and measure editing.
    ''' </summary>
    Private _flag_Picker_Verrouille As Boolean = False
    ''' <summary>
    ''' Name of the group picked on OK; it stays unchanged when the user closes without a valid
    ''' group selected.
    ''' </summary>
    Private _Picker_GroupName As String = ""
    ''' <summary>
    ''' Name of the root node a picked group must descend from: "mesgen" for a generic picker,
    ''' otherwise "mes".
    ''' </summary>
    Private _Picker_Branche As String = ""
    ''' <summary>
    ''' Group rows: standard groups from the schema plus specific groups from the registry. The tree
    ''' control holds the same instance, and deleted rows are marked rather than removed.
    ''' </summary>
    Private _dt_Groupe As dtGroupeDataTable
    ''' <summary>
    ''' Measure rows whose GroupName and PositionDispo are rewritten from the tree on save; it is
    ''' reloaded at the start of each save.
    ''' </summary>
    Private _dt_Mesure As dtCubeMesureDataTable
    ''' <summary>
    ''' Measure definitions (ERP, aggregated, external, calculated) that the measure dialogs edit,
    ''' and the source of new indexes for duplicates.
    ''' </summary>
    Private _dt_MesureConfig As dtMesureDataTable
    'Identifiants de config
    Private _ColonneConfigCube As String
    ''' <summary>
    ''' Key roots built in Formulaire_Configurer as "env_&lt;Id_Env&gt;_" plus a kind prefix, with
    ''' "_&lt;cube abbreviation&gt;" added for cube-specific kinds; a new entry's RacineCle is its
    ''' root followed by its index.
    ''' </summary>
    Private _RacineMesu_Generique As String
    Private _RacineMesu_Typee As String
    Private _RacineMesu_Externe As String
    Private _RacineMesuCalc_Generique As String
    Private _RacineMesuCalc_Typee As String
    Private _RacineMesuERP As String
    Private _RacineGroupe_Generique As String
    Private _RacineGroupe_Typee As String
    ''' <summary>
    ''' Length of the "mesure_gen_std_" prefix (15), cut from a standard aggregated measure's
    ''' FieldName to get the FieldCode of its duplicate.
    ''' </summary>
    Private _Lg_Racine_FieldName_MesuAgreStandard As Integer
    '
    Private _FormulaireCharge As Boolean = False
    ''' <summary>
    ''' Set once the tree has been written back to the data; OnClosing turns it into
    ''' DialogResult.OK, otherwise the result is Abort.
    ''' </summary>
    Private _SaisieEnregistree As Boolean = False
    ''' <summary>
    ''' Set by the OK path so OnClosing knows the close came from OK; cleared again if the save step
    ''' declines the close.
    ''' </summary>
    Private _Btn_OK_clic As Boolean = False
    ''' <summary>
    ''' Set by Escape or Cancel so OnClosing closes with Abort and writes nothing back.
    ''' </summary>
    Private _Btn_Escape_clic As Boolean = False
    '
    Private _oVSCtlManager As New CalreVo.Controls.VSCtlManager

#End Region
#Region "Propriétés"
    ''' <summary>
    ''' Group name chosen in picker mode; a caller may also preset it, which enables the
    ''' double-click shortcut in tvw_Groupe_MouseDown.
    ''' </summary>
    Public Property Picker_GroupName() As String
        Get
            Return Me._Picker_GroupName
        End Get
        Set(ByVal Value As String)
            Me._Picker_GroupName = Value
        End Set
    End Property
    ''' <summary>
    ''' Must be set before Formulaire_Configurer, which derives _Picker_Branche from it.
    ''' </summary>
    Public Property flag_Picker_Generique() As Boolean
        Get
            Return Me._flag_Picker_Generique
        End Get
        Set(ByVal Value As Boolean)
            Me._flag_Picker_Generique = Value
        End Set
    End Property
#End Region
#Region "Constructeur"
    ''' <summary>
    ''' Only the menu icons are set up here; everything that depends on the cube waits for
    ''' Formulaire_Configurer.
    ''' </summary>
    Public Sub New()


        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        ' Ajoutez ici toute initialisation après l'appel InitializeComponent().
        Formulaire_Initialiser()
    End Sub
#End Region
#Region "Méthodes de la feuille"
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        'Gestion de la touche Esc
        Select Case e.KeyCode
            ' Escape closes without saving: the flag makes OnClosing skip the write-back and
            ' return Abort.
            Case Keys.Escape
                Me._Btn_Escape_clic = True
                Me.Close()
        End Select
    End Sub
    Protected Overrides Overloads Sub OnClosing(ByVal e As CancelEventArgs)
        ' Escape and Cancel both bypass the save, so tree edits made in this session are not
        ' copied into the group and measure rows.
        If Me._Btn_Escape_clic Then
            Me.DialogResult = DialogResult.Abort
            Return
        End If
        ' Every other close writes the tree back first, whether it came from OK or from the
        ' window's close box. If the save step answers False, the close is cancelled and the OK
        ' flag cleared so the next close attempt starts fresh.
        If Me.Groupe_Saisie_Enregistrer(Not Me._Btn_OK_clic) Then
            ' IIf returns Object; the value is one of the two DialogResult members, chosen by
            ' whether the save step completed.
            Me.DialogResult = IIf(Me._SaisieEnregistree, DialogResult.OK, DialogResult.Abort)
        Else
            Me._Btn_OK_clic = False
            e.Cancel = True
        End If
    End Sub
    ''' <summary>
    ''' Runs from the constructor, before any cube is known, so it must not touch data or localized
    ''' text.
    ''' </summary>
    Private Sub Formulaire_Initialiser()
        Me.Formulaire_Initialiser_Menus()
    End Sub
    Private Sub Formulaire_Initialiser_Menus()
        Me.pop_ts_nouveauGroupe.Image = My.Resources.resImages.creer
        Me.pop_ts_ModifierGroupe.Image = My.Resources.resImages.modifier
        Me.pop_ts_DupliquerMesure.Image = My.Resources.resImages.dupliquer
        Me.pop_ts_SupprimerGroupe.Image = My.Resources.resImages.supprimer
    End Sub
    ''' <summary>
    ''' Localized labels for the fixed buttons; the toolbar tooltips set here are rewritten per node
    ''' in Formulaire_Agencer_Barre_Outils.
    ''' </summary>
    Private Sub Formulaire_Localiser()
        '
        Me.btn_OK.Text = g_Local.GetText(Asy.Idres, "_#0368", "OK")
        Me.btn_Annuler.Text = g_Local.GetText(Asy.Idres, "_#0426", "Annuler")
        '
        Me.lbl_ts_Groupe_Titre.Text = g_Local.GetText(Asy.Idres, "_#1258", "Groupes de mesures")
        Me.btn_ts_Groupe_Nouveau.ToolTipText = g_Local.GetText(Asy.Idres, "_#0073", "Nouveau groupe")
        Me.btn_ts_Groupe_Modifier.ToolTipText = g_Local.GetText(Asy.Idres, "_#1259", "Modifier le nom du groupe")
        Me.btn_ts_Groupe_Supprimer.ToolTipText = g_Local.GetText(Asy.Idres, "_#1260", "Supprimer le groupe")
        '
    End Sub
    ''' <summary>
    ''' Must be called once before ShowDialog. Order matters: key roots come first, because
    ''' Mesure_Charger_Dataset_Config and the registry loads read them; the tables must be filled
    ''' before Groupe_Charger_Treeview passes them to the tree. p_AppCube is kept by reference for
    ''' every later call.
    ''' </summary>
    Public Sub Formulaire_Configurer(ByVal p_oBag As claBag, ByRef p_AppCube As claAppCubeAbstract, ByVal p_Mode_Picker As Boolean, ByVal p_Picker_Verrouille As Boolean)
        '
        Me._oBag = p_oBag
        Me._flag_Mode_Picker = p_Mode_Picker
        Me._flag_Picker_Verrouille = p_Picker_Verrouille
        Me._App_cube = p_AppCube
        Me._TypeCube = CType(p_AppCube.Info.TypeCube, eTypeCube)
        '
        Me.Formulaire_Localiser()
        '
        Me.Text = g_Local.GetText(Asy.Idres, "_#1261", "Organisation des groupes de mesures du cube %1", Me._App_cube.Info.NomCube)
        '
        Me._Picker_Branche = CType(IIf(Me._flag_Picker_Generique, "mesgen", "mes"), String)
        '
        '...Identifiants de config
        Dim RacineEnv As String = "env_" & Me._oBag.UserInfo.Id_Env & "_"
        ' Example: with Id_Env 2 and cube abbreviation ABC, generic groups use
        ' "env_2_groupe_gen_spe" and typed groups "env_2_groupe_typ_spe_ABC", each followed by the
        ' group index.
        Me._RacineGroupe_Generique = RacineEnv & "groupe_gen_spe"
        Me._RacineGroupe_Typee = RacineEnv & "groupe_typ_spe_" & Me._App_cube.Info.Abreviation
        '
        Me._dt_Groupe = New dtGroupeDataTable
        '
        Me._ColonneConfigCube = "_" & Me._App_cube.Info.Abreviation
        ' Cube-specific roots end with _ColonneConfigCube; with abbreviation ABC and Id_Env 2,
        ' typed measures use "env_2_mesure_typ_spe_ABC" while generic ones use
        ' "env_2_mesure_gen_spe".
        Me._RacineMesuERP = RacineEnv & "mesure_erp" & Me._ColonneConfigCube
        Me._RacineMesu_Generique = RacineEnv & "mesure_gen_spe"
        Me._RacineMesuCalc_Generique = RacineEnv & "mesure_calc_gen_spe"
        Me._RacineMesu_Typee = RacineEnv & "mesure_typ_spe" & Me._ColonneConfigCube
        Me._RacineMesu_Externe = RacineEnv & "mesure_ext_spe" & Me._ColonneConfigCube
        Me._RacineMesuCalc_Typee = RacineEnv & "mesure_calc" & Me._ColonneConfigCube
        Me._Lg_Racine_FieldName_MesuAgreStandard = ("mesure_gen_std_").Length
        ' Loads the configuration table before the measure table and groups; the measure dialogs
        ' opened later look rows up in it by FieldName.
        Me.Mesure_Charger_Dataset_Config()
        'charger les mesures
        Me._dt_Mesure = Me._App_cube.Get_table_Mesure(True)
        'Charger les groupes
        Me._App_cube.Groupe_Config_Charger_Standard_Depuis_Schema(Me._dt_Groupe)  'les groupes standards sont dans l'assembly _sys
        Me._App_cube.Groupe_Config_Charger_Depuis_Registre(Me._dt_Groupe, True)
        Me._App_cube.Groupe_Config_Charger_Depuis_Registre(Me._dt_Groupe, False)
        'Charger les noeuds de l'arbre de contrôle
        Me.Groupe_Charger_Treeview()
        '
        Me.ts_Groupe.Visible = Not Me._flag_Picker_Verrouille
        Me.pan_Droite.Visible = Not Me._flag_Picker_Verrouille
        '
        'Editer
        Me.tvw_Groupe.Select()
        ' Loading does not count as a saved entry; only a completed write-back sets this again.
        Me._SaisieEnregistree = False
    End Sub
    ''' <summary>
    ''' Adjusts the toolbar to the selected node: group nodes enable new/delete with group tooltips;
    ''' any other node, including Nothing, disables them and relabels the modify button for a
    ''' measure.
    ''' </summary>
    Private Sub Formulaire_Agencer_Barre_Outils(ByVal p_ClicNode As TreeNode)
        Dim cacherPopMenu As Boolean = False
        '
        If Not CtlTreeviewMesures.Node_Est_Groupe_Standard(p_ClicNode) AndAlso _
           Not CtlTreeviewMesures.Node_Est_Groupe_Specifique(p_ClicNode) Then
            cacherPopMenu = True
        End If
        '
        If cacherPopMenu Then
            Me.btn_ts_Groupe_Nouveau.Enabled = False
            Me.btn_ts_Groupe_Supprimer.Enabled = False
            Me.btn_ts_Groupe_Nouveau.ToolTipText = ""
            Me.btn_ts_Groupe_Supprimer.ToolTipText = ""
            ' Standard measures are opened read-only by the dialogs, so the tooltip says consult
            ' rather than modify.
            If CtlTreeviewMesures.Node_Est_Mesure_Standard(p_ClicNode) Then
                Me.btn_ts_Groupe_Modifier.ToolTipText = g_Local.GetText(Asy.Idres, "_#1577", "Consulter la mesure")
            Else
                Me.btn_ts_Groupe_Modifier.ToolTipText = g_Local.GetText(Asy.Idres, "_#1578", "Modifier la mesure")
            End If
        Else
            Me.btn_ts_Groupe_Nouveau.Enabled = True
            Me.btn_ts_Groupe_Supprimer.Enabled = True
            Me.btn_ts_Groupe_Nouveau.ToolTipText = g_Local.GetText(Asy.Idres, "_#0073", "Nouveau groupe")
            Me.btn_ts_Groupe_Modifier.ToolTipText = g_Local.GetText(Asy.Idres, "_#1259", "Modifier le nom du groupe")
            Me.btn_ts_Groupe_Supprimer.ToolTipText = g_Local.GetText(Asy.Idres, "_#1260", "Supprimer le groupe")
        End If
    End Sub
    ''' <summary>
    ''' Sets up the right-click menu for the node under the mouse (Nothing when the click hit empty
    ''' space) and then selects that node, so the menu handlers act on it through SelectedNode.
    ''' </summary>
    Private Sub Formulaire_Agencer_Menu_Popup(ByVal p_ClicNode As TreeNode)
        Dim AjusterMesureMenu As Boolean = False
        '
        If Me._flag_Picker_Verrouille Then
            Me.pop_ts_nouveauGroupe.Visible = False
            Me.pop_ts_ModifierGroupe.Visible = False
            Me.pop_ts_DupliquerMesure.Visible = False
            Me.pop_ts_SupprimerGroupe.Visible = False
            Return
        End If
        '
        If p_ClicNode Is Nothing Then 'clic hors treeview
            Me.tvw_Groupe.SelectedNode = Nothing
            Me.pop_ts_nouveauGroupe.Visible = True
            Me.pop_ts_DupliquerMesure.Visible = False
            Me.pop_ts_SupprimerGroupe.Visible = True
            '
            Me.pop_ts_nouveauGroupe.Enabled = False
            Me.pop_ts_ModifierGroupe.Enabled = False
            Me.pop_ts_SupprimerGroupe.Enabled = False
        ElseIf CtlTreeviewMesures.Node_Est_Groupe_Standard(p_ClicNode) Then
            Me.pop_ts_nouveauGroupe.Visible = True
            Me.pop_ts_DupliquerMesure.Visible = False
            Me.pop_ts_SupprimerGroupe.Visible = True
            '
            Me.pop_ts_nouveauGroupe.Enabled = True
            Me.pop_ts_ModifierGroupe.Enabled = False
            Me.pop_ts_SupprimerGroupe.Enabled = False
        ElseIf CtlTreeviewMesures.Node_Est_Groupe_Specifique(p_ClicNode) Then
            Me.pop_ts_nouveauGroupe.Visible = True
            Me.pop_ts_DupliquerMesure.Visible = False
            Me.pop_ts_SupprimerGroupe.Visible = True
            '
            Me.pop_ts_nouveauGroupe.Enabled = True
            Me.pop_ts_ModifierGroupe.Enabled = True
            Me.pop_ts_SupprimerGroupe.Enabled = (p_ClicNode.Nodes.Count = 0)
        Else
            AjusterMesureMenu = True
            Me.pop_ts_nouveauGroupe.Visible = False
            Me.pop_ts_DupliquerMesure.Visible = True
            Me.pop_ts_SupprimerGroupe.Visible = False
            Me.pop_ts_ModifierGroupe.Enabled = True
        End If
        '
        If AjusterMesureMenu Then
            If CtlTreeviewMesures.Node_Est_Mesure_Standard(p_ClicNode) Then
                ' The leading "&" makes the first letter of the label the item's keyboard
                ' mnemonic.
                Me.pop_ts_ModifierGroupe.Text = "&" & g_Local.GetText(Asy.Idres, "_#1577", "Consulter la mesure")
            Else
                Me.pop_ts_ModifierGroupe.Text = "&" & g_Local.GetText(Asy.Idres, "_#1578", "Modifier la mesure")
            End If
            Me.pop_ts_DupliquerMesure.Text = "&" & g_Local.GetText(Asy.Idres, "_#1579", "Dupliquer la mesure")
        Else
            Me.pop_ts_nouveauGroupe.Text = "&" & g_Local.GetText(Asy.Idres, "_#0073", "Nouveau groupe")
            Me.pop_ts_ModifierGroupe.Text = "&" & g_Local.GetText(Asy.Idres, "_#1259", "Modifier le nom du groupe")
            Me.pop_ts_SupprimerGroupe.Text = "&" & g_Local.GetText(Asy.Idres, "_#1260", "Supprimer le groupe")
        End If
        If p_ClicNode IsNot Nothing Then
            Me.tvw_Groupe.SelectedNode = p_ClicNode
        End If
    End Sub
    ''' <summary>
    ''' OK handler. Outside picker mode it just closes, which triggers the save in OnClosing. In
    ''' picker mode a selection that is not a group also closes without changing _Picker_GroupName.
    ''' A group at level 0, or one whose root is not _Picker_Branche, shows a message and keeps the
    ''' form open. Example: a generic picker with a group under "mes" selected is refused.
    ''' </summary>
    Private Sub Formulaire_Picker_OK()
        Me._Btn_OK_clic = True
        '
        If Me._flag_Mode_Picker Then
            If Me.tvw_Groupe.SelectedNode Is Nothing OrElse Not CtlTreeviewMesures.Node_Est_Groupe(Me.tvw_Groupe.SelectedNode) Then
                Me.Close()
            ElseIf Me.tvw_Groupe.SelectedNode.Level = 0 OrElse Node_Get_Branche(Me.tvw_Groupe.SelectedNode) <> Me._Picker_Branche Then
                Dim NomBranche As String
                If Me._Picker_Branche = "mesgen" Then
                    NomBranche = g_Local.GetText(Asy.Idres, "_#0401", "Mesures génériques")
                Else
                    NomBranche = g_Local.GetText(Asy.Idres, "_#1263", "Mesures du cube")
                End If
                MessageBox.Show(g_Local.GetText(Asy.Idres, "_#1264", "Le groupe doit être situé dans la branche '%1'", NomBranche))
            Else
                ' The node's Name is the group's GroupName, not its displayed text.
                Me._Picker_GroupName = Me.tvw_Groupe.SelectedNode.Name
                Me.Close()
            End If
        Else
            Me.Close()
        End If

    End Sub
#End Region
#Region "Méthodes de manipulation des données"
    ''' <summary>
    ''' The tree control receives the same table instances this form holds, then builds its nodes
    ''' from them; reassigning _dt_Mesure later does not update dt_MesureRef.
    ''' </summary>
    Private Sub Groupe_Charger_Treeview()

        Me.tvw_Groupe.dt_GroupeConfig = Me._dt_Groupe
        Me.tvw_Groupe.dt_MesureRef = Me._dt_Mesure
        Me.tvw_Groupe.Charger_Groupes_Gestion()

    End Sub
    ''' <summary>
    ''' Copies the tree layout into the group and measure rows, then has the cube object store both
    ''' sets of positions. The result is set to True before any work and no step here changes it.
    ''' The typed branch is walked before the generic one.
    ''' </summary>
    Private Function Groupe_Saisie_Enregistrer(ByVal p_Confirmer As Boolean) As Boolean
        '
        Groupe_Saisie_Enregistrer = True
        '
        Me._dt_Mesure = Me._App_cube.Get_table_Mesure(True)
        Me.Groupe_Data_Enregistrer_Nodes(Me.tvw_Groupe.Node_mes_typ)
        Me.Groupe_Data_Enregistrer_Nodes(Me.tvw_Groupe.Node_mes_gen)
        'enregistrer la position des groupes et des mesures
        Me._App_cube.Memoriser_Position_Groupes(Me._dt_Groupe)
        Me._App_cube.Memoriser_Position_Mesures(Me._dt_Mesure)
        Me._SaisieEnregistree = True
    End Function
    ''' <summary>
    ''' Adds a specific group under the selected group node and starts editing its label. Its index
    ''' comes from Groupe_Get_New_Index for the branch, read from the root name: "mesgen" gives a
    ''' generic group. The row gets GroupName and RacineCle from that index; the label text is only
    ''' copied to LongName at save time.
    ''' </summary>
    Private Sub Groupe_Saisie_Nouveau()
        Dim NodeCourant As TreeNode
        Dim newNode As TreeNode
        Dim newGroupe As dtGroupeRow
        Dim ParentNode As TreeNode
        Dim NodeSuivant As TreeNode
        Dim listPseudoListbox As New List(Of TreeNode)
        '
        Me.Groupe_Saisie_Abandonner()
        '
        If Me.tvw_Groupe.SelectedNode Is Nothing Then Return
        '
        ParentNode = Me.tvw_Groupe.SelectedNode
        If Not CtlTreeviewMesures.Node_Est_Groupe(ParentNode) Then Return
        '
        With Me._dt_Groupe
            Dim Branche As String = Node_Get_Branche(ParentNode)
            newGroupe = .InitNewRow
            With newGroupe
                If Branche = "mesgen" Then
                    .Generic = True
                    .Index = Me.Groupe_Get_New_Index(True)
                    .GroupName = "groupe_gen_spe_" & .Index
                    .RacineCle = Me._RacineGroupe_Generique & .Index
                Else
                    .Generic = False
                    .Index = Me.Groupe_Get_New_Index(False)
                    .GroupName = "groupe_typ_spe_" & .Index
                    .RacineCle = Me._RacineGroupe_Typee & .Index
                End If
                .ParentName = ParentNode.Name
                .LongName = g_Local.GetText(Asy.Idres, "_#0073", "Nouveau groupe")
                .Standard = False
            End With
            .Rows.Add(newGroupe)
            ' The node key is the GroupName, which is how Groupe_Data_Enregistrer_Nodes and
            ' Groupe_Data_Supprimer_Node find the row again.
            newNode = ParentNode.Nodes.Add(newGroupe.GroupName, newGroupe.LongName)
            ' Image 3 is the expanded active-group icon, the same one tvw_Groupe_AfterExpand uses.
            newNode.ImageIndex = 3
            newNode.SelectedImageIndex = 3
            'définir la position du groupe
            newGroupe.Position = 1
            NodeSuivant = newNode.PrevNode
            If NodeSuivant IsNot Nothing Then
                newGroupe.Position = Val(NodeSuivant.Tag) + 1
            End If
            newNode.Tag = newGroupe.Position
            'avancer d'un cran les groupes suivants
            NodeSuivant = newNode.NextNode
            While NodeSuivant IsNot Nothing
                listPseudoListbox.Add(NodeSuivant)
                NodeSuivant = NodeSuivant.NextNode
            End While
            Dim cpt As Integer = newGroupe.Position
            For Each NodeCourant In listPseudoListbox
                cpt += 1
                NodeCourant.Tag = cpt
            Next
            '
            Me.tvw_Groupe.SelectedNode = newNode
            Me.tvw_Groupe.SelectedNode.EnsureVisible()
            ' LabelEdit is switched on only while an edit is running; tvw_Groupe_AfterLabelEdit
            ' and Groupe_Saisie_Abandonner switch it off again.
            Me.tvw_Groupe.LabelEdit = True
            Me.tvw_Groupe.SelectedNode.BeginEdit()
        End With
    End Sub
    ''' <summary>
    ''' Returns the next free index for specific groups of one kind. Standard rows are excluded from
    ''' the MAX. With no specific group yet it returns 1 without checking the key. Otherwise it
    ''' counts up from the maximum until the key root plus the index is unused: with a maximum of 4
    ''' and key ...5 already present, it returns 6. It returns -1, after an error box, if the count
    ''' reaches Int32.MaxValue.
    ''' </summary>
    Private Function Groupe_Get_New_Index(ByVal p_Generic As Boolean) As Integer
        Dim IndexMax As Object
        Dim i As Integer
        Dim racinecle As String
        '
        If p_Generic Then
            IndexMax = Me._dt_Groupe.Compute("MAX(index)", "Standard=False AND Generic=True")
        Else
            IndexMax = Me._dt_Groupe.Compute("MAX(index)", "Standard=False AND Generic=False")
        End If
        If IsDBNull(IndexMax) Then
            Groupe_Get_New_Index = 1
        Else
            i = CType(IndexMax, Integer)
            Do
                i += 1
                If p_Generic Then
                    racinecle = Me._RacineGroupe_Generique & i
                Else
                    racinecle = Me._RacineGroupe_Typee & i
                End If
            Loop While (i < Int32.MaxValue) AndAlso (Me._dt_Groupe.ExistsRacineCle(racinecle))
            If i >= Int32.MaxValue Then
                MsgBox("Internal Error - Groupe_Get_New_Index/Next Index = " & i.ToString, MsgBoxStyle.Critical, "")
                i = -1
            End If
            Groupe_Get_New_Index = i
        End If
    End Function
    ''' <summary>
    ''' Renames only specific groups; standard groups and measures are left untouched. The new text
    ''' is checked in tvw_Groupe_AfterLabelEdit.
    ''' </summary>
    Private Sub Groupe_Saisie_Modifier()
        Me.Groupe_Saisie_Abandonner()
        If Me.tvw_Groupe.SelectedNode Is Nothing Then Exit Sub
        If CtlTreeviewMesures.Node_Est_Groupe_Specifique(Me.tvw_Groupe.SelectedNode) Then
            Me.tvw_Groupe.LabelEdit = True
            Me.tvw_Groupe.SelectedNode.BeginEdit()
        End If
    End Sub
    ''' <summary>
    ''' Deletes the selected specific group only when it has no child nodes, so no group or measure
    ''' is left orphaned. The row is marked deleted before the node is removed, because the lookup
    ''' uses the node's Name.
    ''' </summary>
    Private Sub Groupe_Saisie_Supprimer()
        Me.Groupe_Saisie_Abandonner()
        If Me.tvw_Groupe.SelectedNode Is Nothing Then Exit Sub
        '
        If CtlTreeviewMesures.Node_Est_Groupe_Specifique(Me.tvw_Groupe.SelectedNode) AndAlso Me.tvw_Groupe.SelectedNode.Nodes.Count <= 0 Then
            Me.Groupe_Data_Supprimer_Node(Me.tvw_Groupe.SelectedNode)
            Me.tvw_Groupe.SelectedNode.Remove()
            Me.tvw_Groupe.SelectedNode = Nothing
        End If
    End Sub
    ''' <summary>
    ''' EndEdit(True) cancels the running label edit and keeps the old text.
    ''' </summary>
    Private Sub Groupe_Saisie_Abandonner()
        If Me.tvw_Groupe.SelectedNode Is Nothing Then Exit Sub
        If Me.tvw_Groupe.SelectedNode.IsEditing Then
            Me.tvw_Groupe.SelectedNode.EndEdit(True)
            Me.tvw_Groupe.LabelEdit = False
        End If
    End Sub
    ''' <summary>
    ''' Recursively copies sibling order and nesting under one node into the rows. Specific groups
    ''' get the parent's Tag plus 1, 2, …; a standard group encountered resets the base to its own
    ''' Position. Specific measures get the parent's Tag × 10000 plus 1, 2, …, reset in the same way
    ''' by a standard measure's PositionDispo. Example: under a node tagged 3, groups become 4 and
    ''' 5, and measures 30001 and 30002.
    ''' </summary>
    Private Sub Groupe_Data_Enregistrer_Nodes(ByVal p_ParentNode As TreeNode)
        Dim MyNodeCourant As TreeNode
        Dim MyGroupeOut As dtGroupeRow
        Dim MyMesureOut As dtCubeMesureRow
        '
        Dim PosGroupeParent As Integer = Val(p_ParentNode.Tag)
        Dim PosGroupeCourant As Integer
        Dim Incr_PosGroupe As Integer = 0
        ' The multiplication is evaluated late-bound on the Tag object before Val converts the
        ' result.
        Dim PosMesureParent As Integer = Val(p_ParentNode.Tag * 10000)
        Dim PosMesureCourant As Integer
        Dim Incr_PosMesure As Integer = 0
        '
        For Each MyNodeCourant In p_ParentNode.Nodes
            '
            If CtlTreeviewMesures.Node_Est_Groupe_Standard(MyNodeCourant) Then '*mes std
                MyGroupeOut = Me._dt_Groupe.FindByGroupName(MyNodeCourant.Name)
                If MyGroupeOut IsNot Nothing Then
                    PosGroupeParent = MyGroupeOut.Position
                    Incr_PosGroupe = 0
                End If
                Me.Groupe_Data_Enregistrer_Nodes(MyNodeCourant)
                '
            ElseIf CtlTreeviewMesures.Node_Est_Groupe_Specifique(MyNodeCourant) Then '*groupe spe
                MyGroupeOut = Me._dt_Groupe.FindByGroupName(MyNodeCourant.Name)
                If MyGroupeOut IsNot Nothing Then
                    ' The increment stops at 99, so every sibling past the 99th after the same
                    ' base gets base + 99.
                    If Incr_PosGroupe < 99 Then Incr_PosGroupe += 1
                    PosGroupeCourant = PosGroupeParent + Incr_PosGroupe
                    If MyGroupeOut.Position <> PosGroupeCourant Then
                        MyGroupeOut.Position = PosGroupeCourant
                    End If
                    ' A group dragged to another parent gets its new parent here; the drag itself
                    ' only moves the node.
                    If MyGroupeOut.ParentName <> p_ParentNode.Name Then
                        MyGroupeOut.ParentName = p_ParentNode.Name
                    End If
                    ' A rename made in the tree reaches LongName only at this point.
                    If MyGroupeOut.LongName <> MyNodeCourant.Text Then
                        MyGroupeOut.LongName = MyNodeCourant.Text
                    End If
                    ' The node's Tag is set to the stored position before recursing, so the
                    ' group's children are numbered from it.
                    MyNodeCourant.Tag = PosGroupeCourant
                End If
                Me.Groupe_Data_Enregistrer_Nodes(MyNodeCourant)
                '
            ElseIf CtlTreeviewMesures.Node_Est_Mesure_Standard(MyNodeCourant) Then '*mesure std
                MyMesureOut = Me._dt_Mesure.FindByFieldName(MyNodeCourant.Name)
                If MyMesureOut IsNot Nothing Then
                    PosMesureParent = MyMesureOut.PositionDispo
                    Incr_PosMesure = 0
                End If
                '
            ElseIf CtlTreeviewMesures.Node_Est_Mesure_Specifique(MyNodeCourant) Then '*mesure spe
                MyMesureOut = Me._dt_Mesure.FindByFieldName(MyNodeCourant.Name)
                If MyMesureOut IsNot Nothing Then
                    If Incr_PosMesure < 99 Then Incr_PosMesure += 1
                    PosMesureCourant = PosMesureParent + Incr_PosMesure
                    If MyMesureOut.PositionDispo <> PosMesureCourant Then
                        MyMesureOut.PositionDispo = PosMesureCourant
                    End If
                    ' A measure dragged under another group is reassigned here; its GroupName
                    ' becomes the parent node's Name.
                    If MyMesureOut.GroupName <> p_ParentNode.Name Then
                        MyMesureOut.GroupName = p_ParentNode.Name
                    End If
                End If
            End If
        Next
    End Sub
    Private Sub Groupe_Data_Supprimer_Node(ByVal p_Node As TreeNode)
        Dim MyGroupe As dtGroupeRow = Me._dt_Groupe.FindByGroupName(p_Node.Name)
        If MyGroupe IsNot Nothing Then
            ' Delete only marks a loaded row as Deleted rather than detaching it, so the deletion
            ' stays in the table's changes; a row added in this session is detached outright.
            MyGroupe.Delete() 'NO REMOVE
        End If
    End Sub
#End Region
#Region "Méthodes de manipulation des mesures"
    ''' <summary>
    ''' Fills a new configuration table kind by kind: ERP, generic aggregated (schema standards,
    ''' then registry specifics), typed, external, generic calculated (schema, then registry) and
    ''' typed calculated. The prefix passed with each root is the FieldName prefix that
    ''' Mesure_Saisie_Modifier later dispatches on.
    ''' </summary>
    Private Sub Mesure_Charger_Dataset_Config()
        Me._dt_MesureConfig = New dtMesureDataTable
        'mesures ERP
        Me._App_cube.Mesure_Config_Charger_Depuis_Registre(Me._dt_MesureConfig, Me._RacineMesuERP, "mesure_erp")
        'mesures génériques
        Me._App_cube.Mesure_Config_Charger_Generiques_Depuis_Schema(Me._dt_MesureConfig)  'agrégées
        Me._App_cube.Mesure_Config_Charger_Depuis_Registre(Me._dt_MesureConfig, Me._RacineMesu_Generique, "mesure_gen")
        'mesures typées
        Me._App_cube.Mesure_Config_Charger_Depuis_Registre(Me._dt_MesureConfig, Me._RacineMesu_Typee, "mesure_typ")
        'mesures typées externes
        Me._App_cube.Mesure_Config_Charger_Depuis_Registre(Me._dt_MesureConfig, Me._RacineMesu_Externe, "mesure_ext")
        'mesures calculées génériques
        Me._App_cube.Mesure_Config_Charger_Calculees_Generiques_Depuis_Schema(Me._dt_MesureConfig) 'calculées
        Me._App_cube.Mesure_Config_Charger_Depuis_Registre(Me._dt_MesureConfig, Me._RacineMesuCalc_Generique, "mesure_calc_gen")
        'mesures calculées typées
        Me._App_cube.Mesure_Config_Charger_Depuis_Registre(Me._dt_MesureConfig, Me._RacineMesuCalc_Typee, "mesure_calc_typ")
        '
    End Sub
    ''' <summary>
    ''' Chooses the dialog from the FieldName prefix. The "mesure_calc" test comes before the
    ''' aggregated one, so both standard and typed calculated measures go to the calculated dialog.
    ''' </summary>
    Private Sub Mesure_Saisie_Modifier(ByVal p_TreeNode As TreeNode)
        If p_TreeNode.Name.StartsWith("mesure_erp") Then
            Me.Mesure_ERP_Modifier(p_TreeNode)
        ElseIf p_TreeNode.Name.StartsWith("mesure_calc") Then 'mesure calc std ou typée
            Me.Mesure_Calculee_Modifier(p_TreeNode)
        ElseIf p_TreeNode.Name.StartsWith("mesure_gen") OrElse p_TreeNode.Name.StartsWith("mesure_typ_spe") OrElse p_TreeNode.Name.StartsWith("mesure_ext_spe") Then
            Me.Mesure_Agregee_Modifier(p_TreeNode)
        Else
            MsgBox(g_Local.GetText(Asy.Idres, "_#1597", "Ce type de mesure n'est pas consultable à partir de cet arbre."), MsgBoxStyle.Critical, "")
        End If
    End Sub
    ''' <summary>
    ''' Same dispatch as Mesure_Saisie_Modifier, except that ERP measures fall into an empty branch:
    ''' nothing happens and no message is shown.
    ''' </summary>
    Private Sub Mesure_Saisie_Dupliquer(ByVal p_TreeNode As TreeNode)
        If p_TreeNode.Name.StartsWith("mesure_erp") Then
        ElseIf p_TreeNode.Name.StartsWith("mesure_calc") Then
            Me.Mesure_Calculee_Dupliquer(p_TreeNode)
        ElseIf p_TreeNode.Name.StartsWith("mesure_gen") OrElse p_TreeNode.Name.StartsWith("mesure_typ_spe") OrElse p_TreeNode.Name.StartsWith("mesure_ext_spe") Then
            Me.Mesure_Agregee_Dupliquer(p_TreeNode)
        Else
            MsgBox(g_Local.GetText(Asy.Idres, "_#1598", "Ce type de mesure ne peut pas être dupliqué à partir de cet arbre."), MsgBoxStyle.Critical, "")
        End If
    End Sub
    ''' <summary>
    ''' Opens the aggregated-measure dialog on the existing configuration row, read-only for
    ''' standard measures. After OK on a specific measure, the stored entry is removed and written
    ''' again only if LongName is still set; an emptied name deletes the measure and its node. A
    ''' changed group moves the node through Ajouter_Node; otherwise only the text is refreshed.
    ''' </summary>
    Private Sub Mesure_Agregee_Modifier(ByVal p_TreeNode As TreeNode)
        Dim FSaisieMesuAgre As New frmCubeMajAvanceMesuAgre
        Dim rowMesure As dtMesureRow
        Dim GroupNameOld, GroupNameNew As String
        Dim TriggerMAJ As Boolean
        Dim NewTreeNode As TreeNode
        '
        rowMesure = Me._dt_MesureConfig.FindByFieldName(p_TreeNode.Name)
        If rowMesure Is Nothing Then Exit Sub
        GroupNameOld = rowMesure.GroupName
        '
        FSaisieMesuAgre.RowMesure = rowMesure
        FSaisieMesuAgre.dt_MesuAgre = Me._dt_MesureConfig
        FSaisieMesuAgre.Picker_Groupe_Verrouille = True
        If rowMesure.Standard Then
            FSaisieMesuAgre.Formulaire_Configurer(Me._oBag, Me._App_cube, eModeSaisie.Consultation)
        Else
            FSaisieMesuAgre.Formulaire_Configurer(Me._oBag, Me._App_cube, eModeSaisie.MiseAjour)
        End If
        '
        TriggerMAJ = (FSaisieMesuAgre.ShowDialog = DialogResult.OK)
        FSaisieMesuAgre.Dispose()
        ' Standard measures are never written back, even if the dialog returns OK.
        If TriggerMAJ AndAlso Not rowMesure.Standard Then
            Me._App_cube.MesureRow_Supprimer(rowMesure)
            If String.IsNullOrEmpty(rowMesure.LongName) Then
                p_TreeNode.Remove()
            Else
                Me._App_cube.MesureRow_Enregistrer(rowMesure)
                GroupNameNew = rowMesure.GroupName
                If GroupNameNew = GroupNameOld Then
                    ' Keywords in the condensed long name are replaced before display, so the node
                    ' shows the same text as a freshly loaded tree.
                    p_TreeNode.Text = Me._App_cube.Mesure_Remplacer_MotsCles_Nom(rowMesure.CondensedLongName)
                Else
                    p_TreeNode.Remove()
                    NewTreeNode = Me.tvw_Groupe.Ajouter_Node(rowMesure)
                    If NewTreeNode IsNot Nothing Then
                        NewTreeNode.Text = Me._App_cube.Mesure_Remplacer_MotsCles_Nom(NewTreeNode.Text)
                    End If
                End If
            End If
            Me._App_cube.Refresh_Mesures_Agregees_Specifiques()
        End If
    End Sub
    ''' <summary>
    ''' Builds a detached copy of the source row, lets the duplication dialog edit it, and on OK
    ''' with a non-empty name assigns a new index, stores it, adds it to the configuration table and
    ''' the tree, and optionally deletes the source. If no index is available, nothing is stored.
    ''' </summary>
    Private Sub Mesure_Agregee_Dupliquer(ByVal p_TreeNode As TreeNode)
        Dim FSaisieMesuAgre As New frmCubeMajAvanceMesuAgre
        Dim rowMesureSource As dtMesureRow
        Dim rowMesure As dtMesureRow
        Dim TriggerMAJ As Boolean
        Dim NewTreeNode As TreeNode
        Dim SupprimerSource As Boolean = False
        '
        rowMesureSource = Me._dt_MesureConfig.FindByFieldName(p_TreeNode.Name)
        If rowMesureSource Is Nothing Then Exit Sub
        '
        rowMesure = Me._dt_MesureConfig.NewdtMesureRow
        With rowMesure
            DatasetTools.CopyRow(rowMesureSource, rowMesure)
            ' Index, position and FieldName are cleared here and assigned only after the dialog,
            ' in Mesure_Agregee_SetNewIndex.
            .Index = 0
            .Position = 0
            .Standard = False
            .FieldName = ""
            If rowMesureSource.Standard Then
                ' Example: a source FieldName of "mesure_gen_std_abc" loses its 15-character
                ' prefix and gives FieldCode "abc".
                .FieldCode = rowMesureSource.FieldName.Substring(Me._Lg_Racine_FieldName_MesuAgreStandard)
            End If
        End With
        FSaisieMesuAgre.RowMesure = rowMesure
        FSaisieMesuAgre.RowMesure_Source = rowMesureSource
        FSaisieMesuAgre.dt_MesuAgre = Me._dt_MesureConfig
        FSaisieMesuAgre.Picker_Groupe_Verrouille = True
        FSaisieMesuAgre.Formulaire_Configurer(Me._oBag, Me._App_cube, eModeSaisie.Duplication)
        '
        TriggerMAJ = (FSaisieMesuAgre.ShowDialog = DialogResult.OK) AndAlso (Not String.IsNullOrEmpty(rowMesure.LongName))
        ' The checkbox is read before Dispose, while the dialog's controls still exist.
        SupprimerSource = FSaisieMesuAgre.chk_Suprimer_Source.Checked
        FSaisieMesuAgre.Dispose()
        If TriggerMAJ AndAlso Me.Mesure_Agregee_SetNewIndex(rowMesure) Then
            Me._App_cube.MesureRow_Enregistrer(rowMesure)
            Me._App_cube.Refresh_Mesures_Agregees_Specifiques()
            ' The row is added to the table only after it has an index and FieldName, so a
            ' cancelled duplicate leaves the table unchanged.
            Me._dt_MesureConfig.AdddtMesureRow(rowMesure)
            NewTreeNode = Me.tvw_Groupe.Ajouter_Node(rowMesure)
            If NewTreeNode IsNot Nothing Then
                NewTreeNode.Text = Me._App_cube.Mesure_Remplacer_MotsCles_Nom(NewTreeNode.Text)
            End If

            ' The source is removed from storage, the table and the tree only once the copy has
            ' been saved.
            If SupprimerSource Then
                Me._App_cube.MesureRow_Supprimer(rowMesureSource)
                Me._dt_MesureConfig.RemovedtMesureRow(rowMesureSource)
                Me._App_cube.Refresh_Mesures_Agregees_Specifiques()
                p_TreeNode.Remove()
            End If

        End If
    End Sub
    ''' <summary>
    ''' Returns False and leaves the row unchanged when GetNewIndex yields -1. Otherwise it sets
    ''' Index, a position at the end of its group and RacineCle from the matching root, then derives
    ''' FieldName. Example: root "env_2_mesure_gen_spe" with index 7 gives RacineCle
    ''' "env_2_mesure_gen_spe7". The root is chosen in the order generic, external, typed.
    ''' </summary>
    Private Function Mesure_Agregee_SetNewIndex(ByRef p_rowMesure As dtMesureRow) As Boolean
        Dim newIndex As Integer
        '
        If p_rowMesure.Generic Then
            newIndex = Me._dt_MesureConfig.GetNewIndex(Me._RacineMesu_Generique)
        ElseIf p_rowMesure.External Then
            newIndex = Me._dt_MesureConfig.GetNewIndex(Me._RacineMesu_Externe)
        Else
            newIndex = Me._dt_MesureConfig.GetNewIndex(Me._RacineMesu_Typee)
        End If
        If newIndex = -1 Then
            Return False
        Else
            With p_rowMesure
                .Index = CType(newIndex, Short)
                .Position = Me._App_cube.Mesure_Config_GetNewPosition(.GroupName)
                If .Generic Then
                    .RacineCle = Me._RacineMesu_Generique & newIndex
                ElseIf .External Then
                    .RacineCle = Me._RacineMesu_Externe & newIndex
                Else
                    .RacineCle = Me._RacineMesu_Typee & newIndex
                End If
                .SetFieldName_Mesure_Agregee()
            End With
        End If
        Return True
    End Function
    ''' <summary>
    ''' Same flow as Mesure_Agregee_Modifier, for calculated measures. Here Formulaire_Configurer
    ''' can refuse, in which case the dialog is disposed without being shown and nothing changes.
    ''' </summary>
    Private Sub Mesure_Calculee_Modifier(ByVal p_TreeNode As TreeNode)
        Dim FSaisieMesuCalc As New frmCubeMajAvanceMesucalc
        Dim rowMesure As dtMesureRow
        Dim GroupNameOld, GroupNameNew As String
        Dim TriggerMAJ As Boolean
        Dim NewTreeNode As TreeNode
        '
        rowMesure = Me._dt_MesureConfig.FindByFieldName(p_TreeNode.Name)
        If rowMesure Is Nothing Then Exit Sub
        GroupNameOld = rowMesure.GroupName
        '
        FSaisieMesuCalc.RowMesure = rowMesure
        FSaisieMesuCalc.IndexCol = rowMesure.Index
        FSaisieMesuCalc.Picker_Groupe_Verrouille = True
        If rowMesure.Standard Then
            If Not FSaisieMesuCalc.Formulaire_Configurer(Me._oBag, Me._App_cube, eModeSaisie.Consultation) Then
                FSaisieMesuCalc.Dispose()
                Exit Sub
            End If
        Else
            If Not FSaisieMesuCalc.Formulaire_Configurer(Me._oBag, Me._App_cube, eModeSaisie.MiseAjour) Then
                FSaisieMesuCalc.Dispose()
                Exit Sub
            End If
        End If
        '
        TriggerMAJ = (FSaisieMesuCalc.ShowDialog = DialogResult.OK)
        FSaisieMesuCalc.Dispose()
        If TriggerMAJ AndAlso Not rowMesure.Standard Then
            Me._App_cube.MesureRow_Supprimer(rowMesure)
            If String.IsNullOrEmpty(rowMesure.LongName) Then
                p_TreeNode.Remove()
            Else
                Me._App_cube.MesureRow_Enregistrer(rowMesure)
                GroupNameNew = rowMesure.GroupName
                If GroupNameNew = GroupNameOld Then
                    p_TreeNode.Text = Me._App_cube.Mesure_Remplacer_MotsCles_Nom(rowMesure.CondensedLongName)
                Else
                    p_TreeNode.Remove()
                    NewTreeNode = Me.tvw_Groupe.Ajouter_Node(rowMesure)
                    If NewTreeNode IsNot Nothing Then
                        NewTreeNode.Text = Me._App_cube.Mesure_Remplacer_MotsCles_Nom(NewTreeNode.Text)
                    End If
                End If
            End If
            Me._App_cube.Refresh_Mesures_Calculees_Specifiques()
        End If
    End Sub
    ''' <summary>
    ''' Duplicates a calculated measure the same way as the aggregated version. The RacineCle built
    ''' with index 0 is temporary; Mesure_Calculee_SetNewIndex replaces it once the dialog is
    ''' accepted.
    ''' </summary>
    Private Sub Mesure_Calculee_Dupliquer(ByVal p_TreeNode As TreeNode)
        Dim FSaisieMesuCalc As New frmCubeMajAvanceMesucalc
        Dim rowMesureSource As dtMesureRow
        Dim rowMesure As dtMesureRow
        Dim TriggerMAJ As Boolean
        Dim NewTreeNode As TreeNode
        Dim newIndex As Integer = 0
        Dim SupprimerSource As Boolean = False
        '
        rowMesureSource = Me._dt_MesureConfig.FindByFieldName(p_TreeNode.Name)
        If rowMesureSource Is Nothing Then Exit Sub
        '
        rowMesure = Me._dt_MesureConfig.NewdtMesureRow
        With rowMesure
            DatasetTools.CopyRow(rowMesureSource, rowMesure)
            .Index = 0
            .Position = 0
            .Standard = False
            .FieldName = ""
            If rowMesure.Generic Then
                .RacineCle = Me._RacineMesuCalc_Generique & newIndex
            Else
                .RacineCle = Me._RacineMesuCalc_Typee & newIndex
            End If
        End With
        FSaisieMesuCalc.RowMesure = rowMesure
        FSaisieMesuCalc.RowMesure_Source = rowMesureSource
        FSaisieMesuCalc.IndexCol = rowMesure.Index
        FSaisieMesuCalc.Picker_Groupe_Verrouille = True
        If FSaisieMesuCalc.Formulaire_Configurer(Me._oBag, Me._App_cube, eModeSaisie.Duplication) Then
            '
            TriggerMAJ = (FSaisieMesuCalc.ShowDialog = DialogResult.OK) AndAlso (Not String.IsNullOrEmpty(rowMesure.LongName))
            SupprimerSource = FSaisieMesuCalc.chk_Suprimer_Source.Checked
            FSaisieMesuCalc.Dispose()
            If TriggerMAJ AndAlso Me.Mesure_Calculee_SetNewIndex(rowMesure) Then
                Me._App_cube.MesureRow_Enregistrer(rowMesure)
                Me._App_cube.Refresh_Mesures_Calculees_Specifiques()
                Me._dt_MesureConfig.AdddtMesureRow(rowMesure)
                NewTreeNode = Me.tvw_Groupe.Ajouter_Node(rowMesure)
                If NewTreeNode IsNot Nothing Then
                    NewTreeNode.Text = Me._App_cube.Mesure_Remplacer_MotsCles_Nom(NewTreeNode.Text)
                End If

                If SupprimerSource Then
                    Me._App_cube.MesureRow_Supprimer(rowMesureSource)
                    Me._dt_MesureConfig.RemovedtMesureRow(rowMesureSource)
                    Me._App_cube.Refresh_Mesures_Calculees_Specifiques()
                    p_TreeNode.Remove()
                End If

            End If
        Else
            FSaisieMesuCalc.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' Like Mesure_Agregee_SetNewIndex, but with only the generic and typed calculated roots, and
    ''' FieldName is derived by SetFieldName_Mesure_Calc.
    ''' </summary>
    Private Function Mesure_Calculee_SetNewIndex(ByRef p_rowMesure As dtMesureRow) As Boolean
        Dim newIndex As Integer
        '
        If p_rowMesure.Generic Then
            newIndex = Me._dt_MesureConfig.GetNewIndex(Me._RacineMesuCalc_Generique)
        Else
            newIndex = Me._dt_MesureConfig.GetNewIndex(Me._RacineMesuCalc_Typee)
        End If
        If newIndex = -1 Then
            Return False
        Else
            With p_rowMesure
                .Index = CShort(newIndex)
                .Position = Me._App_cube.Mesure_Config_GetNewPosition(.GroupName)
                If .Generic Then
                    .RacineCle = Me._RacineMesuCalc_Generique & newIndex
                Else
                    .RacineCle = Me._RacineMesuCalc_Typee & newIndex
                End If
                .SetFieldName_Mesure_Calc()
            End With
        End If
        Return True
    End Function
    ''' <summary>
    ''' Edits an ERP measure in the column dialog. After OK on a specific measure, the stored entry
    ''' is removed and rewritten only when LongName is non-empty; unlike the other edit paths, the
    ''' tree node is left in place when the name is emptied.
    ''' </summary>
    Private Sub Mesure_ERP_Modifier(ByVal p_TreeNode As TreeNode)
        Dim FSaisieCol As New frmCubeMajAvanceColonne
        Dim rowMesure As dtMesureRow
        Dim GroupNameOld, GroupNameNew As String
        Dim TriggerMAJ As Boolean
        Dim NewTreeNode As TreeNode
        '
        rowMesure = Me._dt_MesureConfig.FindByFieldName(p_TreeNode.Name)
        If rowMesure Is Nothing Then Exit Sub
        GroupNameOld = rowMesure.GroupName
        '
        With FSaisieCol
            .RowMesure = rowMesure
            .dt_MesuERP = Me._dt_MesureConfig
            .LibCol = g_Local.GetText(Asy.Idres, "_#0983", "Mesure ERP")
            .IndexCol = rowMesure.Index
            .TypeSaisie = 2
            .Picker_Groupe_Verrouille = True
        End With
        FSaisieCol.Formulaire_Configurer(Me._oBag, Me._App_cube)
        '
        TriggerMAJ = (FSaisieCol.ShowDialog = DialogResult.OK)
        FSaisieCol.Dispose()
        If TriggerMAJ AndAlso Not rowMesure.Standard Then
            Me._App_cube.MesureRow_Supprimer(rowMesure)
            If Not String.IsNullOrEmpty(rowMesure.LongName) Then
                Me._App_cube.MesureRow_Enregistrer(rowMesure)
                GroupNameNew = rowMesure.GroupName
                If GroupNameNew = GroupNameOld Then
                    p_TreeNode.Text = Me._App_cube.Mesure_Remplacer_MotsCles_Nom(rowMesure.CondensedLongName)
                Else
                    p_TreeNode.Remove()
                    NewTreeNode = Me.tvw_Groupe.Ajouter_Node(rowMesure)
                    If NewTreeNode IsNot Nothing Then
                        NewTreeNode.Text = Me._App_cube.Mesure_Remplacer_MotsCles_Nom(NewTreeNode.Text)
                    End If
                End If
            End If
            Me._App_cube.Refresh_Mesures_ERP()
        End If
    End Sub
#End Region
#Region "Utilitaires"
    ''' <summary>
    ''' Returns the Name of the node's root ancestor, or the node's own Name when it is a root.
    ''' Example: a measure under a group under "mesgen" gives "mesgen".
    ''' </summary>
    Private Function Node_Get_Branche(ByVal p_Node As TreeNode) As String
        Node_Get_Branche = p_Node.Name
        While p_Node.Parent IsNot Nothing
            p_Node = p_Node.Parent
            Node_Get_Branche = p_Node.Name
        End While
    End Function
    ''' <summary>
    ''' Swaps the Tag ranks of the selected specific node and its next or previous sibling, then
    ''' calls Sort and restores the selection, since the re-sort may rebuild the node order. Nothing
    ''' happens at either end of the list.
    ''' </summary>
    Private Sub Node_Echanger_Ordre(ByVal p_Descendre As Boolean)
        Dim SelectedNode As TreeNode = Me.tvw_Groupe.SelectedNode
        Dim NeighbourNode As TreeNode
        If SelectedNode Is Nothing Then Exit Sub
        If Not CtlTreeviewMesures.Node_Est_Specifique(SelectedNode) Then Exit Sub
        '
        If p_Descendre Then
            NeighbourNode = SelectedNode.NextNode
        Else
            NeighbourNode = SelectedNode.PrevNode
        End If
        If NeighbourNode Is Nothing Then Exit Sub
        '
        Dim TempTag As Integer = Val(NeighbourNode.Tag)
        NeighbourNode.Tag = Val(SelectedNode.Tag)
        SelectedNode.Tag = TempTag
        '
        Me.tvw_Groupe.Sort()
        Me.tvw_Groupe.SelectedNode = SelectedNode

    End Sub
    ''' <summary>
    ''' Renumbers the siblings so the selected node gets 1 and the others follow in their current
    ''' order. Example: A, B, C, D with C selected gives C=1, A=2, B=3, D=4. Siblings are matched by
    ''' Name, not by reference.
    ''' </summary>
    Private Sub Node_Placer_Premier()
        Dim SelectedNode As TreeNode = Me.tvw_Groupe.SelectedNode
        Dim NodeCourant, NodeSuivant As TreeNode
        Dim index As Integer
        Dim listPseudoListbox As New List(Of TreeNode)
        '
        If SelectedNode Is Nothing Then Exit Sub
        If Not CtlTreeviewMesures.Node_Est_Specifique(SelectedNode) Then Exit Sub
        '
        NodeSuivant = SelectedNode.Parent.FirstNode
        While NodeSuivant IsNot Nothing
            If NodeSuivant.Name <> SelectedNode.Name Then listPseudoListbox.Add(NodeSuivant)
            NodeSuivant = NodeSuivant.NextNode
        End While
        SelectedNode.Tag = 1
        index = 1
        For Each NodeCourant In listPseudoListbox
            index += 1
            NodeCourant.Tag = index
        Next
        Me.tvw_Groupe.Sort()
        Me.tvw_Groupe.SelectedNode = SelectedNode

    End Sub
    ''' <summary>
    ''' Mirror of Node_Placer_Premier: the other siblings get 1 to n−1 in order and the selected
    ''' node gets n. Example: A, B, C, D with B selected gives A=1, C=2, D=3, B=4.
    ''' </summary>
    Private Sub Node_Placer_Dernier()
        Dim SelectedNode As TreeNode = Me.tvw_Groupe.SelectedNode
        Dim NodeCourant, NodeSuivant As TreeNode
        Dim index As Integer
        Dim listPseudoListbox As New List(Of TreeNode)
        '
        If SelectedNode Is Nothing Then Exit Sub
        If Not CtlTreeviewMesures.Node_Est_Specifique(SelectedNode) Then Exit Sub
        '
        NodeSuivant = SelectedNode.Parent.FirstNode
        While NodeSuivant IsNot Nothing
            If NodeSuivant.Name <> SelectedNode.Name Then listPseudoListbox.Add(NodeSuivant)
            NodeSuivant = NodeSuivant.NextNode
        End While
        index = 0
        For Each NodeCourant In listPseudoListbox
            index += 1
            NodeCourant.Tag = index
        Next
        index += 1
        SelectedNode.Tag = index
        '
        Me.tvw_Groupe.Sort()
        Me.tvw_Groupe.SelectedNode = SelectedNode
    End Sub
#End Region
#Region "Gestion des évènements du treeview des groupes"
    Private Sub tvw_Groupe_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvw_Groupe.AfterSelect
        Me.Formulaire_Agencer_Barre_Outils(Me.tvw_Groupe.SelectedNode)
    End Sub
    ''' <summary>
    ''' Only specific nodes can be dragged, with the left button, and never in a locked picker; any
    ''' running label edit is cancelled first.
    ''' </summary>
    Public Sub tvw_Groupe_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles tvw_Groupe.ItemDrag
        If Me._flag_Picker_Verrouille Then Exit Sub
        ' Set the drag node and initiate the DragDrop
        If MouseButtons = MouseButtons.Left AndAlso TypeOf e.Item Is TreeNode AndAlso CtlTreeviewMesures.Node_Est_Specifique(e.Item) Then
            Me.Groupe_Saisie_Abandonner()
            DoDragDrop(e.Item, DragDropEffects.Move)
        End If
    End Sub
    ''' <summary>
    ''' Allows a move only onto a group node that is not the dragged node or one of its descendants.
    ''' The hovered node is also selected, because tvw_Groupe_DragDrop takes its target from
    ''' SelectedNode.
    ''' </summary>
    Public Sub tvw_Groupe_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvw_Groupe.DragOver
        Dim DraggedNode As TreeNode
        ' Check that the data object contains the object of interest (TreeNode)
        If e.Data.GetDataPresent("System.Windows.Forms.TreeNode", True) Then
            DraggedNode = CType(e.Data.GetData("System.Windows.Forms.TreeNode"), TreeNode)
        Else
            e.Effect = DragDropEffects.None
            Exit Sub
        End If
        'Find the node at the current mouse position of the treeview 
        Dim point As Point = CType(sender, TreeView).PointToClient(New Point(e.X, e.Y))
        Dim WorkNode As TreeNode = Me.tvw_Groupe.GetNodeAt(point)
        If WorkNode Is Nothing Then
            Me.tvw_Groupe.SelectedNode = Nothing
            e.Effect = DragDropEffects.None
            Exit Sub
        End If
        Me.tvw_Groupe.SelectedNode = WorkNode
        If Not CtlTreeviewMesures.Node_Est_Groupe(WorkNode) Then
            e.Effect = DragDropEffects.None
            Exit Sub
        End If
        'check that the outer node is not part of the subTree to drop the subtree on one of its children. 
        While WorkNode IsNot Nothing
            If WorkNode Is DraggedNode Then e.Effect = DragDropEffects.None : Exit Sub
            WorkNode = WorkNode.Parent
        End While
        e.Effect = DragDropEffects.Move
    End Sub
    ''' <summary>
    ''' Moves the dragged node to the end of the target's children with the next Tag rank: 1 for an
    ''' empty target, otherwise the last child's Tag plus 1. Rows are updated only by the save in
    ''' Groupe_Data_Enregistrer_Nodes.
    ''' </summary>
    Public Sub tvw_Groupe_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvw_Groupe.DragDrop
        Dim DraggedNode As TreeNode
        ' Check that the data object contains the object of interest (TreeNode)
        If e.Data.GetDataPresent("System.Windows.Forms.TreeNode", True) Then
            DraggedNode = CType(e.Data.GetData("System.Windows.Forms.TreeNode"), TreeNode)

            'Remove the drop node from its current location
            DraggedNode.Remove()
        Else
            e.Effect = DragDropEffects.None
            Exit Sub
        End If
        Dim WorkNode As TreeNode = Me.tvw_Groupe.SelectedNode
        '
        'If WorkNode is null then the item was outside the node. So add it to the TreeView.
        If WorkNode Is Nothing Then
            Me.tvw_Groupe.Nodes.Add(DraggedNode)
        Else
            'Add the node at the clicked location
            If WorkNode.Nodes.Count = 0 Then
                DraggedNode.Tag = 1
            Else
                DraggedNode.Tag = Val(WorkNode.LastNode.Tag) + 1
            End If
            WorkNode.Nodes.Add(DraggedNode)
        End If
        'Finally, Set the node as visible and selected
        DraggedNode.EnsureVisible()
        Me.tvw_Groupe.SelectedNode = DraggedNode
    End Sub

    ''' <summary>
    ''' Right-click prepares the popup for the node under the mouse. A left double-click either
    ''' confirms the picker (in picker mode, with a preset group name and a non-root node) or edits
    ''' the node: it renames a specific group, opens the dialog for a measure, and does nothing on
    ''' standard groups.
    ''' </summary>
    Private Sub tvw_Groupe_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvw_Groupe.MouseDown
        Dim CurrNode As TreeNode = Me.tvw_Groupe.GetNodeAt(e.X, e.Y)
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Me.Formulaire_Agencer_Menu_Popup(CurrNode)
        ElseIf e.Button = Windows.Forms.MouseButtons.Left AndAlso e.Clicks = 2 Then
            If Me._flag_Mode_Picker AndAlso CurrNode IsNot Nothing AndAlso Not String.IsNullOrEmpty(Me._Picker_GroupName) AndAlso CurrNode.Level > 0 Then
                Me.btn_OK_Click(New Object, New EventArgs)
                Return
            End If
            '
            If CtlTreeviewMesures.Node_Est_Groupe_Standard(CurrNode) Then
                '
            ElseIf CtlTreeviewMesures.Node_Est_Groupe_Specifique(CurrNode) Then
                If Not Me._flag_Picker_Verrouille Then
                    Me.Groupe_Saisie_Modifier()
                End If
                '
            ElseIf Not Me._flag_Picker_Verrouille Then
                Me.Mesure_Saisie_Modifier(CurrNode)
            End If
        End If
    End Sub
    Private Sub tvw_Groupe_AfterCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvw_Groupe.AfterCollapse
        ' Switches between the collapsed and expanded icon pairs, 2→0 and 3→1; other image indices
        ' are left alone.
        If e.Node.ImageIndex = 2 Then 'Mesure_Racine
            e.Node.ImageIndex = 0
            e.Node.SelectedImageIndex = 0
        ElseIf e.Node.ImageIndex = 3 Then 'Groupe_Actif
            e.Node.ImageIndex = 1
            e.Node.SelectedImageIndex = 1
        End If
    End Sub
    Private Sub tvw_Groupe_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvw_Groupe.AfterExpand
        If e.Node.ImageIndex = 0 Then 'Mesure_Racine_Deployee
            e.Node.ImageIndex = 2
            e.Node.SelectedImageIndex = 2
        ElseIf e.Node.ImageIndex = 1 Then 'Groupe_Actif_Deploye
            e.Node.ImageIndex = 3
            e.Node.SelectedImageIndex = 3
        End If
    End Sub
    Private Sub tvw_Groupe_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles tvw_Groupe.AfterLabelEdit
        ' A Nothing label means the edit ended without a new text, so only LabelEdit is switched
        ' off.
        If e.Label Is Nothing Then
            Me.tvw_Groupe.LabelEdit = False
            Exit Sub
        End If
        If e.Label.Length > 0 Then
            e.Node.EndEdit(False)
            Me.tvw_Groupe.LabelEdit = False
        Else
            ' An empty name is refused and editing restarts on the same node, so a group cannot be
            ' saved with a blank label.
            e.CancelEdit = True
            MessageBox.Show(g_Local.GetText(Asy.Idres, "_#1265", "Le nom du groupe ne peut pas être à blanc"))
            e.Node.BeginEdit()
        End If
    End Sub
    Private Sub tvw_Groupe_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tvw_Groupe.KeyDown
        ' Escape here cancels a label edit; Delete removes the selected group under the same rules
        ' as the toolbar.
        If e.KeyCode = Keys.Escape Then
            Me.Groupe_Saisie_Abandonner()
        ElseIf e.KeyCode = Keys.Delete Then
            Me.Groupe_Saisie_Supprimer()
        End If
    End Sub
#End Region
#Region "Gestion des évènements des boutons de commande"
    Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click
        Me.Formulaire_Picker_OK()
    End Sub
    Private Sub btn_Annuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Annuler.Click
        ' Cancel uses the Escape flag, so OnClosing returns Abort without writing the tree back.
        Me._Btn_Escape_clic = True
        Me.Close()
    End Sub
    Private Sub btn_Monter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Monter.Click
        ' Focus returns to the button once the tree has been re-sorted and the selection restored.
        Me.Node_Echanger_Ordre(False)
        Me.btn_Monter.Focus()
    End Sub
    Private Sub btn_Descendre_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Descendre.Click
        Node_Echanger_Ordre(True)
        Me.btn_Descendre.Focus()
    End Sub
    Private Sub btn_Premier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Premier.Click
        Node_Placer_Premier()
        Me.btn_Premier.Focus()
    End Sub
    Private Sub btn_Dernier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Dernier.Click
        Me.Node_Placer_Dernier()
        Me.btn_Dernier.Focus()
    End Sub
#End Region
#Region "Gestion des évènements des boutons de la barre d'outils"
    Private Sub btn_ts_Groupe_Nouveau_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Groupe_Nouveau.Click
        Me.Groupe_Saisie_Nouveau()
    End Sub
    ''' <summary>
    ''' Standard groups are ignored. Specific groups are renamed; any other node is opened as a
    ''' measure, unless the picker is locked.
    ''' </summary>
    Private Sub btn_ts_Groupe_Modifier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Groupe_Modifier.Click
        If Me.tvw_Groupe.SelectedNode IsNot Nothing Then
            Dim SelectedNode As TreeNode = Me.tvw_Groupe.SelectedNode
            If Not CtlTreeviewMesures.Node_Est_Groupe_Standard(SelectedNode) Then
                If CtlTreeviewMesures.Node_Est_Groupe_Specifique(SelectedNode) Then
                    Me.Groupe_Saisie_Modifier()
                ElseIf Not Me._flag_Picker_Verrouille Then
                    Me.Mesure_Saisie_Modifier(SelectedNode)
                End If
            End If
        End If
    End Sub
    Private Sub btn_ts_Groupe_Supprimer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Groupe_Supprimer.Click
        Me.Groupe_Saisie_Supprimer()
    End Sub
#End Region
    Private Sub pop_ts_NouveauGroupe_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pop_ts_nouveauGroupe.Click
        Me.Groupe_Saisie_Nouveau()
    End Sub

    Private Sub pop_ts_ModifierGroupe_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pop_ts_ModifierGroupe.Click
        ' The popup item reuses the toolbar handler, so both follow the same rules for groups and
        ' measures.
        Me.btn_ts_Groupe_Modifier_Click(sender, e)
    End Sub
    Private Sub pop_ts_SupprimerGroupe_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pop_ts_SupprimerGroupe.Click
        Me.Groupe_Saisie_Supprimer()
    End Sub
    Private Sub pop_ts_DupliquerMesure_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pop_ts_DupliquerMesure.Click
        If Me.tvw_Groupe.SelectedNode IsNot Nothing Then
            Dim SelectedNode As TreeNode = Me.tvw_Groupe.SelectedNode
            ' Duplication is offered only for measure nodes and never in a locked picker.
            If Not CtlTreeviewMesures.Node_Est_Groupe_Standard(SelectedNode) AndAlso Not CtlTreeviewMesures.Node_Est_Groupe_Specifique(SelectedNode) Then
                If Not Me._flag_Picker_Verrouille Then
                    Me.Mesure_Saisie_Dupliquer(SelectedNode)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Only reads the key code; the key handling itself is done in OnKeyDown and
    ''' tvw_Groupe_KeyDown.
    ''' </summary>
    Private Sub frm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim Touche As Keys = e.KeyCode
        '
    End Sub

End Class
