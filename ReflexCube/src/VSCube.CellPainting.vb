Imports ReflexClient.Common

Partial Public Class VSCube
    Inherits System.Windows.Forms.UserControl

#Region "Paint cube cells"

    ''' <summary>
    ''' Paints the data cells of report rows firstRow to lastRow using the single _firstCell object
    ''' for every cell. Each pass sets the cell's position, text, style and highlight, then draws
    ''' it, so any property not reset here or in the style helpers carries over from the previous
    ''' cell.
    ''' </summary>
    Private Sub DrawCells(ByVal canvas As Graphics, _
                          ByVal origin As Point, _
                          ByVal firstRow As Integer, _
                          ByVal lastRow As Integer)

        Dim barValue As Integer
        Dim headersDescription As String

        Dim contentsRow As System.Data.DataRow
        Dim rowPos As Integer
        Dim leftHeaderPos As Integer
        Dim lastVisibleRow As Integer

        Dim headers() As String
        Dim headerParts() As String
        Dim headersMaxIndex As Integer
        Dim leftHeadersLevels As Integer

        Dim barRow As Integer
        Dim barColumn As Integer
        Dim headerIndex As Integer

        Dim barHighlightType As eCubeHighlightType

        leftHeaderPos = origin.X + _columnAxis.X
        rowPos = origin.Y + _rowAxis.Y
        ' lastRow may exceed the table, so it is clamped to keep the loop inside the report rows.
        lastVisibleRow = Math.Min(lastRow, _reportTable.Rows.Count - 1)

        For barRow = firstRow To lastVisibleRow
            ' Hidden rows are skipped without advancing rowPos, so the visible rows after them
            ' close up.
            If _rowAxis(barRow).Visible Then
                contentsRow = _reportTable.Rows(barRow)
                _firstCell.Y = rowPos
                _firstCell.Height = _rowAxis(barRow).Height
                rowPos += _firstCell.Height
                ' This column holds one entry per column header, separated by "!", each written as
                ' "image:bar". For example, "3:45!-1:-1" gives column 0 image 3 and bar value 45,
                ' and gives column 1 no image and no bar.
                headersDescription = CStr(contentsRow(StringCipher.zd("", 59001)))

                If headersDescription.Length = 0 Then
                    ' An empty description yields an empty array with upper bound -1, so every
                    ' column falls into the no-image, no-bar branch below.
                    headers = New String(-1) {}
                    headersMaxIndex = -1
                Else
                    headers = headersDescription.Split("!"c)
                    headersMaxIndex = headers.GetUpperBound(0)
                End If

                leftHeadersLevels = _reportTable.Columns.Count - 1
                ' Table columns 0 to 11 are the three row keys, the three labels and the six flag
                ' columns built in UpdateLayout. Data columns start at 12, so table column 15 maps
                ' to column header 3.
                For barColumn = 12 To leftHeadersLevels
                    headerIndex = barColumn - 12
                    If _columnAxis(headerIndex).Visible Then
                        With _firstCell
                            .X = leftHeaderPos + _columnAxis(headerIndex).X
                            .Width = _columnAxis(headerIndex).Width
                            If IsDBNull(contentsRow(barColumn)) Then
                                .Text = ""
                            Else
                                .Text = CStr(contentsRow(barColumn))
                            End If
                            ' Header style runs first because it sets Colorization, which
                            ' ApplyCellColors reads; cell style then sets the colors and clears
                            ' BarValue and SquareVisible left over from the previous cell.
                            ApplyHeaderStyle(_firstCell, barRow, headerIndex)
                            ApplyCellStyle(_firstCell, barRow, headerIndex)
                            If headerIndex <= headersMaxIndex Then
                                headerParts = headers(headerIndex).Split(":"c)
                                .LeftImageIndex = CInt(Val(headerParts(0)))
                                barValue = CInt(Val(headerParts(1)))
                                ' A negative bar value means no highlight; otherwise
                                ' _highlightType decides whether the value becomes a bar length or
                                ' a color band.
                                If barValue > -1 Then
                                    barHighlightType = _highlightType
                                    If barHighlightType = eCubeHighlightType.BarChart Then
                                        .BarValue = barValue
                                    ElseIf barHighlightType = eCubeHighlightType.Colors Then
                                        ApplyCellColors(_firstCell, barRow, barColumn, barValue)
                                    End If
                                End If
                            Else
                                .LeftImageIndex = -1
                                .BarValue = -1
                            End If
                            .Draw(canvas)
                        End With
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Picks a highlight color from the bar value, where barValue \ 10 selects the palette entry,
    ''' so 57 uses index 5. With Colorization -1, a negative cell value takes _positiveColors and a
    ''' non-negative one takes _negativeColors; with 1 the mapping is reversed; any other
    ''' Colorization leaves the colors as they are.
    ''' </summary>
    Private Sub ApplyCellColors(ByRef cell As VSCubeCell, _
                                ByVal row As Integer, _
                                ByVal column As Integer, _
                                ByVal barValue As Integer)

        Dim rowHeader As VSCubeHeader
        Dim colHeader As VSCubeHeader
        Dim contentsRow As System.Data.DataRow
        Dim headerIndex As Integer
        Dim colorization As Integer

        contentsRow = _reportTable.Rows(row)

        headerIndex = column - 12
        rowHeader = _rowAxis(row)
        colHeader = _columnAxis(headerIndex)
        ' A column header that copies another (SourceIndex > -1) is judged by its source header's
        ' IsLevelCalc.
        If colHeader.SourceIndex > -1 Then
            colHeader = _columnAxis(colHeader.SourceIndex)
        End If

        With cell
            colorization = .Colorization
            If colorization = -1 Then
                ' Level-calculation rows or columns get a colored square marker and keep the
                ' background from ApplyCellStyle; all other cells get the color as their
                ' background.
                If rowHeader.IsLevelCalc Then
                    If Val(contentsRow(column)) < 0 Then
                        .SquareColor = _positiveColors(barValue \ 10)
                    Else
                        .SquareColor = _negativeColors(barValue \ 10)
                    End If
                    .SquareVisible = True
                ElseIf colHeader.IsLevelCalc Then
                    If Val(contentsRow(column)) < 0 Then
                        .SquareColor = _positiveColors(barValue \ 10)
                    Else
                        .SquareColor = _negativeColors(barValue \ 10)
                    End If
                    .SquareVisible = True
                Else
                    If Val(contentsRow(column)) < 0 Then
                        .BackColor = _positiveColors(barValue \ 10)
                    Else
                        .BackColor = _negativeColors(barValue \ 10)
                    End If
                End If
            ElseIf colorization = 1 Then
                If rowHeader.IsLevelCalc Then
                    If Val(contentsRow(column)) < 0 Then
                        .SquareColor = _negativeColors(barValue \ 10)
                    Else
                        .SquareColor = _positiveColors(barValue \ 10)
                    End If
                    .SquareVisible = True
                ElseIf colHeader.IsLevelCalc Then
                    If Val(contentsRow(column)) < 0 Then
                        .SquareColor = _negativeColors(barValue \ 10)
                    Else
                        .SquareColor = _positiveColors(barValue \ 10)
                    End If
                    .SquareVisible = True
                Else
                    If Val(contentsRow(column)) < 0 Then
                        .BackColor = _negativeColors(barValue \ 10)
                    Else
                        .BackColor = _positiveColors(barValue \ 10)
                    End If
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Takes Colorization, Strikeout and a clone of Format from the row header when
    ''' IsPriorityCalcHeader says the row calculation wins, and from the column header otherwise.
    ''' </summary>
    Private Sub ApplyHeaderStyle(ByRef cell As VSCubeCell, _
                                 ByVal row As Integer, ByVal column As Integer)

        Dim colors As VSCubeCell

        colors = cell

        Dim otherHeader As VSCubeHeader
        Dim styleHeader As VSCubeHeader

        With colors
            If IsPriorityCalcHeader(row, column) Then
                styleHeader = _rowAxis(row)
                otherHeader = _columnAxis(column)
            Else
                styleHeader = _columnAxis(column)
                otherHeader = _rowAxis(row)
            End If

            ' Without a style the cell is drawn struck out, and Colorization and Format stay as
            ' they were set for the previous cell.
            If styleHeader.Style Is Nothing Then
                .Strikeout = True
                Exit Sub
            End If

            .Colorization = styleHeader.Style.Colorization
            .Strikeout = False
            .Format = CType(styleHeader.Style.Format.Clone(), VSCubeFormat)
        End With
    End Sub

    ''' <summary>
    ''' Picks row or column colors and font. A calculated row wins over a plain column, and a
    ''' calculated column wins over a plain row; when both are calculated FocusDimension decides,
    ''' and when neither is, _dimension decides.
    ''' </summary>
    Private Sub ApplyCellStyle(ByRef cell As VSCubeCell, ByVal row As Integer, ByVal column As Integer)

        Dim useRowStyle As Boolean

        Dim styleCell As VSCubeCell

        styleCell = cell

        With styleCell
            If _rowAxis(row).IsCalc Then
                If _columnAxis(column).IsCalc Then
                    useRowStyle = (FocusDimension = eCubeDimension.Row)
                Else
                    useRowStyle = True
                End If
            ElseIf _columnAxis(column).IsCalc Then
                useRowStyle = False
            ElseIf _dimension = eCubeDimension.Row Then
                useRowStyle = True
            Else
                useRowStyle = False
            End If

            If useRowStyle Then
                .ForeColor = _rowAxis(row).Style.ForeColor
                .BackColor = _rowAxis(row).Style.BackColor
                .BarDarkColor = _rowAxis(row).Style.BarDarkColor
                .BarLightColor = _rowAxis(row).Style.BarLightColor
                .Font = _rowAxis(row).Style.Font
            Else
                .ForeColor = _columnAxis(column).Style.ForeColor
                .BackColor = _columnAxis(column).Style.BackColor
                .BarDarkColor = _columnAxis(column).Style.BarDarkColor
                .BarLightColor = _columnAxis(column).Style.BarLightColor
                .Font = _columnAxis(column).Style.Font
            End If

            ' Clearing the bar and the square here means DrawCells shows them only when the
            ' highlight data sets them again.
            .BarValue = -1
            .SquareVisible = False
        End With
    End Sub

    ''' <summary>
    ''' Asks listeners whether a cube build may go ahead. Top-row limits or an already valid state
    ''' skip the question; otherwise the event carries the action code and the cell count, for
    ''' example 200 row headers by 30 column headers gives 6000.
    ''' </summary>
    Private Function ConfirmBuild(ByVal buildAction As Integer) As Boolean

        Dim ev As VSCubeBuildConfirmEventArgs
        Dim handler As VSCubeBuildConfirmEventHandler
        Dim cellCount As Integer

        If _rowAxis.ExistTopRows() Then
            Return True
        End If

        If IsValid Then
            Return True
        End If

        cellCount = _rowAxis.Count * _columnAxis.Count

        ev = New VSCubeBuildConfirmEventArgs(buildAction, cellCount)
        handler = BuildConfirmEvent
        If handler IsNot Nothing Then
            handler.Invoke(Me, ev)
        End If

        ' IsValid takes the listener's NoDrawing answer, so when it is set a later call returns
        ' True at once without raising the event.
        IsValid = ev.NoDrawing

        ' The build goes ahead unless a listener set Cancel.
        Return Not ev.Cancel

    End Function

    ''' <summary>
    ''' Raises ProcessingStepEvent and returns False when a listener cancels. The Static string
    ''' keeps the last non-empty message across calls, so a step raised without a message repeats
    ''' the previous one.
    ''' </summary>
    Private Function RaiseProcessingStep(ByVal stepNumber As Integer, _
                                         Optional ByVal message As String = "", _
                                         Optional ByVal wait As Boolean = False) As Boolean

        Static _cachedString As String = ""

        Dim stepArgs As VSCubeProcessingStepEventArgs
        Dim handler As VSCubeProcessingStepEventHandler

        If message.Length > 0 Then
            _cachedString = message
        End If

        stepArgs = New VSCubeProcessingStepEventArgs(stepNumber, _cachedString)
        handler = ProcessingStepEvent
        If handler IsNot Nothing Then
            handler.Invoke(Me, stepArgs)
        End If

        If wait Then
            ' When wait is set, sleeps one second on the calling thread after listeners have been
            ' notified.
            Threading.Thread.Sleep(1000)
        End If

        Return Not stepArgs.Cancel

    End Function

    ''' <summary>
    ''' Creates the two reusable drawing cells with the default cell size, text right-aligned and
    ''' vertically centred, and the shared image list that LeftImageIndex indexes into.
    ''' </summary>
    Private Sub InitializeCells()

        _firstCell = New VSCubeCell
        _captionCell = New VSCubeCell

        With _firstCell
            .Width = _cellWidth
            .Height = _cellHeight
            .X = 0
            .Y = 0
            .TextAlignment = StringAlignment.Far
            .LineAlignment = StringAlignment.Center
            .ImageList = _cellImages
        End With

        With _captionCell
            .Width = _cellWidth
            .Height = _cellHeight
            .X = 0
            .Y = 0
            .TextAlignment = StringAlignment.Far
            .LineAlignment = StringAlignment.Center
            .ImageList = _cellImages
        End With

    End Sub

    ''' <summary>
    ''' Drops every selection: each selected box is unmarked and its rectangle invalidated before
    ''' the reference is cleared, so the next paint removes the highlight.
    ''' </summary>
    Private Sub ClearSelection()

        _hitCell = Nothing

        If _headerBox IsNot Nothing Then
            _headerBox.Selected = False
            Me.Invalidate(_headerBox.SelectionRect)
            _headerBox = Nothing
        End If

        If _selectedCell IsNot Nothing Then
            _selectedCell.Selected = False
            Me.Invalidate(_selectedCell.SelectionRect)
            _selectedCell = Nothing
        End If

        If _columnHeader IsNot Nothing Then
            _columnHeader.LastBox.Selected = False
            Me.Invalidate(_columnHeader.LastBox.SelectionRect)
            _columnHeader = Nothing
        End If

        If _rowHeader IsNot Nothing Then
            _rowHeader.LastBox.Selected = False
            Me.Invalidate(_rowHeader.LastBox.SelectionRect)
            _rowHeader = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Treats DBNull as equal to a blank or whitespace-only value. Otherwise it compares the texts
    ''' with trailing spaces removed, so "AB  " matches "AB" but " AB" does not.
    ''' </summary>
    Private Function IsSameValue(ByVal firstValue As Object, ByVal secondValue As Object) As Boolean
        If firstValue Is DBNull.Value Then
            Return secondValue Is DBNull.Value OrElse secondValue.ToString.Trim.Length = 0
        ElseIf secondValue Is DBNull.Value Then
            Return firstValue.ToString.Trim.Length = 0
        End If
        Return firstValue.ToString.TrimEnd = secondValue.ToString.TrimEnd
    End Function

    Private Function FormatDecimal(ByVal value As Decimal) As String
        ' value.ToString follows the current culture, and replacing commas gives a dot separator,
        ' so 3.5 printed as "3,5" becomes "3.5".
        Return Replace(value.ToString, ",", ".")
    End Function

    Private Function WrapText(ByVal text As String) As String
        ' Quotes text for DataTable filter expressions and doubles any embedded quotes, so it's
        ' becomes 'it''s'.
        Return "'" & text.Replace("'", "''") & "'"
    End Function

#End Region

End Class
