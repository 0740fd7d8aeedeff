Imports System.ComponentModel
Imports System.Runtime.InteropServices

''' <summary>
''' TriStateTreeView allows a third undetermined state.
''' </summary>
Partial Public Class VSTriStateTreeview
    Inherits TreeView

#Region "DllImports"
    <DllImport("user32.dll", EntryPoint:="SendMessage", CharSet:=CharSet.Auto)> Private Shared Function SendMessage( _
        ByVal handle As IntPtr, _
        ByVal Msg As TreeViewMessage, _
        ByVal wParam As Integer, _
        ByRef lParam As HitTestInfo2) _
    As Integer
    End Function
#End Region

#Region "Flags(Enumerations)"
    ''' <summary>
    ''' Hit test result flags of the treeview.
    ''' </summary>
    <Flags()> Private Enum HitTestFlags As Integer
        Nowhere = 1
        OnItemIcon = 2
        OnItemLabel = 4
        OnItemIndent = 8
        OnItemButton = 16
        OnItemRight = 32
        OnItemStateIcon = 64
        OnItem = 70
        Above = 256
        Below = 512
        ToRight = 1024
        ToLeft = 2048
    End Enum

    ''' <summary>
    ''' Treeview messages.
    ''' </summary>
    Private Enum TreeViewMessage As Integer
        HitTest = &H1100
        HitTestAlt = &H1111
    End Enum
#End Region

#Region "Callable structures"
    ''<summary>
    ''Hit test structure to be used in P/Invoke calls.
    ''</summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> Private Structure HitTestInfo2
        ''' <summary>
        ''' Point to test
        ''' </summary>
        Public Location As Point
        ''' <summary>
        ''' Result of the hit test
        ''' </summary>
        Public Flags As HitTestFlags
        ''' <summary>
        ''' Handle of the item found
        ''' </summary>
        Public ItemHandle As IntPtr
    End Structure
#End Region

#Region "Private Variables"
    ''' <summary>
    ''' Instance for the images
    ''' </summary>
    Private m_imgLstData As ImageList
    ''' <summary>
    ''' Container for the components
    ''' </summary>
    Private components As IContainer

#End Region

#Region "Class constructor"
    Sub New()
        'New Initializations here
        InitializeComponent()

        'Set the current ImageList Component to this Control
        'so that they'll be visible
        Me.ImageList = m_imgLstData
        ' Index 1 is eCheckState.Unchecked, so nodes without their own image index show as
        ' unchecked.
        Me.ImageIndex = 1
        Me.SelectedImageIndex = 1
    End Sub

    ''' <summary>
    ''' Clean the memory up
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' components stays Nothing when no designer component was created.
        If disposing AndAlso Not components Is Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

