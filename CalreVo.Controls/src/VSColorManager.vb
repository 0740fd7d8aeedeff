''' <summary>
''' Paints the small buttons of the boxes: the highlight behind a hot or pushed button and the
''' greyed image of a disabled one.
''' </summary>
Public Class VSColorManager
    Inherits System.ComponentModel.Component

    Public Enum HighlightMode
        Hot
        Pushed
    End Enum

    Public Sub DrawButtonHighlight(ByVal g As Graphics, ByVal bounds As Rectangle, ByVal p_Checked As Boolean, ByVal p_Mode As HighlightMode)
        Dim back As Color
        ' Pushed wins over p_Checked; a Hot button uses the checked highlight when p_Checked is
        ' set, otherwise the selected highlight.
        If p_Mode = HighlightMode.Pushed Then
            back = ProfessionalColors.ButtonPressedHighlight
        ElseIf p_Checked Then
            back = ProfessionalColors.ButtonCheckedHighlight
        Else
            back = ProfessionalColors.ButtonSelectedHighlight
        End If
        Using b As New SolidBrush(back), p As New Pen(ProfessionalColors.ButtonPressedHighlightBorder)
            g.FillRectangle(b, bounds)
            ' DrawRectangle covers Width + 1 by Height + 1 pixels, so subtracting 1 keeps the
            ' border inside bounds.
            g.DrawRectangle(p, bounds.X, bounds.Y, bounds.Width - 1, bounds.Height - 1)
        End Using
    End Sub

    Public Sub DrawImageDisabled(ByVal g As Graphics, ByVal p_Image As Image, ByVal bounds As Rectangle, ByVal p_BackColor As Color)
        ' A missing image or empty bounds draws nothing; a zero-sized Bitmap would throw.
        If p_Image Is Nothing OrElse bounds.Width <= 0 OrElse bounds.Height <= 0 Then Return
        ' The image is first stretched to bounds, so the disabled copy fills them exactly.
        Using scaled As New Bitmap(p_Image, bounds.Size)
            ControlPaint.DrawImageDisabled(g, scaled, bounds.X, bounds.Y, p_BackColor)
        End Using
    End Sub

End Class
