''' <summary>
''' Options accordées par une licence :
''' - options oui/non repérées par (groupe, numéro), écrites "groupe.numéro" séparées par des virgules
'''   (ligne Options=1.1,1.3 de la licence) ;
''' - jetons repérés par leur numéro, avec leur nombre, écrits "numéro:nombre" (ligne Jetons=3:1,5:2).
''' Sans licence, aucune option n'est accordée.
''' </summary>
Public Class claChaineOptions

    Private ReadOnly _Options As New HashSet(Of String)
    Private ReadOnly _Jetons As New Dictionary(Of Integer, Integer)

    Public Sub New()
    End Sub

    Public Sub New(ByVal p_Options As String, ByVal p_Jetons As String)
        For Each sOption As String In If(p_Options, "").Split({","c}, StringSplitOptions.RemoveEmptyEntries)
            _Options.Add(sOption.Trim())
        Next
        For Each sJeton As String In If(p_Jetons, "").Split({","c}, StringSplitOptions.RemoveEmptyEntries)
            Dim t() As String = sJeton.Split(":"c)
            Dim iNumero, iNombre As Integer
            If t.Length = 2 AndAlso Integer.TryParse(t(0).Trim(), iNumero) AndAlso Integer.TryParse(t(1).Trim(), iNombre) Then
                _Jetons(iNumero) = iNombre
            End If
        Next
    End Sub

    Public Function GetOptionBool(ByVal p_Groupe As Integer, ByVal p_Numero As Integer) As Boolean
        Return _Options.Contains(p_Groupe & "." & p_Numero)
    End Function

    ''' <summary>Nombre de jetons accordés (0 si aucun).</summary>
    Public Function GetOptionJeton(ByVal p_Jeton As Integer) As Integer
        Dim iNombre As Integer
        If _Jetons.TryGetValue(p_Jeton, iNombre) Then Return iNombre
        Return 0
    End Function

End Class