#End Region

    ''<summary>
    ''Toggles the check state of the selected node with the Spacebar.
    ''</summary>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyDown(e)

        'In order for toggling using Spacebar, use the change
        If e.KeyCode = Keys.Space Then
            Me.ToggleCheckState(SelectedNode, TreeViewAction.ByKeyboard)
        End If
    End Sub

    ''' <summary>
    ''' The three check states are the three images of the list, in eCheckState order.
    ''' </summary>
    Private Sub InitializeComponent()
        components = New Container()
        m_imgLstData = New ImageList(components)
        m_imgLstData.ImageSize = New Size(16, 16)
        For Each state As ButtonState In New ButtonState() {ButtonState.Checked Or ButtonState.Inactive, ButtonState.Normal, ButtonState.Checked}
            Dim bmp As New Bitmap(16, 16)
            Using g As Graphics = Graphics.FromImage(bmp)
                ControlPaint.DrawCheckBox(g, New Rectangle(1, 1, 13, 13), state Or ButtonState.Flat)
            End Using
            m_imgLstData.Images.Add(bmp)
        Next
    End Sub

    ''' <summary>
    ''' A click on the check image of a node toggles it, as the Spacebar does.
    ''' </summary>
    Protected Overrides Sub OnNodeMouseClick(ByVal e As TreeNodeMouseClickEventArgs)
        MyBase.OnNodeMouseClick(e)
        If e.Button = MouseButtons.Left AndAlso e.X < e.Node.Bounds.Left Then
            Me.ToggleCheckState(e.Node, TreeViewAction.ByMouse)
        End If
    End Sub

    ''' <summary>
    ''' A checked node becomes unchecked; an unchecked or grey one becomes checked.
    ''' </summary>
    Public Sub ToggleCheckState(ByVal node As TreeNode, ByVal Action As TreeViewAction)
        If node Is Nothing Then Exit Sub
        If GetNodeCheckState(node) = eCheckState.Checked Then
            ChangeCheckState(node, eCheckState.Unchecked, Action)
        Else
            ChangeCheckState(node, eCheckState.Checked, Action)
        End If
    End Sub

    ''' <summary>
    ''' Sets the node and its subtree, then brings its ancestors in line with their children.
    ''' </summary>
    Private Sub ChangeCheckState(ByVal node As TreeNode, ByVal state As eCheckState, ByVal Action As TreeViewAction)
        InternalToggleCheckState(node, state, Action)
        CheckRecursiveDownOnParents(node.Parent)
    End Sub

    ''' <summary>
    ''' The state a node shows: its image index, or Unchecked (the control's default image) when it
    ''' has none of its own.
    ''' </summary>
    Private Function GetNodeCheckState(ByVal node As TreeNode) As eCheckState
        If node Is Nothing OrElse node.ImageIndex < 0 Then Return eCheckState.Unchecked
        Return CType(node.ImageIndex, eCheckState)
    End Function

#Region "The Helper and toggle functions"
    ''' <summary>
    ''' Sets the state of the node and of all its children, then raises the AfterCheck event.
    ''' </summary>
    Private Sub InternalToggleCheckState(ByVal node As TreeNode, ByVal state As eCheckState, ByVal Action As TreeViewAction)
        ' The check state lives in the image indexes. The eCheckState values double as positions
        ' in the ImageList.
        node.ImageIndex = state
        node.SelectedImageIndex = state

        ' the default level change
        For Each d As TreeNode In node.Nodes
            InternalToggleCheckState(d, state, Action)
        Next

        ' AfterCheck is raised children first, so a handler sees the node's whole subtree already
        ' updated.
        Dim tvStateChange As New TreeViewEventArgs(node, Action)

        ' will cause events to fire
        MyBase.OnAfterCheck(tvStateChange)
    End Sub

    ''' <summary>
    ''' Sets the image indexes representing the check state of the node.
    ''' </summary>
    Private Sub InternalSetCheckState(ByVal node As TreeNode, ByVal state As eCheckState)
        node.ImageIndex = state
        node.SelectedImageIndex = state
    End Sub

    ''' <summary>
    ''' Recomputes the state of the node from its children, then
    ''' goes on with its parent up to the root.
    ''' </summary>
    Private Sub CheckRecursiveDownOnParents(ByVal node As TreeNode)
        ' not the root node
        If node IsNot Nothing Then
            Dim state As eCheckState = GetNodeCheckState(node)
            ' run the length of the node's
            ' children
            Dim siblingState As eCheckState = GetNodeCheckState(node.FirstNode)
            For Each dNode As TreeNode In node.Nodes
                ' The parent state is the bitwise And of its children's states. Checked (2) And
                ' Checked gives 2, Unchecked (1) And Unchecked gives 1, and 2 And 1 gives 0, which
                ' is GreyChecked. Any grey child gives 0. FirstNode appears twice, which changes
                ' nothing since x And x = x.
                siblingState = siblingState And GetNodeCheckState(dNode)
            Next
            ' this will change the current node's
            ' state if it needs to track with it's
            ' children
            InternalSetCheckState(node, siblingState)
            ' The event fires only for ancestors whose state actually changed.
            If state <> siblingState Then
                OnAfterCheck(New TreeViewEventArgs(node, TreeViewAction.Unknown))
            End If
            ' go up the tree
            CheckRecursiveDownOnParents(node.Parent)
        End If
    End Sub
#End Region

    'Count of the checked leaf nodes of a TreeNode Collection
    Private Function GetCount(ByVal nodes As TreeNodeCollection) As Integer
        Dim count As Integer = 0
        For Each node As TreeNode In nodes
            ' Only leaves are counted. A parent's own state is ignored, and an empty collection
            ' gives 0.
            If node.Nodes.Count > 0 Then
                count += GetCount(node.Nodes)
            Else
                'Check if the node is Checked.
                If IsNodeChecked(node) Then
                    count += 1
                End If
            End If
        Next
        Return count
    End Function

    'Calls the Actual Count Function.
    Public Function GetNodeCheckedCount() As Integer
        Return GetCount(Me.Nodes)
    End Function

    'Returns the boolean state of check state for a node
    Public Function IsNodeChecked(ByVal node As TreeNode) As Boolean
        Dim bChecked As Boolean
        ' A node whose ImageIndex was never set (-1) counts as unchecked, even though it shows the
        ' control's default image. GreyChecked (0) never counts.
        If node.ImageIndex >= 0 Then
            bChecked = (node.ImageIndex = 2)
        Else
            bChecked = False
        End If
        Return bChecked
    End Function

    ''<summary>
    ''Manually check a node.
    ''</summary>
    Public Sub CheckNode(ByVal node As TreeNode)
        ChangeCheckState(node, eCheckState.Checked, TreeViewAction.Unknown)
    End Sub

    ''<summary>
    ''Manually uncheck a node.
    ''</summary>
    Public Sub UncheckNode(ByVal node As TreeNode)
        ChangeCheckState(node, eCheckState.Unchecked, TreeViewAction.Unknown)
    End Sub

    ''<summary>
    ''Check states of the nodes, which are also the image indexes.
    ''</summary>
    Public Enum eCheckState
        ''' <summary>
        ''' [0] Check State for a Grey Checked node
        ''' </summary>
        GreyChecked = 0 'Grey-Checked
        ''' <summary>
        ''' [1] Check State for an Unchecked node
        ''' </summary>
        Unchecked = 1 'Unchecked is 1
        ''' <summary>
        ''' [2] Check State for a Checked node.
        ''' </summary>
        Checked = 2 'Checked is 2
    End Enum

End Class
