Imports ReflexClient.WinForm

Public Class CubeMeasureSelectionTests

    <Fact>
    Public Sub TwoSelectedMeasuresOfTheSamePositionInTwoGroupsAreBothReturned()
        Using oArbre As New CtlTreeviewMesures()
            Dim oVentes As TreeNode = oArbre.Nodes.Add("ventes", "Ventes")
            Dim oAchats As TreeNode = oArbre.Nodes.Add("achats", "Achats")
            oVentes.Tag = 1
            oAchats.Tag = 2
            Dim oCA As TreeNode = oVentes.Nodes.Add("mesure_ca", "Chiffre d'affaires")
            Dim oCout As TreeNode = oAchats.Nodes.Add("mesure_cout", "Coût d'achat")
            oCA.Tag = 1
            oCout.Tag = 1

            oArbre.SelectedNodesList = New List(Of TreeNode) From {oCA, oCout}

            Assert.Equal({"mesure_ca", "mesure_cout"}, oArbre.Get_SelectedNodeNames().ToArray())
        End Using
    End Sub

End Class
