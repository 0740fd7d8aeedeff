Imports System.Reflection
Imports System.Runtime.Serialization
Imports ReflexClient.AppLayer
Imports ReflexClient.Common

' The field rules of a user profile (claAppProfil), on a profile read without a base.
Public Class AppProfilTests

    <Fact>
    Public Sub FieldHiddenByTheProfileIsNotVisibleBesideAVisibleOne()
        Dim l_ds As New dsProfil1
        ' Two field rules on crmd_societe: field 2 invisible, field 3 visible; the field number
        ' also serves as the row id.
        For Each l_Champ In {New With {.Num = 2, .Invisible = True}, New With {.Num = 3, .Invisible = False}}
            Dim l_Row As dsProfil1.crmp_profil_champRow = l_ds.crmp_profil_champ.Newcrmp_profil_champRow()
            l_Row.id_profil_champ = l_Champ.Num
            ' Both rows use relation type 0, so only the table and the field number separate the
            ' two rules.
            l_Row.id_type_relation = 0
            l_Row.id_table = eSchemaTable.crmd_societe
            l_Row.num_champ = l_Champ.Num
            l_Row.Invisible = l_Champ.Invisible
            l_ds.crmp_profil_champ.Addcrmp_profil_champRow(l_Row)
        Next
        Dim l_Profil = CType(FormatterServices.GetUninitializedObject(GetType(claAppProfil)), claAppProfil)
        ' The profile is built without its constructor; its rules are injected into the private
        ' _dsProfil field, which Est_Champ_Visible then reads.
        GetType(claAppProfil).GetField("_dsProfil", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(l_Profil, l_ds)

        ' Field 2 is hidden and field 3 stays visible, so a hidden field does not hide its
        ' neighbour.
        Assert.False(l_Profil.Est_Champ_Visible(eSchemaTable.crmd_societe, 2))
        Assert.True(l_Profil.Est_Champ_Visible(eSchemaTable.crmd_societe, 3))
    End Sub

End Class
