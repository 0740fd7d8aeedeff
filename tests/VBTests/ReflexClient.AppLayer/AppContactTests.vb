Imports System.Runtime.Serialization
Imports CalreVo.Kernel
Imports ReflexClient.AppLayer

' The free search of the contact list (claAppContact.Construire_Filtre_soundex).
Public Class AppContactTests

    ''' <summary>
    ''' Only the soundex column is expected to receive the phonetic code of "Dupond"; the first-name
    ''' column must not be searched with it.
    ''' </summary>
    <Fact>
    Public Sub PhoneticCodeIsSearchedInTheSoundexColumn()
        ' The contact is created without its constructor, so Construire_Filtre_soundex has to
        ' build the filter from its arguments alone.
        Dim l_Contact = CType(FormatterServices.GetUninitializedObject(GetType(claAppContact)), claAppContact)
        Dim l_Soundex As New claSoundex
        l_Soundex.InitSearchRank("Dupond")

        Dim l_Filtre As String = l_Contact.Construire_Filtre_soundex(l_Soundex, "Dupond", "nom_soundex")

        Assert.Contains("nom_soundex LIKE '%D153%'", l_Filtre)
        Assert.DoesNotContain("prenom LIKE '%D153%'", l_Filtre)
    End Sub

End Class
