Imports ReflexClient
Imports CalreVo.Kernel

Partial Public Class VSCube
    Inherits System.Windows.Forms.UserControl

#Region "Private variables"

    'Axis

    'Measures

    'filtre de la requete

#End Region

#Region "Interface"

    ''' <summary>
    ''' Linear scan of _measures comparing CubeName with the = operator. The first match wins.
    ''' Nothing is returned when no measure carries that name or the list is empty, so callers must
    ''' test for Nothing.
    ''' </summary>
    Private Function FindMeasure(ByVal cubeName As String) As VSCubeMeasure

        Dim i As Integer

        For i = 0 To _measures.Count - 1
            If _measures(i).CubeName = cubeName Then
                Return _measures(i)
            End If
        Next
        'pas trouvé ? normal
        Return Nothing

    End Function

#End Region

#Region "Procedures privées"

    ''' <summary>
    ''' Builds an OR list with one "&lt;CubeName&gt;='X'" condition per non-calculated measure,
    ''' joined by SqlTools.addOr. For example, with measures A (plain), B (calculated) and C (plain)
    ''' it holds the A and C conditions. It stays empty in the Row dimension or when every measure
    ''' is calculated.
    ''' </summary>
    Private Function BuildCalcFilter() As String

        Dim i As Integer
        Dim calcFilter As String

        calcFilter = ""

        If _dimension <> Common.eCubeDimension.Row Then
            For i = 0 To _measures.Count - 1
                If _measures(i).IsCalc = False Then
                    SqlTools.addOr(calcFilter, _measures(i).CubeName & "='X'")
                End If
            Next
        End If
        BuildCalcFilter = calcFilter

    End Function

    ''' <summary>
    ''' Applies the same pattern to column headers flagged IsMeasureCalc: each header's data column
    ''' key is wrapped between two fixed decoded fragments and OR-joined. It reads _columnAxis, so
    ''' that axis must already exist. It returns an empty string in the Row dimension.
    ''' </summary>
    Private Function BuildHeaderFilter() As String

        Dim header As VSCubeHeader
        Dim champs As String = ""

        If _dimension <> Common.eCubeDimension.Row Then
            For Each header In _columnAxis.Headers
                If header.IsMeasureCalc Then
                    SqlTools.addOr(champs, StringCipher.Decode("", 63613) & header.GetDataColumnKey() & StringCipher.Decode("", 57883))
                End If
            Next
        End If
        Return champs

    End Function

    ''' <summary>
    ''' Rebuilds the column axis, then the row axis, each from _dataTable.Select with SortText as
    ''' the filter and _sortExpression as the sort. An axis has 1, 2 or 3 levels depending on which
    ''' of its first two level entries have a field name; level 2 is always used. Returns False when
    ''' a fill fails, when RaiseProcessingStep declines, or when an axis ends with no visible
    ''' header. Only full success reaches the calc-key updates at the end.
    ''' </summary>
    Private Function RefreshCube() As Boolean

        ReservedNoOp(StringCipher.Decode("", 62076))
        ' Makes Select comparisons on this table case sensitive, so codes that differ only by case
        ' form distinct headers.
        _dataTable.CaseSensitive = True

        'ouverture filtre du cube
        SortText = AxisRef_HeaderFormulaKey + CStr(0)
        ' _baseFilter is ANDed in only when it is non-empty. The OR term built with 2 is added
        ' either way. This filter serves the column axis only.
        If _baseFilter.Length > 0 Then
            SqlTools.addAnd(SortText, _baseFilter)
        End If
        SqlTools.addOr(SortText, AxisRef_HeaderFormulaKey + CStr(2))

        'Axe colonne
        _sortExpression = ""
        _columnAxis = New VSCubeAxis(Me, Common.eCubeDimension.Column)
        _columnAxis.Level = ColumnLevels
        ' Example: ColumnLevels(0) empty and ColumnLevels(1)="Region" takes the middle branch,
        ' with NbLevels 2 and HighlightRankedCalcs(1). The argument is always the index of the top
        ' level in use.
        If ColumnLevels(0).FieldName.Length = 0 And ColumnLevels(1).FieldName.Length = 0 Then
            _sortExpression = _sortExpression
            ColumnLevels(2).AppendSortExpression(_sortExpression)
            _columnAxis.NbLevels = 1
            _columnAxis.BuildRequiredKeyRows()
            HighlightRankedCalcs(2)
            If Not FillOneLevel(_columnAxis, ColumnLevels, False) Then
                Return False
            End If
        ElseIf ColumnLevels(0).FieldName.Length = 0 Then
            ColumnLevels(1).AppendSortExpression(_sortExpression)
            ColumnLevels(2).AppendSortExpression(_sortExpression)
            _columnAxis.NbLevels = 2
            _columnAxis.BuildRequiredKeyRows()
            HighlightRankedCalcs(1)
            ' False for bPrintOtherRow leaves every engine HeaderMax at its default instead of the
            ' levels' TopRows.
            If Not FillTwoLevels(_columnAxis, ColumnLevels, False) Then
                Return False
            End If
        Else
            'Affecter un level complet (3)
            ColumnLevels(0).AppendSortExpression(_sortExpression)
            ColumnLevels(1).AppendSortExpression(_sortExpression)
            ColumnLevels(2).AppendSortExpression(_sortExpression)
            _columnAxis.NbLevels = 3
            _columnAxis.BuildRequiredKeyRows()
            HighlightRankedCalcs(0)
            If Not BuildHeaderRows(_columnAxis, ColumnLevels, False) Then
                Return False
            End If
        End If

        ' An empty column axis ends the refresh before the row filter and row axis are built.
        ' BuildState 3 marks this case; 4 marks an empty row axis.
        If _columnAxis.VisibleCount = 0 Then
            IsBuilt = True
            HasChanges = True
            IsValid = False
            IsSorted = False
            IsFiltered = False
            BuildState = 3
            Return False
        End If

        'regénération du filtre du cube
        SortText = AxisRef_HeaderFormulaKey + CStr(0)
        If _baseFilter.Length > 0 Then
            SqlTools.addAnd(SortText, _baseFilter)
        End If
        ' The row filter repeats the opening clause but ORs the term built with 1 instead of 2.
        SqlTools.addOr(SortText, AxisRef_HeaderFormulaKey + CStr(1))
        ' The parentheses make the BuildCalcFilter condition apply to the whole OR group rather
        ' than only its last term.
        SqlTools.addParentheses(SortText)
        SqlTools.addAnd(SortText, BuildCalcFilter())
        _sortExpression = ""
        ' A False result stops the refresh after the column axis exists but before any row axis is
        ' built.
        If Not RaiseProcessingStep(60, RowFilter, False) Then
            Return False
        End If

        'Axe ligne
        _rowAxis = New VSCubeAxis(Me, Common.eCubeDimension.Row)
        _rowAxis.Level = _axisLevels
        ' Unlike the column axis, the row sort order is written straight from the field names
        ' joined by a decoded separator. For example, levels "", "Region", "City" give "Region",
        ' separator, "City". Row branches make no HighlightRankedCalcs call.
        If _axisLevels(0).FieldName.Length = 0 And _axisLevels(1).FieldName.Length = 0 Then
            _sortExpression = _axisLevels(2).FieldName
            _rowAxis.NbLevels = 1
            _rowAxis.BuildRequiredKeyRows()
            If Not FillOneLevel(_rowAxis, _axisLevels, False) Then
                Return False
            End If
        ElseIf _axisLevels(0).FieldName.Length = 0 Then
            _sortExpression = _axisLevels(1).FieldName + StringCipher.Decode("", 61757) + _axisLevels(2).FieldName
            _rowAxis.NbLevels = 2
            _rowAxis.BuildRequiredKeyRows()
            If Not FillTwoLevels(_rowAxis, _axisLevels, False) Then
                Return False
            End If
        Else
            'Affecter un level complet (3)
            _sortExpression = _axisLevels(0).FieldName + StringCipher.Decode("", 61757) + _axisLevels(1).FieldName + StringCipher.Decode("", 61757) + _axisLevels(2).FieldName
            _rowAxis.NbLevels = 3
            _rowAxis.BuildRequiredKeyRows()
            If Not BuildHeaderRows(_rowAxis, _axisLevels, False) Then
                Return False
            End If
        End If

        If _rowAxis.VisibleCount = 0 Then
            IsBuilt = True
            HasChanges = True
            IsValid = False
            IsSorted = False
            IsFiltered = False
            BuildState = 4
            Return False
        End If

        ' Calc keys are updated only once both axes are built and non-empty. SetCalcColumnKey runs
        ' after the column axis's UpdateCalcKeys.
        _rowAxis.UpdateCalcKeys()
        _columnAxis.UpdateCalcKeys()
        _columnAxis.SetCalcColumnKey()
        Return True

    End Function

    ''' <summary>
    ''' Builds only the row axis, with SortText reset to a fixed decoded filter and an empty sort
    ''' order. One level refreshes only the sort filter; two levels add the middle-level filter;
    ''' three levels also add the top-level filter. Passing True lets FillTwoLevels apply each
    ''' level's TopRows cap. _columnAxis is not touched here, yet the two-level fill reads
    ''' _columnAxis.Count for a row axis, so a column axis must already exist.
    ''' </summary>
    Private Function BuildCube() As Boolean

        SortText = StringCipher.Decode("", 59737)
        _sortExpression = ""
        'Axe ligne
        _rowAxis = New VSCubeAxis(Me, Common.eCubeDimension.Row)
        _rowAxis.Level = _axisLevels
        If _axisLevels(0).FieldName.Length = 0 And _axisLevels(1).FieldName.Length = 0 Then
            _rowAxis.NbLevels = 1
            RefreshSortFilter()
            If Not FillOneLevel(_rowAxis, _axisLevels, True) Then
                Return False
            End If
        ElseIf _axisLevels(0).FieldName.Length = 0 Then
            _rowAxis.NbLevels = 2
            RefreshMiddleLevelFilter()
            RefreshSortFilter()
            If Not FillTwoLevels(_rowAxis, _axisLevels, True) Then
                Return False
            End If
        Else
            'Affecter un level complet (3)
            _rowAxis.NbLevels = 3
            RefreshTopLevelFilter()
            RefreshMiddleLevelFilter()
            RefreshSortFilter()
            If Not BuildHeaderRows(_rowAxis, _axisLevels, True) Then
                Return False
            End If
        End If

        'vérifie si axe possède au moins 1 niveau non vide
        If _rowAxis.VisibleCount = 0 Then
            IsBuilt = True
            HasChanges = True
            IsValid = False
            IsSorted = False
            IsFiltered = False
            BuildState = 4
            Return False
        End If
        Return True

    End Function

    ''' <summary>
    ''' Runs the column-axis pipeline in a fixed order. Visible indexes and spans are reset, levels
    ''' are split and sub levels created, texts are built, then line counts are measured with
    ''' BufferGraphics before the layout. Always returns True.
    ''' </summary>
    Private Function ProcessAxis() As Boolean

        _columnAxis.UpdateVisibleIndexes()
        _columnAxis.ResetSpans()
        _columnAxis.ApplySplitLevels()
        _columnAxis.CreateSubLevels()
        _columnAxis.BuildAllTexts()
        _columnAxis.ComputeLineCounts(BufferGraphics)
        _columnAxis.ComputeLayout()
        Return True

    End Function

    ''' <summary>
    ''' Scores are assigned to the DefaultDimension axis only when the current _dimension differs
    ''' from it. The score progression is computed on that default axis in every case. The row axis
    ''' then gets texts, widths measured with BufferGraphics, and layout. Always returns True.
    ''' </summary>
    Private Function ApplyDimensionLayout() As Boolean

        _rowAxis.ResetSpans()
        If DefaultDimension = Common.eCubeDimension.Column And _dimension = Common.eCubeDimension.Row Then
            _columnAxis.AssignScores()
        ElseIf DefaultDimension = Common.eCubeDimension.Row And _dimension = Common.eCubeDimension.Column Then
            _rowAxis.AssignScores()
        End If
        If DefaultDimension = Common.eCubeDimension.Row Then
            _rowAxis.ComputeScoreProgression()
        ElseIf DefaultDimension = Common.eCubeDimension.Column Then
            _columnAxis.ComputeScoreProgression()
        End If
        _rowAxis.BuildAllTexts()
        _rowAxis.ComputeColumnWidths(BufferGraphics)
        _rowAxis.ComputeLayout()
        Return True

    End Function

    ''' <summary>
    ''' Reads the selected rows once, in sort order, and emits headers on breaks. A new level-1
    ''' value closes the previous group through AddLevelOneRows and opens a level-1 header. A new
    ''' level-2 value alone adds a level-2 header. A row repeating both values is skipped.
    ''' Afterwards the last group is closed and AddLevelZeroRows runs. Returns False only when
    ''' CheckHeaderLimit refuses; otherwise True, even for zero rows. Controller 0 only supplies its
    ''' Index, which is never updated here.
    ''' </summary>
    Private Function FillTwoLevels(ByRef oAxis As VSCubeAxis, ByVal axisLevels() As VSCubeAxisLevel, ByVal bPrintOtherRow As Boolean) As Boolean

        Dim rowData As DataRow
        Dim header As VSCubeHeader = Nothing
        Dim engineController(2) As VSCubeEngineController
        Dim bFirst As Boolean = True
        Dim bLimitMessage As Boolean = True
        Dim nHeaderPosition As Integer = 0
        Dim nAddedRows As Integer
        Dim nFieldNumber As Integer
        Dim axis_max As Integer
        Dim i As Integer

        'initialiser moteur
        For i = 0 To 2
            engineController(i) = New VSCubeEngineController
        Next

        ' bLimitMessage goes to every CheckHeaderLimit call and is switched off when
        ' _axisLevels(1).TopRows is positive.
        If _axisLevels(1).TopRows > 0 Then
            bLimitMessage = False
        End If
        ' nFieldNumber is the number of cells one header stands for: one per column header on a
        ' row axis, otherwise 1. For example, with 10 column headers, three row headers bring
        ' nHeaderPosition to 30. axis_max (65 for rows, 55 for columns) is checked alongside it.
        nFieldNumber = CInt(IIf(oAxis.Dimension = Common.eCubeDimension.Row, _columnAxis.Count, 1))
        axis_max = CInt(IIf(oAxis.Dimension = Common.eCubeDimension.Row, 65, 55))
        ' Only with bPrintOtherRow does a level's positive TopRows become its controller's
        ' HeaderMax.
        If bPrintOtherRow Then
            For i = 0 To 2
                If axisLevels(i).TopRows > 0 Then
                    engineController(i).HeaderMax = axisLevels(i).TopRows
                End If
            Next
        End If

        'lecture - boucle sur le log
        For Each rowData In _dataTable.Select(SortText, _sortExpression)
            header = Nothing
            If Not bFirst AndAlso IsSameValue(engineController(1).Last_CodeValue, rowData(axisLevels(1).FieldName)) AndAlso IsSameValue(engineController(2).Last_CodeValue, rowData(axisLevels(2).FieldName)) Then
                Continue For
            End If

            ' This is a level-2 break inside the same level-1 group. When controller 2 refuses
            ' another header, none is made, but the row's values are still memorised with header
            ' left as Nothing.
            If Not bFirst AndAlso IsSameValue(engineController(1).Last_CodeValue, rowData(axisLevels(1).FieldName)) Then
                'rupture niveau 2
                If engineController(2).CanAddHeader() Then
                    If Not CheckHeaderLimit(oAxis, nHeaderPosition, bLimitMessage, axis_max) Then
                        Return False
                    End If
                    header = CreateHeader(oAxis, axisLevels, rowData)
                    oAxis.ApplyRowSpansWithOther(header, engineController(0).Index, engineController(1).Index)
                    engineController(1).calculs_rupture_faits = False
                    If header.Visible Then
                        engineController(2).HeaderCount += 1
                    End If
                    nHeaderPosition += nFieldNumber
                End If
            Else
                'rupture niveau 1
                If Not bFirst Then
                    nAddedRows = AddLevelOneRows(oAxis, axisLevels(1).FieldName, engineController, bPrintOtherRow)
                    engineController(1).calculs_rupture_faits = True
                    nHeaderPosition += nFieldNumber * nAddedRows
                End If
                ' Reading stops here. The previous group is already closed, so only level-0 rows
                ' are added after the loop.
                If Not engineController(1).CanAddHeader() Then
                    Exit For
                End If
                If Not CheckHeaderLimit(oAxis, nHeaderPosition, bLimitMessage, axis_max) Then
                    Return False
                End If
                header = CreateHeader(oAxis, axisLevels, rowData)
                ' The level-1 Index is kept so its level-2 headers can pass it to
                ' ApplyRowSpansWithOther.
                engineController(1).Index = oAxis.ApplyRowSpans(header, engineController(0).Index, False)
                engineController(1).calculs_rupture_faits = False
                If header.Visible Then
                    engineController(1).HeaderCount += 1
                    engineController(2).HeaderCount = 1
                Else
                    engineController(2).HeaderCount = 0
                End If
                nHeaderPosition += nFieldNumber
            End If

            'Memorisation des valeurs precedentes
            engineController(1).Last_CodeValue = rowData(axisLevels(1).FieldName)
            engineController(2).Last_CodeValue = rowData(axisLevels(2).FieldName)
            If header IsNot Nothing Then
                engineController(1).Last_TextValue = header.Group(1).Key.Text
            Else
                engineController(1).Last_TextValue = GetDisplayTextFromRow(rowData, axisLevels(1))
            End If

            bFirst = False
        Next

        ' Nothing is added when no row was selected. Otherwise the last group is closed unless the
        ' Exit For path already closed it.
        If Not bFirst Then
            If Not engineController(1).calculs_rupture_faits Then
                nAddedRows = AddLevelOneRows(oAxis, axisLevels(1).FieldName, engineController, bPrintOtherRow)
            End If
            AddLevelZeroRows(oAxis, oAxis.ReportFieldName, engineController, bPrintOtherRow)
        End If

        Return True

    End Function

#End Region

End Class
