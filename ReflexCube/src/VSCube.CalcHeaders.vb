Option Strict Off
Option Explicit On

Imports ReflexClient.BL
Imports ReflexClient.Common
Imports ReflexClient.DAL
Imports CalreVo.Kernel

Partial Public Class VSCube

    Inherits UserControl

#Region "Excel - BuildMesure"


    ''' <summary>
    ''' For a Sum, the result is BuildOperandList's "+" list, except that it is empty once the
    ''' column axis holds more than 256 headers; ValidateCalcHeaders fills exactly that case with
    ''' FillCellValues. Any other operation is delegated to claDataColumnExpression, built from the
    ''' operator, both operands' ExtraCode and the header's Expression.
    ''' </summary>
    Private Function BuildCalcExpression(ByVal header As VSCubeHeader) As String
        Select Case header.Calc.Operat
            Case eFormulaOperation.Sum
                If _columnAxis.Count > 256 Then
                    Return ""
                Else
                    Return BuildOperandList(header)
                End If

            Case Else
                Return New claDataColumnExpression() With {.Operat = header.Calc.Operat, .OperandA = header.Calc.OperandA.ExtraCode, .OperandB = header.Calc.OperandB.ExtraCode, .Expression = header.Calc.Expression}.Construire_Expression()
        End Select
    End Function

    ''' <summary>
    ''' Sums only headers left of the calc header (index below header.Index) and never another calc
    ''' header. Only headers of the calc's measure are included, unless MeasureCubeName is empty.
    ''' Level sets the scope: Slice takes every such header, AxeH those sharing the level-0 code,
    ''' and any other level those sharing both the level-0 and level-1 codes. Example under AxeH: a
    ''' calc at index 4 coded A, with plain headers 0–3 coded A, A, B, A, joins keys 0, 1 and 3 in
    ''' brackets with "+". Returns an empty string when nothing qualifies.
    ''' </summary>
    Private Function BuildOperandList(ByVal header As VSCubeHeader) As String
        Dim operands As String = ""


        Select Case header.Calc.Level
            Case eAxisType.Slice
                ' Only UpFieldName is upper-cased before the comparison. On a mismatch the Slice
                ' case adds nothing.
                If (header.Calc.UpFieldName.ToUpper = _columnAxis.ReportFieldName) Then

                    For index = 0 To header.Index - 1 Step +1

                        Select Case True
                            ' Jumps to the label at the loop's end, skipping calc columns.
                            Case _columnAxis.Headers(index).IsCalc : GoTo suivant
                        End Select

                        If header.Calc.MeasureCubeName = "" OrElse header.Calc.MeasureCubeName = _columnAxis.Headers(index).MeasureCubeName Then
                            operands = SqlTools.addOperateur("+", operands, "[" & _columnAxis.Headers(index).GetDataColumnKey_ForExpression & "]")
                        End If

suivant:
                    Next

                End If

            Case eAxisType.AxeH
                For index = 0 To header.Index - 1 Step +1

                    Select Case True
                        Case _columnAxis.Headers(index).IsCalc : GoTo nextLevel1
                    End Select

                    If (_columnAxis.Headers(index).Group(0).Key.Code = header.Group(0).Key.Code) Then
                        If header.Calc.MeasureCubeName = "" OrElse header.Calc.MeasureCubeName = _columnAxis.Headers(index).MeasureCubeName Then
                            operands = SqlTools.addOperateur("+", operands, "[" & _columnAxis.Headers(index).GetDataColumnKey_ForExpression & "]")
                        End If
                    End If
nextLevel1:
                Next

            Case Else
                For index = 0 To header.Index - 1 Step +1

                    Select Case True
                        Case _columnAxis.Headers(index).IsCalc : GoTo nextLevel2
                    End Select

                    ' And evaluates both comparisons, and both codes must match.
                    If (_columnAxis.Headers(index).Group(0).Key.Code = header.Group(0).Key.Code) _
                        And (_columnAxis.Headers(index).Group(1).Key.Code = header.Group(1).Key.Code) Then

                        If header.Calc.MeasureCubeName = "" OrElse header.Calc.MeasureCubeName = _columnAxis.Headers(index).MeasureCubeName Then
                            operands = SqlTools.addOperateur("+", operands, "[" & _columnAxis.Headers(index).GetDataColumnKey_ForExpression & "]")
                        End If
                    End If
