''' <summary>
''' Hidden-string helper. Each call names its text by a number; the text itself is hidden.
''' This class decodes nothing: it gives back its text argument unchanged.
''' </summary>
Friend NotInheritable Class TextLookup

    Public Shared Function hd(ByVal p_Text As String, ByVal p_Id As Integer) As String
        Return p_Text
    End Function

    Public Shared Function GetString(ByVal p_Text As String, ByVal p_Id As Integer) As String
        Return p_Text
    End Function

End Class
