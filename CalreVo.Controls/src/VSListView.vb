' Collapses a multi-item selection to one item when the left button is pressed and released on an
' already selected item with no mouse move in between. WndProc remembers that item on button-down,
' a mouse-move forgets it, button-up selects it alone, and every message then reaches the base
' ListView.
Partial Public Class VSListView : Inherits ListView
    ''' <summary>
    ''' Cleared by any mouse move, and again once button-up has used it.
    ''' </summary>
    Private _lastSelectedItem As ListViewItem
    Private Const WM_MOUSEMOVE As Integer = 512
    Private Const WM_LBUTTONDOWN As Integer = 513
    Private Const WM_LBUTTONUP As Integer = 514
    Public Sub New()
        MyBase.New()
        initializing()
    End Sub
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub
    Private Sub initializing()
    End Sub
    ''' <summary>
    ''' The client point of a mouse message: x in the low word of LParam, y in the high word, both
    ''' signed.
    ''' </summary>
    Private Shared Function GetMousePosition(ByVal m As System.Windows.Forms.Message) As Point
        Dim lParam As Long = m.LParam.ToInt64()
        Dim x As Integer = CInt(lParam And &HFFFFL)
        Dim y As Integer = CInt((lParam >> 16) And &HFFFFL)
        ' Each word is signed 16-bit, so a word of &HFFFE (65534) becomes -2, a point left of the
        ' client area.
        If x > &H7FFF Then x -= &H10000
        If y > &H7FFF Then y -= &H10000
        Return New Point(x, y)
    End Function

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Select Case m.Msg
            Case WM_LBUTTONDOWN
                Dim curP As Point = GetMousePosition(m)
                Dim curItem As ListViewItem = GetItemAt(curP.X, curP.Y)
                ' Checked before MyBase.WndProc runs, so Selected still shows the selection as it
                ' was before this click.
                If curItem IsNot Nothing AndAlso curItem.Selected = True Then
                    _lastSelectedItem = curItem
                End If
            Case WM_LBUTTONUP
                If Not _lastSelectedItem Is Nothing Then
                    Me.SelectedItems.Clear()
                    _lastSelectedItem.Selected = True
                    _lastSelectedItem = Nothing
                End If
            Case WM_MOUSEMOVE
                _lastSelectedItem = Nothing
        End Select
        MyBase.WndProc(m)
    End Sub
End Class
