Imports System.Reflection
Imports System.Runtime.Serialization
Imports ReflexClient.AppLayer

' The sort order that claAppGenerique.Add_Row_Liste_Generique gives a new row of a parameter list (Get_Next_Id_Local).
Public Class AppGeneriqueTests

    ''' <summary>
    ''' Keys 3 and 7 do not match their order numbers 1 and 2, so the value returned shows whether
    ''' it follows the keys or the orders.
    ''' </summary>
    Private Shared Function Liste() As DataSet
        Dim l_ds As New DataSet
        Dim l_Table As DataTable = l_ds.Tables.Add("crmp_type_tache")
        l_Table.Columns.Add("id_type_tache", GetType(Integer))
        l_Table.Columns.Add("lib_type_tache", GetType(String))
        l_Table.Columns.Add("num_ordre", GetType(Integer))
        l_Table.Rows.Add(3, "Appel", 1)
        l_Table.Rows.Add(7, "Relance", 2)
        ' AcceptChanges marks the rows Unchanged, so a later Delete leaves the row in the table
        ' with state Deleted instead of removing it.
        l_ds.AcceptChanges()
        Return l_ds
    End Function

    Private Shared Function Suivant(ByVal p_ds As DataSet) As Integer
        ' Get_Next_Id_Local is private and is reached by reflection on an instance created without
        ' its constructor.
        Dim l_App = FormatterServices.GetUninitializedObject(GetType(claAppGenerique))
        Return CInt(GetType(claAppGenerique).GetMethod("Get_Next_Id_Local", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(l_App, {p_ds}))
    End Function

    <Fact>
    Public Sub NextOrderFollowsTheHighestKey()
        ' The highest key is 7, so the next value is 8, not 3 (highest order 2 plus 1).
        Assert.Equal(8, Suivant(Liste()))
    End Sub

    <Fact>
    Public Sub DeletedRowIsSkipped()
        Dim l_ds As DataSet = Liste()
        l_ds.Tables(0).Rows(1).Delete()
        ' With key 7 deleted, the highest key still counted is 3, giving 4.
        Assert.Equal(4, Suivant(l_ds))
    End Sub

End Class
