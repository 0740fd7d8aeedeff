' Writes the grid's rows into a late-bound spreadsheet worksheet object, either as a styled report
' with a caption, coloured header, borders and autofit, or as plain data with number formats
' chosen by column type. Both writers walk _tableStyle.GridColumnStyles, skip any style for which
' GetExportableColumn returns Nothing, and number sheet columns 1, 2, 3… so skipped grid columns
' leave no gaps. Each writer puts the header row first, which fixes the column count, then sets
' number formats on whole column ranges, and only then fills in the values. Range addresses come
' from the two shared helpers that turn row and column numbers into letter-number text. Every 100
' rows, progress goes to RaiseProcessingStep, and the writer stops and returns False as soon as
' that call returns False.
Option Explicit On

Imports System.Globalization

Partial Public Class VSDataGrid
    Inherits System.Windows.Forms.DataGrid

#Region " Exports to Office "

#Region " Export OpenOffice Calc "

    ''' <summary>
    ''' Lays out row 1 as the caption, row 3 as headers and row 4 onwards as data. Returns True once
    ''' everything is written, or False if the progress callback cancels. All members of p_wks are
    ''' resolved at run time, so a misspelt member name only fails when the export runs.
    ''' </summary>
    Private Function ApplyExcelSheetStyle(ByVal p_wks As Object) As Boolean
        Dim l_Range As Object
        Dim l_DataRangIdx As Integer
        Dim l_NbRows As Integer
        Dim l_gcol As VSDataGridTextBoxColumn
        Dim l_col As Integer = 1
        Dim l_NbColonnes As Integer
        Dim l_TitleRow As Integer = 3
        Dim l_EndRow As Integer
        Dim l_IdxDvtLig As Integer
        Dim l_ForceStringData As Boolean = False
        Dim l_Rgb_Color As System.Drawing.Color
        Dim l_rangetext As String
        Dim l_Value As Object
        Dim l_Percent As Integer
        Dim l_Message As String

        CurrentStep = StringTable.cmj(47593)
        l_NbRows = GetRowCount()
        l_EndRow = l_NbRows + l_TitleRow
        ' Puts the caption roughly above the middle header. With 5 exportable columns,
        ' Ceiling(2.5) gives column 3.
        l_col = CInt(Math.Ceiling(CountExportColumns() / 2))
        l_Range = p_wks.Cells(1, l_col)
        l_Range.Value = Me.CaptionText
        l_Range.Font.Bold = True
        CallByName(l_Range, StringTable.cmj(47552), CallType.Let, False)
        l_Range.HorizontalAlignment = -4108

        CurrentStep = StringTable.cmj(47523)
        ' l_col counts only exportable columns, while l_ColsRang stays the grid style index used
        ' for lookups. Every later loop repeats this same filter so that sheet columns line up
        ' with these headers.
        l_col = 0
        For l_ColsRang As Integer = 0 To _tableStyle.GridColumnStyles.Count - 1
            l_gcol = GetExportableColumn(l_ColsRang)
            If Not l_gcol Is Nothing Then
                l_col = l_col + 1
                p_wks.Cells(l_TitleRow, l_col).Value = _tableStyle.GridColumnStyles(l_ColsRang).HeaderText
            End If
        Next
        ' Every later range width depends on this count. With no exportable column it is 0, and
        ' the column letter helper then returns an empty string.
        l_NbColonnes = l_col

        CurrentStep = StringTable.cmj(47501)
        l_rangetext = f_Excel_GetRangeText(l_TitleRow, 1, l_TitleRow, l_NbColonnes)
        l_Range = p_wks.Range(l_rangetext)
        l_Rgb_Color = Me.HeaderBackColor
        l_Range.Interior.Color = RGB(l_Rgb_Color.R, l_Rgb_Color.G, l_Rgb_Color.B)
        l_Range.Interior.Pattern = 17
        '------ Format/Cells/Borders/style/Around
        For l_IdxDvtCol As Integer = 7 To 10
            l_Range.Borders(l_IdxDvtCol).LineStyle = 1
            l_Range.Borders(l_IdxDvtCol).Weight = -4138
        Next
        If l_NbColonnes > 1 Then
            l_Range.Borders(11).LineStyle = 1
            l_Range.Borders(11).Weight = -4138
        End If

        ' The number format is set on each whole data column before any value is written, from row
        ' 4 to l_EndRow. With 10 rows that is rows 4 to 13.
        l_col = 0
        For l_ColsRang As Integer = 0 To _tableStyle.GridColumnStyles.Count - 1
            l_gcol = GetExportableColumn(l_ColsRang)
            If Not l_gcol Is Nothing Then
                l_col = l_col + 1
                l_rangetext = f_Excel_GetRangeText(l_TitleRow + 1, l_col, l_EndRow, l_col)
                l_Range = p_wks.Range(l_rangetext)
                l_Range.NumberFormat = GetExportFormat(l_ColsRang, l_gcol, False)
            End If
        Next

        CurrentStep = StringTable.cmj(47402)
        ' With no rows this loop does not run, so the division by l_NbRows below is never reached
        ' with zero.
        For l_DataRangIdx = 0 To l_NbRows - 1
            If l_DataRangIdx Mod 100 = 0 Then
                ' Percent runs from 10 to below 90. At row index 200 of 1000, 10 + Floor(0.2 * 80)
                ' gives 26. The message shows the first row of the block and its last row, capped
                ' at the row count: index 900 of 950 gives 901 and 950.
                l_Percent = CInt(10 + Math.Floor(l_DataRangIdx / l_NbRows * 80))
                l_Message = ProgressFormat.Replace(StringTable.cmj(47415), CStr(l_DataRangIdx + 1))
                l_Message = l_Message.Replace(StringTable.cmj(47412), CStr(Math.Min(l_DataRangIdx + 100, l_NbRows)))
                If Not RaiseProcessingStep(l_Percent, l_Message) Then
                    Return False
                End If
            End If

            l_col = 0
            For l_ColsRang As Integer = 0 To _tableStyle.GridColumnStyles.Count - 1
                l_gcol = GetExportableColumn(l_ColsRang)
                If Not l_gcol Is Nothing Then
                    ' l_ForceStringData is never set to True here, so every value goes through the
                    ' non-forced path.
                    l_Value = f_Export_Format_CellInfo_of_DataTable(l_DataRangIdx, l_ColsRang, l_gcol, l_ForceStringData)
                    l_col = l_col + 1
                    p_wks.Cells(l_TitleRow + l_DataRangIdx + 1, l_col).Value = l_Value
                End If
            Next
        Next

        CurrentStep = StringTable.cmj(47409)
        l_rangetext = f_Excel_GetRangeText(l_TitleRow + 1, 1, l_EndRow, l_NbColonnes)
        l_Range = p_wks.Range(l_rangetext)
        For l_IdxDvtCol As Integer = 7 To 10
            l_Range.Borders(l_IdxDvtCol).LineStyle = 1
            l_Range.Borders(l_IdxDvtCol).Weight = -4138
        Next
        '------ Grille/Colonne
        If (_tableStyle.GridLineStyle = DataGridLineStyle.Solid) Then
            If l_NbColonnes > 1 Then
                l_Range.Borders(11).LineStyle = 1
                l_Range.Borders(11).Weight = 2
            End If
            '------ Grille Lignes
            If l_NbRows > 1 Then
                l_Range.Borders(12).LineStyle = 1
                l_Range.Borders(12).Weight = 1
            End If
        End If
        '------Cells/EntieresColonne/BestFit
        If MaxAutoFitWidth <> 0 Then
            l_IdxDvtLig = l_TitleRow + MaxAutoFitWidth - 1
            l_col = 0
            For l_ColsRang As Integer = 0 To _tableStyle.GridColumnStyles.Count - 1
                l_gcol = GetExportableColumn(l_ColsRang)
                If Not l_gcol Is Nothing Then
                    CurrentStep = StringTable.cmj(47387) & CStr(l_ColsRang)
                    l_col = l_col + 1
                    If (MaxAutoFitWidth = -1) OrElse (l_NbRows <= MaxAutoFitWidth) Then
                        CallByName(p_wks.Cells(1, l_col).EntireColumn, StringTable.cmj(47856), CallType.Method)
                    Else
                        l_rangetext = f_Excel_GetRangeText(1, l_col, l_IdxDvtLig, l_col)
                        l_Range = p_wks.Range(l_rangetext)
                        CallByName(CallByName(l_Range, StringTable.cmj(47816), CallType.Get), StringTable.cmj(47856), CallType.Method)
                    End If
                End If
            Next
        End If

        l_Range = Nothing
        ApplyExcelSheetStyle = True
    End Function

    ''' <summary>
    ''' Writes a plain table with headers in row 1 and data from row 2, with no caption or borders.
    ''' Each column's number format follows its ColumnType, and some values are converted so that
    ''' format displays them. Returns False only when the progress callback cancels.
    ''' </summary>
    Private Function WriteExcelData(ByVal p_wks As Object) As Boolean
        Dim l_Range As Object
        Dim l_DataRangIdx As Integer
        Dim l_NbRows As Integer
        Dim l_gcol As VSDataGridTextBoxColumn
        Dim l_col As Integer = 1
        Dim l_NbColonnes As Integer
        Dim l_TitleRow As Integer = 1
        Dim l_EndRow As Integer
        ' The separators are read from the current culture each time the method runs, so the
        ' format strings built below change with the machine's regional settings.
        Dim l_DecimalSeparator As String = NumberFormatInfo.CurrentInfo.NumberDecimalSeparator
        Dim l_GroupSeparator As String = NumberFormatInfo.CurrentInfo.NumberGroupSeparator
        Dim l_IntegerFormat As String = "#" & l_GroupSeparator & StringTable.cmj(47838) & l_GroupSeparator & StringTable.cmj(47831)
        Dim l_rangetext As String
        Dim l_Value As Object
        Dim l_DecimalFormat As String
        Dim l_DecimalDigits As String
        Dim l_Date As DateTime
        Dim l_Percent As Integer
        Dim l_Message As String

        CurrentStep = StringTable.cmj(47825)
        l_NbRows = GetRowCount()
        l_EndRow = l_NbRows + l_TitleRow

        CurrentStep = StringTable.cmj(47802)
        l_col = 0
        For l_ColsRang As Integer = 0 To _tableStyle.GridColumnStyles.Count - 1
            l_gcol = GetExportableColumn(l_ColsRang)
            If Not l_gcol Is Nothing Then
                l_col = l_col + 1
                p_wks.Cells(l_TitleRow, l_col).Value = _tableStyle.GridColumnStyles(l_ColsRang).HeaderText
            End If
        Next
        l_NbColonnes = l_col
        l_rangetext = f_Excel_GetRangeText(l_TitleRow, 1, l_TitleRow, l_NbColonnes)
        l_Range = p_wks.Range(l_rangetext)
        CallByName(l_Range, StringTable.cmj(47726), CallType.Let, StringTable.cmj(47721))

        l_col = 0
        For l_ColsRang As Integer = 0 To _tableStyle.GridColumnStyles.Count - 1
            l_gcol = GetExportableColumn(l_ColsRang)
            If Not l_gcol Is Nothing Then
                CurrentStep = StringTable.cmj(47714) & CStr(l_ColsRang)
                l_col = l_col + 1
                l_rangetext = f_Excel_GetRangeText(l_TitleRow + 1, l_col, l_EndRow, l_col)
                l_Range = p_wks.Range(l_rangetext)
                Select Case l_gcol.ColumnType
                    Case eTextBoxColumnType.String
                        l_Range.NumberFormat = "@"
                    Case eTextBoxColumnType.Integer
                        l_Range.NumberFormat = l_IntegerFormat
                    Case eTextBoxColumnType.Decimal
                        If l_gcol.DecimalDigits > 0 Then
                            l_DecimalDigits = l_DecimalSeparator & StrDup(l_gcol.DecimalDigits, "0")
                            ' With "." and "," as separators and DecimalDigits 2, this builds
                            ' "#,##0.00#;#,##0.00-#.00": a positive section, then a negative
                            ' section after the semicolon.
                            l_DecimalFormat = "#" & l_GroupSeparator & "##0" & l_DecimalDigits & "#;#" & l_GroupSeparator & "##0" & l_DecimalDigits & "-#" & l_DecimalDigits
                            l_Range.NumberFormat = l_DecimalFormat
                        Else
                            l_Range.NumberFormat = l_IntegerFormat
                        End If
                    Case eTextBoxColumnType.Pourcent
                        If l_gcol.DecimalDigits > 0 Then
                            ' With DecimalDigits 2 this gives "0.00%". The data loop divides
                            ' stored values by 100 to suit it, so 12.5 shows as 12.50%.
                            l_Range.NumberFormat = "0" & l_DecimalSeparator & StrDup(l_gcol.DecimalDigits, "0") & "%"
                        Else
                            l_Range.NumberFormat = StringTable.cmj(47678)
                        End If
                    Case eTextBoxColumnType.Date
                        CallByName(l_Range, StringTable.cmj(47675), CallType.Let, -4131)
                        'Format d'export (pour les dates par exemple)
                        If Not String.IsNullOrEmpty(l_gcol.ExportFormat) Then
                            l_Range.NumberFormat = l_gcol.ExportFormat
                        End If
                End Select
            End If
        Next

        CurrentStep = StringTable.cmj(47623)
        For l_DataRangIdx = 0 To l_NbRows - 1
            If l_DataRangIdx Mod 100 = 0 Then
                l_Percent = CInt(10 + Math.Floor(l_DataRangIdx / l_NbRows * 80))
                l_Message = ProgressFormat.Replace(StringTable.cmj(47632), CStr(l_DataRangIdx + 1))
                l_Message = l_Message.Replace(StringTable.cmj(48109), CStr(Math.Min(l_DataRangIdx + 100, l_NbRows)))
                If Not RaiseProcessingStep(l_Percent, l_Message) Then
                    Return False
                End If
            End If

            l_col = 0
            For l_ColsRang As Integer = 0 To _tableStyle.GridColumnStyles.Count - 1
                l_gcol = GetExportableColumn(l_ColsRang)
                If Not l_gcol Is Nothing Then
                    CurrentStep = StringTable.cmj(48106) & CStr(l_DataRangIdx) & StringTable.cmj(48115) & CStr(l_ColsRang)
                    ' The row is read from _dataTable at the same index as the loop counter, and
                    ' the column by the grid style index rather than the sheet column.
                    l_Value = GetCellValue(_dataTable.Rows(l_DataRangIdx), l_ColsRang)
                    If l_gcol.ColumnType = eTextBoxColumnType.Date Then
                        ' A date equal to the column's MinDate becomes an empty cell. With
                        ' ExportFormat set, the DateTime goes in as-is so the range format renders
                        ' it. Otherwise it is written as text formatted with the column's Format.
                        ' Values that are not dates become empty strings.
                        If IsDate(l_Value) Then
                            l_Date = CDate(l_Value)
                            If l_Date = l_gcol.MinDate Then
                                l_Value = ""
                            ElseIf Not String.IsNullOrEmpty(l_gcol.ExportFormat) Then
                                l_Value = l_Date
                            Else
                                l_Value = Format(l_Date, l_gcol.Format)
                            End If
                        Else
                            l_Value = ""
                        End If
                    ElseIf l_gcol.ColumnType = eTextBoxColumnType.Pourcent Then
                        l_Value = l_Value / 100
                    ElseIf l_gcol.ColumnType = eTextBoxColumnType.Boolean Then
                        l_Value = CBool(l_Value)
                    End If
                    l_col = l_col + 1
                    p_wks.Cells(l_TitleRow + l_DataRangIdx + 1, l_col).Value = l_Value
                End If
            Next
        Next

        l_Range = Nothing
        WriteExcelData = True
    End Function

    ''' <summary>
    ''' Builds a two-cell address as letter-number text on each side of a separator from
    ''' StringTable. For example, (3, 1, 3, 4) gives "A3" and "D3" joined by that separator.
    ''' </summary>
    Public Shared Function f_Excel_GetRangeText(ByVal p_Cell1_Row As Integer, ByVal p_Cell1_Column As Integer, ByVal p_Cell2_Row As Integer, ByVal p_Cell2_Column As Integer) As String
        Return f_Excel_ColumnNumber_2_Letter(p_Cell1_Column) & p_Cell1_Row.ToString() & StringTable.cmj(48074) & f_Excel_ColumnNumber_2_Letter(p_Cell2_Column) & p_Cell2_Row.ToString()
    End Function

    ''' <summary>
    ''' Converts a column number to letters in base 26 with no zero digit. For 28, (27 Mod 26) = 1
    ''' gives "B" and 27 \ 26 = 1 is left; then 0 gives "A", giving "AB". For 26, 25 gives "Z" and
    ''' the loop ends. 0 returns an empty string.
    ''' </summary>
    Public Shared Function f_Excel_ColumnNumber_2_Letter(ByVal p_ColumnNumber As Integer) As String
        Dim l_Modulo As Integer
        Dim l_Letters As String = ""
        While p_ColumnNumber <> 0
            l_Modulo = (p_ColumnNumber - 1) Mod 26
            p_ColumnNumber = (p_ColumnNumber - 1) \ 26
            l_Letters = Chr(65 + l_Modulo) & l_Letters
        End While
        Return l_Letters
    End Function

    ''' <summary>
    ''' The public entry point. It hands the whole export to ExportGrid with fixed arguments.
    ''' </summary>
    Sub ExportOpenOffice()
        ExportGrid(0, "")
    End Sub

#End Region
#End Region

End Class
