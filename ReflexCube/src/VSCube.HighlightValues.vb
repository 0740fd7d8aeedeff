Option Explicit On
Option Infer On

Imports CalreVo.Kernel
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports ReflexCube.ReflexEnumerations

Partial Public Class VSCube : Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Returns four statistics for the header's data column over the report table. Slot 0 holds the
    ''' most negative value, 1 the negative value nearest zero, 2 the positive value nearest zero
    ''' and 3 the largest positive value. Zeros are excluded from every slot. Example: the values
    ''' -8, -3, 0, 2 and 9 give {-8, -3, 2, 9}. Each slot is 0 when no row matches.
    ''' </summary>
    Private Function ComputeHeaderValues(ByVal header As VSCubeHeader, ByVal filter As String) As Single()
        Dim values(3) As Single
        Dim expressions() As String = New String(3) {}
        Dim filters() As String = New String(3) {}
        expressions(0) = "MIN([" & header.GetDataColumnKey_ForExpression() & "])"
        expressions(1) = "MAX([" & header.GetDataColumnKey_ForExpression() & "])"
        expressions(2) = "MIN([" & header.GetDataColumnKey_ForExpression() & "])"
        expressions(3) = "MAX([" & header.GetDataColumnKey_ForExpression() & "])"
        filters(0) = "[" & header.GetDataColumnKey_ForExpression() & "] < 0"
        filters(1) = "[" & header.GetDataColumnKey_ForExpression() & "] < 0"
        filters(2) = "[" & header.GetDataColumnKey_ForExpression() & "] > 0"
        filters(3) = "[" & header.GetDataColumnKey_ForExpression() & "] > 0"
        ' The caller's filter is ANDed onto all four conditions as raw expression text, so it must
        ' already be valid DataTable expression syntax.
        If filter.Length > 0 Then
            For index As Int32 = 0 To 3
                filters(index) &= " AND " & filter
            Next index
        End If
        For index As Int32 = 0 To 3
            ' DataTable.Compute returns DBNull when the filter selects no rows. That is mapped to
            ' 0, so a sign range with no values reads as zero.
            Dim result As Object = _reportTable.Compute(expressions(index), filters(index))
            If IsDBNull(result) = True Then
                values(index) = 0.0F
            Else
                values(index) = CType(result, Single)
            End If
        Next index
        Return values
    End Function

    ''' <summary>
    ''' Computes the same four statistics as ComputeHeaderValues, limited to rows whose CubeName
    ''' column equals the cube name of the measure at measureIndex. The name goes through WrapText
    ''' before it is placed in the filter. measureIndex must be a valid index into _measures.
    ''' </summary>
    Private Function ComputeMeasureValues(ByVal header As VSCubeHeader, ByVal filter As String, ByVal measureIndex As Int32) As Single()
        Dim expressions() As String = Nothing
        Dim values(3) As Single
        Dim cubeName As String
        Dim filters() As String = Nothing
        expressions = New String(3) {}
        filters = New String(3) {}
        expressions(0) = "MIN([" & header.GetDataColumnKey_ForExpression() & "])"
        expressions(1) = "MAX([" & header.GetDataColumnKey_ForExpression() & "])"
        expressions(2) = "MIN([" & header.GetDataColumnKey_ForExpression() & "])"
        expressions(3) = "MAX([" & header.GetDataColumnKey_ForExpression() & "])"
        cubeName = WrapText(_measures(measureIndex).CubeName)
        filters(0) = "[CubeName] = " & cubeName & " AND [" & header.GetDataColumnKey_ForExpression() & "] < 0"
        filters(1) = "[CubeName] = " & cubeName & " AND [" & header.GetDataColumnKey_ForExpression() & "] < 0"
        filters(2) = "[CubeName] = " & cubeName & " AND [" & header.GetDataColumnKey_ForExpression() & "] > 0"
        filters(3) = "[CubeName] = " & cubeName & " AND [" & header.GetDataColumnKey_ForExpression() & "] > 0"
        If filter.Length > 0 Then
            For index As Int32 = 0 To 3
                filters(index) &= " AND " & filter
            Next index
        End If
        For index As Int32 = 0 To 3
            Dim result As Object = _reportTable.Compute(expressions(index), filters(index))
            If IsDBNull(result) = True Then
                values(index) = 0.0F
            Else
                values(index) = CType(result, Single)
            End If
        Next index
        Return values
    End Function

    ''' <summary>
    ''' Fills only slot 3; slots 0 to 2 stay 0. Slot 3 is 100 when the header's calculation has no
    ''' operator. When operand A has an extra code, it is the computed result of the PercentOf
    ''' expression over the whole table. Otherwise, or when that result is DBNull, it is 0.
    ''' </summary>
    Private Function ComputeOperandValues(ByVal header As VSCubeHeader) As Single()
        Dim values(3) As Single
        Dim expression As String
        Dim filter As String
        Dim result As Object
        values(0) = 0.0F
        values(1) = 0.0F
        values(2) = 0.0F
        If header.Calc.Operat <> "" Then
            If header.Calc.OperandA.ExtraCode.Length > 0 Then
                ' The extra code passes through PrepareColumnName before it is placed inside the
                ' expression. The empty filter means every row takes part.
                expression = "PercentOf(" & CalreVo.Kernel.DatasetTools.PrepareColumnName(header.Calc.OperandA.ExtraCode) & ")"
                filter = ""
                result = _reportTable.Compute(expression, filter)
                If IsDBNull(result) = False Then
                    values(3) = CType(result, Single)
                Else
                    values(3) = 0.0F
                End If
            Else
                values(3) = 0.0F
            End If
        Else
            values(3) = 100.0F
        End If
        Return values
    End Function

    ''' <summary>
    ''' Gives all non-calculated columns one common highlight range, merging every key of their four
    ''' tables through CollectHighlightRanges. The first such column's tables are cloned to seed the
    ''' accumulators. So merging never changes that column's own tables until the write-back.
    ''' </summary>
    Private Sub CopyHighlightSettings()
        Dim negativeMax As New Hashtable()
        Dim negativeMin As New Hashtable()
        Dim positiveMin As New Hashtable()
        Dim positiveMax As New Hashtable()
        Dim lastIndex As Int32 = _columnAxis.Count - 1
        Dim isFirst As Boolean = True
        For index As Int32 = 0 To lastIndex
            If _columnAxis(index).IsCalc = True Then Continue For
            If isFirst = True Then
                negativeMax = DirectCast(_columnAxis(index).Highlight_NegativeMax.Clone(), Hashtable)
                negativeMin = DirectCast(_columnAxis(index).Highlight_NegativeMin.Clone(), Hashtable)
                positiveMin = DirectCast(_columnAxis(index).Highlight_PositiveMin.Clone(), Hashtable)
                positiveMax = DirectCast(_columnAxis(index).Highlight_PositiveMax.Clone(), Hashtable)
                isFirst = False
            Else
                CollectHighlightRanges(negativeMax, negativeMin, positiveMin, positiveMax, index)
            End If
        Next index

        ' Each column gets its own clone of the merged tables rather than a shared reference. So a
        ' later change to one column's table does not leak into the others.
        For index As Int32 = 0 To _columnAxis.Count - 1
            If _columnAxis(index).IsCalc = False Then
                _columnAxis(index).Highlight_NegativeMax = DirectCast(negativeMax.Clone(), Hashtable)
                _columnAxis(index).Highlight_NegativeMin = DirectCast(negativeMin.Clone(), Hashtable)
                _columnAxis(index).Highlight_PositiveMin = DirectCast(positiveMin.Clone(), Hashtable)
                _columnAxis(index).Highlight_PositiveMax = DirectCast(positiveMax.Clone(), Hashtable)
                _columnAxis(index).Highlight_IsEqualized = True
            End If
        Next index
    End Sub

    ''' <summary>
    ''' Performs the same merge and write-back as CopyHighlightSettings, but over calculated columns
    ''' whose highlight group matches; non-calculated columns are untouched. With no match, the
    ''' second loop also skips every column, so nothing is written.
    ''' </summary>
    Private Sub CopyHighlightsByGroup(ByVal highlightGroup As String)
        Dim negativeMax As New Hashtable()
        Dim negativeMin As New Hashtable()
        Dim positiveMin As New Hashtable()
        Dim positiveMax As New Hashtable()
        Dim lastIndex As Int32 = _columnAxis.Count - 1
        Dim isFirst As Boolean = True
        For index As Int32 = 0 To lastIndex
            If _columnAxis(index).IsCalc = False Then Continue For
            If _columnAxis(index).Calc.HighlightGroup <> highlightGroup Then Continue For
            If isFirst = True Then
                negativeMax = DirectCast(_columnAxis(index).Highlight_NegativeMax.Clone(), Hashtable)
                negativeMin = DirectCast(_columnAxis(index).Highlight_NegativeMin.Clone(), Hashtable)
                positiveMin = DirectCast(_columnAxis(index).Highlight_PositiveMin.Clone(), Hashtable)
                positiveMax = DirectCast(_columnAxis(index).Highlight_PositiveMax.Clone(), Hashtable)
                isFirst = False
            Else
                CollectHighlightRanges(negativeMax, negativeMin, positiveMin, positiveMax, index)
            End If
        Next index

        For index As Int32 = 0 To _columnAxis.Count - 1
            If _columnAxis(index).IsCalc = False Then Continue For
            If _columnAxis(index).Calc.HighlightGroup <> highlightGroup Then Continue For
            _columnAxis(index).Highlight_NegativeMax = DirectCast(negativeMax.Clone(), Hashtable)
            _columnAxis(index).Highlight_NegativeMin = DirectCast(negativeMin.Clone(), Hashtable)
            _columnAxis(index).Highlight_PositiveMin = DirectCast(positiveMin.Clone(), Hashtable)
            _columnAxis(index).Highlight_PositiveMax = DirectCast(positiveMax.Clone(), Hashtable)
            _columnAxis(index).Highlight_IsEqualized = True
        Next index
    End Sub

    ''' <summary>
    ''' Single-key counterpart of CopyHighlightSettings for the non-calculated columns of one
    ''' measure cube. Only the entry stored under the key held in key is merged, using
    ''' UpdateHighlightBounds. It is then written back to each matching column, together with the
    ''' equalized flag.
    ''' </summary>
    Private Sub CopyMeasureHighlightsByName(ByVal measureCubeName As String)
        Dim key As String = ""
        Dim negativeMax As Single = 0.0F
        Dim negativeMin As Single = 0.0F
        Dim positiveMin As Single = 0.0F
        Dim positiveMax As Single = 0.0F
        Dim lastIndex As Int32 = _columnAxis.Count - 1
        Dim isFirst As Boolean = True
        For index As Int32 = 0 To lastIndex
            If _columnAxis(index).IsCalc = True Then Continue For
            If _columnAxis(index).MeasureCubeName <> measureCubeName Then Continue For
            If isFirst = True Then
                ' The first matching column seeds the bounds; CSng converts the boxed table
                ' entries to Single.
                negativeMax = CSng(_columnAxis(index).Highlight_NegativeMax(key))
                negativeMin = CSng(_columnAxis(index).Highlight_NegativeMin(key))
                positiveMin = CSng(_columnAxis(index).Highlight_PositiveMin(key))
                positiveMax = CSng(_columnAxis(index).Highlight_PositiveMax(key))
                isFirst = False
            Else
                UpdateHighlightBounds(negativeMax, negativeMin, positiveMin, positiveMax, index)
            End If
        Next index

        For index As Int32 = 0 To _columnAxis.Count - 1
            If _columnAxis(index).IsCalc = True Then Continue For
            If _columnAxis(index).MeasureCubeName <> measureCubeName Then Continue For
            _columnAxis(index).Highlight_NegativeMax(key) = negativeMax
            _columnAxis(index).Highlight_NegativeMin(key) = negativeMin
            _columnAxis(index).Highlight_PositiveMin(key) = positiveMin
            _columnAxis(index).Highlight_PositiveMax(key) = positiveMax
            _columnAxis(index).Highlight_IsEqualized = True
        Next index
    End Sub
End Class
