Imports ReflexClient.Common

Partial Public Class VSCube

    Inherits UserControl


    'Calcul d'En-tête cumulatif
    Private Function FillMeasureColumns(ByVal header As VSCubeHeader, ByVal isPercent As Boolean) As Boolean

        Dim totalColumnName As String
        Dim InCubeName As String
        Dim idCalc As DataColumn

        ' Holds one running total per key: each non-calc measure's CubeName in the Column
        ' dimension, or a single fixed decoded key otherwise. Dictionary.Add throws on a repeated
        ' key, so measure CubeNames must be distinct.
        Dim FilterColumnValue As Dictionary(Of String, Double) = New Dictionary(Of String, Double)

        Dim _DataRow As DataRow
        Dim _expression As String
        Dim _filter As String

        Dim dictAllTotalSumme As Dictionary(Of String, Double)

        Dim IdxMeasure As Integer
        Dim IdxRow As Integer

        Dim bRenvoi As Boolean

        ' The Do loop runs once. Each failure sets bRenvoi False and leaves by Exit Do; the
        ' success path sets True before exiting.
        Do

            dictAllTotalSumme = New Dictionary(Of String, Double)
            _filter = ""

            ' OperandA must name the codes of an existing column header; otherwise a message is
            ' shown and False is returned.
            If Not _columnAxis.ContainsHeaderForKeys(header.Calc.OperandA.OperandCodeArray) Then
                MsgBox(StringCipher.Decode("Niveau inconnu:", 61215) & header.Calc.OperandA.ExtraCode)
                bRenvoi = False
                Exit Do
            End If

            'Nom de la colonne du Cube à Totaliser
            totalColumnName = header.Calc.OperandA.ExtraCode

            ' Results are written into the calc header's own column of _reportTable.
            idCalc = _reportTable.Columns(header.GetDataColumnKey())

            If _dimension = eCubeDimension.Column Then
                For IdxMeasure = 0 To _measures.Count - 1
                    If Not _measures(IdxMeasure).IsCalc Then
                        FilterColumnValue.Add(_measures(IdxMeasure).CubeName, 0)

                        ' For percentages, each measure's grand total comes from
                        ' BuildTable.Compute, using an aggregate over the prepared operand column
                        ' and a filter on that measure.
                        If isPercent Then
                            _expression = StringCipher.Decode("", 62619) & CalreVo.Kernel.DatasetTools.PrepareColumnName(totalColumnName) & StringCipher.Decode("", 58988)
                            _filter = StringCipher.Decode("", 63707) & WrapText(_measures(IdxMeasure).CubeName)
                            dictAllTotalSumme.Add(_measures(IdxMeasure).CubeName, CDbl(BuildTable.Compute(_expression, _filter)))
                        End If
                    End If
                Next
            Else
                FilterColumnValue.Add(StringCipher.Decode("", 63239), 0)

                If isPercent Then
                    _expression = StringCipher.Decode("", 62619) & CalreVo.Kernel.DatasetTools.PrepareColumnName(totalColumnName) & StringCipher.Decode("", 58988)
                    _filter = StringCipher.Decode("", 57704)
                    dictAllTotalSumme.Add(StringCipher.Decode("", 63239), CDbl(BuildTable.Compute(_expression, _filter)))
                End If
            End If

            ' Walks _rowAxis in order, so each row receives the running total up to and including
            ' itself. Example: values 10, 20, 30 with a total of 60 give cumulative 10, 30, 60 and
            ' percent about 16.67, 50, 100. Every row is written, but only plain rows and calc
            ' rows with the matched operation add to the total.
            For IdxRow = 0 To _rowAxis.Count - 1

                _DataRow = _reportTable.Rows.Find(_rowAxis(IdxRow).GetDataRowKey())

                ' A row header without a report row stops the whole calculation with False.
                If _DataRow Is Nothing Then
                    MsgBox(StringCipher.Decode("", 60225) & _rowAxis(IdxRow).GetDataColumnKey())
                    bRenvoi = False
                    Exit Do
                End If

                If _dimension = eCubeDimension.Column Then
                    InCubeName = _rowAxis(IdxRow).MeasureCubeName
                Else
                    InCubeName = StringCipher.Decode("", 63239)
                End If

                If Not _rowAxis(IdxRow).IsCalc OrElse _rowAxis(IdxRow).Calc.Operat = StringCipher.Decode("", 62525) Then
                    ' DBNull cells add nothing, so the row gets the total reached so far.
                    If Not IsDBNull(_DataRow(totalColumnName)) Then
                        FilterColumnValue(InCubeName) += _DataRow(totalColumnName)
                    End If
                End If

                If isPercent Then
                    ' A zero grand total yields 0 instead of a division.
                    If dictAllTotalSumme(InCubeName) = 0 Then
                        _DataRow(idCalc) = 0
                    Else
                        _DataRow(idCalc) = FilterColumnValue(InCubeName) / dictAllTotalSumme(InCubeName) * 100
                    End If
                Else
                    _DataRow(idCalc) = FilterColumnValue(InCubeName)
                End If

            Next

            bRenvoi = True
            Exit Do
        Loop

        Return bRenvoi

    End Function

    ''' <summary>
    ''' Writes group numbers into column RankingColumnIndex + 12 of each _reportTable row, in table
    ''' order, and does nothing when RankingColumnIndex is -1. With one row level, visible rows get
    ''' 1, 2, 3… and hidden rows an empty string. With more levels, IdxLevel = 3 - NbLevels is the
    ''' column of the top used level. The counter rises whenever a visible row's code there differs
    ''' from the previous visible one. A hidden row whose next column equals that level's DefaultKey
    ''' code gets the current counter; other hidden rows get "".
    ''' </summary>
    Private Sub AssignRankings()

        Dim LastRowLevel_Index As Integer
        Dim LastRowLevel_Code As String
        Dim IdxLevel As Integer
        Dim iCubeTotalIndex As Integer
        Dim IdxRow As Integer
        Dim IdxLigne As Integer

        'Réinitialiser le numéro de groupe
        LastRowLevel_Index = 0

        'Réinitialiser le niveau précédent
        LastRowLevel_Code = ""

        iCubeTotalIndex = _columnAxis.RankingColumnIndex + 12

        If _columnAxis.RankingColumnIndex <> -1 Then

            If _rowAxis.NbLevels <= 1 Then

                For IdxLigne = 0 To _reportTable.Rows.Count - 1
                    If CBool(_reportTable.Rows(IdxLigne).Item(StringCipher.Decode("IsHidden", 61526))) Then
                        _reportTable.Rows(IdxLigne).Item(iCubeTotalIndex) = ""
                    Else
                        LastRowLevel_Index = LastRowLevel_Index + 1
                        _reportTable.Rows(IdxLigne).Item(iCubeTotalIndex) = LastRowLevel_Index
                    End If
                Next

            Else

                ' Example: NbLevels 2 gives IdxLevel 1, so codes are compared in column 1 and
                ' hidden rows are tested on column 2 against _axisLevels(1).DefaultKey.
                IdxLevel = 3 - _rowAxis.NbLevels

                'Parcourir l'intégralité des lignes
                For IdxRow = 0 To _reportTable.Rows.Count - 1

                    If CBool(_reportTable.Rows(IdxRow).Item(StringCipher.Decode("IsHidden", 61526))) Then
                        If _reportTable.Rows(IdxRow).Item(IdxLevel + 1) = _axisLevels(IdxLevel).DefaultKey.Code Then
                            _reportTable.Rows(IdxRow).Item(iCubeTotalIndex) = LastRowLevel_Index
                        Else
                            _reportTable.Rows(IdxRow).Item(iCubeTotalIndex) = ""
                        End If
                    Else
                        If _reportTable.Rows(IdxRow).Item(IdxLevel) <> LastRowLevel_Code Then
                            LastRowLevel_Index = LastRowLevel_Index + 1
                        End If
                        LastRowLevel_Code = CStr(_reportTable.Rows(IdxRow).Item(IdxLevel))
                    End If

                Next

            End If

        End If

    End Sub


    ''' <summary>
    ''' For a row Sum calc, locates the header's own report row by its row key. For each plain
    ''' column, and each calc column with the decoded matched operation, it stores
    ''' _reportTable.Compute of an aggregate over that column's key. The filter comes from
    ''' TryBuildGroupLabel with header.Index as the row index; unlike FillCalcValues, no IsHidden
    ''' clause is added.
    ''' </summary>
    Private Function FillCalculatedColumns(ByVal header As VSCubeHeader) As Boolean

        Dim bRenvoi As Boolean
        Dim IndexColCalcul As Integer
        Dim RowOperandA As DataRow
        Dim Expression As String
        Dim Filtre As String = ""

        Do

            If Not TryBuildGroupLabel(header.Index, Filtre) Then
                bRenvoi = False
                Exit Do
            End If

            ' Récupérer la ligne clef de OperandA
            RowOperandA = _reportTable.Rows.Find(header.GetDataRowKey())

            If (RowOperandA Is Nothing) Then
                MsgBox(StringCipher.Decode("Erreur de positionnement de la calculée lors du calcul de sous-total", 62534))
                bRenvoi = False
                Exit Do
            End If

            'Cycle Parcours Colonnes de Calcul
            For IndexColCalcul = 0 To _columnAxis.Count - 1

                If Not _columnAxis(IndexColCalcul).IsCalc Then
                    'Expression en cours d'évaluation
                    Expression = StringCipher.Decode("", 59161) & _columnAxis(IndexColCalcul).GetDataColumnKey_ForExpression() & StringCipher.Decode("", 63553)
                    'Assigner la valeur du calcul à la cellule
                    RowOperandA.Item(_columnAxis(IndexColCalcul).GetDataColumnKey()) = _reportTable.Compute(Expression, Filtre)
                Else
                    Select Case _columnAxis(IndexColCalcul).Calc.Operat
                        Case StringCipher.Decode("", 61473)
                            Expression = StringCipher.Decode("", 59161) & _columnAxis(IndexColCalcul).GetDataColumnKey_ForExpression() & StringCipher.Decode("", 63553)
                            RowOperandA.Item(_columnAxis(IndexColCalcul).GetDataColumnKey()) = _reportTable.Compute(Expression, Filtre)
                    End Select
                End If
            Next

            bRenvoi = True
            Exit Do
        Loop

        Return bRenvoi

    End Function

    ''' <summary>
    ''' For a row Percent calc, fills the header's own report row. For each eligible column it
    ''' evaluates an expression that joins the reference row's value, formatted by FormatDecimal,
    ''' with the column key, computed over the group filter. The reference row is the one at
    ''' ReportSumFirstIndex when the calc sits on the axis's first level. Otherwise it is the
    ''' header's own key with the entry at Calc.Level replaced.
    ''' </summary>
    Private Function FillCalculatedRows(ByVal header As VSCubeHeader) As Boolean

        Dim RowOperandA As DataRow
        Dim RowOperandB As VSCubeHeader
        Dim ColOperandByName As String
        Dim matColCubeKey As String()
        Dim RowDetailByCode As DataRow
        Dim bRenvoi As Boolean
        Dim Filtre As String = ""
        Dim Expression As String
        Dim idxcol As Integer

        Do

            If Not TryBuildGroupLabel(header.Index, Filtre) Then
                bRenvoi = False
                Exit Do
            End If

            'Trouver la bonne ligne :
            RowDetailByCode = _reportTable.Rows.Find(header.GetDataRowKey())
            If RowDetailByCode Is Nothing Then
                MsgBox(StringCipher.Decode("Identificateur de ligne inconnue", 62893))
                bRenvoi = False
                Exit Do
            End If

            If header.Calc.Level = header.Axis.FirstLevelndex Then
                RowOperandB = _rowAxis(_rowAxis.ReportSumFirstIndex)
                RowOperandA = _reportTable.Rows.Find(RowOperandB.GetDataRowKey())
            Else
                matColCubeKey = header.GetDataRowKey()
                ColOperandByName = _rowAxis.GetMeasureExpression(header.Calc.Level - 1, header.Calc.MeasureCubeName)
                ' Example: key {"FR","IDF","X"} with Calc.Level 2 keeps FR and IDF and puts the
                ' GetMeasureExpression result for level 1 in third place.
                matColCubeKey(header.Calc.Level) = ColOperandByName
                RowOperandA = _reportTable.Rows.Find(matColCubeKey)
            End If

            ' When no reference row exists, a message is shown and False is returned.
            If RowOperandA Is Nothing Then
                MsgBox(StringCipher.Decode("", 61211))
                bRenvoi = False
                Exit Do
            End If

            For idxcol = 0 To _columnAxis.Count - 1
                If Not _columnAxis(idxcol).IsCalc OrElse _columnAxis(idxcol).Calc.Operat = StringCipher.Decode("", 59603) Then
                    Expression = FormatDecimal(CDec(RowOperandA.Item(_columnAxis(idxcol).GetDataColumnKey()))) & StringCipher.Decode("", 59550) & _columnAxis(idxcol).GetDataColumnKey_ForExpression() & StringCipher.Decode("", 61700)
                    RowDetailByCode.Item(_columnAxis(idxcol).GetDataColumnKey()) = _reportTable.Compute(Expression, Filtre)
                End If
            Next

            bRenvoi = True
            Exit Do
        Loop

        Return bRenvoi

    End Function

    'Calcul par la méthode des 100%
    Private Function ComputePercentChange(ByVal referenceValue As Decimal, ByVal currentValue As Decimal) As Decimal

        ' Returns the percentage change from referenceValue to currentValue, handling zeros first.
        ' 0→0 gives 0, 0→5 gives 100, 0→-5 gives -100, 8→0 gives -100 and -8→0 gives 100.
        ' Otherwise the result is (current/reference − 1)·100; for example, 50→75 gives 50.
        Dim CellValue As Decimal

        If referenceValue = 0 Then
            If currentValue = 0 Then
                CellValue = 0
            ElseIf currentValue >= 0 Then
                CellValue = 100
            Else
                CellValue = -100
            End If
        ElseIf currentValue = 0 Then
            If referenceValue >= 0 Then
                CellValue = -100
            Else
                CellValue = 100
            End If
        Else
            CellValue = (currentValue / referenceValue - 1) * 100
            ' Flipping the sign for a negative reference makes the result show the direction of
            ' change: -50→-25 gives (0.5−1)·100 = -50, flipped to 50, a rise.
            If referenceValue < 0 Then
                CellValue = CellValue * -1
            End If
        End If

        Return CellValue

    End Function

End Class
