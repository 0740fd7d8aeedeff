Imports ReflexClient.Common

Partial Public Class VSCube
    Inherits System.Windows.Forms.UserControl

#Region " Construction : mesures, axes, table du rapport "

    ''' <summary>Filtre des lignes du cube par marque (0 : données, sinon dimension de l'axe qui a ajouté la ligne).</summary>
    Private Const AxisRef_HeaderFormulaKey As String = ct_MeasureFieldName & "="
    Private Const AxisRef_HeaderFormulaClms As String = " AND "
    ''' <summary>Séparateur des codes d'une clé de colonne (VSCubeHeader.GetDataColumnKey).</summary>
    Private Const cArraySeparator As String = "_"

    ''' <summary>Codes de date des calculs des mesures et des calculs, relatifs à la date de base.</summary>
    Private Sub PrepareMeasures()
        For Each oMeasure As VSCubeMeasure In _measures
            If oMeasure.IsCalc Then
                Dim oCalc As VSCubeCalc = oMeasure.Calc
                ResolveCalcDateCodes(oCalc)
            End If
        Next
        For iCalc As Integer = 0 To _calcs.Count - 1
            Dim oCalc As VSCubeCalc = _calcs(iCalc)
            ResolveCalcDateCodes(oCalc)
        Next
    End Sub

    ''' <summary>Axes neufs sur les niveaux, tailles des niveaux remises à zéro.</summary>
    Private Sub PrepareAxes()
        _rowAxis = New VSCubeAxis(Me, eCubeDimension.Row)
        _rowAxis.Level = _axisLevels
        _columnAxis = New VSCubeAxis(Me, eCubeDimension.Column)
        _columnAxis.Level = ColumnLevels
        For i As Integer = 0 To 2
            _axisLevels(i).RefreshSubLevels()
            ColumnLevels(i).RefreshSubLevels()
        Next
    End Sub

    ''' <summary>
    ''' Crée la table du rapport : clés et libellés des trois niveaux de l'axe-lignes, indicateurs
    ''' de calcul, mesure, valeurs de tri des niveaux 0 et 1, scores, puis une colonne par
    ''' en-tête de l'axe-colonnes (les colonnes calculées portent leur expression).
    ''' </summary>
    Private Function UpdateLayout() As Boolean
        Dim keyColumns(2) As DataColumn
        Dim column As DataColumn

        _reportTable = New DataTable("ReportTable")
        For i As Integer = 0 To 2
            keyColumns(i) = New DataColumn(If(_axisLevels(i).FieldName.Length = 0, "Key" & i, _axisLevels(i).FieldName), GetType(String))
        Next
        _reportTable.Columns.AddRange(keyColumns)
        For i As Integer = 0 To 2
            _reportTable.Columns.Add(If(_axisLevels(i).DisplayFieldName.Length = 0 OrElse _reportTable.Columns.Contains(_axisLevels(i).DisplayFieldName),
                                       "sKey" & i, _axisLevels(i).DisplayFieldName), GetType(String))
        Next
        _reportTable.Columns.Add("IsHidden", GetType(Boolean))
        _reportTable.Columns.Add("CalcSum", GetType(Boolean))
        _reportTable.Columns.Add("CubeName", GetType(String))
        _reportTable.Columns.Add("RankCheck", GetType(Double))
        _reportTable.Columns.Add("RankIndex", GetType(Double))
        _reportTable.Columns.Add("Graph", GetType(String))

        For i As Integer = 0 To _columnAxis.Count - 1
            _reportTable.Columns.Add(_columnAxis(i).GetDataColumnKey(), If(i = _columnAxis.RankingColumnIndex, GetType(String), GetType(Double)))
        Next

        For i As Integer = 0 To _columnAxis.Count - 1
            If Not _columnAxis(i).IsCalc OrElse i = _columnAxis.RankingColumnIndex Then Continue For
            column = _reportTable.Columns(_columnAxis(i).GetDataColumnKey())
            Dim expression As String = BuildCalcExpression(_columnAxis(i))
            Try
                column.Expression = expression
            Catch ex As Exception
                MsgBox(_columnAxis(i).GetDataColumnKey() & vbNewLine & expression & vbNewLine & ex.Message)
                Return False
            End Try
            _columnAxis(i).Expression = column.Expression
        Next

        _reportTable.PrimaryKey = keyColumns
        _reportTable.CaseSensitive = True
        Return True
    End Function

    ''' <summary>
    ''' Mesures en lignes : supprime les lignes d'une même clé (hors mesure) quand toutes leurs
    ''' valeurs sont nulles, pour toutes les mesures à la fois.
    ''' </summary>
    Private Sub ApplyColumnDimension()
        Dim zeroKeys As New Dictionary(Of String, Boolean)
        Dim columnKeys As List(Of String) = _columnAxis.Get_Visible_DataColumnKey_List()
        Dim key As String
        Dim row As DataRow

        For i As Integer = 0 To _rowAxis.Count - 1
            key = _rowAxis(i).GetDataColumnKey_WithoutMeasure()
            If zeroKeys.ContainsKey(key) Then
                If Not zeroKeys(key) Then Continue For
            Else
                zeroKeys.Add(key, True)
            End If
            row = _reportTable.Rows.Find(_rowAxis(i).GetDataRowKey())
            If row Is Nothing Then Continue For
            For Each columnKey As String In columnKeys
                If Not IsDBNull(row(columnKey)) AndAlso CDec(row(columnKey)) <> 0 Then
                    zeroKeys(key) = False
                    Exit For
                End If
            Next
        Next

        For i As Integer = 0 To _rowAxis.Count - 1
            If Not zeroKeys(_rowAxis(i).GetDataColumnKey_WithoutMeasure()) Then Continue For
            row = _reportTable.Rows.Find(_rowAxis(i).GetDataRowKey())
            If row Is Nothing Then Continue For
            row.Delete()
            IsExpanded = True
        Next
        _reportTable.AcceptChanges()
    End Sub

#End Region

#Region " Construction des en-têtes "

    ''' <summary>Axe sur un seul niveau (le niveau 2) : un en-tête par valeur, puis les totaux du rapport.</summary>
    Private Function FillOneLevel(ByRef oAxis As VSCubeAxis, ByVal axisLevels() As VSCubeAxisLevel, ByVal bPrintOtherRow As Boolean) As Boolean
        Dim header As VSCubeHeader
        Dim engineController(2) As VSCubeEngineController
        Dim bFirst As Boolean = True
        Dim bLimitMessage As Boolean = True
        Dim nHeaderPosition As Integer = 0
        Dim nFieldNumber As Integer
        Dim axis_max As Integer

        For i As Integer = 0 To 2
            engineController(i) = New VSCubeEngineController
        Next

        If _axisLevels(2).TopRows > 0 Then
            bLimitMessage = False
        End If
        nFieldNumber = CInt(IIf(oAxis.Dimension = eCubeDimension.Row, _columnAxis.Count, 1))
        axis_max = CInt(IIf(oAxis.Dimension = eCubeDimension.Row, 65, 55))
        If bPrintOtherRow AndAlso axisLevels(2).TopRows > 0 Then
            engineController(2).HeaderMax = axisLevels(2).TopRows
        End If

        For Each rowData As DataRow In _dataTable.Select(SortText, _sortExpression)
            If Not bFirst AndAlso IsSameValue(engineController(2).Last_CodeValue, rowData(axisLevels(2).FieldName)) Then
                Continue For
            End If
            If Not engineController(2).CanAddHeader() Then
                Exit For
            End If
            If Not CheckHeaderLimit(oAxis, nHeaderPosition, bLimitMessage, axis_max) Then
                Return False
            End If
            header = CreateHeader(oAxis, axisLevels, rowData)
            oAxis.ApplyRowSpansWithOther(header, -1, -1)
            If header.Visible Then
                engineController(2).HeaderCount += 1
            End If
            nHeaderPosition += nFieldNumber
            engineController(2).Last_CodeValue = rowData(axisLevels(2).FieldName)
            bFirst = False
        Next

        If Not bFirst Then
            AddLevelOneRows(oAxis, oAxis.ReportFieldName, engineController, bPrintOtherRow)
        End If

        Return True
    End Function

    ''' <summary>Ligne (ou colonne) de calcul au niveau 2, dans le groupe des niveaux 0 et 1 en cours.</summary>
    Private Sub BuildSubDetailHeader(ByRef piAxis As VSCubeAxis, ByVal psLabelText As String, ByVal paEngineCtrl() As VSCubeEngineController, ByVal pCalc As VSCubeCalc)
        Dim oFirstKey As New VSCubeKey
        Dim oSecondKey As New VSCubeKey
        Dim oHeader As New VSCubeHeader(piAxis)

        oFirstKey.Code = paEngineCtrl(0).Last_CodeValue_ToString()
        oFirstKey.Text = paEngineCtrl(0).Last_TextValue_ToString()
        oSecondKey.Code = paEngineCtrl(1).Last_CodeValue_ToString()
        oSecondKey.Text = paEngineCtrl(1).Last_TextValue_ToString()

        With oHeader
            .Group(0).Key.Code = oFirstKey.Code
            .Group(1).Key.Code = oSecondKey.Code
            .Group(2).Key.Code = pCalc.CalcCode
            .ApplyDuplicatedCalc(pCalc, 2)
        End With

        piAxis.ApplyRowSpansWithOther(oHeader, paEngineCtrl(0).Index, paEngineCtrl(1).Index)

        With oHeader
            .Group(0).Key.Text = oFirstKey.Text
            .Group(1).Key.Text = oSecondKey.Text
            .Group(2).Key.BuildText(psLabelText, oSecondKey.Code, pCalc, pCalc.CalcName, New String() {})
            If pCalc.UpFieldName.ToUpper() = piAxis.ReportFieldName Then
                .Group(2).ToolTipText = .Group(2).Key.GetLabel(eCubeTitleDisplay.CodeAndName, False, vbNewLine)
            Else
                .Group(2).ToolTipText = piAxis.Level(2).LongName & vbNewLine & .Group(2).Key.GetLabel(eCubeTitleDisplay.CodeAndName, False, vbNewLine)
            End If
        End With
    End Sub

    ''' <summary>Tri du niveau 0 de l'axe-lignes (par la valeur de son sous-total quand il est trié sur une colonne).</summary>
    Private Sub RefreshTopLevelFilter()
        RefreshLevelSortFilter(0, 9)
    End Sub

    ''' <summary>Tri du niveau 1 de l'axe-lignes (par la valeur de son sous-total quand il est trié sur une colonne).</summary>
    Private Sub RefreshMiddleLevelFilter()
        RefreshLevelSortFilter(1, 10)
    End Sub

    ''' <summary>
    ''' Un niveau trié sur une colonne de données se trie par la valeur du sous-total de chaque
    ''' groupe : la ligne de sous-total (clé du niveau suivant = clé par défaut du niveau) suit les
    ''' lignes de son groupe ; sa valeur est reportée sur elles dans la colonne de tri du niveau.
    ''' </summary>
    Private Sub RefreshLevelSortFilter(ByVal p_Level As Integer, ByVal p_SortColumn As Integer)
        Dim oLevel As VSCubeAxisLevel = _axisLevels(p_Level)
        Dim sortValue As Object = 0
        Dim row As DataRow

        If oLevel.SortDataColumnKey.Length = 0 Then
            oLevel.AppendSortExpression(_sortExpression)
            Exit Sub
        End If

        For i As Integer = _dataTable.Rows.Count - 1 To 0 Step -1
            row = _dataTable.Rows(i)
            If CBool(row(7)) AndAlso CStr(row(p_Level + 1)) = oLevel.DefaultKey.Code Then
                sortValue = row(oLevel.SortDataColumnKey)
                Continue For
            End If
            row(p_SortColumn) = sortValue
        Next

        If _sortExpression.Length > 0 Then _sortExpression &= ", "
        _sortExpression &= "[" & _dataTable.Columns(p_SortColumn).ColumnName & "]"
        If oLevel.DescendingSort Then _sortExpression &= " DESC"
        _sortExpression &= ", [" & oLevel.FieldName & "]"
    End Sub

