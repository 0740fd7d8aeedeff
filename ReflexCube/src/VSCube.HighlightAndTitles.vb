Partial Public Class VSCube
    Inherits System.Windows.Forms.UserControl

#Region "Variables"
#End Region

    ''' <summary>
    ''' Gives every calculated column that matches both the measure cube name and the highlight
    ''' group one common highlight range. It reads and writes only the single entry stored under the
    ''' key held in s_ReportHighlight. CollectHighlightRanges is the counterpart that merges every
    ''' key. When no column matches, neither loop writes anything and no column is marked equalized.
    ''' </summary>
    Private Sub ApplyHighlight(ByVal a_s_MeasureCubeName As String, ByVal a_s_HighlightGroup As String)
        Dim s_ReportHighlight As String
        Dim f_maxNegative As Single
        Dim f_minNegative As Single
        Dim f_minPositive As Single
        Dim f_maxPositive As Single
        Dim i_nbMeasure As Integer
        Dim nbMeasureElmt As Integer
        Dim bFirst As Boolean = True

        s_ReportHighlight = ""
        f_maxNegative = 0
        f_minNegative = 0
        f_minPositive = 0
        f_maxPositive = 0
        ' In the first pass, the first matching column seeds the four bounds as they are. Each
        ' later matching column is merged in by UpdateHighlightBounds, which widens the bounds
        ' through its ByRef arguments.
        For nbMeasureElmt = 0 To Me._columnAxis.Count - 1
            If Not Me._columnAxis(nbMeasureElmt).IsCalc Then Continue For

            If Me._columnAxis(nbMeasureElmt).MeasureCubeName <> a_s_MeasureCubeName Then
                Continue For
            End If
            If Me._columnAxis(nbMeasureElmt).Calc.HighlightGroup <> a_s_HighlightGroup Then Continue For

            If bFirst Then
                f_maxNegative = CType(Me._columnAxis(nbMeasureElmt).Highlight_NegativeMax(s_ReportHighlight), Single)
                f_minNegative = CType(Me._columnAxis(nbMeasureElmt).Highlight_NegativeMin(s_ReportHighlight), Single)
                f_minPositive = CType(Me._columnAxis(nbMeasureElmt).Highlight_PositiveMin(s_ReportHighlight), Single)
                f_maxPositive = CType(Me._columnAxis(nbMeasureElmt).Highlight_PositiveMax(s_ReportHighlight), Single)
                bFirst = False
            Else
                Me.UpdateHighlightBounds(f_maxNegative, f_minNegative, f_minPositive, f_maxPositive, nbMeasureElmt)
            End If
        Next nbMeasureElmt

        ' The second pass applies the same three filters as the first. So exactly the columns that
        ' fed the merge receive the combined bounds and the equalized flag.
        For i_nbMeasure = 0 To Me._columnAxis.Count - 1
            If Not Me._columnAxis(i_nbMeasure).IsCalc Then
                Continue For
            End If
            If Me._columnAxis(i_nbMeasure).MeasureCubeName <> a_s_MeasureCubeName Then
                Continue For
            End If
            If Me._columnAxis(i_nbMeasure).Calc.HighlightGroup <> a_s_HighlightGroup Then
                Continue For
            End If
            Me._columnAxis(i_nbMeasure).Highlight_NegativeMax(s_ReportHighlight) = f_maxNegative
            Me._columnAxis(i_nbMeasure).Highlight_NegativeMin(s_ReportHighlight) = f_minNegative
            Me._columnAxis(i_nbMeasure).Highlight_PositiveMin(s_ReportHighlight) = f_minPositive
            Me._columnAxis(i_nbMeasure).Highlight_PositiveMax(s_ReportHighlight) = f_maxPositive
            Me._columnAxis(i_nbMeasure).Highlight_IsEqualized = True

        Next i_nbMeasure
    End Sub 'ApplyHighlight

    ''' <summary>
    ''' Merges one column's four highlight tables into the accumulator tables, key by key. It uses
    ''' the same widening rules as UpdateHighlightBounds, but over every key in that column's
    ''' tables. Keys the column lacks leave the accumulator untouched. Callers seed the accumulators
    ''' with clones of the first column's tables, so updating them here does not alter that column.
    ''' </summary>
    Private Sub CollectHighlightRanges(ByRef a_hshtable_maxNegative As Hashtable, ByRef a_hshtable_minNegative As Hashtable, ByRef a_hshtable_minPositive As Hashtable, ByRef a_hshtable_maxPositive As Hashtable, ByVal a_nIndice As Integer)
        Dim s_ReportHighlight As String
        For Each s_ReportHighlight In Me._columnAxis(a_nIndice).Highlight_NegativeMax.Keys
            If Me._columnAxis(a_nIndice).Highlight_NegativeMax(s_ReportHighlight) < a_hshtable_maxNegative(s_ReportHighlight) Then
                a_hshtable_maxNegative(s_ReportHighlight) = Me._columnAxis(a_nIndice).Highlight_NegativeMax(s_ReportHighlight)
            End If
        Next s_ReportHighlight

        ' A value of 0 in either table means no negative value was recorded. The column
        ' contributes only when it holds a negative value. That value replaces the accumulator
        ' when it is nearer zero, or when the accumulator is still 0.
        For Each s_ReportHighlight In Me._columnAxis(a_nIndice).Highlight_NegativeMin.Keys
            If Me._columnAxis(a_nIndice).Highlight_NegativeMin(s_ReportHighlight) < 0 Then
                If Me._columnAxis(a_nIndice).Highlight_NegativeMin(s_ReportHighlight) > a_hshtable_minNegative(s_ReportHighlight) OrElse a_hshtable_minNegative(s_ReportHighlight) = 0 Then
                    a_hshtable_minNegative(s_ReportHighlight) = Me._columnAxis(a_nIndice).Highlight_NegativeMin(s_ReportHighlight)
                End If
            End If
        Next s_ReportHighlight

        ' Mirrors the negative case: it keeps the positive value nearest zero, and 0 in the
        ' accumulator means nothing has been recorded yet.
        For Each s_ReportHighlight In Me._columnAxis(a_nIndice).Highlight_PositiveMin.Keys
            If Me._columnAxis(a_nIndice).Highlight_PositiveMin(s_ReportHighlight) > 0 Then
                If Me._columnAxis(a_nIndice).Highlight_PositiveMin(s_ReportHighlight) < a_hshtable_minPositive(s_ReportHighlight) OrElse a_hshtable_minPositive(s_ReportHighlight) = 0 Then
                    a_hshtable_minPositive(s_ReportHighlight) = Me._columnAxis(a_nIndice).Highlight_PositiveMin(s_ReportHighlight)
                End If
            End If
        Next s_ReportHighlight

        For Each s_ReportHighlight In Me._columnAxis(a_nIndice).Highlight_PositiveMax.Keys
            If Me._columnAxis(a_nIndice).Highlight_PositiveMax(s_ReportHighlight) > a_hshtable_maxPositive(s_ReportHighlight) Then
                a_hshtable_maxPositive(s_ReportHighlight) = Me._columnAxis(a_nIndice).Highlight_PositiveMax(s_ReportHighlight)
            End If
        Next s_ReportHighlight
    End Sub 'CollectHighlightRanges

    ''' <summary>
    ''' Widens the four running bounds with one column's entries under a single key. Negative-max
    ''' keeps the most negative value, negative-min the negative value nearest zero, positive-min
    ''' the positive value nearest zero and positive-max the largest. Example: bounds (-5, -2, 3,
    ''' 10) merged with a column holding (-8, -1, 1, 7) become (-8, -1, 1, 10). A column whose inner
    ''' bound is 0 leaves that bound alone, and a bound still at 0 takes the first nonzero value
    ''' seen.
    ''' </summary>
    Private Sub UpdateHighlightBounds(ByRef a_f_maxNegative As Single, ByRef a_f_minNegative As Single, ByRef a_f_minPositive As Single, ByRef a_f_maxPositive As Single, ByVal a_i_nbMeasure As Integer)
        Dim s_ReportHighlight As String = ""

        If Me._columnAxis(a_i_nbMeasure).Highlight_NegativeMax(s_ReportHighlight) < a_f_maxNegative Then
            a_f_maxNegative = CType(Me._columnAxis(a_i_nbMeasure).Highlight_NegativeMax(s_ReportHighlight), Single)
        End If
        If Me._columnAxis(a_i_nbMeasure).Highlight_NegativeMin(s_ReportHighlight) < 0 Then
            If Me._columnAxis(a_i_nbMeasure).Highlight_NegativeMin(s_ReportHighlight) > a_f_minNegative OrElse a_f_minNegative = 0 Then
                a_f_minNegative = CType(Me._columnAxis(a_i_nbMeasure).Highlight_NegativeMin(s_ReportHighlight), Single)
            End If
        End If

        If Me._columnAxis(a_i_nbMeasure).Highlight_PositiveMin(s_ReportHighlight) > 0 Then
            If Me._columnAxis(a_i_nbMeasure).Highlight_PositiveMin(s_ReportHighlight) < a_f_minPositive OrElse a_f_minPositive = 0 Then
                a_f_minPositive = CType(Me._columnAxis(a_i_nbMeasure).Highlight_PositiveMin(s_ReportHighlight), Single)
            End If
        End If

        If Me._columnAxis(a_i_nbMeasure).Highlight_PositiveMax(s_ReportHighlight) > a_f_maxPositive Then
            a_f_maxPositive = CType(Me._columnAxis(a_i_nbMeasure).Highlight_PositiveMax(s_ReportHighlight), Single)
        End If
    End Sub 'UpdateHighlightBounds

    ''' <summary>
    ''' Places both axes below the titles, sizes the control, then rebuilds the off-screen buffer
    ''' and redraws the cube into it. CalculateTitleSizes must run first, because it sets
    ''' TitleBounds and AxisTop, which the placement below reads. It measures with the current
    ''' BufferGraphics, so that object must still be alive on entry.
    ''' </summary>
    Private Sub LayoutControl()
        Dim k As Integer
        Me.CalculateTitleSizes(Me.BufferGraphics)
        ' The column axis sits to the right of the row-label block, and the row axis starts
        ' directly below the column headers. So the row axis width and the column axis height
        ' serve as the offsets.
        Me._columnAxis.X = Me._horizontalMargin + Me._rowAxis.Width
        Me._columnAxis.Y = Me.AxisTop
        Me._rowAxis.X = Me._horizontalMargin
        Me._rowAxis.Y = Me.AxisTop + Me._columnAxis.Height
        Me.Left = 0
        Me.Top = 0
        ' With no data rows, the control is only as big as the title block.
        If Me._dataTable.Rows.Count = 0 Then
            Me.Width = Me.TitleBounds.Width
            Me.Height = Me.TitleBounds.Height
        Else
            Me.Width = Me._columnAxis.X + Me._columnAxis.Width + Me._horizontalMargin
            Me.Height = Me._rowAxis.Y + Me._rowAxis.Height + Me._verticalMargin
        End If
        ' When the titles are wider than the grid, both axes shift right by half the excess, which
        ' centers the grid. Example: a title width of 500 and a grid width of 400 give k = 50 and
        ' a final width of 500.
        If Me.TitleBounds.Width > Me.Width Then
            k = (Me.TitleBounds.Width - Me.Width) \ 2
            With Me._columnAxis
                .X = .X + k
            End With
            With Me._rowAxis
                .X = .X + k
            End With
            Me.Width = Me.TitleBounds.Width
        End If
        If Me.TitleBounds.Height > Me.Height Then Me.Height = Me.TitleBounds.Height
        ' The saved size is the content size, recorded before the control is stretched to fill a
        ' larger parent.
        Me.SavedWidth = Me.Width
        Me.SavedHeight = Me.Height
        If Not Me.Parent Is Nothing Then
            If Me.Parent.Width > Me.Width Then Me.Width = Me.Parent.Width
            If Me.Parent.Height > Me.Height Then Me.Height = Me.Parent.Height
        End If
        ' The old buffer and its Graphics are released before they are replaced. The new bitmap
        ' matches the client area after any stretch, so the whole visible surface is painted white
        ' before the cube is drawn.
        Me.BufferGraphics.Dispose()
        Me.Buffer.Dispose()
        Me.Buffer = New Bitmap(Me.ClientRectangle.Width, Me.ClientRectangle.Height)
        Me.BufferGraphics = Graphics.FromImage(Me.Buffer)
        Me.BufferGraphics.Clear(Color.White)
        Me.DrawCube(Me.BufferGraphics)
        Me.IsSorted = True
    End Sub 'LayoutControl

    ''' <summary>
    ''' Measures the four titles and derives the size of the title block and the top of the axis
    ''' area. Width is the widest title plus 20 pixels of padding. Height is the main title plus,
    ''' for each other title with nonzero height, 4 pixels of spacing and that title's height.
    ''' Example: main 200 by 30, label 150 by 16, column 0 high and data 250 by 14 give a block of
    ''' 270 by 68.
    ''' </summary>
    Private Sub CalculateTitleSizes(ByVal g As Graphics)
        Dim titleSpacing As Single = 4.0#
        Dim titlePadding, titlesHeight, titlesWidth As Single
        titlePadding = 20.0#
        Me.MainTitle.CalculateSize(g)
        Me.ColumnTitle.CalculateSize(g)
        Me.LabelTitle.CalculateSize(g)
        Me.DataTitle.CalculateSize(g)
        titlesWidth = Me.MainTitle.Width + titlePadding
        titlesHeight = Me.MainTitle.Height
        titlesWidth = Math.Max(titlesWidth, Me.ColumnTitle.Width + titlePadding)
        titlesWidth = Math.Max(titlesWidth, Me.LabelTitle.Width + titlePadding)
        titlesWidth = Math.Max(titlesWidth, Me.DataTitle.Width + titlePadding)
        If Me.LabelTitle.Height > 0.0# Then titlesHeight = titlesHeight + (titleSpacing + Me.LabelTitle.Height)
        If Me.ColumnTitle.Height > 0.0# Then titlesHeight = titlesHeight + (titleSpacing + Me.ColumnTitle.Height)
        If Me.DataTitle.Height > 0.0# Then titlesHeight = titlesHeight + (titleSpacing + Me.DataTitle.Height)
        Me.TitleBounds = New Rectangle
        With Me.TitleBounds
            .X = 0
            .Y = 0
            .Width = Convert.ToInt32(Math.Ceiling(titlesWidth))
            .Height = Convert.ToInt32(Math.Ceiling(titlesHeight))
        End With
        ' AxisTop leaves one vertical margin above the titles, and one more below them when
        ' HasChanges is set.
        Me.AxisTop = Me._verticalMargin + Me.TitleBounds.Height
        If Me.HasChanges Then
            Me.AxisTop = Me.AxisTop + Me._verticalMargin
        End If
    End Sub 'CalculateTitleSizes

    ''' <summary>
    ''' Draws a sort arrow over each row-label level that has none of its three sort values set,
    ''' across the header band of the column axis. The loop covers the last NbLevels of the three
    ''' levels; for example, NbLevels 2 covers levels 1 and 2. x advances by each level's width plus
    ''' padding whether or not an arrow is drawn, so each arrow stays over its own level. The
    ''' direction is -1 for a descending sort and 1 otherwise.
    ''' </summary>
    Private Sub DrawSortArrows(ByVal g As Graphics, ByVal p As Point, ByVal padding As Integer)
        Dim j, y As Integer
        Dim x As Integer = Me._rowAxis.X + p.X
        y = Me._columnAxis.Y + p.Y
        For j = 3 - Me._rowAxis.NbLevels To 2
            If Me._axisLevels(j).SortValue(0).Length = 0 AndAlso Me._axisLevels(j).SortValue(1).Length = 0 AndAlso Me._axisLevels(j).SortValue(2).Length = 0 Then
                Dim arrows As New VSCubeSortArrows
                arrows.LevelSort(j) = CType(IIf(Me._axisLevels(j).DescendingSort, -1, 1), SByte)
                arrows.NbLevels = 1
                arrows.Rect = New Rectangle(x, y, Me._rowAxis.Level(j).Width + padding, Me._columnAxis.Height)
                arrows.Draw(g)
            End If
            x = x + (Me._rowAxis.Level(j).Width + padding)
        Next j
    End Sub 'DrawSortArrows

    ''' <summary>
    ''' Paints the title block at offset p: the main title, the label line, the column title and,
    ''' when HasChanges is set, the data title in red. Sizes are remeasured with the target Graphics
    ''' first, so the widths used for positioning match this surface.
    ''' </summary>
    Private Sub DrawTitles(ByVal g As Graphics, ByVal p As Point)
        Dim rect As Rectangle
        Dim sf As New StringFormat
        Dim i_AxisWidth As Integer = Me._columnAxis.Width + Me._rowAxis.Width
        Dim titleSpacing As Single = 4.0#
        Me.MainTitle.CalculateSize(g)
        Me.ColumnTitle.CalculateSize(g)
        Me.LabelTitle.CalculateSize(g)
        Me.DataTitle.CalculateSize(g)
        ' If the grid is narrower than the titles, the title block starts at the left margin;
        ' otherwise it is centered over the grid. Example: with a grid 600 wide and titles 400
        ' wide, the block starts 100 pixels past the margin.
        If i_AxisWidth < Me.TitleBounds.Width Then
            Me.TitleBounds.X = p.X + Me._horizontalMargin
        Else
            Me.TitleBounds.X = p.X + Me._horizontalMargin + (i_AxisWidth - Me.TitleBounds.Width) \ 2
        End If
        Me.TitleBounds.Y = p.Y + Me._verticalMargin
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Near
        sf.Trimming = StringTrimming.EllipsisCharacter
        sf.FormatFlags = StringFormatFlags.NoWrap
        g.DrawString(Me.MainTitle.Text, Me.MainTitle.TextFont, New SolidBrush(Me.ForeColor), Me.TitleBounds, sf)
        ' rect walks down the title block. After each line, its top moves down by that line's
        ' height plus 4 and its height shrinks by the same amount, so later lines are laid out in
        ' the space that remains.
        rect = Me.TitleBounds
        rect.X = Me.TitleBounds.X + (Me.TitleBounds.Width - Me.LabelTitle.Width) \ 2
        rect.Y = rect.Y + (Me.MainTitle.Height + titleSpacing)
        rect.Height = rect.Height - (Me.MainTitle.Height + titleSpacing)
        ' The label line is built from pieces drawn left to right at rect's top-left corner, with
        ' X advanced by each piece's measured width. It starts where a line of LabelTitle.Width
        ' would be centered.
        g.DrawString(Me.LabelTitle.Label1 & ": ", Me.LabelTitle.LabelFont, New SolidBrush(Me.ForeColor), rect.Location)
        rect.X = rect.X + Me.LabelTitle.Label1Width
        If Me.LabelTitle.Text.Length > 0 Then
            g.DrawString(Me.AxisTitle.Text & ": ", Me.AxisTitle.TextFont, New SolidBrush(Me.ForeColor), rect.Location)
            rect.X = rect.X + Me.LabelTitle.TextWidth
            If Me.LabelTitle.Text2.Length > 0 Then
                g.DrawString(Me.LabelTitle.Label2 & ": ", Me.LabelTitle.LabelFont, New SolidBrush(Me.ForeColor), rect.Location)
                rect.X = rect.X + Me.LabelTitle.Label2Width
                g.DrawString(Me.AxisTitle.Text2, Me.AxisTitle.TextFont, New SolidBrush(Me.ForeColor), rect.Location)
            End If
        Else
            g.DrawString(Me.AxisTitle.Text2, Me.AxisTitle.TextFont, New SolidBrush(Me.ForeColor), rect.Location)
        End If
        rect.X = Me.TitleBounds.X
        rect.Y = rect.Y + (Me.LabelTitle.Height + titleSpacing)
        rect.Height = rect.Height - (Me.LabelTitle.Height + titleSpacing)
        If Me.ColumnTitle.Text.Length > 0 Then
            sf.Alignment = StringAlignment.Center
            sf.LineAlignment = StringAlignment.Near
            sf.Trimming = StringTrimming.EllipsisCharacter
            sf.FormatFlags = StringFormatFlags.NoWrap
            g.DrawString(Me.ColumnTitle.Text, Me.ColumnTitle.TextFont, New SolidBrush(Me.ForeColor), rect, sf)
            rect.Y = rect.Y + (Me.ColumnTitle.Height + titleSpacing)
            rect.Height = rect.Height - (Me.ColumnTitle.Height + titleSpacing)
        End If
        ' The data title is bottom-aligned in the remaining area, so it sits at the foot of the
        ' title block rather than directly under the previous line.
        If Me.HasChanges Then
            sf.Alignment = StringAlignment.Center
            sf.LineAlignment = StringAlignment.Far
            sf.Trimming = StringTrimming.EllipsisCharacter
            sf.FormatFlags = StringFormatFlags.NoWrap
            g.DrawString(Me.DataTitle.Text, Me.DataTitle.TextFont, New SolidBrush(Color.Red), rect, sf)
        End If
    End Sub 'DrawTitles

    ''' <summary>
    ''' Draws cells for every row of the report table, from index 0 to the last. With an empty
    ''' table, the end index passed is -1.
    ''' </summary>
    Private Sub DrawAxisLabels(ByVal g As Graphics, ByVal p As Point)
        Me.DrawCells(g, p, 0, Me._reportTable.Rows.Count - 1)
    End Sub 'DrawAxisLabels

End Class
