' Exports the grid's table in two formats: an Excel workbook built with ClosedXML, and a delimited
' text file written through VSCtlCSVStreamWriter. Each export calls RaiseProcessingStep at 5
' percent before TryLoadTable and at 95 percent before saving, and stops when it returns False.
' The Excel path also reports progress every 100 rows. It writes only the grid columns for which
' GetExportableColumn returns an object, packing them into consecutive sheet columns. CurrentStep
' is updated at each Excel stage so an error message can name the stage that failed.
Imports System.IO
Imports ClosedXML.Excel

Partial Public Class VSDataGrid
    Inherits DataGrid

    ' table style for the applied columns and/or column arrangements

    ''' <summary>
    ''' Static locals keep the last name, object and index across calls and across instances. A repeat
    ''' call with the same name and the same p_Object returns the cached index without reading p_Object. IndexOf is
    ''' tried first and Find second, and any exception from Find gives -1.
    ''' </summary>
    Private Function FindColumnIndex(ByVal p_Object As Object, ByVal p_sColumnName As String) As Integer

        ' Holds the cached column index from the last lookup, or -1 when neither lookup found the
        ' name.
        Static _staticRowCount As Integer = -1
        Static _staticLabel As String = ""
        Static _staticObject As Object = Nothing

        ' The cache matches only when both the name and the very same object reference repeat; a
        ' different object with the same name is looked up again.
        If (p_sColumnName = _staticLabel AndAlso p_Object Is _staticObject) Then
            Return _staticRowCount
        End If

        _staticLabel = p_sColumnName
        _staticObject = p_Object
        ' Because p_Object is typed Object, ColumnNames and Columns are resolved at run time, so a
        ' p_Object without them throws here rather than at compile time.
        _staticRowCount = CInt(p_Object.ColumnNames.IndexOf(p_sColumnName, p_Object.Columns, False))

        If (_staticRowCount = -1) Then
            Try
                _staticRowCount = CInt(p_Object.ColumnNames.Find(p_sColumnName, p_Object.Columns))
            Catch ex As Exception
                _staticRowCount = -1
            End Try
        End If

        Return _staticRowCount

    End Function

    ''' <summary>
    ''' Builds a six-digit hex string with red, then green, then blue, and parses it, so red lands
    ''' in the most significant byte; for example R=255, G=128, B=0 gives "FF8000", which is
    ''' 16744448.
    ''' </summary>
    Public Shared Function f_OpenOffice_Color_to_Integer(ByVal Color As Color) As Integer

        Dim sGreen As String = Nothing
        Dim sBlue As String = Nothing

        Dim sRedHex As String = CStr(IIf(Color.R <> 0, Color.R.ToString("X2"), "00"))

        sGreen = CStr(IIf(Color.G <> 0, Color.G.ToString("X2"), "00"))

        sBlue = CStr(IIf(Color.B <> 0, Color.B.ToString("X2"), "00"))

        Return CInt("&H" & sRedHex.PadLeft(2, "0"c) & sGreen.PadLeft(2, "0"c) & sBlue.PadLeft(2, "0"c))

    End Function

    Public Function ExportOpenXML( _
        ByVal p_Path As String _
        ) As Boolean
        ' Type 0 is the only branch of WriteExcelFile that fills the worksheet.
        Return WriteExcelFile(0, p_Path)
    End Function

    Private Function WriteExcelFile( _
        ByVal p_Excel_type As Byte, _
        ByVal p_Path As String _
        ) As Boolean

        Dim sError As String = "Export to Excel"
        Dim bError As Boolean
        Dim objXLApp As ClosedXML.Excel.IXLWorksheet = Nothing
        Dim bExcel_ok As Boolean = False
        Dim xlWorkbook As ClosedXML.Excel.XLWorkbook

        bError = False

        CurrentStep = "Prepare data export"
        ' Both early returns before the Try come before the cursor is changed, so there is no
        ' cursor to restore on those paths.
        If Not RaiseProcessingStep(5, ExportFolder) Then
            bError = True
            Return True
        End If

        If Not TryLoadTable() Then
            Return False
        End If

        Windows.Forms.Cursor.Current = Cursors.WaitCursor

        CurrentStep = "Create data export file"
        xlWorkbook = New ClosedXML.Excel.XLWorkbook()

        Try
            CurrentStep = "Create worksheet"
            ' The workbook has a single sheet named "Data"; all content is written to it by
            ' WriteWorksheet.
            objXLApp = xlWorkbook.Worksheets.Add("Data")

            Select Case p_Excel_type
                Case 0
                    If Not WriteWorksheet(objXLApp) Then
                        bError = True
                        Return True
                    End If
                Case 1
            End Select

            CurrentStep = "Save data"
            If Not RaiseProcessingStep(95, OutputPath) Then
                bError = True
                Return True
            End If

            ' An existing file at the target path is deleted before SaveAs writes the new
            ' workbook.
            If File.Exists(p_Path) Then
                File.Delete(p_Path)
            End If

            xlWorkbook.SaveAs(p_Path)
            bExcel_ok = True

        Catch ex As Exception

            ' Any exception inside the Try, including one from WriteWorksheet or SaveAs, is shown
            ' with the current step name, and the method then returns False because bExcel_ok is
            ' still False.
            MsgBox( _
                "Error " & CurrentStep & ": " & vbCrLf & vbCrLf & _
                ex.Message, _
                MsgBoxStyle.Critical, _
                sError _
                )

        Finally

            ' Finally also runs on the early returns inside the Try, so the wait cursor is always
            ' reset once it has been set.
            Windows.Forms.Cursor.Current = Cursors.Default

        End Try

        Return bExcel_ok

    End Function

    Private Function WriteWorksheet( _
        ByVal objXLApp As ClosedXML.Excel.IXLWorksheet _
        ) As Boolean

        Dim nCol As Integer = 1
        Dim nRow As Integer
        Dim nRowCount As Integer
        Dim nLastRow As Integer
        Dim nColCount As Integer
        Dim nProgress As Integer
        Dim nAutoFitLastRow As Integer
        Dim i, j As Integer
        Dim vsDataGridTextBox As VSDataGridTextBoxColumn

        Dim xlThisRange As IXLRange
        Dim sRange As String
        Dim sProgress As String

        Dim v As Object = Nothing
        Dim bField_Print As Boolean

        ' The layout is title in row 1, column headers in row 3, and data rows from row 4 to
        ' nRowCount + 3.
        nRow = 3
        bField_Print = False

        CurrentStep = "Create data export file: Fill Data"
        nRowCount = GetRowCount()
        nLastRow = nRowCount + nRow
        ' Places the title in the middle exportable column; for example, five exportable columns
        ' give column 3.
        nCol = CInt(Math.Ceiling(CountExportColumns() / 2))

        'pintamos cabecera-titulo
        With objXLApp.Cell(1, nCol)
            .Value = CaptionText
            .Style.Font.SetBold()
            .Style.Alignment.SetWrapText(False)
            .Style.Alignment.SetHorizontal(XLAlignmentHorizontalValues.Center)
        End With

        'pintamos la cabecera de las columnas
        CurrentStep = "Write column headers"
        nCol = 0

        ' nCol counts only exportable columns, so skipped grid columns leave no empty sheet
        ' columns.
        For j = 0 To (_tableStyle.GridColumnStyles.Count - 1)
            vsDataGridTextBox = GetExportableColumn(j)

            If (vsDataGridTextBox IsNot Nothing) Then
                nCol += 1
                objXLApp.Cell(nRow, nCol).Value = _tableStyle.GridColumnStyles(j).HeaderText
            End If

        Next j

        nColCount = nCol

        'formatear el rango de celdas
        CurrentStep = "Format column headers"
        sRange = f_Excel_GetRangeText(nRow, 1, nRow, nColCount)
        xlThisRange = objXLApp.Range(sRange)
        xlThisRange.Style.Fill.SetBackgroundColor(XLColor.FromColor(HeaderBackColor))
        xlThisRange.Style.NumberFormat.SetFormat("@")
        xlThisRange.Style.Border.SetOutsideBorder(XLBorderStyleValues.Medium)
        xlThisRange.Style.Border.SetInsideBorder(XLBorderStyleValues.Medium)

        nCol = 0

        ' Each data column gets its number format from GetExportFormat before any values are
        ' written, so later SetValue calls land in cells that are already formatted.
        For j = 0 To (_tableStyle.GridColumnStyles.Count - 1)
            vsDataGridTextBox = GetExportableColumn(j)

            If (vsDataGridTextBox IsNot Nothing) Then
                nCol += 1
                sRange = f_Excel_GetRangeText(nRow + 1, nCol, nLastRow, nCol)
                xlThisRange = objXLApp.Range(sRange)
                xlThisRange.Style.NumberFormat.SetFormat(GetExportFormat(j, vsDataGridTextBox, True))
            End If

        Next j

        'pintamos los datos
        CurrentStep = "Write rows"

        For i = 0 To (nRowCount - 1)

            ' Progress is reported once per block of 100 rows and spans 10 to 90 percent; for
            ' example, with 250 rows and i = 200, the progress is 10 + floor(200 / 250 * 80) = 74,
            ' and the text reads rows 201 to 250.
            If (i Mod 100 = 0) Then
                nProgress = CInt(10 + Math.Floor(i / nRowCount * 80))

                sProgress = ProgressFormat.Replace("XXXX", CStr(i + 1))
                sProgress = sProgress.Replace("YYYY", CStr(Math.Min(i + 100, nRowCount)))

                If Not RaiseProcessingStep(nProgress, sProgress) Then
                    ' A False from RaiseProcessingStep cancels the export part way through the
                    ' rows, and WriteExcelFile then skips saving.
                    Return False
                End If
            End If

            nCol = 0

            For j = 0 To (_tableStyle.GridColumnStyles.Count - 1)
                vsDataGridTextBox = GetExportableColumn(j)

                If (vsDataGridTextBox IsNot Nothing) Then
                    nCol += 1

                    ' asignar info
                    v = f_Export_Format_CellInfo_of_DataTable(i, j, vsDataGridTextBox, bField_Print)
                    ' If bField_Print is True after the call, the cell is set to text format, so
                    ' the value is stored as written rather than reformatted by the column's
                    ' number format.
                    If bField_Print Then
                        objXLApp.Cell(nRow + i + 1, nCol).Style.NumberFormat.SetFormat("@")
                    End If

                    objXLApp.Cell(nRow + i + 1, nCol).SetValue(v)
                End If

            Next j

        Next i

        CurrentStep = "Format cells"
        sRange = f_Excel_GetRangeText(nRow + 1, 1, nLastRow, nColCount)
        xlThisRange = objXLApp.Range(sRange)

        'borde exterior
        xlThisRange.Style.Border.SetOutsideBorder(XLBorderStyleValues.Medium)

        ' Inner grid lines are drawn only for solid grid line styles: hair borders between rows
        ' when there are at least two rows, and thin right borders between columns.
        If _tableStyle.GridLineStyle = DataGridLineStyle.Solid Then

            If (nRowCount > 1) Then

                xlThisRange.Style.Border.SetInsideBorder(XLBorderStyleValues.Hair)

            End If

            If (nColCount > 1) Then

                nCol = 0

                For j = 0 To (_tableStyle.GridColumnStyles.Count - 2)
                    vsDataGridTextBox = GetExportableColumn(j)

                    If (vsDataGridTextBox IsNot Nothing) Then

                        'bordes verticales interiores
                        nCol += 1
                        sRange = f_Excel_GetRangeText(nRow + 1, nCol, nLastRow, nCol)
                        xlThisRange = objXLApp.Range(sRange)
                        ' The last sheet column is excluded so its right edge keeps the medium
                        ' outside border.
                        If (nCol < nColCount) Then
                            xlThisRange.Style.Border.SetRightBorder(XLBorderStyleValues.Thin)
                        End If

                    End If

                Next j

            End If

        End If

        'ajustar columnas
        If (MaxAutoFitWidth <> 0) Then

            ' A value of 0 skips auto-fit and -1 fits whole columns; otherwise fitting covers rows
            ' 1 to nRow + MaxAutoFitWidth - 1, so a limit of 50 fits rows 1 to 52.
            nAutoFitLastRow = nRow + MaxAutoFitWidth - 1
            nCol = 0

            For j = 0 To (_tableStyle.GridColumnStyles.Count - 1)
                vsDataGridTextBox = GetExportableColumn(j)

                If (vsDataGridTextBox IsNot Nothing) Then

                    CurrentStep = "Formatting columns - " & CStr(j)
                    nCol += 1

                    If (MaxAutoFitWidth = -1 OrElse nRowCount <= MaxAutoFitWidth) Then
                        objXLApp.Cell(1, nCol).WorksheetColumn().AdjustToContents()
                    Else
                        objXLApp.Cell(1, nCol).WorksheetColumn().AdjustToContents(1, nAutoFitLastRow)
                    End If

                End If

            Next j

        End If

        xlThisRange = Nothing
        Return True

    End Function

    Public Function ExportCSV( _
        ByVal p_Path As String, _
        ByVal p_Separator As String _
        ) As Boolean

        Dim sPath As String

        sPath = p_Path
        ' The writer is created here but closed by WriteCsv on every exit path.
        Dim oStreamWriterCSV As VSCtlCSVStreamWriter = New VSCtlCSVStreamWriter(p_Path, p_Separator)

        Return WriteCsv(sPath, oStreamWriterCSV)

    End Function

    Public Function ExportCSV( _
        ByVal p_Path As String, _
        ByVal p_Separator As String, _
        ByVal p_DecimalPointIsComma As Boolean _
        ) As Boolean

        Dim sPath As String

        sPath = p_Path
        ' This overload passes p_DecimalPointIsComma to the writer; the overload without it leaves
        ' that setting to the writer's own default.
        Dim oStreamWriterCSV As VSCtlCSVStreamWriter = New VSCtlCSVStreamWriter(p_Path, p_Separator, p_DecimalPointIsComma)

        Return WriteCsv(sPath, oStreamWriterCSV)

    End Function

    Private Function WriteCsv( _
         ByVal p_Path As String, _
         ByRef oStreamWriterCSV As VSCtlCSVStreamWriter _
         ) As Boolean

        Dim bResult As Boolean = False
        Dim sMessageError As String = "Export to CSV"

        ' On both early returns the writer is closed explicitly, because these returns come before
        ' the Try and its Finally.
        If Not RaiseProcessingStep(5, ExportFolder) Then
            oStreamWriterCSV.Close()
            Return True
        End If

        If Not TryLoadTable() Then
            oStreamWriterCSV.Close()
            Return False
        End If

        Windows.Forms.Cursor.Current = Cursors.WaitCursor

        Try

            If Not WriteCsvRows(oStreamWriterCSV) Then
                Return True
            End If

            If Not RaiseProcessingStep(95, OutputPath) Then
                Return True
            End If

            ' On the success path the writer is closed here, after the last progress
            ' step.
            oStreamWriterCSV.Close()
            bResult = True

        Catch ex As Exception

            MsgBox( _
                "Error: " & vbCrLf & vbCrLf & _
                ex.Message, _
                MsgBoxStyle.Critical, _
                sMessageError _
                )

        Finally

            ' Closes the writer on every path inside the Try that did not reach the successful
            ' close, including cancellation and exceptions.
            If Not bResult Then
                oStreamWriterCSV.Close()
            End If

            Windows.Forms.Cursor.Current = Cursors.Default

        End Try

        Return bResult

    End Function

End Class
