' Hidden strings of this part: the calls t.bdy(text, id), t.t(text, id), t.Swr(text), Traducteur.Chaine(text, id) and
' Utf8ToStr(id) stood for texts kept in an encoded resource that is not in the tree. These helpers decode
' nothing: they return the text argument unchanged (Utf8ToStr has none and returns an empty text).

''' <summary>Hidden strings: returns the text argument unchanged, decodes nothing.</summary>
Public NotInheritable Class t

    Public Shared Function bdy(ByVal p_Texte As String, ByVal p_Id As Integer) As String
        Return p_Texte
    End Function

    Public Shared Function t(ByVal p_Texte As String, ByVal p_Id As Integer) As String
        Return p_Texte
    End Function

    Public Shared Function Swr(ByVal p_Texte As String) As String
        Return p_Texte
    End Function

End Class

''' <summary>Hidden strings: returns the text argument unchanged, decodes nothing.</summary>
Public NotInheritable Class Traducteur

    Public Shared Function Chaine(ByVal p_Texte As String, ByVal p_Id As Integer) As String
        Return p_Texte
    End Function

End Class

''' <summary>Hidden strings: decodes nothing.</summary>
Public Module modChainesCachees

    ''' <summary>The text of this id is hidden and absent: an empty text.</summary>
    Public Function Utf8ToStr(ByVal p_Id As Integer) As String
        Return String.Empty
    End Function

End Module

''' <summary>Hidden strings: the text of an id is hidden and absent; decodes nothing and returns an empty text.</summary>
Public NotInheritable Class Res

    Public Shared Function Code(ByVal p_Id As Integer) As String
        Return String.Empty
    End Function

End Class
