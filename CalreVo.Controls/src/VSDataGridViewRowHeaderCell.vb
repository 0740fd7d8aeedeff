' Draws a custom row header that shows the row's own values for a chosen set of columns, and turns
' header clicks into calls to the owning grid's selection methods. Columns are kept in a
' SortedList keyed by display order. That list drives both the width in GetPreferredSize and the
' left-to-right layout in Paint, which both start 15 pixels in and step by each column's width
' plus 3. A hover flag is set on mouse move and cleared by the base class's unshare checks, and
' Paint reads it to pick the background. The grid is asked to format the whole header and then
' each listed column through OnCellHeaderFormating.
Imports System.Drawing.Drawing2D


Public Class VSDataGridViewRowHeaderCell
    Inherits DataGridViewRowHeaderCell
    ''' <summary>
    ''' Key is the display order passed to AddColumn; SortedList keeps values ascending by that key,
    ''' so this order sets both layout and the column position index passed to formatting.
    ''' </summary>
    Private rmColumns As New SortedList(Of Short, VSDataGridViewColumn)
    ''' <summary>
    ''' Set once per hover so the row is invalidated only once; each UnsharesRow override below
    ''' resets it.
    ''' </summary>
    Private MouseOver As Boolean = False

    Public Sub New()
    End Sub

    ''' <summary>
    ''' The clone takes the source's list reference, so the original and the clone share one column
    ''' list and AddColumn or RemoveHeaders on either affects both.
    ''' </summary>
    Public Sub New(ByRef p_Clone As VSDataGridViewRowHeaderCell)
        Me.New()
        Me.rmColumns = p_Clone.List
    End Sub

    Public Sub Dispose()
        rmColumns.Clear()
    End Sub

    Public ReadOnly Property VsDataGridView() As VSDataGridView
        Get
            Return CType(DataGridView, VSDataGridView)
        End Get
    End Property

    Public Overloads ReadOnly Property OwningRow() As VSDataGridViewRow
        Get
            Return CType(MyBase.OwningRow, VSDataGridViewRow)
        End Get
    End Property

    Public ReadOnly Property Columns() As SortedList(Of Short, VSDataGridViewColumn)
        Get
            Return rmColumns
        End Get
    End Property

    Protected Overrides Sub OnClick(ByVal e As DataGridViewCellEventArgs)
        MyBase.OnClick(e)
        ' Ctrl toggles this row and returns at once, so Ctrl wins over Shift when both keys are
        ' held.
        If My.Computer.Keyboard.CtrlKeyDown Then
            If OwningRow.Selected = False Then
                VsDataGridView.RowSelectionAdd(OwningRow.Index)
            Else
                VsDataGridView.RowSelectionRemove(OwningRow.Index)
            End If
            Exit Sub
        End If
        If My.Computer.Keyboard.ShiftKeyDown = False Then
            VsDataGridView.RowSelectionChange(OwningRow.Index)
        Else
            VsDataGridView.RowSelectionRange(OwningRow.Index, False)
        End If
    End Sub

    Protected Overrides Sub OnDoubleClick(ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        MyBase.OnDoubleClick(e)
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs)
        MyBase.OnMouseMove(e)
        If MouseOver = True Then
            Exit Sub
        End If
        ' A negative index means a shared row with no real position, so there is no row to
        ' invalidate.
        If Me.RowIndex < 0 Then
            Exit Sub
        End If
        MouseOver = True
        VsDataGridView.InvalidateRow(Me.RowIndex)
    End Sub

    Protected Overrides Function MouseLeaveUnsharesRow(ByVal rowIndex As Integer) As Boolean
        MouseOver = False
        Return MyBase.MouseLeaveUnsharesRow(rowIndex)
    End Function

    Protected Overrides Function MouseMoveUnsharesRow(ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) As Boolean
        MouseOver = False
        Return MyBase.MouseMoveUnsharesRow(e)
    End Function

    Protected Overrides Function MouseEnterUnsharesRow(ByVal rowIndex As Integer) As Boolean
        MouseOver = False
        Return MyBase.MouseEnterUnsharesRow(rowIndex)
    End Function


    Public ReadOnly Property List() As SortedList(Of Short, VSDataGridViewColumn)
        Get
            Return rmColumns
        End Get
    End Property

    Public Overrides Function Clone() As Object
        Return New VSDataGridViewRowHeaderCell(Me)
    End Function

    Protected Overrides Function GetPreferredSize(ByVal graphics As Graphics, ByVal cellStyle As DataGridViewCellStyle, ByVal rowIndex As Integer, ByVal constraintSize As Size) As Size
        Dim s As Size = MyBase.GetPreferredSize(graphics, cellStyle, rowIndex, constraintSize)
        ' Example: two columns of widths 40 and 60 give 15 + 43 + 63 = 121. With no columns the
        ' base width is kept.
        Dim w As Integer = 15
        If rmColumns.Count > 0 Then
            For Each Col As VSDataGridViewColumn In rmColumns.Values
                w += Col.Width + 3
            Next
            s.Width = w
        End If
        Return s
    End Function

    Protected Overrides Function GetSize(ByVal rowIndex As Integer) As System.Drawing.Size
        Return MyBase.GetSize(rowIndex)
    End Function

    Protected Overrides Sub Paint(ByVal graphics As Graphics, ByVal clipBounds As Rectangle, ByVal cellBounds As Rectangle, ByVal rowIndex As Integer, ByVal cellState As DataGridViewElementStates, ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String, ByVal cellStyle As DataGridViewCellStyle, ByVal advancedBorderStyle As DataGridViewAdvancedBorderStyle, ByVal paintParts As DataGridViewPaintParts)
        Dim Col As VSDataGridViewColumn
        Dim ViewStyle As DataGridViewCellStyle
        Dim Width, i As Integer
        Dim rc As Rectangle

        Dim cs As New DataGridViewCellStyle(VsDataGridView.RowHeadersDefaultCellStyle)

        If MouseOver = True Then
            Using gradient As New LinearGradientBrush(cellBounds, Color.FromArgb(227, 247, 255), Color.FromArgb(183, 231, 251), 90.0F)
                graphics.FillRectangle(gradient, cellBounds)
            End Using
            ' Removing the Background flag stops MyBase.Paint from painting over the fill just
            ' made; the selected and custom-color branches below do the same.
            paintParts = paintParts And Not DataGridViewPaintParts.Background
        End If

        ' If the row is selected, fill the header with a solid color. 
        If OwningRow.Selected And MouseOver = False Then
            cs.BackColor = Color.Gray
            graphics.FillRectangle(Brushes.Gray, cellBounds)
            paintParts = paintParts And Not DataGridViewPaintParts.Background
        End If

        ' The first format call covers the whole header (column -1, empty value), so handlers can
        ' change cs before the base paints with it.
        Dim args As New VSDataGridViewCellFormatEventArg(Nothing, -1, rowIndex, String.Empty, cs, advancedBorderStyle, cellState)
        VsDataGridView.OnCellHeaderFormating(args)


        ' If the row is not select fill the header with datagridview's color
        If OwningRow.Selected = False And MouseOver = False Then
            ' A fill is only needed when a handler changed the back color away from the grid
            ' default.
            If cs.BackColor <> VsDataGridView.RowHeadersDefaultCellStyle.BackColor Then
                Dim backBrush As New SolidBrush(cs.BackColor)
                graphics.FillRectangle(backBrush, cellBounds)
                paintParts = paintParts And Not DataGridViewPaintParts.Background
                backBrush.Dispose()
            End If
        End If

        ' Provide background and foreground colors to the whole cell
        MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, value, formattedValue, errorText, cs, advancedBorderStyle, paintParts)

        ' Draw group headers 
        Width = 0
        rc = cellBounds
        ' rc is moved into the 20-pixel band above this row, where column names are drawn when
        ' this is the top visible row.
        rc.Y -= 20
        Dim offsetX As Integer = 15
        If rmColumns.Count > 0 Then
            For Each Col In rmColumns.Values
                ' Each column gets its own copy of cs, so one handler's changes don't carry over
                ' to the next column.
                ViewStyle = New DataGridViewCellStyle(cs)
                args = New VSDataGridViewCellFormatEventArg(Nothing, i, rowIndex, Me.DataGridView.Rows(rowIndex).Cells(Col.Index).Value, ViewStyle, advancedBorderStyle, cellState)
                VsDataGridView.OnCellHeaderFormating(args)

                If ViewStyle.BackColor <> cs.BackColor Then
                    Dim columnBrush As New SolidBrush(ViewStyle.BackColor)
                    ' Clamps the fill near the edge. Example: X=0, offsetX=15, Col.Width=100, cell
                    ' width 80 gives 118 > 80, so Width = 80 - 18 = 62 and the rectangle is 64
                    ' wide.
                    If cellBounds.X + offsetX + 1 + Col.Width + 2 > cellBounds.Width Then
                        Width = cellBounds.Width - (cellBounds.X + offsetX + 3)
                    Else
                        Width = Col.Width + 2
                    End If

                    Dim rcbk As New Rectangle(cellBounds.X + offsetX + 1, cellBounds.Y, Width + 2, cellBounds.Height)
                    graphics.FillRectangle(columnBrush, rcbk)
                    columnBrush.Dispose()
                End If

                DrawHeader(graphics, clipBounds, cellBounds, rowIndex, Col, offsetX, ViewStyle)

                ' Only the first displayed scrolling row draws the column names, so they appear
                ' once, above the visible rows.
                If VsDataGridView.FirstDisplayedScrollingRowIndex = OwningRow.Index Then
                    DrawHeaderBack(graphics, clipBounds, rc, rowIndex, Col, offsetX)
                End If
                offsetX += Col.Width + 3
                i += 1
            Next
        End If

        If VsDataGridView.FirstDisplayedScrollingRowIndex = OwningRow.Index Then
            DrawHeaderBackLast(graphics, cellBounds)
        End If

        ' A copied row gets a 2-pixel blue line along the right edge of its header.
        If OwningRow.Copied Then
            Using copiedPen As New Pen(Brushes.Blue, 2)
                graphics.DrawLine(copiedPen, New Point(cellBounds.Right - 2, cellBounds.Top), New Point(cellBounds.Right - 2, cellBounds.Bottom))
            End Using
        End If

    End Sub

    Public Overrides Function ParseFormattedValue(ByVal formattedValue As Object, ByVal cellStyle As System.Windows.Forms.DataGridViewCellStyle, ByVal formattedValueTypeConverter As System.ComponentModel.TypeConverter, ByVal valueTypeConverter As System.ComponentModel.TypeConverter) As Object
        Return MyBase.ParseFormattedValue(formattedValue, cellStyle, formattedValueTypeConverter, valueTypeConverter)
    End Function

