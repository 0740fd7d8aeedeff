''' <summary>
''' Helper for the hidden strings of this part: it decodes nothing and returns its text argument
''' unchanged (the key is not used). No key resource exists.
''' </summary>
Friend NotInheritable Class StringResources

    Public Shared Function DecodeString(ByVal p_Text As String, ByVal p_Key As Integer) As String
        Return p_Text
    End Function

End Class
