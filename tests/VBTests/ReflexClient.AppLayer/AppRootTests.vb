Imports System.IO
Imports System.Reflection
Imports System.Runtime.Serialization
Imports ReflexClient.AppLayer

' The dataset dump of the application layer (claAppRoot.f_Dump_Dataset), in a user folder of the test's own.
Public Class AppRootTests

    <Fact>
    Public Sub DumpIsWrittenInTheUserFolderAndReplacesTheOldDump()
        Dim l_Ancien As String = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")
        Dim l_Dossier As String = Path.Combine(Path.GetTempPath(), "p004_dump_" & Guid.NewGuid().ToString("N"))
        ' Get_UserAppData_Path resolves under XDG_CONFIG_HOME, so both the old dump and the new
        ' one land in the test's own folder.
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", l_Dossier)
        Try
            Dim l_Utilisateur As String = CalreVo.Kernel.claXmlIniManager.Get_UserAppData_Path()
            ' An older dump with the same "Base_crmd_societe" prefix and a timestamped name;
            ' f_Dump_Dataset is expected to delete it when it writes the new one.
            Dim l_AncienDump As String = Path.Combine(l_Utilisateur, "Base_crmd_societe_Dump_20240101_000000.xml")
            File.WriteAllText(l_AncienDump, "<ancien/>")
            Dim l_ds As New DataSet("crmd_societe")
            l_ds.Tables.Add("crmd_societe").Columns.Add("id_societe", GetType(Integer))
            l_ds.Tables(0).Rows.Add(12)

            ' f_Dump_Dataset is a private method of claAppRoot; a claAppProfil built without its
            ' constructor serves as the target instance.
            Dim l_App = FormatterServices.GetUninitializedObject(GetType(claAppProfil))
            ' The method returns the path of the file it wrote, used below to check its folder and
            ' content.
            Dim l_Dump As String = CStr(GetType(claAppRoot).GetMethod("f_Dump_Dataset", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(l_App, {l_ds, "Base_crmd_societe"}))

            Assert.Equal(l_Utilisateur, Path.GetDirectoryName(l_Dump))
            ' The row value 12 is expected as an element named after the column.
            Assert.Contains("<id_societe>12</id_societe>", File.ReadAllText(l_Dump))
            Assert.False(File.Exists(l_AncienDump))
        Finally
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", l_Ancien)
            ' The folder is only removed when it exists, so a failure before anything was written
            ' does not throw here.
            If Directory.Exists(l_Dossier) Then Directory.Delete(l_Dossier, True)
        End Try
    End Sub

End Class
