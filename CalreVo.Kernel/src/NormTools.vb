''' <summary>Checks of French company numbers.</summary>
Public NotInheritable Class NormTools

    Private Sub New()
    End Sub

    ''' <summary>A SIREN: 9 digits passing the Luhn check.</summary>
    Public Shared Function Validate_Siren(ByVal p_Siren As String) As Boolean
        Return f_Luhn(p_Siren, 9)
    End Function

    ''' <summary>A SIRET (SIREN + 5-digit establishment number): 14 digits passing the Luhn check.</summary>
    Public Shared Function Validate_Siret(ByVal p_Siret As String) As Boolean
        Return f_Luhn(p_Siret, 14)
    End Function

    Private Shared Function f_Luhn(ByVal p_Numero As String, ByVal p_Longueur As Integer) As Boolean
        Dim l_Numero As String = If(p_Numero, "").Replace(" ", "")
        If l_Numero.Length <> p_Longueur OrElse Not l_Numero.All(AddressOf Char.IsDigit) Then Return False
        Dim l_Somme As Integer = 0
        For i As Integer = 0 To l_Numero.Length - 1
            ' From the right, every second digit is doubled (minus 9 above 9).
            Dim l_Chiffre As Integer = AscW(l_Numero(l_Numero.Length - 1 - i)) - AscW("0"c)
            If i Mod 2 = 1 Then
                l_Chiffre *= 2
                If l_Chiffre > 9 Then l_Chiffre -= 9
            End If
            l_Somme += l_Chiffre
        Next
        Return l_Somme Mod 10 = 0
    End Function

End Class
