Imports ReflexClient.Common
Partial Public Class VSCube
    Inherits UserControl

    ''' <summary>
    ''' Resets the sort arrows, then visits each used level that carries a sort key or a sort value.
    ''' For each one it finds the column header matching that level's sort key code and marks its
    ''' last box with -1 for a descending sort or 1 for an ascending one; a level whose header or
    ''' last box is not found is skipped.
    ''' </summary>
    Private Sub ApplySortArrows()
        Dim lastcolumnheader As VSCubeHeader
        Dim iLevel As Integer
        With _columnAxis
            .Init_SortArrows()
            For iLevel = 3 - _rowAxis.NbLevels To 2
                ' Any one of the three settings is enough: an empty SortKey with a non-empty
                ' SortValue(1) still triggers the header lookup.
                If _axisLevels(iLevel).SortKey.Length > 0 OrElse _axisLevels(iLevel).SortValue(1).Length > 0 OrElse _axisLevels(iLevel).SortValue(2).Length > 0 Then
                    lastcolumnheader = _columnAxis.FindHeaderByGroupKeys(_axisLevels(iLevel).GetSortKeyCode)
                Else
                    Continue For
                End If
                If lastcolumnheader Is Nothing Then Continue For
                If lastcolumnheader.LastBox Is Nothing Then Continue For
                lastcolumnheader.LastBox.SortArrows.LevelSort(iLevel) = IIf(_axisLevels(iLevel).DescendingSort, -1, 1)
            Next
        End With
    End Sub

    ''' <summary>
    ''' Appends one row per row header to _reportTable, keyed by the codes of its three group
    ''' levels; a key that is already present shows a message and returns False.
    ''' </summary>
    Private Function BuildResultTable() As Boolean
        Dim i As Integer
        Dim drNewCubeRow As DataRow
        Dim j As Integer
        For i = 0 To _rowAxis.Count - 1
            ' Rows.Find with three values matches against the three-column primary key, so a row
            ' header whose group codes repeat an earlier one counts as a duplicate.
            drNewCubeRow = _reportTable.Rows.Find(New String() {_rowAxis.Headers(i).Group(0).Key.Code, _rowAxis.Headers(i).Group(1).Key.Code, _rowAxis.Headers(i).Group(2).Key.Code})
            If drNewCubeRow IsNot Nothing Then
                MsgBox(cResources.Chaine(1020) & _rowAxis.Headers(i).GetDataColumnKey & cResources.Chaine(1022))
                Return False
            End If
            drNewCubeRow = _reportTable.NewRow()
            drNewCubeRow.Item(0) = _rowAxis.Headers(i).Group(0).Key.Code
            drNewCubeRow.Item(1) = _rowAxis.Headers(i).Group(1).Key.Code
            drNewCubeRow.Item(2) = _rowAxis.Headers(i).Group(2).Key.Code
            drNewCubeRow.Item(3) = _rowAxis.Headers(i).Group(0).Key.Text
            drNewCubeRow.Item(4) = _rowAxis.Headers(i).Group(1).Key.Text
            drNewCubeRow.Item(5) = _rowAxis.Headers(i).Group(2).Key.Text
            drNewCubeRow.Item(6) = _rowAxis.Headers(i).IsCalc
            ' Column 7 is True only for calculated headers whose operation is Sum; AndAlso keeps
            ' Calc from being read on headers that are not calculated.
            drNewCubeRow.Item(7) = (_rowAxis.Headers(i).IsCalc AndAlso _rowAxis.Headers(i).Calc.Operat = eFormulaOperation.Sum)
            drNewCubeRow.Item(8) = _rowAxis.Headers(i).MeasureCubeName
            drNewCubeRow.Item(9) = 0
            drNewCubeRow.Item(10) = 0
            drNewCubeRow.Item(11) = ""
            ' Data columns start at index 12, after the descriptive columns set above, and begin
            ' at 0 so AggregateMeasures can add into them; the scoring code reads the same columns
            ' as column index plus 12.
            For j = 12 To _reportTable.Columns.Count - 1
                drNewCubeRow.Item(j) = 0
            Next
            _reportTable.Rows.Add(drNewCubeRow)
        Next
        _reportTable.AcceptChanges()
        Return True
    End Function

    ''' <summary>
    ''' Keeps the drawn extent within 32767 by capping how many column or row headers are laid out.
    ''' ConfirmBuild is asked before a cap is accepted, and BuildState is left at 5 or 6 when the
    ''' cap is refused.
    ''' </summary>
    Private Function FitLayout(ByVal bUpdate As Boolean) As Boolean
        If Not bUpdate Then
            If _rowAxis.Width + _columnAxis.Width + _horizontalMargin * 2 > 32767 Then
                ' Example: a row axis 400 wide, a horizontal margin of 10 and cells 80 wide give
                ' (32767 - 400 - 20) \ 80 = 404 columns.
                _columnAxis.MaxCount = (32767 - _rowAxis.Width - _horizontalMargin * 2) \ _cellWidth
                If Not ConfirmBuild(5) Then
                    BuildState = 5
                    Return False
                End If
            End If
        End If
        ' At build time the height check is skipped when the row axis has top rows, and in either
        ' mode it is skipped when the total height fits; update calls do not get the top-rows
        ' exemption.
        If (Not bUpdate AndAlso _rowAxis.ExistTopRows()) OrElse AxisTop + _columnAxis.Height + _rowAxis.Height + _verticalMargin <= 32767 Then
            Return True
        End If
        ' Example: AxisTop 50, a column axis 60 high, a vertical margin of 10 and cells 20 high
        ' give (32767 - 50 - 60 - 10) \ 20 = 1632 rows.
        _rowAxis.MaxCount = (32767 - AxisTop - ColumnAxis.Height - _verticalMargin) \ _cellHeight
        If ConfirmBuild(6) Then Return True
        BuildState = 6
        Return False
    End Function

    ''' <summary>
    ''' For every row header, copies the BuildTable row with the same three group codes into
    ''' _reportTable, carrying its aggregated values; a missing row shows the three codes in a
    ''' message and returns False.
    ''' </summary>
    Private Function ImportLookupRows() As Boolean
        Dim sKey(2) As String
        Dim drCub As DataRow
        Dim i As Integer
        For i = 0 To _rowAxis.Count - 1
            sKey(0) = _rowAxis.Headers(i).Group(0).Key.Code
            sKey(1) = _rowAxis.Headers(i).Group(1).Key.Code
            sKey(2) = _rowAxis.Headers(i).Group(2).Key.Code
            drCub = BuildTable.Rows.Find(sKey)
            If drCub Is Nothing Then
                MsgBox(cResources.Chaine(1025) & sKey(0) & cResources.Chaine(1026) &
                    sKey(1) & cResources.Chaine(1026) & sKey(2) & cResources.Chaine(967))
                Return False
            End If
            _reportTable.ImportRow(drCub)
        Next
        ' AcceptChanges marks the imported rows Unchanged, so a later Delete in RemoveEmptyRows
        ' only flags them until AcceptChanges runs there.
        _reportTable.AcceptChanges()
        Return True
    End Function

    ''' <summary>
    ''' Sums each measure value of the selected _dataTable rows into a _reportTable cell. The cell's
    ''' row is found by the three row-level values, and its column name is the three column-level
    ''' values joined by cArraySeparator; any key that cannot be resolved stops the aggregation with
    ''' a message and returns False.
    ''' </summary>
    Private Function AggregateMeasures() As Boolean
        Dim visibleRows As DataRow()
        Dim row As DataRow
        Dim calcVar As String = ""
        Dim TmpCubeKey(2) As String
        Dim AxisRef_Libelle As String = ""
        If _baseFilter.Length > 0 Then
            SortText = AxisRef_HeaderFormulaKey & 0 & AxisRef_HeaderFormulaClms & _baseFilter
        Else
            SortText = AxisRef_HeaderFormulaKey & 0
        End If
        _sortExpression = ""
        ' Rows are selected with the filter assembled above and no sort order; _sortExpression is
        ' cleared but not passed to Select.
        visibleRows = _dataTable.Select(SortText, "")
        ' on boucle sur les rows par ordre des clés
        For Each row In visibleRows
            ' on boucle sur les measures
            For iMes As Integer = 0 To _measures.Count - 1
                ' Calculated measures are skipped, so their cells keep the 0 written by
                ' BuildResultTable.
                If _measures(iMes).IsCalc Then Continue For
                'Reinit de la variable calculée de cellule directe
                calcVar = ""
                ' AxisRef_Libelle names the source column to read. It starts as the first
                ' measure's CubeName only when there is no dimension, and any level marked
                ' IsMeasure replaces it with the current measure's CubeName.
                If _dimension = eCubeDimension.None Then
                    AxisRef_Libelle = _measures(0).CubeName
                Else
                    AxisRef_Libelle = ""
                End If
                'si variable de clé
                If _columnAxis.NbLevels = 3 Then
                    'selon type de variable
                    If ColumnLevels(0).IsMeasure Then
                        'si variable calculée
                        AxisRef_Libelle = _measures(iMes).CubeName
                        calcVar = AxisRef_Libelle
                    ElseIf IsDBNull(row(ColumnLevels(0).FieldName)) = False Then
                        'si la variable de clé n'est pas vide
                        calcVar = CStr(row(ColumnLevels(0).FieldName)).TrimEnd
                    End If
                End If
                ' The separator is appended even when level 0 is unused, so the column name has
                ' three parts. With two column levels, a field value North at level 1 and a
                ' measure Sales at level 2, it becomes cArraySeparator & "North" & cArraySeparator
                ' & "Sales".
                calcVar = calcVar & cArraySeparator
                ' On boucle sur la variable de deuxeme niveau
                If _columnAxis.NbLevels >= 2 Then
                    'selon type de variable
                    If ColumnLevels(1).IsMeasure Then
                        AxisRef_Libelle = _measures(iMes).CubeName
                        calcVar = calcVar & AxisRef_Libelle
                    ElseIf IsDBNull(row(ColumnLevels(1).FieldName)) = False Then
                        calcVar = calcVar & CStr(row(ColumnLevels(1).FieldName)).TrimEnd
                    End If
                End If
                'si variable de niveau 3
                calcVar = calcVar & cArraySeparator
                ' On boucle sur la variable de  niveau 3
                If ColumnLevels(2).IsMeasure Then
                    'si variable calculée
                    AxisRef_Libelle = _measures(iMes).CubeName
                    calcVar = calcVar & AxisRef_Libelle
                ElseIf IsDBNull(row(ColumnLevels(2).FieldName)) = False Then
                    'Si la clé de niveau 3 n'est pas vide
                    calcVar = calcVar & CStr(row(ColumnLevels(2).FieldName)).TrimEnd
                End If
                ' On charge la clé
                If _rowAxis.NbLevels = 3 Then
                    'selon type de variable
                    If _axisLevels(0).IsMeasure Then
                        'si variable calculée
                        AxisRef_Libelle = _measures(iMes).CubeName
                        TmpCubeKey(0) = AxisRef_Libelle
                    ElseIf IsDBNull(row(_axisLevels(0).FieldName)) = False Then
                        'si la variable de clé n'est pas vide
                        TmpCubeKey(0) = CStr(row(_axisLevels(0).FieldName)).TrimEnd
                    Else
                        TmpCubeKey(0) = ""
                    End If
                Else
                    TmpCubeKey(0) = ""
                End If
                ' On charge la clé de deuxième niveau
                If _rowAxis.NbLevels >= 2 Then
                    'selon type de variable
                    If _axisLevels(1).IsMeasure Then
                        'si variable calculée
                        AxisRef_Libelle = _measures(iMes).CubeName
                        TmpCubeKey(1) = AxisRef_Libelle
                    ElseIf IsDBNull(row(_axisLevels(1).FieldName)) = False Then
                        'si la variable de clé n'est pas vide
                        TmpCubeKey(1) = CStr(row(_axisLevels(1).FieldName)).TrimEnd
                    Else
                        TmpCubeKey(1) = ""
                    End If
                Else
                    TmpCubeKey(1) = ""
                End If

                ' On charge la clé de niveau 3
                'selon type de variable
                If _axisLevels(2).IsMeasure Then
                    'si variable calculée
                    AxisRef_Libelle = _measures(iMes).CubeName
                    TmpCubeKey(2) = AxisRef_Libelle
                ElseIf IsDBNull(row(_axisLevels(2).FieldName)) = False Then
                    'si la variable de clé n'est pas vide
                    TmpCubeKey(2) = CStr(row(_axisLevels(2).FieldName)).TrimEnd
                Else
                    TmpCubeKey(2) = ""
                End If

                ' An empty name means no level is a measure while a dimension is set, so there is
                ' no source column to read.
                If AxisRef_Libelle.Length = 0 Then
                    MsgBox(cResources.Chaine(1042) & TmpCubeKey(0) & cArraySeparator & TmpCubeKey(1) & cArraySeparator & TmpCubeKey(2) & cResources.Chaine(1044) & calcVar & cResources.Chaine(1045))
                    Return False
                End If
                ' Null and zero values are skipped, leaving such cells at their initial 0.
                If IsDBNull(row(AxisRef_Libelle)) = False AndAlso row(AxisRef_Libelle) <> 0 Then
                    Dim rowTarget As DataRow = _reportTable.Rows.Find(TmpCubeKey)
                    If rowTarget Is Nothing Then
                        MsgBox(cResources.Chaine(1051) & TmpCubeKey(0) & cArraySeparator & TmpCubeKey(1) & cArraySeparator & TmpCubeKey(2) & cResources.Chaine(1045))
                        Return False
                    End If
                    If _reportTable.Columns.Contains(calcVar) = False Then
                        MsgBox(cResources.Chaine(1031) & calcVar & cResources.Chaine(1045))
                        Return False
                    End If
                    ' Values accumulate: two source rows mapping to the same row key and column
                    ' with 5 and 7 leave 12 in that cell.
                    rowTarget(calcVar) = rowTarget(calcVar) + row(AxisRef_Libelle)
                End If
            Next

        Next

        Return True
    End Function

    ''' <summary>
    ''' Hides visible column headers whose computed total over _reportTable is 0. This happens only
    ''' when the last column level has no required keys while an earlier level has some.
    ''' </summary>
    Private Sub HideEmptyColumns()
        Dim HCel As VSCubeHeader
        Dim bFlag As Boolean = False
        ' Example: with levels 0 to 2, required keys on level 0 alone set bFlag, while required
        ' keys on level 2, or on no level, leave every header as it is.
        If _columnAxis.Level(_columnAxis.Level.GetUpperBound(0)).RequiredKeys.Count = 0 Then
            For j As Integer = 0 To _columnAxis.Level.GetUpperBound(0) - 1
                If _columnAxis.Level(j).RequiredKeys.Count > 0 Then
                    bFlag = True
                    Exit For
                End If
            Next
        End If

        If Not bFlag Then Exit Sub
        For Each HCel In _columnAxis.Headers
            If HCel.Visible = False Then Continue For
            If HCel.IsLevelCalc Then Continue For
            ' Once the control is loaded, headers whose score type is not ByCode keep their
            ' visibility.
            If IsLoaded AndAlso HCel.Score.ScoreType <> eCubeScoreType.ByCode Then Continue For
            ' The expression is a resource format string filled with the header's data column key;
            ' a result equal to 0 hides the header.
            If _reportTable.Compute(String.Format(cResources.Chaine(1059), HCel.GetDataColumnKey_ForExpression), "") = 0 Then
                HCel.Visible = False
            End If
        Next
    End Sub

    ''' <summary>
    ''' Deletes every row whose visible data columns are all 0 and sets IsExpanded when a row goes;
    ''' with no visible data column, every row counts as empty.
    ''' </summary>
    Private Sub RemoveEmptyRows()
        Dim drCube As DataRow
        Dim key As List(Of String) = _columnAxis.Get_Visible_DataColumnKey_List()
        Dim bAddLine As Boolean
        For Each drCube In _reportTable.Rows
            bAddLine = True
            For Each sKey As String In key
                If drCube.Item(sKey) <> 0 Then
                    bAddLine = False
                    Exit For
                End If
            Next
            If bAddLine Then
                ' For rows in the Unchanged or Modified state, Delete only marks them Deleted, so
                ' the enumeration continues; the AcceptChanges below then removes them from the
                ' table.
                drCube.Delete()
                IsExpanded = True
            End If
        Next
        _reportTable.AcceptChanges()
    End Sub

End Class
