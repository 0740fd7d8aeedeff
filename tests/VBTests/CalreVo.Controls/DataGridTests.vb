Imports System.Reflection
Imports CalreVo.Controls

''' <summary>The VSDataGrid bound to a table: sorting by its header, its filter bar, its CSV export.</summary>
Public Class DataGridTests

    ''' <summary>
    ''' The rows are added as Durand, Martin, Bernard; sorted by nom they become Bernard, Durand,
    ''' Martin, the order the CSV check expects.
    ''' </summary>
    Private Shared Function Clients() As DataTable
        Dim t As New DataTable("clients")
        t.Columns.Add("nom", GetType(String))
        t.Columns.Add("ville", GetType(String))
        t.Columns.Add("montant", GetType(Decimal))
        t.Rows.Add("Durand", "Lyon", 12.5D)
        t.Rows.Add("Martin", "Paris", 3D)
        t.Rows.Add("Bernard", "Lyon", 7.25D)
        Return t
    End Function

    ''' <summary>A grid on a shown form, with one text column per field of the table.</summary>
    Private Shared Function Grille(ByVal p_Form As Form, ByVal p_Vue As DataView) As VSDataGrid
        Dim lGrid As New VSDataGrid With {.Top = 40, .Width = 400, .Height = 200}
        p_Form.Controls.Add(lGrid)
        ' MappingName matches the DataTable name, so this style applies to the bound view; column
        ' style i maps to table column i.
        Dim lStyle As New DataGridTableStyle With {.MappingName = "clients"}
        Dim lEntetes = {"Nom", "Ville", "Montant"}
        For i = 0 To 2
            Dim lCol As New VSDataGridTextBoxColumn(i) With {.MappingName = p_Vue.Table.Columns(i).ColumnName, .HeaderText = lEntetes(i)}
            ' Only the third column, montant, is decimal, so its values are written in the
            ' thread's culture: 7.25 becomes 7,25 under fr-FR.
            If i = 2 Then lCol.ColumnType = eTextBoxColumnType.Decimal
            lStyle.GridColumnStyles.Add(lCol)
        Next
        lGrid.TableStyles.Add(lStyle)
        lGrid.DataSource = p_Vue
        ' The form is shown so that the grid lays itself out and GetCellBounds and HitTest return
        ' real positions.
        p_Form.Show()
        Return lGrid
    End Function

    ''' <summary>Presses and releases the left button over the header of column p_Col.</summary>
    Private Shared Sub CliquerEntete(ByVal p_Grid As VSDataGrid, ByVal p_Col As Integer)
        ' x is the centre of the column's first cell; y is the first of the top 80 pixels that
        ' hit-tests as ColumnHeader, and First throws if none does.
        Dim lCellule = p_Grid.GetCellBounds(0, p_Col)
        Dim x = lCellule.Left + lCellule.Width \ 2
        Dim y = Enumerable.Range(0, 80).First(Function(v) p_Grid.HitTest(x, v).Type = DataGrid.HitTestType.ColumnHeader)
        Dim lFlags = BindingFlags.NonPublic Or BindingFlags.Instance
        Dim e As New MouseEventArgs(MouseButtons.Left, 1, x, y, 0)
        ' OnMouseDown and OnMouseUp are protected, so they are invoked by reflection to act out a
        ' click without real mouse input.
        GetType(Control).GetMethod("OnMouseDown", lFlags).Invoke(p_Grid, {e})
        GetType(Control).GetMethod("OnMouseUp", lFlags).Invoke(p_Grid, {e})
    End Sub

    <Fact>
    Public Sub HeaderClickSortsAndCsvExportFollowsTheSortedView()
        EnFrancais(Sub()
                       Dim lVue As New DataView(Clients())
                       Using f As New Form()
                           Dim lGrid = Grille(f, lVue)
                           CliquerEntete(lGrid, 0)
                           ' One click on the first header sorts the view ascending on that
                           ' column, written as its bracketed name.
                           Assert.Equal("[nom]", lVue.Sort)

                           Dim lFichier = IO.Path.GetTempFileName()
                           Try
                               ' The export follows the sorted view and heads each column with its
                               ' HeaderText. Blank lines are dropped before comparing, and 3 is
                               ' written without decimals.
                               Assert.True(lGrid.ExportCSV(lFichier, ";"))
                               Assert.Equal({"Nom;Ville;Montant", "Bernard;Lyon;7,25", "Durand;Lyon;12,5", "Martin;Paris;3"},
                                            IO.File.ReadAllLines(lFichier).Where(Function(l) l <> "").ToArray())
                           Finally
                               IO.File.Delete(lFichier)
                           End Try
                       End Using
                   End Sub)
    End Sub

    <Fact>
    Public Sub FilterBarJoinsTheTextOfItsBoxesOnce()
        ' The operators around the column and the value are hidden strings (StringTable), so only
        ' the column, the value and the single FilterChanged are checked.
        Using f As New Form()
            Dim lGrid = Grille(f, New DataView(Clients()))
            Dim lBarre As New VSDataGridFilterBar()
            f.Controls.Add(lBarre)
            lBarre.DataGrid = lGrid
            Dim lChangements = 0
            AddHandler lBarre.FilterChanged, Sub() lChangements += 1
            ' Column index 1 is ville; the filter is expected to hold the value lowercased, as
            ' lyon, and to leave the nom column out.
            lBarre.SetFilterText(1, "Lyon")
            ' BuildFilter must raise FilterChanged exactly once, even though SetFilterText was
            ' called before it.
            lBarre.BuildFilter()
            Assert.Equal(1, lChangements)
            Assert.False(lBarre.SyntaxError)
            Assert.StartsWith("ville", lBarre.Filter)
            Assert.Contains("lyon", lBarre.Filter)
            Assert.DoesNotContain("nom", lBarre.Filter)
        End Using
    End Sub

    <Fact>
    Public Sub CsvWriterQuotesATextThatHoldsALineBreak()
        Dim lFichier = IO.Path.GetTempFileName()
        Try
            ' A value holding a CRLF is wrapped whole in double quotes, the line break kept
            ' inside, and NewLine ends the record with Environment.NewLine.
            Dim lCsv As New VSCtlCSVStreamWriter(lFichier, ";")
            lCsv.AddValue("Durand")
            lCsv.AddValue("12 rue Haute" & vbCrLf & "Lyon")
            lCsv.NewLine()
            lCsv.Close()
            Assert.Equal("Durand;""12 rue Haute" & vbCrLf & "Lyon""" & Environment.NewLine, IO.File.ReadAllText(lFichier))
        Finally
            IO.File.Delete(lFichier)
        End Try
    End Sub

    <Fact>
    Public Sub PrintCellDrawsTheValueWithLiveBrushes()
        Using f As New Form()
            Dim lGrid = Grille(f, New DataView(Clients()))
            Dim lCol = CType(lGrid.TableStyles(0).GridColumnStyles(0), VSDataGridTextBoxColumn)
            Using bmp As New Bitmap(200, 40), g = Graphics.FromImage(bmp)
                ' Passed with a height of zero: the assertion after the call only holds if
                ' PrintCell sets the height of this rectangle, which it receives by reference.
                Dim lCellule As New Rectangle(0, 0, 150, 0)
                lCol.PrintCell(g, lCellule, "Durand", 0)
                Assert.True(lCellule.Height > 0)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub FilterBarLetsGoOfAGridWithACheckBoxColumn()
        Using f As New Form()
            Dim t = Clients()
            t.Columns.Add("actif", GetType(Boolean))
            Dim lGrid = Grille(f, New DataView(t))
            ' A bool column is added after binding; attaching the bar and then detaching it must
            ' leave DataGrid as Nothing without throwing.
            lGrid.TableStyles(0).GridColumnStyles.Add(New DataGridBoolColumn With {.MappingName = "actif"})
            Dim lBarre As New VSDataGridFilterBar()
            f.Controls.Add(lBarre)
            lBarre.DataGrid = lGrid
            lBarre.DataGrid = Nothing
            Assert.Null(lBarre.DataGrid)
        End Using
    End Sub

    <Fact>
    Public Sub LiteDecimalColumnShowsItsDecimalDigits()
        EnFrancais(Sub()
                       Dim lCol As New VSDataGridViewLiteTextBoxColumn With {.ColumnType = VSDataGridViewLiteTextBoxColumn.eTextBoxColumnType.Decimal, .DecimalDigits = 2}
                       ' With two decimal digits, 3.14159 is rounded to 3,14 and written with the
                       ' French comma.
                       Assert.Equal("3,14", lCol.FormatCell(CObj(3.14159D)))
                   End Sub)
    End Sub

    <Fact>
    Public Sub GridViewFilterBarRefreshedBeforeAnyGridStaysEmpty()
        Dim lBarre As New VSDataGridViewFilterBar()
        ' Refreshed before any grid is attached, the bar's indexer at column 0 must give an empty
        ' string rather than fail.
        lBarre.Refresh()
        Assert.Equal("", lBarre(0))
    End Sub

End Class
