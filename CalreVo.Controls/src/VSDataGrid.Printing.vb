' Prints a DataGrid's bound table page by page through a PrintPageEventArgs and handles type-ahead
' row selection in the current column. For each page, PrintPageContent loads the table and its
' style with TryLoadTable, calls PrintColumnHeaders, then calls PrintRow and DrawRowSeparator for
' each row until the page is full, the row limit is reached or the break column's value changes.
' RowY is the shared vertical cursor that every drawing method reads and advances. _nextRowToPrint
' and _currentPage carry progress between PrintPage calls and are reset to 0 on the last page.
' CellValues and _columnPositions accumulate per-column sums across all pages of the job.
Imports System.Drawing.Printing

Partial Public Class VSDataGrid
    Inherits DataGrid

    ' column searching state

    ' printing state

    ' group break support


    '--------------------------------------------------------------------------------
    ' begin, internal functions of column searching
    Private Sub SelectRowStartingWith(ByVal [cChar] As Char)
        ' Selects the next row whose cell in the current column starts with the typed character,
        ' ignoring case. Typing the same character again moves on from the last match and wraps
        ' around. With column values "apple", "bob", "avocado", pressing 'a' three times selects
        ' rows 0, 2 and then 0 again.
        Dim iStartColumn As Integer
        Dim iFirstRowOfSameStartsWith As Integer
        Dim iInnerIndexCount As Integer
        Dim iRowCount As Integer

        iStartColumn = _currentColumn

        If iStartColumn = -1 Then
            Exit Sub
        End If

        If Char.IsLetter([cChar]) Then
            [cChar] = Char.ToLower([cChar])
        End If

        ' A different character restarts the search from row 0, because the forward loop then
        ' begins at _currentRow + 1 = 0.
        If [cChar] <> _lastTypedChar Then
            ' Reset searching mode
            _currentRow = -1
            _lastTypedChar = [cChar]
        End If

        iRowCount = GetRowCount()

        iFirstRowOfSameStartsWith = -1

        ' Search the rows after the current one
        If _currentRow < (iRowCount - 1) Then
            ' When _currentRow is the last row, this loop is skipped and only the wrap-around
            ' search below runs.
            For iInnerIndexCount = _currentRow + 1 To (iRowCount - 1)
                If Not IsDBNull(Item(iInnerIndexCount, _currentColumn)) Then
                    If CStr(Item(iInnerIndexCount, _currentColumn)).ToLower.StartsWith(CStr([cChar])) Then
                        iFirstRowOfSameStartsWith = iInnerIndexCount
                        Exit For
                    End If
                End If
            Next
        End If

        ' Wrap around to the rows before the current one
        If iFirstRowOfSameStartsWith = -1 Then
            If _currentRow > 0 Then
                ' The current row itself is never tested, so a lone match is found only once and
                ' then stays selected.
                For iInnerIndexCount = 0 To _currentRow - 1
                    If Not IsDBNull(Item(iInnerIndexCount, _currentColumn)) Then
                        If CStr(Item(iInnerIndexCount, _currentColumn)).ToLower.StartsWith(CStr([cChar])) Then
                            iFirstRowOfSameStartsWith = iInnerIndexCount
                            Exit For
                        End If
                    End If
                Next
            End If
        End If

        If iFirstRowOfSameStartsWith > -1 Then
            _currentRow = iFirstRowOfSameStartsWith
            UnSelectAllRows()
            [Select](iFirstRowOfSameStartsWith)
        End If
    End Sub

    ''' <summary>
    ''' Returns False when DataSource is not a DataView, DataTable or DataSet, or when no current
    ''' table name is set for a DataSet; printing is then skipped. The DataView and DataTable cases
    ''' read TableStyles(0), while the DataSet case looks up the style by table name.
    ''' </summary>
    Private Function TryLoadTable() As Boolean
        Dim bReturn As Boolean
        Dim dvdDataView As DataView

        dvdDataView = TryCast(DataSource, DataView)

        If dvdDataView IsNot Nothing Then
            ' ToTable builds a new DataTable holding the view's current rows and order, so
            ' printing follows the view's filter and sort.
            _dataTable = CType(DataSource, DataView).ToTable()
            _tableStyle = CType(TableStyles(0), DataGridTableStyle)
            bReturn = True
        ElseIf TryCast(DataSource, DataTable) IsNot Nothing Then
            _dataTable = CType(DataSource, DataTable)
            _tableStyle = CType(TableStyles(0), DataGridTableStyle)
            bReturn = True
        ElseIf TypeOf DataSource Is DataSet Then
            If GetCurrentTableName().Length <> 0 Then
                _dataTable = CType(DataSource, DataSet).Tables(GetCurrentTableName())
                _tableStyle = CType(TableStyles(GetCurrentTableName()), DataGridTableStyle)
                bReturn = True
            Else
                bReturn = False
            End If
        Else
            bReturn = False
        End If

        Return bReturn
    End Function

    Private Sub PrintPageContent(ByVal ppeArg As System.Drawing.Printing.PrintPageEventArgs, _
                                 ByVal ptCoordenates As Point, _
                                 ByVal iRowsToPrint As Integer, _
                                 ByVal bCurrentPage As Boolean, _
                                 ByVal sgResizeFactor As Single)

        Dim sPriorString As String = ""
        Dim sgLineHeight As Single
        Dim iRowCounter As Integer
        Dim iRows As Integer
        Dim bPrintPageNumber As Boolean
        Dim prmRect As Rectangle
        Dim bTableLoaded As Boolean

        ' The row count comes from GetRowCount, while the rows themselves are read from
        ' _dataTable, so both must describe the same rows.
        iRows = GetRowCount()

        bTableLoaded = TryLoadTable()
        If Not bTableLoaded Then
            Exit Sub
        End If

        PrintArgs = ppeArg

        ColumnStartX = ptCoordenates.X

        _printInProgress = True
        _groupChanged = False

        ' the lowest row when we test for page breaking
        prmRect = PrintArgs.MarginBounds
        ' Dividing the margins by the resize factor gives the layout more room, while the origin
        ' stays the same. For example, margins of 800x1000 at (100,100) with a factor of 2 give
        ' 400x500, so Bottom is 600.
        _printBounds = New Rectangle(prmRect.X, prmRect.Y, CInt(prmRect.Width / sgResizeFactor), CInt(prmRect.Height / sgResizeFactor))

        ' A positive _startYPrint is used as the starting Y on this page and is then cleared.
        ' The page number is not printed in this case.
        If _startYPrint > 0 Then
            RowY = _startYPrint
            _startYPrint = 0
            bPrintPageNumber = False

            sgLineHeight = CaptionFont.GetHeight(PrintArgs.Graphics)

            ' Not enough room left on this page
            If RowY + 4.0F * sgLineHeight >= _printBounds.Bottom Then
                ppeArg.HasMorePages = True
                Exit Sub
            End If
        Else
            RowY = ptCoordenates.Y
            bPrintPageNumber = bCurrentPage
        End If

        ' _nextRowToPrint = 0 marks the first page of a job, so the sum arrays and group tracking
        ' are reset only then and persist over later pages.
        If _nextRowToPrint = 0 Then
            ' Create the arrays to hold the column sums
            ReDim CellValues(_tableStyle.GridColumnStyles.Count - 1)
            ReDim _columnPositions(_tableStyle.GridColumnStyles.Count - 1)

            ' initializing arrays with 0
            Dim ArrayCount As Integer
            For ArrayCount = 0 To CellValues.GetUpperBound(0)
                CellValues(ArrayCount) = 0
                _columnPositions(ArrayCount) = 0
            Next

            ' get the group value of the first row
            If _groupingDisabled Then
                If iRows > 0 Then
                    If Not IsDBNull(_dataTable.Rows(0).Item(_breakMappingName)) Then
                        _breakValue = _dataTable.Rows(0).Item(_breakMappingName).ToString
                    Else
                        _breakValue = ""
                    End If
                Else
                    _breakValue = ""
                End If
            Else
                _breakValue = ""
            End If
            _previousGroupValue = ""
        End If

        PrintColumnHeaders(bPrintPageNumber)

        ' Now, print the table text
        For iRowCounter = _nextRowToPrint To iRows - 1

            PrintRow(_dataTable.Rows(iRowCounter), iRowCounter)

            ' Trace out row lines
            If _tableStyle.GridLineStyle = DataGridLineStyle.Solid Then
                DrawRowSeparator()
            End If

            ' if one page size
            If Not bCurrentPage Then
                ' iRowCounter is an absolute row index, so this limit stops at row iRowsToPrint -
                ' 1 counted from the start of the table, not from the start of this page.
                If iRowCounter = (iRowsToPrint - 1) Then
                    Exit For
                End If
            End If

            ' If there is not a next row do not test for break.
            If iRowCounter < (iRows - 1) Then
                If _groupingDisabled Then
                    '-----------------------------------
                    ' Compare to see if break occurs
                    '-----------------------------------
                    If IsDBNull(_dataTable.Rows(iRowCounter + 1).Item(_breakMappingName)) Then
                        sPriorString = ""
                    Else
                        sPriorString = _dataTable.Rows(iRowCounter + 1).Item(_breakMappingName).ToString()
                    End If

                    If String.Compare(_breakValue, sPriorString, True) <> 0 Then
                        ' a new group starts on the next page
                        _groupChanged = True
                        _previousGroupValue = _breakValue
                        _breakValue = sPriorString
                        ppeArg.HasMorePages = True
                        _nextRowToPrint = iRowCounter + 1
                        Exit For
                    End If
                End If

                ' Test for remaining space
                If RowY > _printBounds.Bottom Then
                    ppeArg.HasMorePages = True
                    _nextRowToPrint = iRowCounter + 1
                    Exit For
                End If
            End If
        Next

        ' Group sums are printed under the group that just ended, using _previousGroupValue, which
        ' was set when the break was detected.
        If _groupChanged Then
            If _breakSumPrinted Then
                PrintGroupValue()
            End If
        End If

        ' Printing the group value and the sums for the last page.
        If Not ppeArg.HasMorePages Then
            If _breakSumPrinted Then
                ' On the last page, no break follows, so the current group is treated as the one
                ' that ended.
                _previousGroupValue = _breakValue
                PrintGroupValue()
            End If

            If _reportSumPrinted Then
                PrintHeader2()
            End If

            ' Resetting the row and page counters lets the next print job start from the first row
            ' and page 1.
            _nextRowToPrint = 0
            _currentPage = 0
        End If

        _printInProgress = False

    End Sub

    ''' <summary>
    ''' Draws the caption, the optional page number and the header of each visible text column. It
    ''' also sets _printColumnIndex, the right edge used by every row separator, so it must run
    ''' before any DrawRowSeparator call on the page.
    ''' </summary>
    Private Sub PrintColumnHeaders(ByVal bPrintPageNumber As Boolean)
        Dim iRightLimit As Integer
        Dim sPageString As String
        Dim prmColumnHeadersPen As Pen
        Dim sfrStringFormat As StringFormat
        Dim prmCaptionBackBrush As SolidBrush
        Dim iTotalNumberOfColumns As Integer
        Dim iCountCol As Integer
        Dim prmRect As Rectangle
        Dim bIsSaida As Boolean

        prmRect = New Rectangle

        iRightLimit = 0

        prmColumnHeadersPen = New Pen(Color.Black)
        sfrStringFormat = New StringFormat
        prmCaptionBackBrush = New SolidBrush(Color.Black)

        '------------- Do the caption and the header ------------
        prmRect.X = ColumnStartX
        prmRect.Y = RowY
        prmRect.Width = _printBounds.Width
        ' The caption and the page number share one rectangle that is one caption-line tall and
        ' spans the print width.
        prmRect.Height = CInt(CaptionFont.GetHeight(PrintArgs.Graphics))

        sfrStringFormat.Alignment = StringAlignment.Center
        sfrStringFormat.LineAlignment = StringAlignment.Center
        sfrStringFormat.Trimming = StringTrimming.EllipsisCharacter
        sfrStringFormat.FormatFlags = StringFormatFlags.NoWrap

        ' Draw the caption text
        PrintArgs.Graphics.DrawString(Me.CaptionText, Me.CaptionFont, prmCaptionBackBrush, prmRect, sfrStringFormat)

        If bPrintPageNumber Then
            _currentPage += 1
            sPageString = "Page " & _currentPage.ToString
            ' Far alignment puts "Page n" at the right end of the caption line while the caption
            ' stays centred.
            sfrStringFormat.Alignment = StringAlignment.Far
            PrintArgs.Graphics.DrawString(sPageString, Me.CaptionFont, prmCaptionBackBrush, prmRect, sfrStringFormat)
        End If
        ' Two caption heights are skipped, which leaves a blank line before the headers.
        RowY += prmRect.Height * 2

        ' Draw the headers
        prmRect.X = ColumnStartX
        prmRect.Y = RowY
        prmRect.Width = 0
        prmRect.Height = 0

        iTotalNumberOfColumns = _tableStyle.GridColumnStyles.Count - 1

        For iCountCol = 0 To iTotalNumberOfColumns

            ' Print header only for visible columns
            If _tableStyle.GridColumnStyles(iCountCol).Width > 0 Then
                If TypeOf _tableStyle.GridColumnStyles(iCountCol) Is VSDataGridTextBoxColumn Then

                    ' Each column starts where the previous printed column ended; prmRect.Width is
                    ' 0 before the first one.
                    prmRect.X += prmRect.Width

                    bIsSaida = False

                    If prmRect.X > _printBounds.Right Then
                        Exit For
                    End If

                    prmRect.Width = _tableStyle.GridColumnStyles(iCountCol).Width

                    ' A column that crosses the right margin is clipped to the remaining width and
                    ' is the last one printed.
                    If (prmRect.X + prmRect.Width) > _printBounds.Right Then
                        prmRect.Width = _printBounds.Right - prmRect.X
                        bIsSaida = True
                    End If

                    If TypeOf _tableStyle.GridColumnStyles(iCountCol) Is VSDataGridTextBoxColumn Then
                        CType(_tableStyle.GridColumnStyles(iCountCol), VSDataGridTextBoxColumn).PrintHeader(PrintArgs.Graphics, prmRect, Me.Font)
                    End If

                    If prmRect.Height > iRightLimit Then
                        iRightLimit = prmRect.Height
                    End If

                    If bIsSaida Then
                        Exit For
                    End If
                End If
            End If
        Next
        ' RowY advances by the tallest prmRect.Height seen after the PrintHeader calls;
        ' iRightLimit stays 0 if none is larger.
        RowY += iRightLimit

        prmRect.X = prmRect.X + prmRect.Width

        If prmRect.X > _printBounds.Right Then
            prmRect.X = _printBounds.Right
        End If

        ' _printColumnIndex is an X coordinate: the right edge of the last header, capped at the
        ' right margin.
        _printColumnIndex = prmRect.X

        ' Draw line to underline header
        DrawRowSeparator()

        ' Errors from disposing the drawing objects are caught and ignored.
        Try
            prmColumnHeadersPen.Dispose()
            prmCaptionBackBrush.Dispose()
            sfrStringFormat.Dispose()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Draws a line from ColumnStartX to _printColumnIndex at the current RowY, then moves RowY
    ''' down 3 units so that the next content clears the line.
    ''' </summary>
    Private Sub DrawRowSeparator()
        Dim columnHeadersPen As System.Drawing.Pen

        columnHeadersPen = New Pen(Color.Black)

        PrintArgs.Graphics.DrawLine(columnHeadersPen, ColumnStartX, RowY, _printColumnIndex, RowY)
        columnHeadersPen.Dispose()
        RowY += 3

    End Sub

    ''' <summary>
    ''' Lays out one data row with the same column rules as PrintColumnHeaders, so cells line up
    ''' under their headers. It adds summable values to the report and group totals and moves RowY
    ''' down by the tallest cell.
    ''' </summary>
    Private Sub PrintRow(ByVal drwDatRowArg As DataRow, ByVal iRowIndex As Integer)
        Dim prmRect As Rectangle
        Dim sCellContents As Object
        Dim bHitBounds As Boolean
        Dim iLargerHeight As Integer
        Dim iLastColumn As Integer
        Dim iCountCol As Integer

        prmRect = New Rectangle

        iLargerHeight = 0
        prmRect.X = ColumnStartX
        prmRect.Y = RowY
        prmRect.Width = 0
        prmRect.Height = 0

        iLastColumn = _tableStyle.GridColumnStyles.Count - 1

        For iCountCol = 0 To iLastColumn

            ' Print only the text columns
            If GetTextColumnAt(iCountCol) IsNot Nothing Then
                prmRect.X += prmRect.Width

                bHitBounds = False

                If prmRect.X > _printBounds.Right Then
                    Exit For
                End If

                prmRect.Width = _tableStyle.GridColumnStyles(iCountCol).Width

                If (prmRect.X + prmRect.Width) > _printBounds.Right Then
                    prmRect.Width = _printBounds.Right - prmRect.X
                    bHitBounds = True
                End If

                ' Place values in cells
                sCellContents = GetCellValue(drwDatRowArg, iCountCol)

                With CType(_tableStyle.GridColumnStyles(iCountCol), VSDataGridTextBoxColumn)
                    .PrintCell(PrintArgs.Graphics, prmRect, sCellContents, iRowIndex)

                    ' accumulate the sum values
                    If .SumVisible And (Not IsDBNull(sCellContents)) Then
                        If _reportSumPrinted Then
                            ' Val reads only a leading number: "12abc" adds 12, and "abc" adds 0.
                            ' CellValues holds the report totals, while _columnPositions holds the
                            ' totals of the current group.
                            CellValues(iCountCol) += Val(sCellContents)
                        End If
                        If _breakSumPrinted Then
                            _columnPositions(iCountCol) += Val(sCellContents)
                        End If
                    End If
                End With

                If prmRect.Height > iLargerHeight Then
                    iLargerHeight = prmRect.Height
                End If

                ' At bounds, done with printing
                If bHitBounds Then
                    Exit For
                End If
            End If
        Next

        ' Update the y coordinate of where to place the next row
        RowY += iLargerHeight

    End Sub

    ' end, internal functions of printing
    '--------------------------------------------------------------------------------

End Class
