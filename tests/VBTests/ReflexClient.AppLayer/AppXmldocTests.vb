Imports System.Reflection
Imports System.Runtime.Serialization
Imports ReflexClient.AppLayer

' The document lists of claAppXmldoc (Fill_Liste_Documents...) end by adding the state icon column.
Public Class AppXmldocTests

    <Fact>
    Public Sub DocumentListWithTheStateColumnsGetsItsIconColumn()
        Dim l_App = CType(FormatterServices.GetUninitializedObject(GetType(claAppXmldoc)), claAppXmldoc)
        ' f_Ajouter_colonne_icone_ligne is private and is invoked by reflection on an instance
        ' built without its constructor.
        Dim l_Ajouter As MethodInfo = GetType(claAppXmldoc).GetMethod("f_Ajouter_colonne_icone_ligne", BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim l_ds As New DataSet
        Dim l_Table As DataTable = l_ds.Tables.Add("dtDoc")
        ' The existence, state, icon and urgency columns the method reads; the selected-icon
        ' column is added only later.
        l_Table.Columns.Add("exist_doc", GetType(Boolean))
        l_Table.Columns.Add("ETAT_DOC", GetType(Integer))
        l_Table.Columns.Add("Imgetat", GetType(String))
        l_Table.Columns.Add("urgent", GetType(Boolean))

        ' Without the selected icon, the list loads without the column.
        l_Ajouter.Invoke(l_App, {l_ds})
        ' Without the Imgetat_selection column, IMG_ETAT is not added.
        Assert.False(l_Table.Columns.Contains("IMG_ETAT"))

        l_Table.Columns.Add("Imgetat_selection", GetType(String))
        ' Row 1 has state 1 and row 2 state 0; both carry the same plain and selected icons.
        l_Table.Rows.Add(True, 1, "etat", False, "etat_choisi")
        l_Table.Rows.Add(True, 0, "etat", False, "etat_choisi")
        l_Ajouter.Invoke(l_App, {l_ds})
        ' State 1 takes the selected icon and state 0 the plain one, in row order: "etat_choisi",
        ' then "etat".
        Assert.Equal({"etat_choisi", "etat"}, l_Table.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("IMG_ETAT"))).ToArray())
    End Sub

End Class
