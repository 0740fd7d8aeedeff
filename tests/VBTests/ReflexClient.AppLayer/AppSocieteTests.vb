Imports System.Runtime.Serialization
Imports CalreVo.Kernel
Imports ReflexClient.AppLayer

' The free search of the company list (claAppSociete.Construire_Filtre_soundex).
Public Class AppSocieteTests

    <Fact>
    Public Sub IdMarkerWithSeveralDigitsSearchesThatCompanyId()
        ' The company is created without its constructor, so the filter comes from the arguments
        ' alone.
        Dim l_Societe = CType(FormatterServices.GetUninitializedObject(GetType(claAppSociete)), claAppSociete)
        Dim l_Soundex As New claSoundex
        l_Soundex.InitSearchRank("#123")

        Dim l_Filtre As String = l_Societe.Construire_Filtre_soundex(l_Soundex, "#123", "nom_soundex")

        ' "#" followed by several digits gives a filter on the company id, 123 here, with no
        ' phonetic search on nom_soundex.
        Assert.Equal("id_societe =123", l_Filtre)
    End Sub

End Class
