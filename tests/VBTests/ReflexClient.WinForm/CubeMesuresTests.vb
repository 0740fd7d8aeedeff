Imports ReflexClient.WinForm

Public Class CubeMesuresTests

    <Fact>
    Public Sub TheSelectedMeasuresSorterFindsTwoEqualPositionsEqual()
        Dim oSorter As New frmCubeMesures_NodeSorter_Select()
        Dim oPremier As New ListViewItem("A") With {.Tag = "2"}
        Dim oSecond As New ListViewItem("B") With {.Tag = "2"}

        Assert.Equal(0, oSorter.Compare(oPremier, oSecond))
        Assert.Equal(0, oSorter.Compare(oPremier, oPremier))
    End Sub

End Class