nextLevel2:
                Next

        End Select

        Return operands
    End Function

    ''' <summary>
    ''' The row pass handles each Sum row calc: it locates the report row keyed by the three group
    ''' codes and fills it through FillCalcValues. The column pass fills Sum calc columns with
    ''' FillCellValues only beyond 256 headers, and sends the operation matched by the decoded
    ''' constant to ComputeShareOfTotal. The first failure returns False; otherwise the result is
    ''' True.
    ''' </summary>
    Private Function ValidateCalcHeaders() As Boolean
        Dim result As Boolean
        Dim row As DataRow
        Dim keys As String() = New String(2) {}

        For index = 0 To _rowAxis.Count - 1 Step +1

            Select Case True
                Case Not _rowAxis.Headers(index).IsCalc : GoTo nextRow
            End Select

            Select Case _rowAxis.Headers(index).Calc.Operat
                Case eFormulaOperation.Sum
                    ' Rows.Find with three values relies on _reportTable having a three-column
                    ' primary key in group order. The same array is reused for each row.
                    keys(0) = _rowAxis.Headers(index).Group(0).Key.Code
                    keys(1) = _rowAxis.Headers(index).Group(1).Key.Code
                    keys(2) = _rowAxis.Headers(index).Group(2).Key.Code

                    row = _reportTable.Rows.Find(keys)

                    ' When no report row is found, a message naming the three codes is shown and
                    ' False is returned.
                    If row Is Nothing Then
                        MsgBox("code erreur 4K V1 ! L'application a un problème avec : " _
                            & keys(0) & ":" _
                            & keys(1) & ":" _
                            & keys(2))

                        result = False
                        If Not result Then Return result
                    End If

                    If Not FillCalcValues(row, index) Then
                        result = False
                        If Not result Then Return result
                    End If

                Case Else
                    GoTo nextRow
            End Select
nextRow:
        Next

        For index = 0 To _columnAxis.Count - 1 Step +1

            Select Case True
                Case Not _columnAxis(index).IsCalc : GoTo nextColumn
            End Select

            Select Case _columnAxis(index).Calc.Operat
                Case eFormulaOperation.Sum
                    Select Case True
                        ' Because of AndAlso, FillCellValues is called only when the 256-header
                        ' limit is exceeded.
                        Case _columnAxis.Count > 256 AndAlso Not FillCellValues(_columnAxis(index))
                            result = False
                            If Not result Then Return result
                    End Select

                Case StringCipher.zd("", 60115)
                    Select Case True
                        Case Not ComputeShareOfTotal(_columnAxis(index))
                            result = False
                            If Not result Then Return result
                    End Select
            End Select
nextColumn:
        Next

        Return True
    End Function

    ''' <summary>
    ''' Row calcs are filled first (Sum through FillCalculatedColumns, Percent through
    ''' FillCalculatedRows). Column calcs follow (Cum and Percent through FillMeasureColumns with
    ''' isPercent False and True), so the column pass reads row values already written. The first
    ''' failure returns False and skips AssignRankings.
    ''' </summary>
    Private Function CheckCalcColumns() As Boolean
        Dim result As Boolean

        For index = 0 To _rowAxis.Count - 1 Step +1

            Select Case True
                Case Not _rowAxis(index).IsCalc : GoTo nextRow
            End Select

            Select Case _rowAxis(index).Calc.Operat
                Case eFormulaOperation.Sum
                    Select Case True
                        Case Not FillCalculatedColumns(_rowAxis(index))
                            result = False
                            If Not result Then Return result
                    End Select

                Case eFormulaOperation.Percent
                    Select Case True
                        Case Not FillCalculatedRows(_rowAxis(index))
                            result = False
                            If Not result Then Return result
                    End Select
            End Select
nextRow:
        Next

        For index = 0 To _columnAxis.Count - 1 Step +1

            Select Case True
                Case Not _columnAxis(index).IsCalc : GoTo nextColumn
            End Select

            Select Case _columnAxis(index).Calc.Operat
                Case eFormulaOperation.Cum
                    Select Case True
                        Case Not FillMeasureColumns(_columnAxis(index), False)
                            result = False
                            If Not result Then Return result
                    End Select

                Case eFormulaOperation.Percent
                    Select Case True
                        Case Not FillMeasureColumns(_columnAxis(index), True)
                            result = False
                            If Not result Then Return result
                    End Select
            End Select
nextColumn:
        Next

        Call AssignRankings()

        Return True
    End Function


    ''' <summary>
    ''' For each non-calc column, writes into row the SUM of that column over _reportTable rows that
    ''' match the TryBuildGroupLabel filter and have IsHidden False. Example: AxeH with level-0
    ''' field Region and code N gives "([IsHidden]=False) AND ([Region]=…)", plus a CubeName clause
    ''' in the Row dimension. Fails only when no filter can be built.
    ''' </summary>
    Private Function FillCalcValues(ByRef row As DataRow, ByVal rowIndex As Int32) As Boolean
        Dim success As Boolean
        Dim expression As String

        Dim filter As String = ""

        If Not TryBuildGroupLabel(rowIndex, filter) Then
            success = False
            If Not success Then Return success
        End If
        filter = "([IsHidden]=False) AND " & filter

        For index = 0 To _columnAxis.Count - 1 Step +1

            Select Case True
                Case _columnAxis(index).IsCalc : GoTo nextColumn
            End Select

            expression = "SUM([" & _columnAxis(index).GetDataColumnKey_ForExpression & "])"

            row.Item(_columnAxis(index).GetDataColumnKey) = _reportTable.Compute(expression, filter)
nextColumn:
        Next

        Return True
    End Function

    ''' <summary>
    ''' Writes into filter the DataTable condition selecting the rows that a row calc header
    ''' summarises. Slice matches everything. AxeH restricts on the level-0 code when level 0 is
    ''' used. AxeV restricts on the level-1 code, and also on the level-0 code when that level is
    ''' used. In the Row dimension the calc's measure is added as a CubeName condition; a calc
    ''' without MeasureCubeName shows a message and returns False. Any other Level leaves filter
    ''' unchanged.
    ''' </summary>
    Private Function TryBuildGroupLabel(ByVal rowIndex As Int32, ByRef filter As String) As Boolean
        Dim success As Boolean

        Select Case _rowAxis(rowIndex).Calc.Level
            Case eAxisType.Slice
                ' "(1=1)" is true for every row, which keeps the " AND " joins made here and by
                ' callers valid.
                filter = "(1=1)"

            Case eAxisType.AxeH
                Select Case _axisLevels(0).FieldName.Length
                    Case 0 : filter = "(1=1)"
                    Case Else : filter = "([" & _axisLevels(0).FieldName & "]=" & WrapText(_rowAxis(rowIndex).Group(0).Key.Code) & ")"
                End Select

            Case eAxisType.AxeV
                ' Example: fields Country and Region with codes FR and IDF give a Country
                ' condition AND a Region condition, each code passed through WrapText.
                If _axisLevels(1).FieldName.Length = 0 Then
                    filter = "(1=1)"
                ElseIf _axisLevels(0).FieldName.Length = 0 Then
                    filter = "([" & _axisLevels(1).FieldName & "]=" & WrapText(_rowAxis(rowIndex).Group(1).Key.Code) & ")"
                Else
                    filter = "([" & _axisLevels(0).FieldName & "]=" & WrapText(_rowAxis(rowIndex).Group(0).Key.Code) _
                        & ")" & " AND " & "([" _
                        & _axisLevels(1).FieldName & "]=" & WrapText(_rowAxis(rowIndex).Group(1).Key.Code) & ")"
                End If
        End Select

        ' In the Column dimension, filter is returned as built.
        Select Case _dimension
            Case eCubeDimension.Row
                Select Case True
                    Case Not String.IsNullOrEmpty(_rowAxis(rowIndex).Calc.MeasureCubeName)
                        filter = filter _
                            & " AND " _
                            & "([CubeName]=" & WrapText(_rowAxis(rowIndex).Calc.MeasureCubeName) & ")"
                    Case Else

                        Dim labelCalc As String = _rowAxis(rowIndex).Calc.CalcName

                        MsgBox(StringCipher.zd("", 58269) & labelCalc)

                        success = False
                        If Not success Then Return success
                End Select

            Case Else

        End Select

        Return True
    End Function

#End Region

End Class
