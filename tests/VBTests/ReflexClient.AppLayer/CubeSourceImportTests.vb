Imports System.IO
Imports System.Xml.Serialization
Imports ClosedXML.Excel
Imports ReflexClient.AppLayer
Imports ReflexClient.Common

''' <summary>
''' Import of a CSV or XLSX file into the DataTable of a cube table (claAppSourceCubeCSV / XLSX, as claAppBaseCubeFichier
''' runs them). The table is found in the base schema (Config\SchemaBase.xml, written here) under the file or sheet
''' name; its columns come from the client base the first time, unless the source already holds the table: here the
''' test gives it, as the base would (types, sizes, key). The base is opened the quick admin way, which fails without
''' a server but leaves the schema in place.
''' </summary>
Public Class CubeSourceImportTests
    Implements IDisposable

    ''' <summary>
    ''' The same name serves the schema table, the CSV file and the XLSX sheet, so the import can
    ''' find the table from the file or sheet name.
    ''' </summary>
    Private Const NomTable As String = "CubeVentes_Jumelle"
    ''' <summary>
    ''' xUnit creates a new instance for each test, so each test gets its own folder.
    ''' </summary>
    Private ReadOnly _Dossier As String = Path.Combine(Path.GetTempPath(), "p004c_import_" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' The schema file sits in Config beside the test binaries; the constructor overwrites it and
    ''' Dispose restores any earlier copy.
    ''' </summary>
    Private ReadOnly _Schema As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Config", XMLSchemaBase.NomFichier)
    Private ReadOnly _AncienConfig As String = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")
    Private ReadOnly _Bag As claBag
    Private ReadOnly _Fichier As claAppBaseCubeFichier

    Public Sub New()
        Directory.CreateDirectory(_Dossier)
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", _Dossier)
        ' Any schema already there is copied aside before being overwritten, so Dispose can put it
        ' back.
        If File.Exists(_Schema) Then File.Copy(_Schema, Path.Combine(_Dossier, "SchemaBase.xml"))
        ' Creates Config when no schema was present, so File.Create below does not fail on a
        ' missing folder.
        Directory.CreateDirectory(Path.GetDirectoryName(_Schema))
        Dim l_Schema As New XMLSchemaBase
        ' A single cube table with code as its key column, filed under the cube_prix_revient id.
        l_Schema.Tables.Add(New claSchemaTable With {.Id_Table = CShort(eSchemaTable.cube_prix_revient), .Nom_Table = NomTable,
                                                      .Domaine = CShort(eSchemaDomaineBase.CUBE_Jumelle), .Col_Cle = "code"})
        Using l_Flux As FileStream = File.Create(_Schema)
            Call New XmlSerializer(GetType(XMLSchemaBase)).Serialize(l_Flux, l_Schema)
        End Using
        Try
            _Bag = New claBag(False)
            ' Assert.False makes the setup fail if the connection unexpectedly succeeds.
            Assert.False(New ClaAppLayer(_Bag).Connexion_Admin_User_ReflexClient_Rapide("ReflexClient_Test"))
            _Fichier = New claAppBaseCubeFichier(_Bag, 1)
            _Fichier.Journal = New CalreVo.Kernel.claJournal(Path.Combine(_Dossier, "import.log"), False)
        Catch
            Dispose()
            Throw
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The journal is closed first so import.log is no longer held open when the folder is
        ' deleted.
        If _Fichier IsNot Nothing AndAlso _Fichier.Journal IsNot Nothing Then _Fichier.Journal.Dispose()
        Dim l_Ancien As String = Path.Combine(_Dossier, "SchemaBase.xml")
        ' Puts back the saved schema, or removes the test schema when none existed, so Config is
        ' left as it was found.
        If File.Exists(l_Ancien) Then File.Copy(l_Ancien, _Schema, True) Else File.Delete(_Schema)
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", _AncienConfig)
        Directory.Delete(_Dossier, True)
    End Sub

    ''' <summary>The cube table as the client base describes it: key (id_env, id_bag, code), 100 measure columns.</summary>
    Private Shared Function TableDuCube() As DataTable
        Dim t As New DataTable(NomTable)
        t.Columns.Add("id_env", GetType(Integer))
        ' The limits of 10 characters on id_bag and 8 on code are what the "trop long" case
        ' breaks: C00000001 has 9.
        t.Columns.Add("id_bag", GetType(String)).MaxLength = 10
        t.Columns.Add("code", GetType(String)).MaxLength = 8
        t.Columns.Add("montant", GetType(Decimal))
        t.Columns.Add("date_piece", GetType(Date))
        t.Columns.Add("actif", GetType(Boolean))
        t.Columns.Add("region", GetType(String)).MaxLength = 3
        ' Format "00" names the columns VAL01 to VAL99, then VAL100.
        For i As Integer = 1 To 100
            t.Columns.Add("VAL" & i.ToString("00"), GetType(Decimal))
        Next
        ' The three-column key lets Rows.Find look up a row by {id_env, id_bag, code}.
        t.PrimaryKey = {t.Columns("id_env"), t.Columns("id_bag"), t.Columns("code")}
        Return t
    End Function

    Private Function Importer(ByVal p_Source As claAppSourceCube, ByVal p_Fichier As String) As DataTable
        ' Each call adds a new table with the same name, and a DataSet refuses a second table of
        ' that name, so each source serves one import only.
        p_Source.ds_Source.Tables.Add(TableDuCube())
        Dim l_Ok As Boolean = p_Source.Importer_Fichier_Source(p_Fichier)
        Assert.True(l_Ok, p_Source.ErrorMsg)
        Return p_Source.ds_Source.Tables(NomTable)
    End Function

    Private Function Csv(ByVal ParamArray p_Lignes() As String) As String
        ' The file takes the table's name so the import maps it to the schema table; each call
        ' overwrites the same file.
        Dim l_Chemin As String = Path.Combine(_Dossier, NomTable & ".csv")
        File.WriteAllLines(l_Chemin, p_Lignes)
        Return l_Chemin
    End Function

    Private Sub VerifierVentes(ByVal t As DataTable)
        Assert.Equal(2, t.Rows.Count)
        ' id_env is absent from the files yet the row is found with 0, so the import fills it;
        ' both sources must read 1234.5, the date, and booleans from oui/non or True/False.
        Dim r As DataRow = t.Rows.Find({0, "B1", "C001"})
        Assert.Equal(1234.5D, r("montant"))
        Assert.Equal(New Date(2024, 3, 15), r("date_piece"))
        Assert.Equal(True, r("actif"))
        ' The measure columns missing from the file stay null.
        Assert.True(r.IsNull("VAL01") AndAlso r.IsNull("VAL100"))
        Assert.Equal(False, t.Rows.Find({0, "B1", "C002"})("actif"))
    End Sub

    <Fact>
    Public Sub CsvFileIsLoadedIntoTheCubeTable()
        ' Headers in mixed case (ID_BAG, Code) must still match the columns, and "1 234,5" must
        ' read as 1234.5 with a space for thousands and a comma for decimals.
        Dim l_Source As New claAppSourceCubeCSV(_Bag, _Fichier, True) With {.FileSeparator = ";"}
        VerifierVentes(Importer(l_Source, Csv("ID_BAG;Code;Montant;Date_Piece;Actif",
                                               "B1;C001;1 234,5;2024-03-15;oui",
                                               "B1;C002;10;2024-03-16;non")))
    End Sub

    <Fact>
    Public Sub XlsxSheetIsLoadedIntoTheCubeTableAndSchemaSheetsAreSkipped()
        Dim l_Chemin As String = Path.Combine(_Dossier, "ventes.xlsx")
        Using wb As New XLWorkbook
            Dim ws = wb.Worksheets.Add(NomTable)
            ws.Cell(1, 1).Value = "id_bag" : ws.Cell(1, 2).Value = "code" : ws.Cell(1, 3).Value = "montant"
            ws.Cell(1, 4).Value = "date_piece" : ws.Cell(1, 5).Value = "actif"
            ws.Cell(2, 1).Value = "B1" : ws.Cell(2, 2).Value = "C001" : ws.Cell(2, 3).Value = 1234.5
            ws.Cell(2, 4).Value = New Date(2024, 3, 15) : ws.Cell(2, 5).Value = True
            ws.Cell(3, 1).Value = "B1" : ws.Cell(3, 2).Value = "C002" : ws.Cell(3, 3).Value = 10
            ws.Cell(3, 4).Value = New Date(2024, 3, 16) : ws.Cell(3, 5).Value = False
            ' A second sheet with a free cell; only the sheet named after the table is expected to
            ' load, so this one must not cause an error.
            wb.Worksheets.Add("Schema colonnes").Cell(1, 1).Value = "libre"
            wb.SaveAs(l_Chemin)
        End Using
        VerifierVentes(Importer(New claAppSourceCubeXLSX(_Bag, _Fichier, True), l_Chemin))
    End Sub

    <Fact>
    Public Sub BlankXlsxCellOfATextColumnIsLoadedEmpty()
        Dim l_Chemin As String = Path.Combine(_Dossier, "regions.xlsx")
        Using wb As New XLWorkbook
            Dim ws = wb.Worksheets.Add(NomTable)
            ws.Cell(1, 1).Value = "id_bag" : ws.Cell(1, 2).Value = "code" : ws.Cell(1, 3).Value = "region"
            ' Row 2 has no region cell; a text column is expected to get an empty string rather
            ' than null, while row 3 keeps "IDF".
            ws.Cell(2, 1).Value = "B1" : ws.Cell(2, 2).Value = "C001"
            ws.Cell(3, 1).Value = "B1" : ws.Cell(3, 2).Value = "C002" : ws.Cell(3, 3).Value = "IDF"
            wb.SaveAs(l_Chemin)
        End Using
        Dim t As DataTable = Importer(New claAppSourceCubeXLSX(_Bag, _Fichier, True), l_Chemin)
        Assert.Equal("", t.Rows.Find({0, "B1", "C001"})("region"))
        Assert.Equal("IDF", t.Rows.Find({0, "B1", "C002"})("region"))
    End Sub

    <Fact>
    Public Sub HeaderAndRowsThatBreakTheRulesStopTheImport()
        ' Cases in order: a column the table lacks, the id_env key supplied by the file, a header
        ' without id_bag, the same key twice, and a code longer than 8 characters.
        Dim l_Cas As New Dictionary(Of String, String()) From {
            {"ville", {"id_bag;code;ville", "B1;C001;Lyon"}},
            {"id_env", {"id_env;id_bag;code", "3;B1;C001"}},
            {"id_bag", {"code;montant", "C001;1"}},
            {"doublon", {"id_bag;code", "B1;C001", "B1;C001"}},
            {"trop long", {"id_bag;code", "B1;C00000001"}}}
        For Each l_Regle In l_Cas
            ' A new source for each case, so each gets a fresh table and the errors of one case do
            ' not carry into the next.
            Dim l_Source As New claAppSourceCubeCSV(_Bag, _Fichier, True)
            l_Source.ds_Source.Tables.Add(TableDuCube())
            Assert.False(l_Source.Importer_Fichier_Source(Csv(l_Regle.Value)), l_Regle.Key)
            ' Each refusal must name the file in its message.
            Assert.Contains(NomTable & ".csv", l_Source.ErrorMsg)
        Next
    End Sub

End Class
