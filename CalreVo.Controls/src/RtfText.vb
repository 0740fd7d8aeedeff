''' <summary>
''' Converts text between RTF and plain text through a temporary RichTextBox, and gives a one-line
''' summary of a value. ToPlainText and ToRtf check IsRtf first, so input already in the target form
''' is returned unchanged, and any exception during conversion returns the input as it is. FirstLine
''' converts to plain text before searching for a line break.
''' </summary>
Friend Class RtfText
    Public Shared Function FirstLine(ByVal value As String) As String
        value = ToPlainText(value)
        Dim index As Integer = value.IndexOfAny(New Char() {ControlChars.Cr, ControlChars.Lf})
        If index = -1 Then
            Return value
        End If
        ' A break at position 0 gives an empty first line, even if later lines hold text.
        If index = 0 Then
            Return ""
        End If
        ' Only spaces and breaks follow, so no suffix is added: "abc" followed by CR LF gives
        ' "abc".
        If index >= value.TrimEnd(" "c, ControlChars.Cr, ControlChars.Lf).Length Then
            Return value.Substring(0, index)
        End If
        Return value.Substring(0, index) & StringTable.cmj(37893)
    End Function

    Public Shared Function IsRtf(ByVal value As String) As Boolean
        If String.IsNullOrEmpty(value) Then
            Return False
        End If
        Return value.StartsWith(StringTable.cmj(37918))
    End Function

    Public Shared Function ToPlainText(ByVal value As String) As String
        If String.IsNullOrEmpty(value) Then
            Return value
        End If
        If IsRtf(value) Then
            Dim result As String = String.Empty
            Try
                Using box As System.Windows.Forms.RichTextBox = New System.Windows.Forms.RichTextBox()
                    ' Invalid RTF throws here, so the Catch returns the original markup.
                    box.Rtf = value
                    result = box.Text
                End Using
            Catch
                result = value
            End Try
            Return result
        End If
        Return value
    End Function

    Public Shared Function ToRtf(ByVal value As String) As String
        If String.IsNullOrEmpty(value) Then
            Return value
        End If
        If IsRtf(value) Then
            Return value
        End If
        Dim result As String = String.Empty
        Try
            Dim box As System.Windows.Forms.RichTextBox = New System.Windows.Forms.RichTextBox()
            box.Text = value
            result = box.Rtf
            box.Dispose()
        Catch
            result = value
        End Try
        Return result
    End Function
End Class
