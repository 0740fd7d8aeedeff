' Exports the grid's loaded table in two forms: CSV rows written to a supplied writer with
' progress reports, and lists of strings that describe the columns and rows in a length-prefixed
' text layout. Every path walks GridColumnStyles by index and keeps only the columns for which
' GetExportableColumn returns a column, so headers, type descriptors and cell values stay aligned.
' ExportVMCColumns and ExportVMCData call TryLoadTable first and return an empty list if it fails,
' while WriteCsvRows relies on the table and style already being set. Cell values are normalized
' by column type; for example, DBNull and a date equal to the column's MinDate become empty text.
Imports System.Globalization

Partial Public Class VSDataGrid
    Inherits DataGrid


    ''' <summary>
    ''' Returns False as soon as RaiseProcessingStep returns False, and anything already added to
    ''' the writer stays there. It returns True only after every row has been written.
    ''' </summary>
    Private Function WriteCsvRows(ByRef objCSVWriter As VSCtlCSVStreamWriter) As Boolean
        Dim txtTemp As String
        Dim objColumn As VSDataGridTextBoxColumn
        Dim p As Integer

        ' The header line is written only when ExportColumnHeaders is set. Without it the file
        ' starts directly with data rows.
        If _exportColumnHeaders Then
            ' Uses the same exportable-column filter as the data loop below, so the number of
            ' header values matches the number of values in each row.
            For p = 0 To _tableStyle.GridColumnStyles.Count - 1
                objColumn = GetExportableColumn(p)
                If Not objColumn Is Nothing Then
                    objCSVWriter.AddValue(_tableStyle.GridColumnStyles(p).HeaderText)
                End If
            Next
        End If

        ' With zero rows the loop never runs, so the division in the progress formula is never
        ' reached with a zero divisor.
        Dim numOfRow As Integer = GetRowCount()
        Dim nbRowLimit As Integer = numOfRow - 1
        Dim rowIdx As Integer
        For rowIdx = 0 To nbRowLimit
            ' Progress is reported once per batch of 100 rows. Because rowIdx is always below
            ' numOfRow, the value stays in the range 10 to 89. For example, rowIdx 200 of 1000
            ' gives 10 + floor(0.2 * 80) = 26.
            If rowIdx Mod 100 = 0 Then
                Dim nbProgress As Integer = CInt(10 + Math.Floor(rowIdx / numOfRow * 80))
                ' The placeholders are replaced by the 1-based first row of the batch and its last
                ' row, capped at the total. For example, rowIdx 200 of 250 gives 201 and 250.
                txtTemp = ProgressFormat.Replace(StringTable.cmj(41339), CStr(rowIdx + 1))
                txtTemp = txtTemp.Replace(StringTable.cmj(41342), CStr(Math.Min(rowIdx + 100, numOfRow)))
                If Not RaiseProcessingStep(nbProgress, txtTemp) Then
                    Return False
                End If
            End If
            objCSVWriter.NewLine()
            Dim colIdx As Integer
            Dim nbColLimit As Integer = _tableStyle.GridColumnStyles.Count - 1
            For colIdx = 0 To nbColLimit
                objColumn = GetExportableColumn(colIdx)
                If Not objColumn Is Nothing Then
                    Dim objCellValue As Object
                    ' The value is read through GetCellValue by column index, whereas
                    ' ExportVMCData reads the row directly by MappingName.
                    objCellValue = GetCellValue(_dataTable.Rows(rowIdx), colIdx)
                    If IsDBNull(objCellValue) Then
                        objCellValue = ""
                    End If
                    ' A non-date value, or a date equal to the column's MinDate, becomes empty.
                    ' Any other date is passed to the writer as a Date object, so the writer
                    ' decides how it is formatted.
                    If objColumn.ColumnType = eTextBoxColumnType.Date Then
                        If IsDate(objCellValue) Then
                            Dim dToComp As Date = CType(objCellValue, Date)
                            If dToComp = objColumn.MinDate Then
                                objCellValue = ""
                            Else
                                objCellValue = dToComp
                            End If
                        Else
                            objCellValue = ""
                        End If
                    Else
                        If objColumn.ColumnType = eTextBoxColumnType.MinTimeSpan Then
                            Dim nbVal As Integer
                            ' Only text that parses as an integer is converted, and anything else
                            ' is written unchanged. For percent columns the `/` operator yields a
                            ' Double, so 25 is written as 0.25.
                            If Integer.TryParse(CStr(objCellValue), nbVal) Then
                                objCellValue = nbVal
                            End If
                        Else
                            If objColumn.ColumnType = eTextBoxColumnType.Pourcent Then
                                Dim nbVal As Integer
                                If Integer.TryParse(CStr(objCellValue), nbVal) Then
                                    objCellValue = nbVal / 100
                                End If
                            Else
                                If objColumn.ColumnType = eTextBoxColumnType.Boolean Then
                                    ' The empty string, including a former DBNull, stays empty.
                                    ' Any other value goes through CType to Boolean, which raises
                                    ' an exception for text that cannot be converted.
                                    If Not "".Equals(objCellValue) Then
                                        Dim bCheck As Boolean = CType(objCellValue, Boolean)
                                        objCellValue = bCheck.ToString()
                                    End If
                                End If
                            End If
                        End If
                    End If

                    objCSVWriter.AddValue(objCellValue)
                End If
            Next
        Next

        Return True
    End Function

    ''' <summary>
    ''' Produces one string per exportable column that pairs the header text with a type descriptor
    ''' chosen from the column type. FormatField builds each string.
    ''' </summary>
    Public Function ExportVMCColumns() As Generic.List(Of String)
        Dim resList As New System.Collections.Generic.List(Of String)
        If Not TryLoadTable() Then
            Return resList
        End If
        Dim cptcrt As Integer = 0
        For idx As Integer = 0 To _tableStyle.GridColumnStyles.Count - 1
            Dim column As VSDataGridTextBoxColumn = GetExportableColumn(idx)

            If Not column Is Nothing Then
                cptcrt += 1
                Dim headerText As String = _tableStyle.GridColumnStyles(idx).HeaderText
                Dim family As String
                Select Case column.ColumnType
                    Case eTextBoxColumnType.String
                        family = StringTable.cmj(41336)
                    Case eTextBoxColumnType.Integer
                        family = StringTable.cmj(41334)
                    Case eTextBoxColumnType.Decimal
                        ' Decimal and percent descriptors append DecimalDigits, formatted with a
                        ' table-provided format string, to a type-specific prefix.
                        Dim prm As String = StringTable.cmj(41331)
                        Dim coef As Integer = column.DecimalDigits
                        family = prm & coef.ToString(StringTable.cmj(41329))
                    Case eTextBoxColumnType.Pourcent
                        Dim prm As String = StringTable.cmj(41295)
                        Dim coef As Integer = column.DecimalDigits
                        family = prm & coef.ToString(StringTable.cmj(41329))
                    Case eTextBoxColumnType.Date
                        ' A date column uses its ExportFormat when one is set and a fixed
                        ' descriptor otherwise. Types without their own case, such as Boolean and
                        ' MinTimeSpan, fall to Case Else.
                        If Not String.IsNullOrEmpty(column.ExportFormat) Then
                            family = StringTable.cmj(41293) & column.ExportFormat
                        Else
                            family = StringTable.cmj(41291)
                        End If
                    Case Else
                        family = StringTable.cmj(41311)
                End Select
                resList.Add(FormatField(headerText, family))
            End If
        Next
        Return resList
    End Function

    ''' <summary>
    ''' Produces one string per row by concatenating the length-prefixed text of each exportable
    ''' column. Empty or DBNull cells still get a prefix, so a field's position in the row depends
    ''' only on the column order.
    ''' </summary>
    Public Function ExportVMCData() As Generic.List(Of String)
        Dim resList As New System.Collections.Generic.List(Of String)
        If Not TryLoadTable() Then
            Return resList
        End If
        For rowIdx = 0 To GetRowCount() - 1
            Dim objColumn As VSDataGridTextBoxColumn
            Dim rowStr As String = ""
            Dim cellValue As Object
            Dim fieldText As String = ""
            Dim colIdx As Integer
            Dim nb As Integer = _tableStyle.GridColumnStyles.Count - 1
            For colIdx = 0 To nb
                objColumn = GetExportableColumn(colIdx)
                If Not objColumn Is Nothing Then
                    cellValue = _dataTable.Rows(rowIdx)(_tableStyle.GridColumnStyles(colIdx).MappingName)
                    If IsDBNull(cellValue) Then
                        fieldText = ""
                    Else
                        If objColumn.ColumnType = eTextBoxColumnType.Integer Then
                            Dim nbValue As Integer = CType(cellValue, Integer)
                            fieldText = nbValue.ToString(StringTable.cmj(41309))
                        Else
                            If objColumn.ColumnType = eTextBoxColumnType.Decimal Then
                                Dim dblValue As Double = CType(cellValue, Double)
                                ' The value is formatted with the invariant culture, and
                                ' DecimalDigits zeros are appended to the format prefix. For
                                ' example, DecimalDigits 3 adds "000", fixing three digits after
                                ' the prefix part.
                                fieldText = dblValue.ToString(StringTable.cmj(41307) + StrDup(objColumn.DecimalDigits, "0"c), CultureInfo.InvariantCulture)
                            Else
                                If objColumn.ColumnType = eTextBoxColumnType.Date Then
                                    If IsDate(cellValue) Then
                                        Dim dToComp As Date = CType(cellValue, Date)
                                        If dToComp = objColumn.MinDate Then
                                            fieldText = ""
                                        Else
                                            fieldText = Format(dToComp, StringTable.cmj(41304))
                                        End If
                                    Else
                                        fieldText = ""
                                    End If
                                Else
                                    If objColumn.ColumnType = eTextBoxColumnType.Pourcent Then
                                        ' The raw value is divided by 100 before being formatted
                                        ' with the invariant culture. For example, 25 becomes 0.25
                                        ' before formatting.
                                        cellValue = cellValue / 100
                                        fieldText = CType(cellValue, Double).ToString(StringTable.cmj(41252), CultureInfo.InvariantCulture)
                                    Else
                                        If objColumn.ColumnType = eTextBoxColumnType.Boolean Then
                                            Dim bCheck As Boolean = CType(cellValue, Boolean)
                                            fieldText = bCheck.ToString()
                                        Else
                                            ' Other column types use plain ToString, so their
                                            ' output follows the current culture, unlike the
                                            ' decimal and percent branches.
                                            fieldText = cellValue.ToString()
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If

                    rowStr = String.Concat(rowStr, EncodeLengthPrefixed(fieldText))
                End If
            Next
            resList.Add(rowStr)
        Next
        Return resList
    End Function

    ''' <summary>
    ''' Joins leading table strings, the length of p_value, p_value itself, the length of p_family,
    ''' p_family, and trailing table strings. The embedded lengths let a reader split the fields
    ''' without relying on delimiters.
    ''' </summary>
    Private Function FormatField(ByVal p_value As String, ByVal p_family As String) As String
        Return String.Concat(String.Concat(String.Concat(String.Concat(StringTable.cmj(41279) + StringTable.cmj(41277), p_value.Length.ToString(StringTable.cmj(41274)), p_value), p_family.Length.ToString(StringTable.cmj(41277)), p_family), StringTable.cmj(41279)), StringTable.cmj(41277))
    End Function

    ''' <summary>
    ''' A length of up to 255 is passed to ToPaddedHex with width 2, since 255 is the largest count
    ''' two hexadecimal digits can hold. A longer length is written after a marker string instead,
    ''' using a table-provided format.
    ''' </summary>
    Private Function EncodeLengthPrefixed(ByVal p_value As String) As String
        Dim resString As String
        Dim nbCharsAsLen As Integer = p_value.Length
        If nbCharsAsLen > 255 Then
            resString = StringTable.cmj(41270) + nbCharsAsLen.ToString(StringTable.cmj(41268))
        Else
            resString = ToPaddedHex(CUInt(nbCharsAsLen), 2)
        End If
        Return String.Concat(resString, p_value)
    End Function

    ''' <summary>
    ''' Shadows replaces the inherited DoubleClick with an event of type VSCellPositionEventHandler.
    ''' Handlers attached through a reference typed as the base class still attach to the base event
    ''' instead.
    ''' </summary>
    Public Shadows Event DoubleClick As VSCellPositionEventHandler
    Public Event BackgroundDoubleClick As BackgroundDoubleClickEventHandler

End Class
