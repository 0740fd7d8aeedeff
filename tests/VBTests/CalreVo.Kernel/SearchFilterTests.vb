Imports CalreVo.Kernel

''' <summary>The list filters built by SqlTools, applied to a DataView, and the soundex ranking of the pickers.</summary>
Public Class SearchFilterTests

    ''' <summary>
    ''' Six companies: row 0 has type 0, outside the ticked values 1 to 5, and Boulangerie is the
    ''' only cancelled row. CaseSensitive is False, so text filters ignore case.
    ''' </summary>
    Private Shared Function Societes() As DataView
        Dim t As New DataTable()
        t.Columns.Add("id_societe", GetType(Integer))
        t.Columns.Add("lib_societe", GetType(String))
        t.Columns.Add("id_type_relation", GetType(Integer))
        t.Columns.Add("annule", GetType(Integer))
        t.Rows.Add(0, "(aucune)", 0, 0)
        t.Rows.Add(1, "L'Atelier", 1, 0)
        t.Rows.Add(2, "Atelier 100%", 2, 0)
        t.Rows.Add(3, "Garage", 3, 0)
        t.Rows.Add(4, "Boulangerie", 4, 1)
        t.Rows.Add(5, "Atelier Nord", 5, 0)
        t.CaseSensitive = False
        Return New DataView(t)
    End Function

    ''' <summary>
    ''' Ids applies the filter as a RowFilter on a fresh view and returns the ids it keeps, in row
    ''' order.
    ''' </summary>
    Private Shared Function Ids(ByVal filtre As String) As Integer()
        Dim v As DataView = Societes()
        v.RowFilter = filtre
        Return v.Cast(Of DataRowView).Select(Function(r) CInt(r("id_societe"))).ToArray()
    End Function

    <Fact>
    Public Sub CheckedBoxesKeepTheirValuesOnly()
        Dim filtre As String = "", exclus As String = "", inclus As String = ""
        For valeur As Integer = 1 To 5
            ' addCheckedFilter puts each value into the excluded or the included string according
            ' to its tick. With 2 and 3 ticked, the AND of both strings keeps ids 2 and 3.
            SqlTools.addCheckedFilter(exclus, inclus, valeur = 2 OrElse valeur = 3, "id_type_relation", valeur)
        Next
        SqlTools.addAnd(filtre, exclus)
        SqlTools.addAnd(filtre, inclus)
        Assert.Equal({2, 3}, Ids(filtre))

        ' Nothing ticked: every listed value is left out.
        Dim aucun As String = "", vide As String = ""
        For valeur As Integer = 1 To 5
            SqlTools.addCheckedFilter(aucun, vide, False, "id_type_relation", valeur)
        Next
        ' With nothing ticked, the included string stays empty and the excluded one removes types
        ' 1 to 5. Only row 0, with type 0, remains.
        Assert.Equal("", vide)
        Assert.Equal({0}, Ids(aucun))
    End Sub

    <Fact>
    Public Sub OrAfterAndKeepsTheWholeFilterOnOneSide()
        Dim filtre As String = ""
        SqlTools.addLikeStartFilter(filtre, "atelier", "lib_societe")
        SqlTools.addLikeStartFilter(filtre, "garage", "lib_societe")
        SqlTools.addAnd(filtre, "annule = 0")
        SqlTools.addAnd(filtre, "id_societe > 2")
        ' Worked example: the two start filters, AND annule = 0, AND id_societe > 2, then OR
        ' id_societe = 0 give 0, 3 and 5. The OR wraps the whole earlier filter rather than only
        ' its last part. L'Atelier does not start with atelier, and id 2 fails the id test.
        SqlTools.addOr(filtre, "id_societe = 0")
        Assert.Equal({0, 3, 5}, Ids(filtre))
    End Sub

    <Fact>
    Public Sub LikeFiltersTakeQuotesAndWildcardsAsText()
        Dim quote As String = ""
        ' The quote in l'at must not break the filter, so L'Atelier is found. Likewise the percent
        ' in 100% is matched as a plain character, so only id 2 comes back.
        SqlTools.addLikeStartFilter(quote, "l'at", "lib_societe")
        Assert.Equal({1}, Ids(quote))

        Dim pourcent As String = ""
        SqlTools.addLikeMidFilter(pourcent, "100%", "lib_societe")
        Assert.Equal({2}, Ids(pourcent))

        Dim rien As String = "annule = 0"
        ' A search made only of spaces adds nothing, so the existing filter stays unchanged.
        SqlTools.addLikeMidFilter(rien, "  ", "lib_societe")
        Assert.Equal("annule = 0", rien)
        ' PrepareString doubles the quote, and with True it also wraps the result in quotes.
        Assert.Equal("'l''a'", SqlTools.PrepareString("l'a", True))
    End Sub

    <Fact>
    Public Sub SoundexRanksFromSameNameDownToUnrelated()
        Dim s As New claSoundex()
        ' InitSearchRank refuses blank text and accepts a real name.
        Assert.False(s.InitSearchRank("   "))
        Assert.True(s.InitSearchRank("Dupont"))

        Dim noms As String() = {"Durand", "Ets Dupond", "DUPONT", "Dupont Frères", "Établissements Dupont", "Martin"}
        Dim classes As String() = noms.OrderByDescending(Function(n) s.CalcSearchRank(n)).ThenBy(Function(n) n).ToArray()
        ' Ranks fall from the exact name, through names containing it, to a name that sounds
        ' alike, then to unrelated ones; ThenBy orders equal ranks by name. Case is ignored, as
        ' DUPONT and dupont show, and an unrelated name ranks 0.
        Assert.Equal({"DUPONT", "Dupont Frères", "Établissements Dupont", "Ets Dupond", "Durand", "Martin"}, classes)
        Assert.Equal(8, s.CalcSearchRank("dupont"))
        Assert.Equal(0, s.CalcSearchRank("Martin"))

        ' The stored search column holds the sound codes that Ref_Soundex looks for.
        Assert.Equal(s.CalcSoundex("Dupond"), s.Ref_Soundex)
        ' Ref_Soundex is the sound code of the searched name, and the spelling soundex of a longer
        ' name must contain it so that a stored search column can be matched.
        Assert.Contains(s.Ref_Soundex, s.CalcSpellingSoundex("Ets Dupond", 100))
    End Sub

End Class
