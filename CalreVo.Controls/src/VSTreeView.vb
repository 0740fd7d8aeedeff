''' <summary>
''' Multi-selection is shown by painting BackColor and ForeColor, not by native selection. Each
''' highlighted node's former back colour is saved under its FullPath, so two nodes with the same
''' path share one entry.
''' </summary>
Public Class VSTreeView
    Inherits TreeView

    Protected Overrides Sub Dispose(disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub


    Sub New()
        MyBase.New
        InitializeComponent 
    End Sub

#Region "Selection multiple"

#Region "Properties"

    'Objet dans lequel sont empilés les objets TreeNode défini comme sélectionnés
    Private m_SelectedNodesList As List(Of TreeNode)
    Private m_EnableMultiSelection As Boolean
    Private m_LastSelectedNode As TreeNode
    Private m_InSelectedNodeSetter As Boolean

    'Dictionnaire contenant les couleurs de backcolor initiales des nodes sélectionnés
    ' Cela per^pet, lors de la diselection, de restaurer les propriétés initiales des nodes
    Private m_FormerNodesBackColor As Dictionary(Of String, Drawing.Color)

    Private Sub InitializeComponent 
        'Initialisation de la liste nécessaire à la multi selection.
        m_SelectedNodesList = New List(Of TreeNode)
        m_FormerNodesBackColor = New Dictionary(Of String, Color)

        Me.m_EnableMultiSelection = False

    End Sub

    ''' <summary>
    ''' Liste des objets TreeNode sélectionnés
    ''' </summary>
    ''' <remarks>Aucune vérification n'est effectuée sur la pertinence des 
    ''' objets TreeNode passés en paramètre.</remarks>
    Public Property SelectedNodesList() As List(Of TreeNode)
        Get
            ' This is the live list. Adding to or removing from it directly repaints nothing until
            ' the next selection change.
            Return m_SelectedNodesList
        End Get
        Set(ByVal value As List(Of TreeNode))

            ' Colours must be restored from the old list before it is replaced, or its nodes would
            ' keep the highlight.
            f_RemovePaintFromNodes()

            'première chose à faire: 
            ' 1- on supprime les elements visuels liés à la selectionné
            ' 2- on remplace la liste en cours par
            ' celle passée en parametre



            m_SelectedNodesList = value
            'dernière chose à faire une fois l'objet mis en place:
            ' 3- on dessine les nouvelles elements pour la selection.


            f_PaintSelectedNodes()
        End Set
    End Property

    ''' <summary>
    ''' Autorise la multi-sélection de nodes.
    ''' </summary>
    <System.ComponentModel.Category("Special"), System.ComponentModel.Description("Autorise la multi-sélection de nodes."), System.ComponentModel.DefaultValue(False)> Public Property EnableMultiSelection() As Boolean
        Get
            Return Me.m_EnableMultiSelection
        End Get
        Set(ByVal value As Boolean)
            Me.m_EnableMultiSelection = value
        End Set
    End Property


    ''' <summary>
    ''' Sélection directe du Node, en cachant la propriété de la classe parent.
    ''' </summary>
    Public Shadows Property SelectedNode() As TreeNode
        Get 
            'Renvoi du node passé par mise en parametre directe
            Return MyBase.SelectedNode
        End Get
        Set(ByVal value As TreeNode)

            'Donne d'abord le focus à la nouvelle sélection.
            Me.m_InSelectedNodeSetter = True
            Try
                MyBase.SelectedNode = value
            Finally
                Me.m_InSelectedNodeSetter = False
            End Try
            Me.m_LastSelectedNode = value

            'Boleéne adonnance nos tests ( pour éviter un affreux chainon sous Vs )
            Dim ValueExistInSelectedNodesList As Boolean = Me.m_SelectedNodesList.Contains(value)

            'Si la valeur passée EXISTE déjà dans la selection, rien d'autre à faire
            If ValueExistInSelectedNodesList Then
                ' The base selection has already moved, but the highlighted set stays as it is and
                ' nothing is repainted.
                Return
            End If

            'Réinitialisation des backcolors des Nodes sélectionnés
            Me.f_RemovePaintFromNodes()

            ' In single mode the new node replaces the whole selection. In multi mode it joins the
            ' nodes already selected.
            If Not Me.m_EnableMultiSelection Then
                Me.m_SelectedNodesList.Clear()
            End If

            ' Nothing clears the base selection. In single mode it leaves the list empty.
            If Not value Is Nothing Then
                Me.m_SelectedNodesList.Add(value)
            End If


            'Puis on affiche les Nodes à sélectionner
            Me.f_PaintSelectedNodes()
        End Set
    End Property

    'Attribue directement, pour un node precis, une nouvelle backcolor, et gere le bug interne Controls.Treeview / Selectednodes
    ' !!!! ne fonctionne que si le node a déjà été défini, une fois, sélectionné !!!!
    Public Sub SetNodeBackColor(ByRef p_Node As TreeNode, ByVal p_BackColor As Color)

        ' A node that is highlighted now has a saved colour. The new colour replaces that saved
        ' colour, so it shows when the node is deselected and the highlight stays meanwhile.
        If Not p_Node.TreeView Is Nothing Then
            ' The saved colour is keyed by FullPath. If a highlighted node is renamed or moved, no
            ' entry is found, and it gets the control's BackColor when deselected.
            If Me.m_FormerNodesBackColor.ContainsKey(p_Node.FullPath) Then
                Me.m_FormerNodesBackColor(p_Node.FullPath) = p_BackColor
                Return
            End If
        End If

        p_Node.BackColor = p_BackColor

        p_Node.ForeColor = Me.ForeColor
    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' Sélectionne le premier noeud trouvé avec la valeur supplée
    ''' </summary>
    ''' <param name="p_TagValue">Valeur à rechercher</param>
    ''' <remarks>Si plus d'un noeud contient la valeur 
    ''' recherchée, seul le premier trouvé sera sélectionné.</remarks>
    Public Sub SelectNodeByTag(ByVal p_TagValue As String)
        ' Under late binding a non-zero Length counts as True, so any non-empty tag is searched
        ' for. An empty tag clears the selection.
        If p_TagValue.Length Then
            ' If no node matches, the search returns Nothing, which clears the selection.
            Me.SelectedNode = Me.f_FindNodeByTag(Me.Nodes, p_TagValue)
        Else
            Me.SelectedNode = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Depth-first search that checks a node before its children, so the first match in display
    ''' order wins. Tag is compared with the VB = operator.
    ''' </summary>
    Private Function f_FindNodeByTag(ByVal p_Nodes As TreeNodeCollection, _
                                          ByVal p_TagValue As String) As TreeNode
        Dim oReturn As TreeNode = Nothing
        For Each oNode As TreeNode In p_Nodes
            If oNode.Tag = p_TagValue Then
                oReturn = oNode
                Exit For
            Else
                oReturn = f_FindNodeByTag(oNode.Nodes, p_TagValue)
                If Not oReturn Is Nothing Then Exit For
            End If
        Next
        Return oReturn
    End Function

