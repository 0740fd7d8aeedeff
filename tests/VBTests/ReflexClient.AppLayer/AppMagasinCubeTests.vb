Imports System.IO
Imports System.Reflection
Imports System.Runtime.Serialization
Imports ClosedXML.Excel
Imports ReflexClient.AppLayer
Imports ReflexClient.Common

' Import of an Excel sheet into the external store of a cube (claAppCubeExternal.Importer_Fichier_Source, "xlsx"), once the
' application layer is up. The user settings the bag writes go to a folder of the test's own.
Public Class AppMagasinCubeTests

    <Fact>
    Public Sub SheetWithTheStandardDateColumnIsImported()
        ' The previous value is kept so the Finally block can restore it even when an assertion
        ' fails, leaving later tests with the original setting.
        Dim l_Ancien As String = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")
        Dim l_Dossier As String = Path.Combine(Path.GetTempPath(), "p004_magasin_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(l_Dossier)
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", l_Dossier)
        Try
            Dim l_Bag As New claBag(False)
            Dim l_App As New ClaAppLayer(l_Bag)
            ' The cube is created without its constructor, so its schema has to be injected
            ' through the private _dsCubeSchema field.
            Dim l_Cube = CType(FormatterServices.GetUninitializedObject(GetType(ReflexCube.ClaAppCubeFacture)), claAppCubeAbstract)
            Dim l_Schema As New dsCubeSchema
            ' Two schema fields: client on the category axis and montant as a measure, matching
            ' the sheet's Client and Montant headers.
            l_Schema.dtCubeChamp.AddNewRow("client", 1).Cube_Axis = eCubeChampAxis.Categories
            l_Schema.dtCubeChamp.AddNewRow("montant", 2).Cube_Axis = eCubeChampAxis.Mesures
            GetType(claAppCubeAbstract).GetField("_dsCubeSchema", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(l_Cube, l_Schema)

            Dim l_Chemin As String = Path.Combine(l_Dossier, "ventes.xlsx")
            Using wb As New XLWorkbook
                Dim ws = wb.Worksheets.Add("Ventes")
                ' Header row with Date first, then one data row: a sale on 2024-03-15 for client
                ' C001 with amount 1234.5.
                ws.Cell(1, 1).Value = "Date" : ws.Cell(1, 2).Value = "Client" : ws.Cell(1, 3).Value = "Montant"
                ws.Cell(2, 1).Value = New Date(2024, 3, 15) : ws.Cell(2, 2).Value = "C001" : ws.Cell(2, 3).Value = 1234.5
                wb.SaveAs(l_Chemin)
            End Using

            ' Datamart_XML starts empty, so after the import Lignes(0) is the sheet's single data
            ' row.
            Dim l_External As New claAppCubeExternal(l_Bag, 0, l_Cube) With {.Datamart_XML = New claXMLCubeExternaldata}
            ' The Using block disposes the journal, closing import.log before Finally deletes the
            ' folder that holds it.
            Using l_Journal As New CalreVo.Kernel.claJournal(Path.Combine(l_Dossier, "import.log"), False)
                l_External.Journal = l_Journal
                ' CompteRendu is given as the failure message so a refused import shows its
                ' report.
                Assert.True(l_External.Importer_Fichier_Source(l_Chemin, "xlsx"), l_External.CompteRendu)
            End Using

            Dim l_Ligne = l_External.Datamart_XML.Lignes(0)
            ' The date column and the amount are both expected on the first column of the line:
            ' the date under "date", the amount as its measure.
            Assert.Equal(New Date(2024, 3, 15), l_Ligne.Colonnes(0).FindDate("date").Value)
            Assert.Equal(1234.5, l_Ligne.Colonnes(0).Mesure.Value)
        Finally
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", l_Ancien)
            Directory.Delete(l_Dossier, True)
        End Try
    End Sub

End Class
