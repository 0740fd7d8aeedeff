Imports ReflexClient.WinForm

Public Class CubeMeasureTests

    <Fact>
    Public Sub AMeasureGridWithoutTheStandardFilterShowsAllItsMeasures()
        ' Using disposes the control when the test ends, since no form owns it.
        Using oGrille As New CtlGrilleConfigMesures()
            oGrille.dt_Mesure = New DataTable("dtMesure")
            With oGrille.dt_Mesure.Columns
                .Add("FieldName")
                .Add("LongName")
                .Add("GroupPath")
                ' The first row is standard and the second is not, so a filter on Standard would
                ' leave one row instead of the two expected.
                .Add("Standard", GetType(Boolean))
                .Add("Generic", GetType(Boolean))
                .Add("Position", GetType(Integer))
            End With
            oGrille.dt_Mesure.Rows.Add("mesure_ca", "Chiffre d'affaires", "Ventes", True, False, 1)
            oGrille.dt_Mesure.Rows.Add("mesure_marge", "Marge", "Ventes", False, False, 2)

            ' InitGrille is called before Charger_Grille, and dv_Mesure is read only after both
            ' have run.
            oGrille.InitGrille()
            oGrille.Charger_Grille()

            Assert.Equal(2, oGrille.dv_Mesure.Count)
        End Using
    End Sub

    <Fact>
    Public Sub TwoSelectedMeasuresOfTheSamePositionInTwoGroupsAreBothReturned()
        Using oArbre As New CtlTreeviewMesures()
            Dim oVentes As TreeNode = oArbre.Nodes.Add("ventes", "Ventes")
            Dim oAchats As TreeNode = oArbre.Nodes.Add("achats", "Achats")
            ' The groups carry the tags 1 and 2 while both measures carry position 1, so a
            ' selection keyed on position alone would lose one of them.
            oVentes.Tag = 1
            oAchats.Tag = 2
            Dim oCA As TreeNode = oVentes.Nodes.Add("mesure_ca", "Chiffre d'affaires")
            Dim oCout As TreeNode = oAchats.Nodes.Add("mesure_cout", "Coût d'achat")
            oCA.Tag = 1
            oCout.Tag = 1

            oArbre.SelectedNodesList = New List(Of TreeNode) From {oCA, oCout}

            ' The names are expected in the order the nodes appear in SelectedNodesList.
            Assert.Equal({"mesure_ca", "mesure_cout"}, oArbre.Get_SelectedNodeNames().ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub TheSelectedMeasuresSorterFindsTwoEqualPositionsEqual()
        Dim oSorter As New frmCubeMesures_NodeSorter_Select()
        ' Both tags are the string "2"; Compare must return 0 for two items with equal tags and
        ' for an item compared with itself.
        Dim oPremier As New ListViewItem("A") With {.Tag = "2"}
        Dim oSecond As New ListViewItem("B") With {.Tag = "2"}

        Assert.Equal(0, oSorter.Compare(oPremier, oSecond))
        Assert.Equal(0, oSorter.Compare(oPremier, oPremier))
    End Sub

End Class
