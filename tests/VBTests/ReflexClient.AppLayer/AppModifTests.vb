Imports System.IO
Imports System.Runtime.Serialization
Imports ReflexClient.AppLayer
Imports ReflexClient.Common

' The column filter of the change history (claAppModif.Fill_Liste_Colonnes_Modif), as the administration lists it once the
' application layer is up; the lists need no base. The user settings the bag writes go to a folder of the test's own.
Public Class AppModifTests

    <Fact>
    Public Sub ColumnsOfTheRequestedTableAreListedWhenItsDatasetHoldsSeveralTables()
        Dim l_Ancien As String = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")
        Dim l_Dossier As String = Path.Combine(Path.GetTempPath(), "p004_modif_" & Guid.NewGuid().ToString("N"))
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", l_Dossier)
        Try
            Dim l_App As New ClaAppLayer(New claBag(False))
            Dim l_Modif = CType(FormatterServices.GetUninitializedObject(GetType(claAppModif)), claAppModif)
            Dim l_Liste As New DataTable

            l_Modif.Fill_Liste_Colonnes_Modif(l_Liste, eSchemaTable.crmd_rdv_particip)

            Dim l_Colonnes As New List(Of String)
            For Each l_Row As DataRow In l_Liste.Rows
                l_Colonnes.Add(CStr(l_Row(ReflexClient.AppLayer.DmColonne.S_FLD_LIB_COLONNE)))
            Next
            Assert.Contains("id_rdv_particip", l_Colonnes)
            Assert.Equal(2 + New dsRdv0().crmd_rdv_particip.Columns.Count, l_Colonnes.Count)
        Finally
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", l_Ancien)
            If Directory.Exists(l_Dossier) Then Directory.Delete(l_Dossier, True)
        End Try
    End Sub

End Class