#End Region

#Region "Events"

    'Ajout des éléments avant changement de sélection
    Protected Overrides Sub OnBeforeSelect(ByVal e As TreeViewCancelEventArgs)
        MyBase.OnBeforeSelect(e)

        'Bollean pour le CTRL forcé
        Dim CtrlDown As Boolean = (Control.ModifierKeys = Keys.Control)
        'bloquage du méchant chainon
        Dim ExistInSelectedNodesList As Boolean = m_SelectedNodesList.Contains(e.Node)

        ' Ctrl must be the only modifier. Ctrl-clicking a node already in the list cancels the
        ' native selection and deselects that node instead, whether or not multi-selection is on.
        If CtrlDown And ExistInSelectedNodesList Then
            e.Cancel = True

            Me.SuspendLayout()

            'Suppression si déjà sélectionné, dans le cas d'un CtrlDown
            f_RemovePaintFromNodes()
            m_SelectedNodesList.Remove(e.Node)
            f_PaintSelectedNodes()

            Me.ResumeLayout()

            ' With no anchor left, a following Shift-click falls back to a single selection.
            Me.m_LastSelectedNode = Nothing
        End If

    End Sub


    Protected Overrides Sub OnAfterSelect(ByVal e As TreeViewEventArgs)
        MyBase.OnAfterSelect(e)
        If Me.m_InSelectedNodeSetter Then Return

        'Récupération des status CTRL / SHIFT des touches.
        Dim CtrlDown As Boolean = (Control.ModifierKeys = Keys.Control)
        ' Both tests are exact, so Ctrl+Shift together matches neither and acts as a plain click.
        Dim ShiftDown As Boolean = (Control.ModifierKeys = Keys.Shift)

        Me.SuspendLayout()

        'Si le mode sélection multiple est actif
        If CtrlDown AndAlso Me.m_EnableMultiSelection Then

            Dim ExistInSelectedNodesList As Boolean = m_SelectedNodesList.Contains(e.Node)

            If Not ExistInSelectedNodesList Then

                ' This node becomes the anchor for a following Shift range.
                Me.m_SelectedNodesList.Add(e.Node)

                'affectation du Node comme entrée pour les selection+shift eventuelles
                Me.m_LastSelectedNode = e.Node
            Else

                'Suppression des nodes sélectionnés
                f_RemovePaintFromNodes()

                Me.m_SelectedNodesList.Remove(e.Node)
                Me.m_LastSelectedNode = Nothing
            End If

        ElseIf ShiftDown AndAlso Me.m_EnableMultiSelection AndAlso Not Me.m_LastSelectedNode Is Nothing AndAlso _
               (Me.m_LastSelectedNode.Parent Is Nothing AndAlso e.Node.Parent Is Nothing OrElse _
                Not Me.m_LastSelectedNode.Parent Is Nothing AndAlso Me.m_LastSelectedNode.Parent.Nodes.Contains(e.Node)) Then

            'Tant qu'il est au même niveau ...
            Dim CurrentNode As TreeNode = Me.m_LastSelectedNode
            ' A range is taken only between siblings: both nodes at root level, or the clicked
            ' node under the anchor's parent. Anything else is handled as a plain click below.
            Dim oLastNode As TreeNode = e.Node
            Dim iStart As Integer = CurrentNode.Index
            Dim iEnd As Integer = oLastNode.Index

            Dim oNextNode As TreeNode

            ' The walk can only go forward through NextNode, so the ends are swapped. For example,
            ' anchor at index 5 and click at index 2 walks 2 to 5 and adds four nodes.
            If iEnd < iStart Then
                oNextNode = CurrentNode
                CurrentNode = oLastNode
                oLastNode = oNextNode
                iStart = CurrentNode.Index
                iEnd = oLastNode.Index
            End If

            'Parcours des nodes et insertion dans la liste
            oNextNode = CurrentNode
            While (iStart <= iEnd)
                ' Nodes already selected are skipped, so overlapping ranges never duplicate an
                ' entry. A range only adds and never deselects.
                If Not Me.m_SelectedNodesList.Contains(oNextNode) Then Me.m_SelectedNodesList.Add(oNextNode)
                oNextNode = oNextNode.NextNode
                iStart += 1
            End While

            'Affectation du node à sélectionner
            Me.m_LastSelectedNode = e.Node
        Else
            'Suppression des nodes sélectionnés
            f_RemovePaintFromNodes()

            Me.m_SelectedNodesList.Clear()
            Me.m_SelectedNodesList.Add(e.Node)
            Me.m_LastSelectedNode = e.Node
            ' The list already holds e.Node, so the shadowed setter only sets the base property
            ' and returns without painting again.
            Me.SelectedNode = e.Node
        End If

        'Puis on affiche les Nodes à sélectionner
        Me.f_PaintSelectedNodes()
        Me.ResumeLayout()
    End Sub

