' Support routines for the grid's export and column handling. They count rows in whichever bound
' source is present and locate text-column styles in _tableStyle, skipping hidden or
' non-exportable ones. They read cell values, including values pulled through a parent relation,
' and turn them into export values and format strings. They also raise processing-step events and
' rebuild the table style when a column is dragged to a new position. Shared state is _tableStyle,
' _dataTable, CurrentStep and the current row/column fields.
Imports System.Globalization

Partial Public Class VSDataGrid
    Inherits DataGrid



    ''' <summary>
    ''' Checks the source in order DataView, DataTable, DataSet; any other source, including
    ''' Nothing, yields 0.
    ''' </summary>
    Friend Function GetRowCount() As Integer
        Dim tableName As String = ""
        Dim count As Integer = 0
        Dim view As DataView = TryCast(DataSource, DataView)
        If Not (view Is Nothing) Then
            count = view.Count
        Else
            If TypeOf DataSource Is DataTable Then
                count = CType(DataSource, DataTable).Rows.Count
            ElseIf TypeOf DataSource Is DataSet Then
                tableName = GetCurrentTableName()

                ' An empty current table name means no table is selected in the DataSet, so the
                ' count stays 0.
                If tableName.Length > 0 Then
                    count = CType(DataSource, DataSet).Tables(tableName).Rows.Count
                End If
            End If
        End If

        Return count
    End Function

    ''' <summary>
    ''' The match is case-insensitive through ToLower and stops at the first style whose mapping
    ''' name matches. If that style is not a VSDataGridTextBoxColumn, the result is Nothing even
    ''' when a later style would match.
    ''' </summary>
    Private Function FindTextColumnByName(ByVal name As String) As VSDataGridTextBoxColumn
        Dim result As VSDataGridTextBoxColumn = Nothing

        For Each columnStyle As DataGridColumnStyle In _tableStyle.GridColumnStyles
            If columnStyle.MappingName.ToLower() = name.ToLower() Then
                If TypeOf columnStyle IsNot VSDataGridTextBoxColumn Then Exit For
                result = CType(columnStyle, VSDataGridTextBoxColumn)
                Exit For
            End If
        Next

        Return result
    End Function

    ''' <summary>
    ''' index must be valid for _tableStyle.GridColumnStyles. A style with width 0 or less is
    ''' treated as absent, the same as a non-text style.
    ''' </summary>
    Private Function GetTextColumnAt(ByVal index As Integer) As VSDataGridTextBoxColumn
        Dim result As VSDataGridTextBoxColumn = Nothing

        If _tableStyle.GridColumnStyles(index).Width > 0 Then
            If TypeOf _tableStyle.GridColumnStyles(index) Is VSDataGridTextBoxColumn Then
                result = CType(_tableStyle.GridColumnStyles(index), VSDataGridTextBoxColumn)
            End If
        End If

        Return result
    End Function

    ''' <summary>
    ''' A column is exportable only when it is visible (width above 0), is a text column and has
    ''' ExportVisible set.
    ''' </summary>
    Private Function GetExportableColumn(ByVal index As Integer) As VSDataGridTextBoxColumn
        Dim column As VSDataGridTextBoxColumn = GetTextColumnAt(index)

        If column IsNot Nothing Then
            If column.ExportVisible Then
                Return column
            End If
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Example: five styles where one has width 0, one is not a text column and one has
    ''' ExportVisible False gives 2.
    ''' </summary>
    Friend Function CountExportColumns() As Integer
        Dim count As Integer = 0
        For index As Integer = 0 To _tableStyle.GridColumnStyles.Count - 1
            If GetExportableColumn(index) IsNot Nothing Then
                count += 1
            End If
        Next

        Return count
    End Function

    ''' <summary>
    ''' Builds a format string from the column type, using invariant or current-culture separators.
    ''' Column types not listed below, such as Boolean or DateTime, return String.Empty.
    ''' </summary>
    Private Function GetExportFormat(ByVal index As Integer, ByVal column As VSDataGridTextBoxColumn, ByVal invariant As Boolean) As String
        Dim format As String = String.Empty
        Dim decimalSeparator, groupSeparator, integerFormat, decimals As String
        Dim unit As String = String.Empty

        ' CurrentStep is shared state, left as "_" plus the column index, e.g. "_3".
        CurrentStep = "_" & index

        If invariant Then
            decimalSeparator = NumberFormatInfo.InvariantInfo.NumberDecimalSeparator
            groupSeparator = NumberFormatInfo.InvariantInfo.NumberGroupSeparator
        Else
            decimalSeparator = NumberFormatInfo.CurrentInfo.NumberDecimalSeparator
            groupSeparator = NumberFormatInfo.CurrentInfo.NumberGroupSeparator
        End If

        ' A unit is appended to numeric formats only when ExportRightUnit has visible characters.
        If Not String.IsNullOrWhiteSpace(column.ExportRightUnit) Then
            unit = " & """ & column.ExportRightUnit & """"
        End If

        integerFormat = "If(0 = parseFloat([" & groupSeparator & "###" & unit & """ + ', '" & groupSeparator & "###" & unit & """ + ')' + """ & unit

        Select Case column.ColumnType
            Case eTextBoxColumnType.String
                format = ""
            Case eTextBoxColumnType.Integer
                format = integerFormat
            Case eTextBoxColumnType.Decimal
                If column.DecimalDigits > 0 Then
                    ' Example: DecimalDigits 2 with "." as separator gives ".00".
                    decimals = decimalSeparator & StrDup(column.DecimalDigits, "0")
                    format = "If(0 = parseFloat([" & groupSeparator & "###" & decimals & unit & """ + ', '" & groupSeparator & "###" & decimals & unit & """ + ')' + """ & decimals & unit
                Else
                    format = integerFormat
                End If
            Case eTextBoxColumnType.Pourcent
                If column.DecimalDigits <= 0 Then
                    format = """"""
                Else
                    format = "0" & decimalSeparator & StrDup(column.DecimalDigits, "0") & """"
                End If
            Case eTextBoxColumnType.Date
                ' Date columns reuse the column's own ExportFormat unchanged.
                format = column.ExportFormat
            Case eTextBoxColumnType.MinTimeSpan
                format = """ + String.Format(""{0:D1}d {0:D2}h'"" + cs + ""'{2:D2}"")"
        End Select

        Return format
    End Function

    ''' <summary>
    ''' Join columns take the value from the parent row reached through RelationName. A missing
    ''' parent row gives an empty string. Any exception also gives an empty string, so callers
    ''' cannot tell a failed read from an empty value.
    ''' </summary>
    Private Function GetCellValue(ByVal row As DataRow, ByVal index As Integer) As Object
        Try
            If TypeOf _tableStyle.GridColumnStyles(index) Is VSDataGridJoinTextBoxColumn Then
                Dim parentRow As DataRow
                parentRow = row.GetParentRow(CType(_tableStyle.GridColumnStyles(index), VSDataGridJoinTextBoxColumn).RelationName)
                If parentRow Is Nothing Then
                    Return String.Empty
                End If
                Return parentRow(CType(_tableStyle.GridColumnStyles(index), VSDataGridJoinTextBoxColumn).ParentField)
            End If
            Return row(_tableStyle.GridColumnStyles(index).MappingName)
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' The value of one cell as written to a sheet, by column type as in the CSV export. p_AsText
    ''' tells whether the value must be stored as text rather than converted by the sheet.
    ''' </summary>
    Private Function f_Export_Format_CellInfo_of_DataTable(ByVal p_Row As Integer, ByVal p_Column As Integer, ByVal p_GridColumn As VSDataGridTextBoxColumn, ByRef p_AsText As Boolean) As Object
        ' Rows are read from _dataTable by position, not from the grid's DataSource.
        Dim value As Object = GetCellValue(_dataTable.Rows(p_Row), p_Column)
        Dim number As Double

        p_AsText = False
        ' DBNull becomes an empty string with p_AsText left False.
        If IsDBNull(value) Then
            Return ""
        End If
        Select Case p_GridColumn.ColumnType
            Case eTextBoxColumnType.Date, eTextBoxColumnType.DateTime
                ' A value that is not a date, or equals the column's MinDate, is exported blank.
                If Not IsDate(value) OrElse CDate(value) = p_GridColumn.MinDate Then
                    Return ""
                End If
                ' With an ExportFormat set, the Date itself is returned so the sheet can format
                ' it. Otherwise the date is formatted with the grid Format and flagged as text.
                If Not String.IsNullOrEmpty(p_GridColumn.ExportFormat) Then
                    Return CDate(value)
                End If
                p_AsText = True
                Return Format(CDate(value), p_GridColumn.Format)
            Case eTextBoxColumnType.Pourcent
                ' Example: 12.5 becomes 0.125. An unparsable value falls through and is returned
                ' unchanged.
                If Double.TryParse(value.ToString(), number) Then
                    Return number / 100
                End If
            Case eTextBoxColumnType.Boolean
                Return CBool(value)
            Case eTextBoxColumnType.String, eTextBoxColumnType.Text
                p_AsText = True
                Return value.ToString()
        End Select
        Return value
    End Function

    Private Function AreValuesEqual(ByVal first As Object, ByVal second As Object) As Boolean
        ' Two DBNull values are equal, and exactly one DBNull makes them unequal. Other values are
        ' compared with the Visual Basic = operator on Object.
        Dim bothNull As Boolean = (first Is DBNull.Value And second Is DBNull.Value)
        If bothNull Then Return True

        If first Is DBNull.Value Or second Is DBNull.Value Then Return False

        Return first = second

    End Function

    Private Function ToPaddedHex(ByVal value As UInteger, ByVal digits As Byte) As String
        ' value must be below 16 to the power digits; for example, with digits 2 the limit is 255.
        ' Larger values throw.
        If value >= 16 ^ digits Then
            Throw New Exception("Valeur err 0108: " & value & " ne peut pas coder un nombre hexadécimal")
        End If
        ' Padded on the left with zeros to digits characters.
        Return value.ToString("") _
                .PadLeft(digits, "0"c)
    End Function

    Private Function RaiseProcessingStep(ByVal stepValue As Integer, Optional ByVal stepName As String = "") As Boolean
        ' The Static name persists across calls, so a caller can pass the name once and later send
        ' only step values under that name.
        Static _processingStepName As String = ""

        If stepName.Length > 0 Then _processingStepName = stepName
        Dim args As New VSProcessingStepEventArgs(stepValue, _processingStepName)
        ' Copying the handler before the null check keeps the test and the call on the same
        ' delegate.
        Dim handler As VSProcessingStepEventHandler = ProcessingStepEvent
        If handler IsNot Nothing Then
            handler.Invoke(Me, args)
        End If

        ' Returns False when any handler sets Cancel, letting the caller stop its loop.
        Return Not args.Cancel
    End Function

    Private Sub ResetColumnStyles()
        ' Resets text columns in every table style, not only _tableStyle.
        For styleIndex As Integer = 0 To TableStyles.Count - 1
            For columnIndex As Integer = 0 To TableStyles(styleIndex).GridColumnStyles.Count - 1
                If TypeOf TableStyles(styleIndex).GridColumnStyles(columnIndex) Is VSDataGridTextBoxColumn Then
                    CType(TableStyles(styleIndex).GridColumnStyles(columnIndex), VSDataGridTextBoxColumn).OnReset()
                End If
            Next
        Next
    End Sub

    Public Sub Refresh_Columns()
        ResetColumnStyles()
    End Sub

    ''' <summary>
    ''' Builds a new table style with selected properties copied, then re-adds the same column
    ''' objects in the new order while renumbering ColumnPosition. Nothing happens when moving is
    ''' disabled or the indexes match.
    ''' </summary>
    Private Sub MoveColumn(ByVal oldIndex As Integer, ByVal newIndex As Integer, ByVal offset As Integer)
        If _allowColumnMoving Then
            If oldIndex <> newIndex Then
                Dim tableName As String = GetCurrentTableName()

                Dim style As DataGridTableStyle

                ' With no current table name, the first table style is the one reordered.
                If tableName.Length = 0 Then
                    style = TableStyles(0)
                Else
                    style = TableStyles(tableName)
                End If

                Dim newStyle As DataGridTableStyle = New DataGridTableStyle()
                newStyle.MappingName = style.MappingName
                newStyle.ReadOnly = style.ReadOnly
                newStyle.RowHeadersVisible = style.RowHeadersVisible
                newStyle.AllowSorting = style.AllowSorting
                newStyle.BackColor = style.BackColor
                newStyle.ForeColor = style.ForeColor
                newStyle.GridLineColor = style.GridLineColor
                newStyle.GridLineStyle = style.GridLineStyle

                newStyle.HeaderBackColor = style.HeaderBackColor
                newStyle.HeaderForeColor = style.HeaderForeColor
                newStyle.HeaderFont = style.HeaderFont

                newStyle.PreferredColumnWidth = style.PreferredColumnWidth
                newStyle.PreferredRowHeight = style.PreferredRowHeight

                Dim position As Integer = -1
                Dim lastIndex As Integer = style.GridColumnStyles.Count - 1

                ' Example, moving 3 to 1 among four columns: order becomes 0,3,1,2. Moving 0 to 2
                ' gives 1,2,0,3. The moved column goes before position newIndex when moving left
                ' and after it when moving right.
                For i As Integer = 0 To lastIndex
                    If i = newIndex Then
                        If newIndex < oldIndex Then
                            position += 1
                            If TypeOf style.GridColumnStyles(oldIndex) Is VSDataGridTextBoxColumn Then
                                CType(style.GridColumnStyles(oldIndex), VSDataGridTextBoxColumn).ColumnPosition = position
                            End If
                            newStyle.GridColumnStyles.Add(style.GridColumnStyles(oldIndex))
                        End If
                    End If

                    If i <> oldIndex Then
                        position += 1
                        If TypeOf style.GridColumnStyles(i) Is VSDataGridTextBoxColumn Then
                            CType(style.GridColumnStyles(i), VSDataGridTextBoxColumn).ColumnPosition = position
                        End If
                        newStyle.GridColumnStyles.Add(style.GridColumnStyles(i))
                    End If

                    If i = newIndex AndAlso oldIndex < newIndex Then
                        position += 1
                        If TypeOf style.GridColumnStyles(oldIndex) Is VSDataGridTextBoxColumn Then
                            CType(style.GridColumnStyles(oldIndex), VSDataGridTextBoxColumn).ColumnPosition = position
                        End If
                        newStyle.GridColumnStyles.Add(style.GridColumnStyles(oldIndex))
                    End If
                Next

                Dim source As Object = DataSource
                Dim member As Object = DataMember

                ' The grid is unbound while the old style is swapped for the new one. It is then
                ' rebound to the same source and member so it lays out again with the new column
                ' order.
                DataSource = Nothing
                DataMember = Nothing

                TableStyles.Remove(style)
                TableStyles.Add(newStyle)

                DataSource = source
                DataMember = CStr(member)

                ' The event reports the old and new indexes, with 0 as the third argument.
                Dim args As New VSGridColumnMovedEventArgs(oldIndex, newIndex, 0)
                Dim handler As VSGridColumnMovedEventHandler = ColumnMovedEvent
                If handler IsNot Nothing Then
                    handler.Invoke(Me, args)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Switching to another column resets _currentRow to -1. _lastTypedChar is cleared on every
    ''' call, even when the column is unchanged.
    ''' </summary>
    Private Sub SetLastColumn(ByVal column As Integer)
        If column <> _currentColumn Then
            _currentRow = -1
            _currentColumn = column
        End If
        _lastTypedChar = " "c
    End Sub

End Class
