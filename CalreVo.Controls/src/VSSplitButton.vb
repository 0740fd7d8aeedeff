''' <summary>
''' A button split in two: the main part clicks, the narrow arrow part on the right opens the
''' ContextMenuStrip under the button.
''' </summary>
Public Class VSSplitButton
    Inherits Button

    ''' <summary>
    ''' Width in pixels of the arrow strip at the right edge. SplitBounds and the painted divider
    ''' both depend on it.
    ''' </summary>
    Private Const SplitWidth As Integer = 14
    Protected _BindData As Binding

    Public Overridable Sub BindData(ByVal DataSource As Object, ByVal DataMember As String)
        _BindData = New Binding("Text", DataSource, DataMember)
        Me.DataBindings.Add(_BindData)
    End Sub

    Private ReadOnly Property SplitBounds As Rectangle
        Get
            Return New Rectangle(Me.Width - SplitWidth, 0, SplitWidth, Me.Height)
        End Get
    End Property

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        ' A left press inside the arrow strip opens the menu only when one is set. Any other press
        ' goes to the normal button handling.
        If e.Button = MouseButtons.Left AndAlso SplitBounds.Contains(e.Location) AndAlso Me.ContextMenuStrip IsNot Nothing Then
            ' The menu opens at the button's bottom-left corner so it drops below it. Returning
            ' skips the base handler, so the button does not take the press.
            Me.ContextMenuStrip.Show(Me, New Point(0, Me.Height))
            Return
        End If
        MyBase.OnMouseDown(e)
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim r As Rectangle = SplitBounds
        e.Graphics.DrawLine(SystemPens.ButtonShadow, r.Left, 4, r.Left, Me.Height - 5)
        ' The arrow is centred in the strip. With Width 100 and Height 24, the strip starts at 86,
        ' so cx = 93 and cy = 12, giving the downward triangle (90,11), (97,11), (93,15).
        Dim cx As Integer = r.Left + r.Width \ 2
        Dim cy As Integer = Me.Height \ 2
        e.Graphics.FillPolygon(SystemBrushes.ControlText, {New Point(cx - 3, cy - 1), New Point(cx + 4, cy - 1), New Point(cx, cy + 3)})
    End Sub

End Class
