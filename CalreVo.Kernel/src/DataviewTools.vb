''' <summary>DataView helpers.</summary>
Public NotInheritable Class DataviewTools

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Index, in the view, of the first row whose column starts with p_Texte (case ignored);
    ''' failing that, the first row sharing the longest start with it. -1 for an empty view.
    ''' </summary>
    Public Shared Function Find_Approx(ByVal p_Vue As DataView, ByVal p_Colonne As String, ByVal p_Texte As String) As Integer
        Dim l_Texte As String = If(p_Texte, "").Trim().ToUpperInvariant()
        Dim l_Meilleur As Integer = -1, l_Longueur As Integer = -1
        For i As Integer = 0 To p_Vue.Count - 1
            Dim l_Valeur As String = Convert.ToString(p_Vue(i)(p_Colonne)).ToUpperInvariant()
            Dim n As Integer = 0
            While n < l_Valeur.Length AndAlso n < l_Texte.Length AndAlso l_Valeur(n) = l_Texte(n)
                n += 1
            End While
            If n = l_Texte.Length Then Return i
            If n > l_Longueur Then l_Meilleur = i : l_Longueur = n
        Next
        Return l_Meilleur
    End Function

End Class