#Region "Private Functions"

    Public Sub AddColumn(ByRef p_Col As VSDataGridViewColumn, ByVal p_Order As Short)
        ' SortedList.Add throws ArgumentException if that order is already used, so each column
        ' needs a distinct order.
        rmColumns.Add(p_Order, p_Col)
    End Sub

    Public Sub RemoveHeaders()
        rmColumns.Clear()
    End Sub

    Private Sub DrawHeader(ByVal g As Graphics, ByVal clipBounds As Rectangle, ByVal cellBounds As Rectangle, ByVal RowIndex As Integer, ByRef Col As VSDataGridViewColumn, ByVal x As Integer, ByRef style As DataGridViewCellStyle)
        Dim Brush As New SolidBrush(style.ForeColor)
        Try
            ' Any failure while measuring or drawing leaves this column's text undrawn, and Paint
            ' goes on to the next column.
            Dim Sz As SizeF = g.MeasureString(DataGridView.Rows(RowIndex).Cells(Col.Index).Value, style.Font)

            ' Separator line at the column's left edge; the value is then vertically centered
            ' within the cell.
            g.DrawLine(Pens.LightGray, New Point(cellBounds.X + x, cellBounds.Y), New Point(cellBounds.X + x, cellBounds.Bottom))

            'Dentro de la cabecera
            g.DrawString(DataGridView.Rows(RowIndex).Cells(Col.Index).Value, style.Font, Brush, New Point(cellBounds.X + x, cellBounds.Y + ((cellBounds.Height - Sz.Height) / 2)))
        Catch ex As Exception

        Finally
            Brush.Dispose()
        End Try
    End Sub

    Private Sub DrawHeaderBack(ByVal g As Graphics, ByVal clipBounds As Rectangle, ByVal cellBounds As Rectangle, ByVal rowIndex As Integer, ByRef Col As VSDataGridViewColumn, ByVal x As Integer)
        Try
            Dim Sz As SizeF = g.MeasureString(Col.Name, DataGridView.RowHeadersDefaultCellStyle.Font)

            Dim y As Integer
            If VsDataGridView.GroupExiste() = True Then
                ' Band top is Y - ColumnHeadersHeight + 50 and bottom is Y + 20. Example: rc.Y=80,
                ' ColumnHeadersHeight=60, text height 14: y = -30, then -22, then 78, which
                ' centers the text in the band 70 to 100.
                y = cellBounds.Y - VsDataGridView.ColumnHeadersHeight + 50 - (cellBounds.Y + 20)

            Else
                ' Without groups the band is the 20 pixels from rc.Y. Example: rc.Y=80, text
                ' height 14: y = -20, then -17, then 83, leaving 3 pixels above and below.
                y = cellBounds.Y - (cellBounds.Y + 20)
            End If
            y = CInt((y - Sz.Height) / 2)
            y = cellBounds.Y + 20 + y
            ' So paint the correct header into each grid cell.
            If VsDataGridView.GroupExiste() = True Then
                g.DrawLine(Pens.LightGray, cellBounds.X + x, cellBounds.Y - VsDataGridView.ColumnHeadersHeight + 50, cellBounds.X + x, cellBounds.Y + 20)

            Else
                g.DrawLine(Pens.LightGray, cellBounds.X + x, cellBounds.Y, cellBounds.X + x, cellBounds.Y + 20)

            End If
            g.DrawString(Col.Name, DataGridView.RowHeadersDefaultCellStyle.Font, Brushes.Black, New Point(cellBounds.X + x + 1, y))
        Catch ex As Exception

        End Try
    End Sub

    Private Sub DrawHeaderBackLast(ByVal g As Graphics, ByVal cellBounds As Rectangle)
        If VsDataGridView.GroupExiste() = True Then
            ' This horizontal line sits at the top of the name band DrawHeaderBack uses when
            ' groups exist. Example: Y=100, ColumnHeadersHeight=60 puts it at 70.
            g.DrawLine(Pens.Gray, cellBounds.X, cellBounds.Y - VsDataGridView.ColumnHeadersHeight + 30, cellBounds.Right, cellBounds.Y - VsDataGridView.ColumnHeadersHeight + 30)
        End If
    End Sub

#End Region

End Class
