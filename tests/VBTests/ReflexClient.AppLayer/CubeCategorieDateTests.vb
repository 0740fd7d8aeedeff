Imports ReflexClient.AppLayer
Imports ReflexClient.Common

' The date categories of the cubes (dicCubeCategorieDate): a category's label is found by its code, whatever its case.
Public Class CubeCategorieDateTests

    <Fact>
    Public Sub CategoryLabelIsFoundByItsCode()
        Dim l_Bag As New claBag(False)
        Dim l_AppLayer As New ClaAppLayer(l_Bag) ' sets up the translations the labels are read from
        Dim l_Categories As New dicCubeCategorieDate(l_Bag)

        Assert.Equal("Contacts Connexes", l_Categories.Get_Libelle("Id_116", False, False, True))
        Assert.Equal("Habilitations", l_Categories.Get_Libelle("id_118", False, False, False))
    End Sub

End Class
