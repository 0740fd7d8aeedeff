Imports ReflexClient.Common
Imports CalreVo.Kernel

Partial Public Class VSCube
    Inherits UserControl

    ''' <summary>
    ''' Builds in message a description of the levels a row calculation lacks, chosen by the
    ''' calculation's Level; levels other than 0, 1 and 2 leave message unchanged. Returns False
    ''' only in the second-main dimension when the calculation names no measure cube, after showing
    ''' a message box; otherwise returns True.
    ''' </summary>
    Private Function TryBuildLabel(ByVal headerIndex As Integer,
                                   ByRef message As String) As Boolean
        Dim result As Boolean
        Select Case _rowAxis(headerIndex).Calc.Level
            Case 0
                message = "Levels missing"
                message = message & ", " & _axisLevels(2).FieldName & " on level 1"
                message = message & ", " & _axisLevels(1).FieldName & " on level 0"

            Case 1
                If _axisLevels(0).FieldName.Length = 0 Then
                    message = "Levels missing"
                    message = message & ", " & _axisLevels(2).FieldName & " on level 0"
                ElseIf _axisLevels(2).IsMeasure Then
                    message = "Level 1 missing"
                    message = message & ", " & _axisLevels(0).FieldName & " on level " & Me.WrapText(_rowAxis(headerIndex).Group(0).Key.Code)
                Else
                    message = "Levels missing"
                    message = message & ", " & _axisLevels(0).FieldName & " on level " & Me.WrapText(_rowAxis(headerIndex).Group(0).Key.Code)
                    message = message & ", " & _axisLevels(2).FieldName & " on level 0"
                End If

            Case 2
                If _axisLevels(1).FieldName.Length = 0 Then
                    message = "Level 1 missing"
                ElseIf _axisLevels(0).FieldName.Length = 0 Then
                    message = "Level 2 missing, when calculating " & _axisLevels(1).FieldName & " on level " & Me.WrapText(_rowAxis(headerIndex).Group(1).Key.Code)
                Else
                    message = "Level 2 missing, when calculating " & _axisLevels(0).FieldName & " on level " & Me.WrapText(_rowAxis(headerIndex).Group(0).Key.Code) & ", " & _axisLevels(1).FieldName & " on level " & Me.WrapText(_rowAxis(headerIndex).Group(1).Key.Code)
                End If

        End Select

        ' Only the second-main dimension checks and reports the measure cube.
        If _dimension = ReflexClient.Common.eCubeDimension.vscdSecondMain Then
            If String.IsNullOrEmpty(_rowAxis(headerIndex).Calc.MeasureCubeName) Then
                MsgBox("Measure cube missing, when calculating measure " & _rowAxis(headerIndex).Calc.CalcName)
                result = False
                If Not result Then Return result
            End If
            ' The measure cube name is appended directly after the level text already in message.
            message = message & "The cube is not present: " & Me.WrapText(_rowAxis(headerIndex).Calc.MeasureCubeName)
        End If

        result = True
        Return result

    End Function

    ''' <summary>
    ''' Fills the header's calculated column, for each report row, with the sum of the plain
    ''' (non-calculated) column headers placed before it in the same group. DBNull cells are
    ''' skipped, so values 5, null and 7 give 12. An empty MeasureCubeName on the calculation
    ''' accepts columns of every measure cube. Always returns True.
    ''' </summary>
    Private Function FillCellValues(ByVal header As VSCubeHeader) As Boolean

        Dim total As Double
        Dim index As Integer
        Dim sourceColumn As DataColumn
        ' Table columns are named by each header's GetDataColumnKey, as in UpdateLayout, so this
        ' is the header's own column.
        Dim targetColumn As DataColumn = _reportTable.Columns(header.GetDataColumnKey())

        Select Case header.Calc.Level
            Case 0
                ' Select() returns an array of rows, so writing values into them does not disturb
                ' the iteration.
                For Each row As DataRow In _reportTable.Select()
                    total = 0
                    ' A level-0 calculation sums only when it totals the report field itself;
                    ' otherwise every row gets 0.
                    If header.Calc.UpFieldName.ToUpper = _columnAxis.ReportFieldName Then
                        For index = 0 To header.Index - 1
                            If Not _columnAxis(index).IsCalc Then
                                If header.Calc.MeasureCubeName = "" OrElse header.Calc.MeasureCubeName = _columnAxis(index).MeasureCubeName Then
                                    sourceColumn = _reportTable.Columns(_columnAxis(index).GetDataColumnKey())
                                    If IsDBNull(row(sourceColumn)) = False Then
                                        total = total + row(sourceColumn)
                                    End If
                                End If
                            End If
                        Next index
                    End If
                    row(targetColumn) = total
                Next row

            Case 1
                For Each row As DataRow In _reportTable.Select()
                    total = 0
                    For index = 0 To header.Index - 1
                        If Not _columnAxis(index).IsCalc Then
                            ' Level 1 restricts the sum to columns that share the header's level-0
                            ' code.
                            If _columnAxis(index).Group(0).Key.Code = header.Group(0).Key.Code Then
                                If header.Calc.MeasureCubeName = "" OrElse header.Calc.MeasureCubeName = _columnAxis(index).MeasureCubeName Then
                                    sourceColumn = _reportTable.Columns(_columnAxis(index).GetDataColumnKey())
                                    If IsDBNull(row(sourceColumn)) = False Then
                                        total = total + row(sourceColumn)
                                    End If
                                End If
                            End If
                        End If
                    Next index
                    row(targetColumn) = total
                Next row

            Case Else
                For Each row As DataRow In _reportTable.Select()
                    total = 0
                    For index = 0 To header.Index - 1
                        If Not _columnAxis(index).IsCalc Then
                            ' Deeper levels require both the level-0 and the level-1 codes to
                            ' match.
                            If _columnAxis(index).Group(0).Key.Code = header.Group(0).Key.Code And _columnAxis(index).Group(1).Key.Code = header.Group(1).Key.Code Then
                                If header.Calc.MeasureCubeName = "" OrElse header.Calc.MeasureCubeName = _columnAxis(index).MeasureCubeName Then
                                    sourceColumn = _reportTable.Columns(_columnAxis(index).GetDataColumnKey())
                                    If IsDBNull(row(sourceColumn)) = False Then
                                        total = total + row(sourceColumn)
                                    End If
                                End If
                            End If
                        End If
                    Next index
                    row(targetColumn) = total
                Next row

        End Select

        Return True

    End Function

    ''' <summary>
    ''' Writes each row's OperandA source value into the header's column as a percentage of that
    ''' source column's total. Returns False after a message box when the divisor header is missing
    ''' from the column axis, a row header has no table row, or its cube has no total.
    ''' </summary>
    Private Function ComputeShareOfTotal(ByVal header As VSCubeHeader) As Boolean

        Dim result As Boolean
        Dim row As DataRow
        Dim divisor As Double
        Dim cubeName As String
        Dim keys(2) As String
        Dim targetColumn As DataColumn
        Dim sourceName As String
        Dim expression As String
        Dim filter As String = ""
        Dim cubeTotals As New Dictionary(Of String, Double)

        ' The divisor must be a column header matching OperandA's codes; without one, no
        ' percentage is written.
        If Not _columnAxis.ContainsHeaderForKeys(header.Calc.OperandA.OperandCodeArray) Then
            MsgBox("Divisor MAIN is not defined or EXCLUDED, when calculating % for " & header.Calc.OperandA.ExtraCode)
            result = False
            If Not result Then Return result
        End If

        sourceName = header.Calc.OperandA.ExtraCode
        targetColumn = _reportTable.Columns(header.GetDataColumnKey())
        ' In the second-main dimension each plain measure cube gets its own total, computed over
        ' the rows whose CubeName matches. For example, a row value of 25 in a cube totalling 200
        ' gives 12.5.
        If _dimension = ReflexClient.Common.eCubeDimension.vscdSecondMain Then
            For measureIndex = 0 To _measures.Count - 1    'create expression on primary cubes
                If _measures(measureIndex).IsCalc = False Then
                    expression = "sum([" & DatasetTools.PrepareColumnName(sourceName) & "])"
                    filter = "[CubeName]=" & Me.WrapText(_measures(measureIndex).CubeName)
                    cubeTotals.Add(_measures(measureIndex).CubeName, CDbl(_reportTable.Compute(expression, filter)))
                End If
            Next measureIndex
            filter = ""
            For headerIndex = 0 To _rowAxis.Count - 1
                keys(0) = _rowAxis(headerIndex).Group(0).Key.Code
                keys(1) = _rowAxis(headerIndex).Group(1).Key.Code
                keys(2) = _rowAxis(headerIndex).Group(2).Key.Code
                ' Rows are found through the three-key primary key set on the report table in
                ' UpdateLayout, built here from the row header's group codes.
                row = _reportTable.Rows.Find(keys)
                If row Is Nothing Then
                    MsgBox("Cube ID is missing for divisor " & keys(0) & ", " & keys(1) & ", " & keys(2))
                    result = False
                    If Not result Then Return result
                End If
                cubeName = _rowAxis(headerIndex).MeasureCubeName
                If cubeTotals.ContainsKey(cubeName) = False Then
                    MsgBox("When % calculation on measure, not yet done divisor CUBE= " & cubeName & " should be declared and calculated first")
                    result = False
                    If Not result Then Return result
                End If
                divisor = cubeTotals(cubeName)
                ' A zero divisor or a null source value gives 0 instead of a division.
                If divisor <> 0 AndAlso Not IsDBNull(row(sourceName)) Then
                    row(targetColumn) = row(sourceName) / divisor * 100
                Else
                    row(targetColumn) = 0
                End If
            Next headerIndex
        Else
            ' Outside the second-main dimension, one grand total over all rows is the divisor for
            ' every row.
            expression = "sum([" & DatasetTools.PrepareColumnName(sourceName) & "])"
            filter = ""
            divisor = CDbl(_reportTable.Compute(expression, filter))
            For Each row In _reportTable.Select()
                If divisor <> 0 AndAlso Not IsDBNull(row(sourceName)) Then
                    row(targetColumn) = row(sourceName) / divisor * 100
                Else
                    row(targetColumn) = 0
                End If
            Next row
        End If

        result = True
        Return result

    End Function

End Class
