' Handles the inner text box's events for the composite control: converting bound values, choosing
' the hover tooltip, placing the caret or selecting text, and relaying text changes. The handlers
' share the fields _dataType, _selectOnFocus and the tooltip and unit strings.
#Region " Imports "


#End Region

Partial Public Class VSTextBox
    Inherits System.Windows.Forms.UserControl

#Region " Variables "

#End Region

#Region " Methods "

    Private Sub FormatBinding(ByVal sender As Object, ByVal e As ConvertEventArgs)
        ' An empty value becomes 0 before the type check, so even a String target receives 0.
        If e.Value = "" Then
            e.Value = 0
            Return
        End If

        If e.DesiredType IsNot GetType(String) Then
            ' Val keeps only the leading number, so "12abc" becomes 12.
            e.Value = Val(e.Value)
        End If
    End Sub

    Private Sub UpdateToolTip(ByVal sender As Object, ByVal e As EventArgs) Handles InnerBox.MouseHover
        If _toolTip Is Nothing Then
            Return
        End If

        ' Explicit tooltip text wins; next, for an empty box, the units around a table string;
        ' otherwise the box's own text.
        If _toolTipText.Trim().Length > 0 Then
            _toolTip.SetToolTip(InnerBox, _toolTipText)
            Return
        End If

        If InnerBox.Text.Length = 0 Then
            If _leftUnit.Length > 0 OrElse _rightUnit.Length > 0 Then
                _toolTip.SetToolTip(InnerBox, _leftUnit & StringTable.GetString(46035) & _rightUnit)
            End If
        Else
            _toolTip.SetToolTip(InnerBox, InnerBox.Text)
        End If
    End Sub

    Private Sub MoveCaretToEnd(ByVal sender As Object, ByVal e As EventArgs) Handles InnerBox.GotFocus
        If _dataType = eTextBoxDataType.String Then
            InnerBox.SelectionStart = InnerBox.Text.Length
            InnerBox.SelectionLength = 0
        End If
    End Sub

#End Region

#Region " Events "

    Protected Overridable Sub TextBox1_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles InnerBox.Enter
        If _selectOnFocus Then
            SelectAll()
        End If
    End Sub

    Protected Overridable Sub TextBox1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles InnerBox.Click
        If _selectOnFocus Then
            SelectAll()
        Else
            ' The click is forwarded to OnClick only when it does not select the text.
            Me.OnClick(e)
        End If
    End Sub

    Protected Overridable Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles InnerBox.TextChanged
        Dim handler As EventHandler

        ' Only String-type boxes mirror their text and raise TextChanged here.
        If _dataType = eTextBoxDataType.String Then
            SetPlainText(InnerBox.Text)

            handler = TextChangedEvent
            If handler IsNot Nothing Then
                handler.Invoke(Me, e)
            End If
        End If
    End Sub

#End Region

End Class
