Imports ReflexClient.Common

Partial Public Class claAppRestriction

    ''' <summary>Création : libellé libre, nouvel identifiant, enregistrement.</summary>
    Public Function Add_Detail_Restriction(ByVal ds As dsRestriction0) As Boolean
        ' Only row 0 is used; after a New_Detail_Restriction call its id_restriction is still 0.
        Dim dr As dsRestriction0.crmp_restrictionRow = ds.crmp_restriction(0)

        f_Raz_indicateurs()
        ' The label is checked before an id is given, so any existing restriction with this label
        ' counts as a duplicate.
        If Not f_Controler_Libelle(dr) Then Return False

        dr.id_restriction = CInt(oDataBase.GetNextId(eSchemaTable.crmp_restriction))
        ' A zero id means GetNextId allocated nothing, so nothing is saved.
        If dr.id_restriction = 0 Then
            _ErrorMsg = oDataBase.ErrorMsg
            Return False
        End If

        Return f_Enregistrer(ds)
    End Function

End Class