#End Region

#Region "Private"

    ''' <summary>
    ''' Affichage des objets présents dans la sélection
    ''' </summary>
    Protected Sub f_PaintSelectedNodes()

        'Visualisation des objets TreeNodes sélectionnés
        For Each oNode As TreeNode In Me.m_SelectedNodesList
            If Not oNode.TreeView Is Nothing Then
                ' A colour is saved only once. A node that stays highlighted keeps its
                ' pre-highlight colour rather than having Highlight saved over it.
                If Not Me.m_FormerNodesBackColor.ContainsKey(oNode.FullPath) Then Me.m_FormerNodesBackColor.Add(oNode.FullPath, oNode.BackColor)
            End If

            oNode.BackColor = SystemColors.Highlight
            oNode.ForeColor = SystemColors.HighlightText
        Next

    End Sub

    ''' <summary>
    ''' Réinitialise les éléments entropys à la baisse pour les nodes
    ''' </summary>
    Protected Sub f_RemovePaintFromNodes()

        For Each oNode As TreeNode In Me.m_SelectedNodesList
            If Not oNode.TreeView Is Nothing Then
                ' BackColor is passed ByRef, so VB copies the saved colour back into the property
                ' when the lookup succeeds.
                If Not Me.m_FormerNodesBackColor.TryGetValue(oNode.FullPath, oNode.BackColor) Then
                    oNode.BackColor = Me.BackColor
                End If
            End If

            oNode.ForeColor = Me.ForeColor
        Next

        ' Only currently painted nodes have saved colours. Every restore clears them, and the next
        ' paint saves them again.
        Me.m_FormerNodesBackColor.Clear()
    End Sub

#End Region

#End Region
End Class
