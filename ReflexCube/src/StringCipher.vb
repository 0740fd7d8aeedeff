''' <summary>
''' Hidden-string helper. Each call carries its text (emptied here) and a number; this class
''' decodes nothing and gives back its text argument unchanged.
''' </summary>
Friend NotInheritable Class StringCipher

    Public Shared Function zd(ByVal p_Text As String, ByVal p_Key As Integer) As String
        Return p_Text
    End Function

    Public Shared Function Decode(ByVal p_Text As String, ByVal p_Key As Integer) As String
        Return p_Text
    End Function

End Class
