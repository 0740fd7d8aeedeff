' Writes the grid's rows to a spreadsheet sheet that is reached only through late binding, with
' every property and method name taken from StringTable.cmj. ExportToExcel first builds two line
' objects and two border objects from the factory. It then writes a caption cell and a header row
' and assigns a number format to each column from the formats object. Next it fills the data rows
' with a conversion chosen by column type, and it ends with borders and an optional per-column
' setting. Grid columns are filtered by GetExportableColumn in four separate passes, each
' numbering sheet columns from zero, so all passes must apply the same filter for headers, formats
' and data to line up.
Imports System.Globalization


Partial Public Class VSDataGrid
    Inherits System.Windows.Forms.DataGrid



    ''' <summary>
    ''' Returns True when the export runs to the end and False only when RaiseProcessingStep reports
    ''' cancellation, in which case the sheet is left partly filled. The caption goes on cell row 0
    ''' and the headers on cell row headerRow - 1.
    ''' </summary>
    Private Function ExportToExcel(ByVal factory As Object, ByVal formats As Object, ByVal sheet As Object) As Boolean


        Dim columns As Object = Nothing
        Dim cell, range As Object
        Dim rangeText As String
        Dim rowIndex, rowCount As Integer
        Dim column As VSDataGridTextBoxColumn


        Dim colIndex As Integer = 1
        Dim lastColumn As Integer
        ' The range text uses headerRow as it stands, while the cell accessor uses headerRow - 1
        ' for the same header row. The two addressing schemes therefore differ by one, and data
        ' cells at row headerRow + rowIndex fall inside the range rows headerRow + 1 to lastRow.
        Dim headerRow As Integer = 3
        Dim lastRow As Integer
        Dim cultureName, decimalSeparator, groupSeparator As String


        Dim thinLine As Object = Nothing
        Dim thickLine As Object = Nothing
        Dim dataBorder As Object = Nothing
        Dim headerBorder As Object = Nothing
        Dim cellValue As Object
        Dim parsedValue As Integer
        Dim percentValue As Double
        Dim formatText, decimalsText As String
        Dim dateValue As Date
        ' Both format keys stay -1 until FindColumnIndex supplies them from the formats object.
        Dim textFormat As Integer = -1
        Dim numberFormat As Integer = -1
        Me.CurrentStep = StringTable.cmj(42439)
        columns = CallByName(sheet, StringTable.cmj(42415), CallType.Get)
        cultureName = CultureInfo.CurrentCulture.Name
        ' Passing False ignores user overrides, so the separators are the culture's defaults
        ' rather than any customised system settings.
        Dim culture As New CultureInfo(cultureName, False)
        decimalSeparator = culture.NumberFormat.NumberDecimalSeparator
        groupSeparator = culture.NumberFormat.NumberGroupSeparator


        ' The integer pattern includes the current culture's group separator, so a given culture
        ' always produces the same text for FindColumnIndex to look up.
        formatText = StringTable.cmj(42404) & groupSeparator & StringTable.cmj(42402) & groupSeparator & StringTable.cmj(42427)
        numberFormat = FindColumnIndex(formats, formatText)
        textFormat = FindColumnIndex(formats, StringTable.cmj(42421))


        ' Both line objects are made by the same factory call and differ only in the 40 or 60
        ' assigned below.
        thinLine = CallByName(factory, StringTable.cmj(42419), CallType.Get, StringTable.cmj(42370))
        thickLine = CallByName(factory, StringTable.cmj(42419), CallType.Get, StringTable.cmj(42370))


        Dim progressPercent As Integer
        Dim progressText As String
        CallByName(thinLine, StringTable.cmj(42340), CallType.Let, 0)
        CallByName(thinLine, StringTable.cmj(42366), CallType.Let, 0)
        CallByName(thinLine, StringTable.cmj(42319), CallType.Let, 40)
        CallByName(thinLine, StringTable.cmj(42304), CallType.Let, 0)


        CallByName(thickLine, StringTable.cmj(42340), CallType.Let, 0)
        CallByName(thickLine, StringTable.cmj(42366), CallType.Let, 0)
        CallByName(thickLine, StringTable.cmj(42319), CallType.Let, 60)
        CallByName(thickLine, StringTable.cmj(42304), CallType.Let, 0)


        ' The data border uses the thick line for its first four settings and the thin line for
        ' the last two.
        dataBorder = CallByName(factory, StringTable.cmj(42419), CallType.Get, StringTable.cmj(42323))
        CallByName(dataBorder, StringTable.cmj(42292), CallType.Let, thickLine)
        CallByName(dataBorder, StringTable.cmj(42252), CallType.Let, True)
        CallByName(dataBorder, StringTable.cmj(42269), CallType.Let, thickLine)
        CallByName(dataBorder, StringTable.cmj(42258), CallType.Let, True)
        CallByName(dataBorder, StringTable.cmj(42720), CallType.Let, thickLine)
        CallByName(dataBorder, StringTable.cmj(42743), CallType.Let, True)
        CallByName(dataBorder, StringTable.cmj(42695), CallType.Let, thickLine)
        CallByName(dataBorder, StringTable.cmj(42717), CallType.Let, True)
        CallByName(dataBorder, StringTable.cmj(42668), CallType.Let, thinLine)
        CallByName(dataBorder, StringTable.cmj(42685), CallType.Let, True)
        CallByName(dataBorder, StringTable.cmj(42631), CallType.Let, thinLine)
        CallByName(dataBorder, StringTable.cmj(42650), CallType.Let, True)


        ' The header border uses the thick line for every setting it assigns.
        headerBorder = CallByName(factory, StringTable.cmj(42419), CallType.Get, StringTable.cmj(42323))
        CallByName(headerBorder, StringTable.cmj(42292), CallType.Let, thickLine)
        CallByName(headerBorder, StringTable.cmj(42252), CallType.Let, True)
        CallByName(headerBorder, StringTable.cmj(42269), CallType.Let, thickLine)
        CallByName(headerBorder, StringTable.cmj(42258), CallType.Let, True)
        CallByName(headerBorder, StringTable.cmj(42720), CallType.Let, thickLine)
        CallByName(headerBorder, StringTable.cmj(42743), CallType.Let, True)
        CallByName(headerBorder, StringTable.cmj(42695), CallType.Let, thickLine)
        CallByName(headerBorder, StringTable.cmj(42717), CallType.Let, True)
        CallByName(headerBorder, StringTable.cmj(42631), CallType.Let, thickLine)
        CallByName(headerBorder, StringTable.cmj(42650), CallType.Let, True)


        rowCount = GetRowCount()
        ' For example, 250 rows give lastRow = 253, the last range row of data.
        lastRow = rowCount + headerRow


        ' Places the caption near the middle exported column: 5 columns give Ceiling(2.5) = 3,
        ' which is cell column 2, and 4 columns give cell column 1.
        colIndex = CInt(Math.Ceiling(CountExportColumns() / 2))
        cell = CallByName(sheet, StringTable.cmj(42598), CallType.Get, colIndex - 1, 0)
        CallByName(cell, StringTable.cmj(42612), CallType.Let, textFormat)
        CallByName(cell, StringTable.cmj(42567), CallType.Let, Me.CaptionText)
        CallByName(cell, StringTable.cmj(42560), CallType.Let, 150)
        CallByName(cell, StringTable.cmj(42581), CallType.Let, 2)
        CallByName(cell, StringTable.cmj(42537), CallType.Let, False)


        Me.CurrentStep = StringTable.cmj(42555)


        ' colIndex counts only exported columns, so skipped grid columns leave no gaps in the
        ' sheet.
        colIndex = -1
        For columnIndex As Integer = 0 To _tableStyle.GridColumnStyles.Count - 1

            column = Me.GetExportableColumn(columnIndex)
            If column Is Nothing = False Then


                colIndex += 1
                cell = CallByName(sheet, StringTable.cmj(42598), CallType.Get, colIndex, headerRow - 1)
                CallByName(cell, StringTable.cmj(42612), CallType.Let, textFormat)
                CallByName(cell, StringTable.cmj(42567), CallType.Let, _tableStyle.GridColumnStyles(columnIndex).HeaderText)
            End If

        Next


        ' Converts the last zero-based column into a count. With six exported columns colIndex
        ' ends at 5 and lastColumn is 6, and with none it is 0.
        lastColumn = colIndex + 1


        Me.CurrentStep = StringTable.cmj(42496)
        ' The header range covers one-based columns 1 to lastColumn on the header row and gets the
        ' header colour, the text format and the all-thick border.
        rangeText = f_Excel_GetRangeText(headerRow, 1, headerRow, lastColumn)
        range = CallByName(sheet, StringTable.cmj(42983), CallType.Get, rangeText)
        CallByName(range, StringTable.cmj(42996), CallType.Let, f_OpenOffice_Color_to_Integer(Me.HeaderBackColor))
        CallByName(range, StringTable.cmj(42612), CallType.Let, textFormat)
        CallByName(range, StringTable.cmj(42950), CallType.Let, headerBorder)


        colIndex = -1


        For columnIndex As Integer = 0 To _tableStyle.GridColumnStyles.Count - 1


            column = Me.GetExportableColumn(columnIndex)
            If column Is Nothing = False Then


                Me.CurrentStep = StringTable.cmj(42970) & CStr(columnIndex)


                colIndex += 1
                ' Each exported column's format is set once for its whole data block, from the
                ' first data row to lastRow, instead of cell by cell.
                rangeText = f_Excel_GetRangeText(headerRow + 1, colIndex + 1, lastRow, colIndex + 1)
                range = CallByName(sheet, StringTable.cmj(42983), CallType.Get, rangeText)
                Select Case column.ColumnType
                    Case eTextBoxColumnType.String
                        CallByName(range, StringTable.cmj(42612), CallType.Let, textFormat)
                    Case eTextBoxColumnType.Integer
                        CallByName(range, StringTable.cmj(42612), CallType.Let, numberFormat)
                    Case eTextBoxColumnType.Decimal
                        If column.DecimalDigits > 0 Then
                            ' With two decimal digits this is the culture's decimal separator
                            ' followed by two copies of the digit piece. The same suffix then
                            ' appears three times in the pattern.
                            decimalsText = decimalSeparator & StrDup(column.DecimalDigits, StringTable.cmj(42936))
                            formatText = StringTable.cmj(42404) & groupSeparator & StringTable.cmj(42934) & decimalsText & StringTable.cmj(42930) & groupSeparator & StringTable.cmj(42934) & decimalsText & StringTable.cmj(42894) & decimalsText
                            CallByName(range, StringTable.cmj(42612), CallType.Let, FindColumnIndex(formats, formatText))
                        Else
                            CallByName(range, StringTable.cmj(42612), CallType.Let, numberFormat)
                        End If
                    Case eTextBoxColumnType.Pourcent
                        If column.DecimalDigits > 0 Then
                            ' Percent columns with decimals get one digit piece, the separator and
                            ' DecimalDigits further copies. Otherwise they get a fixed pattern.
                            formatText = StringTable.cmj(42936) & decimalSeparator & StrDup(column.DecimalDigits, StringTable.cmj(42936)) & StringTable.cmj(42891)
                        Else
                            formatText = StringTable.cmj(42889)
                        End If
                        CallByName(range, StringTable.cmj(42612), CallType.Let, FindColumnIndex(formats, formatText))
                    Case eTextBoxColumnType.Date
                        ' Date columns receive a number format only when ExportFormat is set;
                        ' otherwise they stay text, matching the text written for them in the row
                        ' loop.
                        CallByName(range, StringTable.cmj(42581), CallType.Let, 1)
                        If String.IsNullOrEmpty(column.ExportFormat) = False Then
                            CallByName(range, StringTable.cmj(42612), CallType.Let, FindColumnIndex(formats, column.ExportFormat))
                        Else
                            CallByName(range, StringTable.cmj(42612), CallType.Let, textFormat)
                        End If
                    ' MinTimeSpan columns get one fixed pattern, which applies to the day
                    ' fractions written in the row loop.
                    Case eTextBoxColumnType.MinTimeSpan
                        formatText = StringTable.cmj(42886)
                        CallByName(range, StringTable.cmj(42612), CallType.Let, FindColumnIndex(formats, formatText))
                End Select
            End If

        Next


        Me.CurrentStep = StringTable.cmj(42910)


        For rowIndex = 0 To rowCount - 1


            ' Progress is reported once per 100 rows and scales into the 10 to 89 range. For 500
            ' rows, row 200 gives 10 + Floor(0.4 * 80) = 42 with the text placeholders replaced by
            ' 201 and 300. An empty table skips the loop, so rowCount is never a zero divisor
            ' here.
            If rowIndex Mod 100 = 0 Then
                progressPercent = CInt(10 + Math.Floor(rowIndex / rowCount * 80))
                progressText = ProgressFormat.Replace(StringTable.cmj(42854), CStr(rowIndex + 1))
                progressText = progressText.Replace(StringTable.cmj(42851), CStr(Math.Min(rowIndex + 100, rowCount)))
                ' Cancellation stops at once; nothing written so far is removed.
                If RaiseProcessingStep(progressPercent, progressText) = False Then
                    Return False
                End If
            End If


            colIndex = -1


            For columnIndex As Integer = 0 To _tableStyle.GridColumnStyles.Count - 1


                column = Me.GetExportableColumn(columnIndex)
                If column Is Nothing = False Then


                    colIndex += 1
                    Me.CurrentStep = StringTable.cmj(42848) & CStr(rowIndex) & StringTable.cmj(42824) & CStr(columnIndex)


                    ' The value is read by grid column index but written at the renumbered sheet
                    ' column colIndex.
                    cellValue = Me.GetCellValue(_dataTable.Rows(rowIndex), columnIndex)
                    cell = CallByName(sheet, StringTable.cmj(42598), CallType.Get, colIndex, headerRow + rowIndex)
                    ' A database null is written as empty text whatever the column type.
                    If IsDBNull(cellValue) Then
                        CallByName(cell, StringTable.cmj(42567), CallType.Let, "")


                    ElseIf column.ColumnType = eTextBoxColumnType.Date Then
                        If IsDate(cellValue) Then
                            dateValue = CDate(cellValue)
                            ' A date equal to the column's MinDate is treated as no date and
                            ' written empty.
                            If dateValue = column.MinDate Then
                                CallByName(cell, StringTable.cmj(42567), CallType.Let, "")
                            ElseIf String.IsNullOrEmpty(column.ExportFormat) = False Then
                                ' With ExportFormat set, the date goes in as a value so the range
                                ' format set earlier controls its display. Otherwise it is
                                ' formatted here with column.Format and written as text.
                                CallByName(cell, StringTable.cmj(42847), CallType.Let, dateValue)
                            Else
                                cellValue = Format(dateValue, column.Format)
                                CallByName(cell, StringTable.cmj(42567), CallType.Let, CStr(cellValue))
                            End If
                        Else
                            CallByName(cell, StringTable.cmj(42567), CallType.Let, "")
                        End If
                    ElseIf column.ColumnType = eTextBoxColumnType.MinTimeSpan Then


                        ' Minutes become a fraction of a day (1440 minutes), so 90 is written as
                        ' 0.0625. A value that does not parse as Integer leaves the cell
                        ' unwritten.
                        If Integer.TryParse(CStr(cellValue), parsedValue) Then
                            CallByName(cell, StringTable.cmj(42841), CallType.Let, parsedValue / 1440)
                        End If
                    ElseIf column.ColumnType = eTextBoxColumnType.Boolean Then


                        ' CBool raises an exception for values it cannot convert, and that
                        ' exception leaves the export.
                        CallByName(cell, StringTable.cmj(42847), CallType.Let, CBool(cellValue))
                    ElseIf column.ColumnType = eTextBoxColumnType.Pourcent Then
                        If Double.TryParse(CStr(cellValue), percentValue) Then
                            ' Percents become fractions for the percent format, for example
                            ' 25 becomes 0.25. A value that does not parse leaves the cell
                            ' unwritten.
                            CallByName(cell, StringTable.cmj(42847), CallType.Let, percentValue / 100)
                        End If
                    ElseIf column.ColumnType = eTextBoxColumnType.String Then


                        CallByName(cell, StringTable.cmj(42567), CallType.Let, CStr(cellValue))
                    Else


                        ' Integer, Decimal and any other column types pass the raw value through,
                        ' and the column's number format handles its display.
                        CallByName(cell, StringTable.cmj(42847), CallType.Let, cellValue)
                    End If
                End If
            Next
        Next


        Me.CurrentStep = StringTable.cmj(42835)


        ' The data border spans every data row and all exported columns in a single range.
        rangeText = f_Excel_GetRangeText(headerRow + 1, 1, lastRow, lastColumn)
        range = CallByName(sheet, StringTable.cmj(42983), CallType.Get, rangeText)
        CallByName(range, StringTable.cmj(42950), CallType.Let, dataBorder)

        ' Only zero is tested here; any other value, negative included, turns on the per-column
        ' setting below.
        If MaxAutoFitWidth <> 0 Then


            colIndex = -1


            For columnIndex As Integer = 0 To _tableStyle.GridColumnStyles.Count - 1


                column = Me.GetExportableColumn(columnIndex)
                If column Is Nothing = False Then


                    colIndex += 1
                    Me.CurrentStep = StringTable.cmj(42808) & CStr(columnIndex)


                    ' Uses the columns collection read at the start and sets a boolean property to
                    ' True on each exported sheet column.
                    CallByName(CallByName(columns, StringTable.cmj(42773), CallType.Get, colIndex), StringTable.cmj(41194), CallType.Let, True)
                End If
            Next
        End If

        ' Drops the local references to the late-bound range and cell objects before returning.
        range = Nothing
        cell = Nothing


        Return True
    End Function
End Class
