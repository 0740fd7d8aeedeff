Imports System.Windows.Forms
Imports System.Drawing

Friend Class ControlPlacement
    Public Shared Sub KeepOnScreen(ByRef control As Control)
        Dim screenArea As Rectangle = Screen.GetWorkingArea(control)
        Dim workArea As Rectangle = SystemInformation.WorkingArea

        ' This reduces to Left + Width > 0, so a partly visible control moves to the left edge: Left -50,
        ' Width 200 gives 0.
        If control.Left < 0 Then
            If screenArea.Width + control.Left + control.Width > screenArea.Width Then
                control.Left = 0
            End If
        ElseIf control.Left > workArea.Width Then
            If control.Left + control.Width > workArea.Width + screenArea.Width Then
                control.Left = workArea.Width + screenArea.Width - control.Width
            End If
        ElseIf control.Left + control.Width > screenArea.Width Then
            control.Left = screenArea.Width - control.Width
        End If

        If control.Top < 0 Then
            ' A control partly or fully above the screen is moved to the top edge.
            control.Top = 0
            Return
        End If

        If control.Top > workArea.Height Then
            If control.Top + control.Height > workArea.Height + screenArea.Height Then
                control.Top = workArea.Height + screenArea.Height - control.Height
            End If
            Return
        End If

        If control.Top + control.Height > screenArea.Height Then
            control.Top = screenArea.Height - control.Height
        End If
    End Sub
End Class
