' Lets the Windows Forms designer manage a VSOutlookBar together with the categories and buttons
' it owns. Initialize caches the bar and subscribes to selection and component-removal events, and
' Dispose unsubscribes them again. A designer verb adds categories, and removing a bar, category
' or button cascades through OnComponentRemoving. Every collection change there is bracketed by
' change notifications so the designer can undo and serialize it. GetHitTest and WndProc together
' pass mouse moves over headers, buttons and scroll areas to the bar's own tracking at design
' time, instead of the designer's default handling.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Windows.Forms.Design

Partial Friend Class OutlookBarDesigner
    Inherits ControlDesigner

    ''' <summary>
    ''' Set in Initialize; the CType there throws if the designed component is not a VSOutlookBar.
    ''' </summary>
    Private _bar As VSOutlookBar

    Public Sub New()

    End Sub
    Public Overrides Sub Initialize(ByVal component As IComponent)
        MyBase.Initialize(component)
        _bar = CType(component, VSOutlookBar)
        ' The same services are fetched again in Dispose so that these handlers can be removed
        ' with matching delegates.
        Dim selectionService As ISelectionService = CType(GetService(GetType(ISelectionService)), ISelectionService)
        Dim changeService As IComponentChangeService = CType(GetService(GetType(IComponentChangeService)), IComponentChangeService)
        AddHandler selectionService.SelectionChanged, AddressOf OnSelectionChanged
        AddHandler changeService.ComponentRemoving, AddressOf OnComponentRemoving
    End Sub

    ''' <summary>Adds a new category to the bar as one undoable designer step.</summary>
    Private Sub AddCategory(ByVal sender As Object, ByVal e As EventArgs)
        Dim host As IDesignerHost = CType(GetService(GetType(IDesignerHost)), IDesignerHost)
        Dim changeService As IComponentChangeService = CType(GetService(GetType(IComponentChangeService)), IComponentChangeService)
        Dim transaction As DesignerTransaction = host.CreateTransaction("Adding VSOutlookCategory")
        changeService.OnComponentChanging(_bar, Nothing)
        ' CreateComponent sites the category in the designer container so it is serialized, and
        ' only then is it added to the bar's Categories.
        _bar.Categories.Add(CType(host.CreateComponent(GetType(VSOutlookCategory)), VSOutlookCategory))
        changeService.OnComponentChanged(_bar, Nothing, Nothing, Nothing)
        transaction.Commit()
    End Sub

    Private Sub OnSelectionChanged(sender As Object, e As EventArgs)
        ' Repaints the whole bar whenever the designer selection changes, whichever component was
        ' selected.
        _bar.Invalidate()
    End Sub
    ''' <summary>
    ''' Runs for every component removed from the designer, not only this bar's, and each branch
    ''' checks membership first, so unrelated components fall through untouched.
    ''' </summary>
    Private Sub OnComponentRemoving(sender As Object, e As ComponentEventArgs)
        Dim changeService As IComponentChangeService = CType(GetService(GetType(IComponentChangeService)), IComponentChangeService)
        Dim host As IDesignerHost = CType(GetService(GetType(IDesignerHost)), IDesignerHost)
        Dim removedButton As VSOutlookButton = TryCast(e.Component, VSOutlookButton)
        If removedButton IsNot Nothing Then
            ' Only the first category holding the button is updated, and then the handler returns.
            For Each category As VSOutlookCategory In _bar.Categories
                If category.Buttons.Contains(removedButton) Then
                    changeService.OnComponentChanging(category, Nothing)
                    category.Buttons.Remove(removedButton)
                    changeService.OnComponentChanged(category, Nothing, Nothing, Nothing)
                    Return
                End If
            Next
        End If
        If TypeOf e.Component Is VSOutlookCategory Then
            Dim removedCategory As VSOutlookCategory = CType(e.Component, VSOutlookCategory)
            If _bar.Categories.Contains(removedCategory) Then
                ' Goes backwards because DestroyComponent re-enters this handler for the button,
                ' and its first branch removes the button from Buttons; with three buttons j
                ' visits 2, 1, 0, so each removal leaves the lower indices valid.
                For j As Integer = removedCategory.Buttons.Count - 1 To 0 Step -1
                    Dim child As VSOutlookButton = removedCategory.Buttons(j)
                    changeService.OnComponentChanging(removedCategory, Nothing)
                    host.DestroyComponent(child)
                    changeService.OnComponentChanged(removedCategory, Nothing, Nothing, Nothing)
                Next
                changeService.OnComponentChanging(_bar, Nothing)
                _bar.Categories.Remove(removedCategory)
                changeService.OnComponentChanged(_bar, Nothing, Nothing, Nothing)
                Return
            End If
        End If
        ' Destroys every category and button of the bar; each DestroyComponent call re-enters this
        ' handler, which takes the item out of its collection, hence the reverse loops.
        If e.Component Is _bar Then
            For i As Integer = _bar.Categories.Count - 1 To 0 Step -1
                Dim category As VSOutlookCategory = _bar.Categories(i)
                For j As Integer = category.Buttons.Count - 1 To 0 Step -1
                    Dim child As VSOutlookButton = category.Buttons(j)
                    changeService.OnComponentChanging(category, Nothing)
                    host.DestroyComponent(child)
                    changeService.OnComponentChanged(category, Nothing, Nothing, Nothing)
                Next
                changeService.OnComponentChanging(_bar, Nothing)
                host.DestroyComponent(category)
                changeService.OnComponentChanged(_bar, Nothing, Nothing, Nothing)
            Next
        End If
    End Sub
    Public Overrides ReadOnly Property Verbs() As DesignerVerbCollection
        Get
            ' A new collection is built on every read, and the verb runs AddCategory.
            Return New DesignerVerbCollection() From {New DesignerVerb(StringTable.cmj(41783), AddressOf AddCategory)}
        End Get
    End Property
    ''' <summary>
    ''' Returning the categories makes the designer treat them as part of the bar, for example when
    ''' the bar is copied.
    ''' </summary>
    Public Overrides ReadOnly Property AssociatedComponents() As System.Collections.ICollection
        Get
            Return _bar.Categories
        End Get
    End Property
    ''' <summary>
    ''' Takes a screen point; True makes the designer hand the mouse message to the control instead
    ''' of treating it as a design-surface action.
    ''' </summary>
    Protected Overrides Function GetHitTest(point As Point) As Boolean
        Dim hit As Boolean
        Dim location As Point = _bar.PointToClient(point)
        point = location
        Dim bounds As Rectangle
        For Each category As VSOutlookCategory In _bar.Categories
            bounds = category._itemBounds
            If bounds.Contains(point) Then
                hit = True
                Return hit
            End If
        Next
        If _bar.SelectedCategory IsNot Nothing Then
            For Each item As VSOutlookButton In _bar.SelectedCategory.Buttons
                bounds = item._hitBounds
                If bounds.Contains(point) Then
                    hit = True
                    Return hit
                End If
                bounds = item._imageBounds
                ' A non-empty image rectangle is extended 3 pixels downward, e.g. a 32-pixel-high
                ' image at Y=10 becomes hittable for Y from 10 through 44.
                If bounds.Height <> 0 Then bounds.Height += 3
                If bounds.Contains(point) Then
                    hit = True
                    Return hit
                End If
            Next
        End If
        ' ScrollUpBounds and ScrollDownBounds are tested only when ScrollButtonsVisible is true.
        If Not _bar.ScrollButtonsVisible Then Return hit
        bounds = _bar.ScrollUpBounds
        If bounds.Contains(point) Then
            hit = True
        Else
            bounds = _bar.ScrollDownBounds
            If bounds.Contains(point) Then hit = True
        End If
        Return hit
    End Function
    Protected Overrides Sub WndProc(ByRef m As Message)
        Select Case m.Msg
            ' Only the mouse-move message (WM_MOUSEMOVE) is intercepted; its lParam packs client X
            ' in the low word and Y in the high word, e.g. 1310770 gives X = 50, Y = 20.
            Case &H200
                Dim param As IntPtr = m.LParam
                Dim num As Integer = param.ToInt32()
                Dim pt As New Point(num Mod 65536, num \ 65536)
                ' GetHitTest expects screen coordinates, so the point is converted back before
                ' testing, while TrackMouse still receives the client coordinates.
                Dim screenPoint As Point = _bar.PointToScreen(pt)
                If GetHitTest(screenPoint) Then
                    param = m.WParam
                    ' A wParam of exactly 1 (left button only, MK_LBUTTON) is reported as a
                    ' left-button move; any other combination is sent as no button.
                    If param.ToInt32() = 1 Then
                        _bar.TrackMouse(New MouseEventArgs(MouseButtons.Left, 1, pt.X, pt.Y, 0))
                    Else
                        _bar.TrackMouse(New MouseEventArgs(MouseButtons.None, 1, pt.X, pt.Y, 0))
                    End If
                Else
                    MyBase.WndProc(m)
                End If
            Case Else
                MyBase.WndProc(m)
        End Select
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        Dim selectionService As ISelectionService = CType(GetService(GetType(ISelectionService)), ISelectionService)
        Dim changeService As IComponentChangeService = CType(GetService(GetType(IComponentChangeService)), IComponentChangeService)
        RemoveHandler selectionService.SelectionChanged, AddressOf OnSelectionChanged
        RemoveHandler changeService.ComponentRemoving, AddressOf OnComponentRemoving
        MyBase.Dispose(disposing)
    End Sub
End Class
