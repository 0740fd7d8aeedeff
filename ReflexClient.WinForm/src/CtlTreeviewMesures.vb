''' <summary>
''' Tree of cube measures under two roots, "mes" for typed measures and "mesgen" for generic ones. A
''' node's kind (group or measure, standard or specific) is read only from its ImageIndex.
''' </summary>
Public Class CtlTreeviewMesures : Inherits CalreVo.Controls.VSTreeView

    Private _dt_Groupe As Common.dsCubeSchema.dtCubeGroupeDataTable
    Private _dt_GroupeConfig As Common.dsMesureConfig.dtGroupeDataTable
    Private _dt_MesureRef As Common.dsCubeConfig.dtCubeMesureDataTable
    Private _dt_MesureTvw As Common.dsCubeConfig.dtCubeMesureDataTable

    ''' <summary>
    ''' These are set only by Charger_Groupes_Gestion and Charger_Mesures. The first-level and group
    ''' loaders leave them as they were.
    ''' </summary>
    Private _Node_mes_typ As TreeNode
    Private _Node_mes_gen As TreeNode

    ''' <summary>
    ''' This is compared with GroupName in the management view. The matching group is selected and
    ''' expanded.
    ''' </summary>
    Private _Picker_GroupName As String = ""


    Private _Color_Mesure_Simple As Color = Drawing.Color.White
    Private _Color_Mesure_Calculee As Color = Drawing.Color.White

    ''' <summary>
    ''' Each public loader overwrites these flags before building.
    ''' Mesure_Construire_Filtre_Type_ou_Generique reads them.
    ''' </summary>
    Private _Charger_Mesures_Typees As Boolean = True
    Private _Charger_Mesures_Generiques As Boolean = True
    Private _Charger_Mesures_Pourcentage As Boolean = True

    ''' <summary>
    ''' These values must follow the key order of iml_Treeview in the designer. Groups must stay
    ''' below 4 and measures at 4 or above, because IsSelectedNode_Mesure and the sorter test that
    ''' threshold.
    ''' </summary>
    Public Const ctIndex_Groupe_Std_Reduit As Integer = 0
    Public Const ctIndex_Groupe_Spe_Reduit As Integer = 1
    Public Const ctIndex_Groupe_Std_Deploye As Integer = 2
    Public Const ctIndex_Groupe_Spe_Deploye As Integer = 3
    Public Const ctIndex_Mesure_Typ_Std As Integer = 4
    Public Const ctIndex_Mesure_Typ_Spe As Integer = 5
    Public Const ctIndex_Mesure_Gen_Std As Integer = 6
    Public Const ctIndex_Mesure_Gen_Spe As Integer = 7

    Public Property Node_mes_typ As TreeNode
        Get
            Return _Node_mes_typ
        End Get
        Set(p_Valeur As TreeNode)
            _Node_mes_typ = p_Valeur
        End Set
    End Property

    Public Property Node_mes_gen As TreeNode
        Get
            Return _Node_mes_gen
        End Get
        Set(p_Valeur As TreeNode)
            _Node_mes_gen = p_Valeur
        End Set
    End Property

    Public Property dt_Groupe As Common.dsCubeSchema.dtCubeGroupeDataTable
        Get
            Return _dt_Groupe
        End Get
        Set(p_Valeur As Common.dsCubeSchema.dtCubeGroupeDataTable)
            _dt_Groupe = p_Valeur
        End Set
    End Property

    Public Property dt_GroupeConfig As Common.dsMesureConfig.dtGroupeDataTable
        Get
            Return _dt_GroupeConfig
        End Get
        Set(p_Valeur As Common.dsMesureConfig.dtGroupeDataTable)
            _dt_GroupeConfig = p_Valeur
        End Set
    End Property

    Public Property dt_MesureRef As Common.dsCubeConfig.dtCubeMesureDataTable
        Get
            Return _dt_MesureRef
        End Get
        Set(p_Valeur As Common.dsCubeConfig.dtCubeMesureDataTable)
            _dt_MesureRef = p_Valeur
        End Set
    End Property

    Public Property Color_Mesure_Simple As Color
        Get
            Return _Color_Mesure_Simple
        End Get
        Set(p_Valeur As Color)
            _Color_Mesure_Simple = p_Valeur
        End Set
    End Property

    Public Property Color_Mesure_Calculee As Color
        Get
            Return _Color_Mesure_Calculee
        End Get
        Set(p_Value As Color)
            _Color_Mesure_Calculee = p_Value
        End Set
    End Property

    Public ReadOnly Property SelectedMesure As String
        Get
            If Me.SelectedNode IsNot Nothing Then
                ' For measure nodes, Name is the FieldName, because both loaders and Ajouter_Node
                ' key measure nodes by it.
                If Me.SelectedNode.ImageIndex = ctIndex_Mesure_Typ_Std OrElse Me.SelectedNode.ImageIndex = ctIndex_Mesure_Typ_Spe OrElse Me.SelectedNode.ImageIndex = ctIndex_Mesure_Gen_Std OrElse Me.SelectedNode.ImageIndex = ctIndex_Mesure_Gen_Spe Then
                    Return Me.SelectedNode.Name
                Else
                    Return Nothing 'Pas une mesure
                End If
            Else
                Return Nothing 'Pas de mesure sélectionnée
            End If
        End Get
    End Property

    Public Property Picker_GroupName As String
        Get
            Return _Picker_GroupName
        End Get
        Set(value As String)
            _Picker_GroupName = value
        End Set
    End Property

    ''' <summary>
    ''' With the sorter installed, every Me.Sort puts groups before measures and orders siblings by
    ''' numeric Tag.
    ''' </summary>
    Public Sub New()
        Me.InitializeComponent()

        Me.TreeViewNodeSorter = New CtlTreeViewMesures_NodeSorter
    End Sub

    ''' <summary>
    ''' Retourne Vrai si le node sélectionné est un groupe
    ''' </summary>
    ''' <param name="p_Node"></param>
    ''' <returns></returns>
    Public Shared Function Node_Est_Groupe(ByVal p_Node As TreeNode) As Boolean
        ' Both root nodes carry ctIndex_Groupe_Std_Deploye, so they count as standard groups here.
        If p_Node.ImageIndex = ctIndex_Groupe_Std_Deploye OrElse p_Node.ImageIndex = ctIndex_Groupe_Std_Reduit OrElse p_Node.ImageIndex = ctIndex_Groupe_Spe_Deploye OrElse p_Node.ImageIndex = ctIndex_Groupe_Spe_Reduit Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Retourne Vrai si le node sélectionné est un groupe Standard
    ''' </summary>
    ''' <param name="p_Node"></param>
    ''' <returns></returns>
    Public Shared Function Node_Est_Groupe_Standard(ByVal p_Node As TreeNode) As Boolean
        If p_Node.ImageIndex = ctIndex_Groupe_Std_Deploye OrElse p_Node.ImageIndex = ctIndex_Groupe_Std_Reduit Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Retourne Vrai si le node sélectionné est un groupe Specifique
    ''' </summary>
    ''' <param name="p_Node"></param>
    ''' <returns></returns>
    Public Shared Function Node_Est_Groupe_Specifique(ByVal p_Node As TreeNode) As Boolean
        If p_Node.ImageIndex = ctIndex_Groupe_Spe_Deploye OrElse p_Node.ImageIndex = ctIndex_Groupe_Spe_Reduit Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Retourne Vrai si le node sélectionné est une mesure Standard
    ''' </summary>
    ''' <param name="p_Node"></param>
    ''' <returns></returns>
    Public Shared Function Node_Est_Mesure_Standard(ByVal p_Node As TreeNode) As Boolean
        If p_Node.ImageIndex = ctIndex_Mesure_Gen_Std OrElse p_Node.ImageIndex = ctIndex_Mesure_Typ_Std Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Retourne Vrai si le node sélectionné est une mesure specifique
    ''' </summary>
    ''' <param name="p_Node"></param>
    ''' <returns></returns>
    Public Shared Function Node_Est_Mesure_Specifique(ByVal p_Node As TreeNode) As Boolean
        If p_Node.ImageIndex = ctIndex_Mesure_Gen_Spe OrElse p_Node.ImageIndex = ctIndex_Mesure_Typ_Spe Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Retourne Vrai si le node sélectionné est une mesure/groupe specifique
    ''' </summary>
    ''' <param name="p_Node"></param>
    ''' <returns></returns>
    Public Shared Function Node_Est_Specifique(ByVal p_Node As TreeNode) As Boolean
        If p_Node.ImageIndex = ctIndex_Mesure_Gen_Spe OrElse p_Node.ImageIndex = ctIndex_Mesure_Typ_Spe OrElse p_Node.ImageIndex = ctIndex_Groupe_Spe_Deploye OrElse p_Node.ImageIndex = ctIndex_Groupe_Spe_Reduit Then
            Return True
        Else
            Return False
        End If
    End Function


#Region "Methodes Treeview Mesures"

    'Gestion du Cube. Reproduit l'arborescence dbConfig tout entière (groupes et mesures).
    Public Sub Charger_Groupes_Gestion()

        Me.SuspendLayout()

        'On veut charger toutes les mesures pour construire tout l'arbre
        _Charger_Mesures_Typees = True
        _Charger_Mesures_Generiques = True
        _Charger_Mesures_Pourcentage = True
        ' Management mode uses the reference table itself, so every measure is shown unfiltered.
        _dt_MesureTvw = _dt_MesureRef

        'Création du node Mesures du cube et chargement
        _Node_mes_typ = Me.Nodes.Add("mes", g_Local.GetText(Asy.IdRes, "_#1263", "Mesures du cube"))
        _Node_mes_typ.Tag = "1"
        _Node_mes_typ.Expand()

        _Node_mes_typ.ImageIndex = ctIndex_Groupe_Std_Deploye
        _Node_mes_typ.SelectedImageIndex = ctIndex_Groupe_Std_Deploye

        ' Unlike Charger_Mesures, this reads the groups from _dt_GroupeConfig and keeps groups
        ' that end up empty.
        Me.Mesure_Charger_Treeview_Groupe_Gestion(_Node_mes_typ.Nodes, "mes")

        'Création du node mesures génériques et chargement
        _Node_mes_gen = Me.Nodes.Add("mesgen", g_Local.GetText(Asy.IdRes, "_#0401", "Mesures génériques"))
        _Node_mes_gen.Tag = "2"
        _Node_mes_gen.Expand()

        _Node_mes_gen.ImageIndex = ctIndex_Groupe_Std_Deploye
        _Node_mes_gen.SelectedImageIndex = ctIndex_Groupe_Std_Deploye

        Me.Mesure_Charger_Treeview_Groupe_Gestion(_Node_mes_gen.Nodes, "mesgen")

        Me.Sort()
        Me.ResumeLayout()
    End Sub

    'Charge tout l'arbre de mesures (méthode appelée quand l'arbre est réduit)
    Public Sub Charger_Mesures(p_Charger_Mesures_Typees As Boolean, p_Charger_Mesures_Generiques As Boolean, p_Charger_Mesures_Pourcentage As Boolean)

        Dim endClientString As String = ""
        Dim endClientDataview As DataView

        Me.SuspendLayout()

        _Charger_Mesures_Typees = p_Charger_Mesures_Typees
        _Charger_Mesures_Generiques = p_Charger_Mesures_Generiques
        _Charger_Mesures_Pourcentage = p_Charger_Mesures_Pourcentage

        'Filtrage sur les mesures indiquant si on veut afficher les mesures typées/génériques ...
        endClientDataview = New DataView(_dt_MesureRef)

        ' Both flags True or both False leave the filter empty, so all measures pass.
        If p_Charger_Mesures_Typees = False AndAlso p_Charger_Mesures_Generiques <> False Then
            endClientString = "(FieldName LIKE 'mesure_gen*' OR FieldName LIKE 'mesure_calc_gen*')"
        ElseIf p_Charger_Mesures_Typees AndAlso p_Charger_Mesures_Generiques = False Then
            endClientString = "(FieldName NOT LIKE 'mesure_gen*' AND FieldName NOT LIKE 'mesure_calc_gen*')"
        Else
            'Aucun filtre
        End If

        If _Charger_Mesures_Pourcentage = False Then
            ' % is a wildcard in DataColumn expressions, so '[%]*' matches a literal leading %.
            ' Divisions whose Expression is "*100" or "* 100" are also excluded as percentages.
            CalreVo.Kernel.SqlTools.addAnd(endClientString, "Operat NOT LIKE '[%]*' AND NOT (Operat='/' AND (TRIM(Expression)='*100' OR TRIM(Expression)='* 100'))")
        End If

        endClientDataview.RowFilter = endClientString

        _dt_MesureTvw = New Common.dsCubeConfig.dtCubeMesureDataTable
        ' The rows are copied into a fresh typed table, so FindByFieldName is available and
        ' _dt_MesureRef stays untouched.
        _dt_MesureTvw.Merge(endClientDataview.ToTable)

        'Création du node Mesures du cube et chargement
        _Node_mes_typ = Me.Nodes.Add("mes", g_Local.GetText(Asy.IdRes, "_#1263", "Mesures du cube"))
        _Node_mes_typ.Tag = "1"
        _Node_mes_typ.Expand()

        _Node_mes_typ.ImageIndex = ctIndex_Groupe_Std_Deploye
        _Node_mes_typ.SelectedImageIndex = ctIndex_Groupe_Std_Deploye

        Me.Mesure_Charger_Treeview_Groupe(_Node_mes_typ.Nodes, "mes")
        ' The root is removed when the filter leaves nothing under it, so no empty heading is
        ' shown.
        If _Node_mes_typ.Nodes.Count = 0 Then
            Me.Nodes.Remove(_Node_mes_typ)
        End If

        'Création du node mesures génériques et chargement
        _Node_mes_gen = Me.Nodes.Add("mesgen", g_Local.GetText(Asy.IdRes, "_#0401", "Mesures génériques"))
        _Node_mes_gen.Tag = "2"
        _Node_mes_gen.Expand()

        _Node_mes_gen.ImageIndex = ctIndex_Groupe_Std_Deploye
        _Node_mes_gen.SelectedImageIndex = ctIndex_Groupe_Std_Deploye

        Me.Mesure_Charger_Treeview_Groupe(_Node_mes_gen.Nodes, "mesgen")
        If _Node_mes_gen.Nodes.Count = 0 Then
            Me.Nodes.Remove(_Node_mes_gen)
        End If

        Me.Sort()
        Me.ResumeLayout()
    End Sub

    'Charge le premier niveau de l'arbre de mesures (méthode appelée quand l'arbre est déployé)
    Public Sub Charger_Groupes_1er_niveau(ByVal p_Charger_Mesures_Typees As Boolean, p_Charger_Mesures_Generiques_Exercices As Boolean)

        Me.SuspendLayout()

        _Charger_Mesures_Typees = p_Charger_Mesures_Typees
        ' Exactly one kind is loaded: generic is the opposite of typed.
        _Charger_Mesures_Generiques = Not p_Charger_Mesures_Typees
        _Charger_Mesures_Pourcentage = True

        'Filtrage sur les mesures
        Dim endClientDataview As New DataView(_dt_MesureRef)
        endClientDataview.RowFilter = Mesure_Construire_Filtre_Type_ou_Generique()

        _dt_MesureTvw = New Common.dsCubeConfig.dtCubeMesureDataTable
        _dt_MesureTvw.Merge(endClientDataview.ToTable)

        'Chargement de la sélection, variable utilisée par le contrôle pere pour plusieurs select/unselect
        Me.SelectedNodesList.Clear()

        Me.Nodes.Clear()

        ' In typed mode the "mesgen" groups are still scanned. Mesure_Chercher_Existance drops any
        ' group that holds no measure passing the typed filter.
        If p_Charger_Mesures_Typees Then
            'Création du node Mesures du cube (Kpis) et chargement du 1er niveau
            Me.Mesure_Charger_Treeview_1er_Niveau_Type(Me.Nodes, "mes")

            'Création du node mesures génériques et chargement du 1er niveau
            Me.Mesure_Charger_Treeview_1er_Niveau_Type(Me.Nodes, "mesgen")
        Else
            'Création du node mesures génériques et chargement du 1er niveau
            Me.Mesure_Charger_Treeview_1er_Niveau_Generique(Me.Nodes, "mesgen", p_Charger_Mesures_Generiques_Exercices)
        End If

        Me.Sort()
        Me.ResumeLayout()
    End Sub

    'Charge un groupe/sous-groupe de l'arbre de mesures (méthode appelée quand l'arbre est déployé et qu'un Node est cliqué)
    Public Sub Charger_Mesures_Groupe(ByVal p_Groupe As String, p_Charger_Mesures_Typees As Boolean, p_Charger_Mesures_Generiques As Boolean)

        Me.SuspendLayout()

        'Filtre d'affichage sur les mesures, selon les options passées en paramètre
        _Charger_Mesures_Typees = p_Charger_Mesures_Typees
        _Charger_Mesures_Generiques = p_Charger_Mesures_Generiques
        _Charger_Mesures_Pourcentage = True

        Dim endClientDataview As New DataView(_dt_MesureRef) 'cloner les enregistrements du schéma dans un Dataview pour filtrer et trier
        endClientDataview.RowFilter = Mesure_Construire_Filtre_Type_ou_Generique() 'Filtrer sur les mesures selon les options passées en paramètre

        _dt_MesureTvw = New Common.dsCubeConfig.dtCubeMesureDataTable
        _dt_MesureTvw.Merge(endClientDataview.ToTable)

        'Chargement de la sélection, variable utilisée par le contrôle pere pour plusieurs select/unselect
        Me.SelectedNodesList.Clear()

        'Chargement des mesures du cube (KPIs & mesures génériques)
        Me.Nodes.Clear()
        ' The children of p_Groupe become root nodes. Subgroups with no filtered measure are
        ' removed.
        Mesure_Charger_Treeview_Groupe(Me.Nodes, p_Groupe) 'Créer l'arbo sous le root node

        Me.Sort()
        Me.ResumeLayout()
    End Sub

    Public Function IsSelectedNode_Mesure() As Boolean
        ' This relies on every measure index being 4 or more and every group index being below 4.
        If Me.SelectedNode IsNot Nothing AndAlso Me.SelectedNode.ImageIndex >= ctIndex_Mesure_Typ_Std Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Sub Deployer_Groupe_Mesure(ByVal p_NodeName As String)
        Dim l_Tab() As TreeNode

        ' Find searches the whole tree and the first match is used.
        l_Tab = Me.Nodes.Find(p_NodeName, True)

        If l_Tab.Length > 0 AndAlso l_Tab(0).Parent IsNot Nothing Then
            ' Recursing before Expand opens the outermost ancestor first. The recursion stops at a
            ' root, whose Parent is Nothing.
            Deployer_Groupe_Mesure(l_Tab(0).Parent.Name)

            l_Tab(0).Parent.Expand()
        End If
    End Sub

    Public Sub Selectionner_Mesure(ByVal p_FieldName As String)
        Dim l_Tab() As TreeNode
        Dim l_Node As TreeNode

        l_Tab = Me.Nodes.Find(p_FieldName, True)
        If l_Tab.Length > 0 Then
            l_Node = l_Tab(0)

            Me.SelectedNode = l_Node
            If l_Node.Parent IsNot Nothing Then
                l_Node.Parent.Expand()
            End If
        End If
    End Sub

    Public Sub Mesure_Selectionner_Groupe_1er_Niveau(ByVal p_FieldName As String)
        Dim l_DrMesTvw As Common.dsCubeConfig.dtCubeMesureRow = Nothing
        Dim l_GroupName As String = ""
        Dim l_node_root As TreeNode

        ' If the FieldName is absent, the group name stays empty, no root matches, and the
        ' selection is unchanged.
        l_DrMesTvw = _dt_MesureTvw.FindByFieldName(p_FieldName)

        If l_DrMesTvw IsNot Nothing Then
            l_GroupName = Mesure_Get_Groupe_1er_Niveau(l_DrMesTvw.GroupName, "")
        End If

        For Each l_node_root In Me.Nodes
            If l_node_root.Name = l_GroupName Then
                Me.SelectedNode = l_node_root
            End If
        Next
    End Sub

#End Region


#Region "Methodes privées"
    Private Function Mesure_Construire_Filtre_Type_ou_Generique() As String
        Dim l_Filtre As String = ""

        ' Generic takes precedence when both flags are True. Both False gives an empty filter,
        ' which keeps every measure.
        If _Charger_Mesures_Generiques Then
            l_Filtre = "(FieldName LIKE 'mesure_gen*' OR FieldName LIKE 'mesure_calc_gen*')"
        ElseIf _Charger_Mesures_Typees Then
            l_Filtre = "(FieldName NOT LIKE 'mesure_gen*' AND FieldName NOT LIKE 'mesure_calc_gen*')"
        End If

        Return l_Filtre
    End Function

    ''' <summary>
    ''' Builds the subtree under p_GroupName depth-first. It returns True when p_GroupName has no
    ''' direct measure.
    ''' </summary>
    Private Function Mesure_Charger_Treeview_Groupe(ByVal p_ColNodes As TreeNodeCollection, ByVal p_GroupName As String) As Boolean
        Dim l_Tab() As Common.dsCubeSchema.dtCubeGroupeRow
        Dim l_DrGroupe As Common.dsCubeSchema.dtCubeGroupeRow
        Dim l_Node As TreeNode
        Dim l_MesureExisteDansGroupeAvecFilterSpe As Boolean

        'Création des sous-groupes (appels récursifs).
        l_Tab = _dt_Groupe.Select("isnull(parentname,'')='" & p_GroupName & "'", "position")
        For Each l_DrGroupe In l_Tab
            l_Node = p_ColNodes.Add(l_DrGroupe.GroupName, l_DrGroupe.LongName)
            l_Node.Tag = l_DrGroupe.Position

            ' The recursion must run before the count test, because a group counts as empty only
            ' once its whole subtree is built.
            l_MesureExisteDansGroupeAvecFilterSpe = Mesure_Charger_Treeview_Groupe(l_Node.Nodes, l_DrGroupe.GroupName)

            'Si la branche ne contient aucune mesure pour le filtre spécifié, dégager le groupe de la treeview et ne pas afficher, même s'il s'agit d'un groupe standard
            If l_Node.Nodes.Count = 0 Then
                p_ColNodes.Remove(l_Node)
            Else
                ' A branch holding only subgroups opens. A branch with direct measures stays
                ' collapsed.
                If l_MesureExisteDansGroupeAvecFilterSpe Then
                    l_Node.Expand()
                    l_Node.ImageIndex = IIf(l_DrGroupe.Standard, ctIndex_Groupe_Std_Deploye, ctIndex_Groupe_Spe_Deploye)
                    l_Node.SelectedImageIndex = l_Node.ImageIndex
                Else
                    l_Node.Collapse()
                    l_Node.ImageIndex = IIf(l_DrGroupe.Standard, ctIndex_Groupe_Std_Reduit, ctIndex_Groupe_Spe_Reduit)
                    l_Node.SelectedImageIndex = l_Node.ImageIndex
                End If
            End If

        Next

        'Créer les mesures directes sous la branche
        Return Mesure_Charger_Treeview_Mesure(p_ColNodes, p_GroupName)
    End Function

    ''' <summary>
    ''' Same walk as Mesure_Charger_Treeview_Groupe, but empty groups are kept. Expansion follows
    ''' the picker group and the two fixed group names.
    ''' </summary>
    Private Function Mesure_Charger_Treeview_Groupe_Gestion(ByVal p_ColNodes As TreeNodeCollection, ByVal p_GroupName As String) As Boolean
        Dim l_Tab() As Common.dsMesureConfig.dtGroupeRow
        Dim l_DrGroupe As Common.dsMesureConfig.dtGroupeRow
        Dim l_Node As TreeNode
        Dim l_Expandre_Arbre As Boolean
        Dim l_Initialiser_Visu_Groupe As Boolean

        'Création des sous-groupes (appels récursifs).
        l_Tab = _dt_GroupeConfig.Select("isnull(parentname,'')='" & p_GroupName & "'", "position")
        For Each l_DrGroupe In l_Tab
            l_Node = p_ColNodes.Add(l_DrGroupe.GroupName, l_DrGroupe.LongName)
            l_Node.Tag = l_DrGroupe.Position

            l_Expandre_Arbre = Me.Mesure_Charger_Treeview_Groupe_Gestion(l_Node.Nodes, l_DrGroupe.GroupName)
            If l_DrGroupe.GroupName = Me._Picker_GroupName Then
                Me.SelectedNode = l_Node
                l_Initialiser_Visu_Groupe = True
            End If


            ' "mes_div" and "mesgen_div" are always shown expanded.
            If l_Expandre_Arbre OrElse l_DrGroupe.GroupName = "mes_div" OrElse l_DrGroupe.GroupName = "mesgen_div" OrElse l_DrGroupe.GroupName = _Picker_GroupName Then
                l_Node.Expand()
                l_Node.ImageIndex = IIf(l_DrGroupe.Standard, ctIndex_Groupe_Std_Deploye, ctIndex_Groupe_Spe_Deploye)
            Else
                l_Node.Collapse()
                l_Node.ImageIndex = IIf(l_DrGroupe.Standard, ctIndex_Groupe_Std_Reduit, ctIndex_Groupe_Spe_Reduit)
            End If
            l_Node.SelectedImageIndex = l_Node.ImageIndex
        Next

        ' True when this level has no direct measure or directly holds the picker group. This
        ' makes the caller expand the node holding this level.
        If Mesure_Charger_Treeview_Mesure(p_ColNodes, p_GroupName) Then
            Return True
        Else
            Return l_Initialiser_Visu_Groupe
        End If
    End Function

    ''' <summary>
    ''' Walks up the parents and returns the ancestor just below a group that has no parent or no
    ''' row. Example: for mes &gt; A &gt; B with a measure in B, calls go (B,"") -&gt; (A,B) -&gt;
    ''' (mes,A) and return "A". A measure placed directly in "mes" gives "".
    ''' </summary>
    Private Function Mesure_Get_Groupe_1er_Niveau(ByVal p_ParentName As String, ByVal p_GroupName As String) As String
        Dim l_DrGp As Common.dsCubeSchema.dtCubeGroupeRow

        l_DrGp = _dt_Groupe.FindByGroupName(p_ParentName)
        If l_DrGp Is Nothing Then
            Return p_GroupName
        ElseIf l_DrGp.ParentName.Length = 0 Then
            Return p_GroupName
        Else
            Return Mesure_Get_Groupe_1er_Niveau(l_DrGp.ParentName, l_DrGp.GroupName)
        End If
    End Function

    ''' <summary>Charge le premier niveau de l'arbre de mesures (repliée)
    ''' </summary>
    ''' <param name="p_ColNodes">Collection de Nodes qui reçoivent les branches de l'arbre de mesures</param>
    ''' <param name="p_GroupName">Nom du groupe à charger</param>
    Private Sub Mesure_Charger_Treeview_1er_Niveau_Type(ByVal p_ColNodes As TreeNodeCollection, ByVal p_GroupName As String)
        Dim l_Tab() As Common.dsCubeSchema.dtCubeGroupeRow
        Dim l_DrGp As Common.dsCubeSchema.dtCubeGroupeRow
        Dim l_Node As TreeNode
        Dim l_MinPosition As Integer = Integer.MaxValue

        Dim l_Filtre_Where As String = "isnull(parentname,'')='" & p_GroupName & "'"

        'Création des sous-groupes
        l_Tab = _dt_Groupe.Select(l_Filtre_Where, _dt_Groupe.PositionColumn.ColumnName)
        For Each l_DrGp In l_Tab
            ' A group is shown only if its subtree holds at least one measure that passes the
            ' current filter.
            If Mesure_Chercher_Existance(l_DrGp.GroupName) Then
                l_Node = p_ColNodes.Add(l_DrGp.GroupName, l_DrGp.LongName)
                l_Node.Tag = l_DrGp.Position

                l_Node.Collapse()

                l_Node.ImageIndex = IIf(l_DrGp.Standard, ctIndex_Groupe_Std_Reduit, ctIndex_Groupe_Spe_Reduit)
                l_Node.SelectedImageIndex = l_Node.ImageIndex

                ' The rows are sorted by Position, so the first group added becomes selected. The
                ' strict < keeps the first of equal positions.
                If l_DrGp.Position < l_MinPosition Then
                    l_MinPosition = l_DrGp.Position
                    Me.SelectedNode = l_Node
                End If
            End If

        Next
    End Sub


    ''' <summary>Charge le premier niveau de l'arbre de mesures (repliée)
    ''' </summary>
    ''' <param name="p_ColNodes">Collection de Nodes qui reçoivent les branches de l'arbre de mesures</param>
    ''' <param name="p_GroupName">Nom du groupe à charger</param>
    ''' <param name="p_Charger_Mesures_Generiques_Exercices">Les mesures sont soit typées, soit génériques de type Exercices ou normales sachant qu''en agenda, les mesures génériques exercices ne sont pas charger</param>
    Private Sub Mesure_Charger_Treeview_1er_Niveau_Generique(ByVal p_ColNodes As TreeNodeCollection, ByVal p_GroupName As String, ByVal p_Charger_Mesures_Generiques_Exercices As Boolean)
        Dim l_Tab() As Common.dsCubeSchema.dtCubeGroupeRow
        Dim l_DrGp As Common.dsCubeSchema.dtCubeGroupeRow
        Dim l_Node As TreeNode
        Dim l_MinPosition As Integer = Integer.MaxValue

        Dim l_Filtre_Where As String = "isnull(parentname,'')='" & p_GroupName & "'"
        If p_Charger_Mesures_Generiques_Exercices Then
            ' In DataColumn LIKE only * and % are wildcards, so "_" is literal. When the flag is
            ' True, groups containing "_an_" are dropped; when it is False, groups containing
            ' "_ex_" are dropped.
            l_Filtre_Where &= " AND GroupName not like '*_an_*'" 'charger les mesures génériques d'exercices
        Else
            l_Filtre_Where &= " AND GroupName not like '*_ex_*'" 'charger les mesures génériques NON pas d'exercices
        End If

        'Création des sous-groupes
        l_Tab = _dt_Groupe.Select(l_Filtre_Where, _dt_Groupe.PositionColumn.ColumnName)
        ' Unlike the typed loader, groups are added without checking that they contain measures.
        For Each l_DrGp In l_Tab
            l_Node = p_ColNodes.Add(l_DrGp.GroupName, l_DrGp.LongName)
            l_Node.Tag = l_DrGp.Position
            l_Node.Collapse()
            l_Node.ImageIndex = IIf(l_DrGp.Standard, ctIndex_Groupe_Std_Reduit, ctIndex_Groupe_Spe_Reduit)
            l_Node.SelectedImageIndex = l_Node.ImageIndex

            If l_DrGp.Position < l_MinPosition Then
                l_MinPosition = l_DrGp.Position
                Me.SelectedNode = l_Node
            End If

        Next
    End Sub

    ''' <summary>
    ''' True as soon as any subgroup, at any depth, or the group itself holds a row of
    ''' _dt_MesureTvw.
    ''' </summary>
    Private Function Mesure_Chercher_Existance(ByVal p_GroupName As String) As Boolean
        Dim l_Tab() As Common.dsCubeSchema.dtCubeGroupeRow
        Dim l_DrGp As Common.dsCubeSchema.dtCubeGroupeRow
        Dim l_DrMes() As Common.dsCubeConfig.dtCubeMesureRow

        'Chercher les sous-groupes
        l_Tab = _dt_Groupe.Select("isnull(parentname,'')='" & p_GroupName & "'", "position")
        For Each l_DrGp In l_Tab
            If Mesure_Chercher_Existance(l_DrGp.GroupName) Then
                Return True
            End If
        Next

        'Chercher les mesures directes
        l_DrMes = _dt_MesureTvw.Select("isnull(groupname,'')='" & p_GroupName & "'", "PositionDispo")
        Return l_DrMes.Length > 0
    End Function

    ''' <summary>
    ''' Adds the direct measures of p_GroupName. It returns True only when there are none, because
    ''' l_Return stays False.
    ''' </summary>
    Private Function Mesure_Charger_Treeview_Mesure(ByVal p_ColNodes As TreeNodeCollection, ByVal p_GroupName As String) As Boolean
        Dim l_Tab() As Common.dsCubeConfig.dtCubeMesureRow
        Dim l_DrMes As Common.dsCubeConfig.dtCubeMesureRow
        Dim l_Node As TreeNode
        Dim l_Return As Boolean 'True = définir le groupe contenant la mesure comme groupe sélectionné afin qu'il soit déployé à l'affichage

        l_Tab = _dt_MesureTvw.Select("isnull(groupname,'')='" & p_GroupName & "'", "PositionDispo")

        l_Return = False

        For Each l_DrMes In l_Tab
            l_Node = p_ColNodes.Add(l_DrMes.FieldName, l_DrMes.CondensedLongName)
            ' PositionDispo orders measures among their siblings through the sorter.
            l_Node.Tag = l_DrMes.PositionDispo
            If l_DrMes.Generic Then
                l_Node.ImageIndex = IIf(l_DrMes.Standard, ctIndex_Mesure_Gen_Std, ctIndex_Mesure_Gen_Spe)
            Else
                l_Node.ImageIndex = IIf(l_DrMes.Standard, ctIndex_Mesure_Typ_Std, ctIndex_Mesure_Typ_Spe)
            End If
            l_Node.SelectedImageIndex = l_Node.ImageIndex

            ' The tooltip shows the FieldName, which is also the node key.
            l_Node.ToolTipText = l_DrMes.FieldName
        Next

        If l_Tab.Length = 0 Then
            Return True 'groupe ne contenant aucune mesure directe, potentiellement le groupe de la mesure sélectionnée contenant des sous-groupes
        Else
            Return l_Return
        End If
    End Function

    ''' <summary>
    ''' Returns Nothing when no node named GroupName is in the tree, for example after a first-level
    ''' load. The tree is re-sorted either way.
    ''' </summary>
    Public Function Ajouter_Node(ByVal p_row_Mesure As Common.dsMesureConfig.dtMesureRow) As TreeNode
        Dim l_node_Gp() As TreeNode
        Dim l_node_Mes As TreeNode
        Dim l_Retour As TreeNode = Nothing

        Me.SuspendLayout()

        l_node_Gp = Me.Nodes.Find(p_row_Mesure.GroupName, True)

        If l_node_Gp.Length > 0 Then
            l_node_Mes = l_node_Gp(0).Nodes.Add(p_row_Mesure.FieldName, p_row_Mesure.LongName)
            ' The Tag here comes from Position, while loaded measures use PositionDispo.
            l_node_Mes.Tag = p_row_Mesure.Position
            If p_row_Mesure.Generic Then
                l_node_Mes.ImageIndex = IIf(p_row_Mesure.Standard, ctIndex_Mesure_Gen_Std, ctIndex_Mesure_Gen_Spe)
            Else
                l_node_Mes.ImageIndex = IIf(p_row_Mesure.Standard, ctIndex_Mesure_Typ_Std, ctIndex_Mesure_Typ_Spe)
            End If
            l_node_Mes.SelectedImageIndex = l_node_Mes.ImageIndex

            l_node_Mes.ToolTipText = p_row_Mesure.FieldName

            l_Retour = l_node_Mes
        End If

        Me.Sort()
        Me.ResumeLayout()

        Return l_Retour
    End Function

    Public Function Get_SelectedNodeNames() As List(Of String)

        Dim l_Node As TreeNode
        Dim l_Tab As New List(Of String)
        ' Nodes are taken in ascending Val(Tag) order, each selected node once; equal positions
        ' keep their selection order.
        'careful here that the treeview control may select twice a same node
        For Each l_Node In Me.SelectedNodesList.Distinct().OrderBy(Function(n As TreeNode) CInt(Val(n.Tag)))
            Me.f_Ajouter_Node_Table_Selection(l_Tab, l_Node)
        Next

        Return l_Tab
    End Function

    Private Sub f_Ajouter_Node_Table_Selection(ByRef p_Tab As List(Of String), ByVal p_Node As TreeNode)
        Dim l_node_Fils As TreeNode

        ' A group expands into its leaf names. A node with no children counts as a leaf, so an
        ' empty group yields its own name.
        If p_Node.GetNodeCount(True) > 0 Then
            For Each l_node_Fils In p_Node.Nodes
                Me.f_Ajouter_Node_Table_Selection(p_Tab, l_node_Fils)
            Next
        ElseIf Not p_Tab.Contains(p_Node.Name) Then
            p_Tab.Add(p_Node.Name)
        End If
    End Sub

#End Region


#Region "Comparer de nodes pour trier les mesures"

    Public Class CtlTreeViewMesures_NodeSorter
        Implements System.Collections.IComparer
        ''' <summary>
        ''' Must equal ctIndex_Mesure_Typ_Std in the outer class. Lower indexes are groups.
        ''' </summary>
        Private Const _cIndex_Mesure_Std As Integer = 4

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare

            Dim objNodeX As TreeNode = DirectCast(x, TreeNode)
            Dim objNodeY As TreeNode = DirectCast(y, TreeNode)

            If objNodeX.ImageIndex < _cIndex_Mesure_Std AndAlso objNodeY.ImageIndex >= _cIndex_Mesure_Std Then
                Return -1 'les Groupes toujours avant les mesures
            ElseIf objNodeX.ImageIndex >= _cIndex_Mesure_Std AndAlso objNodeY.ImageIndex < _cIndex_Mesure_Std Then
                Return 1
            Else
                ' Val turns the root Tags "1" and "2" into numbers, so "mes" sorts before
                ' "mesgen". A non-numeric Tag counts as 0; equal values return 0.
                Return Val(objNodeX.Tag).CompareTo(Val(objNodeY.Tag))
            End If
        End Function

    End Class

#End Region

End Class
