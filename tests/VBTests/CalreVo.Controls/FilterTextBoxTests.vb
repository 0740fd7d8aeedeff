Imports CalreVo.Controls

''' <summary>The WHERE text a VSFilterTextBox builds from what is typed in it.</summary>
Public Class FilterTextBoxTests

    <Fact>
    Public Sub SpaceSeparatedWordsGiveOneConditionEachJoinedByAnd()
        ' The comparison operators are hidden strings (StringTable), so only the shape is checked.
        Dim lBox As New VSFilterTextBox With {.ColumnName = "nom", .SpaceSeparator = True}
        lBox.BoxText = "dur"
        Assert.True(lBox.BuildFilter())
        Dim lUnMot = lBox.Filter
        Assert.StartsWith("nom", lUnMot)
        Assert.Contains("dur", lUnMot)

        lBox.BoxText = "Dur MAR"
        Assert.True(lBox.BuildFilter())
        Assert.Equal("(" & lUnMot & " AND " & lUnMot.Replace("dur", "mar") & ")", lBox.Filter)
    End Sub

    <Fact>
    Public Sub EmptyTextGivesNoFilter()
        Dim lBox As New VSFilterTextBox With {.ColumnName = "nom"}
        lBox.BoxText = "dur"
        lBox.BuildFilter()
        lBox.BoxText = "   "
        Assert.True(lBox.BuildFilter())
        Assert.Equal("", lBox.Filter)
    End Sub

End Class