#End Region

#Region " Mise en évidence "

    ''' <summary>
    ''' Lignes du rapport exclues de la mise en évidence : le total du rapport et les lignes
    ''' calculées dont la mise en évidence n'est pas demandée.
    ''' </summary>
    Private Function GetHighlightScope() As String
        Dim keys() As String
        Dim query As String = ""
        Dim condition As String
        Dim level As Integer
        Dim lastRow As Integer

        If _rowAxis.ReportSumFirstIndex > -1 Then
            lastRow = _rowAxis.ReportSumFirstIndex - 1
            keys = _rowAxis(_rowAxis.ReportSumFirstIndex).GetDataRowKey()
            level = _rowAxis(_rowAxis.ReportSumFirstIndex).Calc.Level
            query = "[" & _reportTable.Columns(level).ColumnName & "] = " & WrapText(keys(level))
        Else
            lastRow = _rowAxis.Count - 1
        End If

        For i As Integer = 0 To lastRow
            If _rowAxis(i).IsCalc AndAlso Not _rowAxis(i).Calc.HighlightVisible Then
                keys = _rowAxis(i).GetDataRowKey()
                level = _rowAxis(i).Calc.Level
                condition = "[" & _reportTable.Columns(level).ColumnName & "] = " & WrapText(keys(level))
                If Not query.Contains(condition) Then
                    If query.Length > 0 Then query &= " OR "
                    query &= condition
                End If
            End If
        Next

        If query.Length > 0 Then query = "NOT (" & query & ")"
        Return query
    End Function

#End Region

End Class
