Imports ReflexClient.Common

Partial Public Class VSCube
    Inherits UserControl
#Region "Private Data Members"

    ''' <summary>
    ''' Rebuilds the base filter and prepares every level whose lowercased field name starts with
    ''' the prefix returned by StringCipher.zd. At each of the three positions, the column level is
    ''' handled before the axis level. The first preparation that fails makes the whole check return
    ''' False.
    ''' </summary>
    Private Function ValidateAxisLevels() As Boolean
        Dim iLp As Integer

        ' The filter is reset first because PrepareDateLevel appends clauses to _baseFilter.
        ' Without the reset, clauses from an earlier run would pile up.
        _baseFilter = ""
        For iLp = 0 To 2 'only 3 row and column levels can be extended to include the date
            If ColumnLevels(iLp).FieldName.ToLower.StartsWith(StringCipher.zd("", 62009)) Then
                If PrepareDateLevel(ColumnLevels(iLp)) = False Then
                    ValidateAxisLevels = False
                    Exit Function
                End If
            End If

            ' OrElse short-circuits, so PrepareDateLevel runs only for levels that carry the
            ' prefix; other levels pass straight through.
            If Not _axisLevels(iLp).FieldName.ToLower.StartsWith(StringCipher.zd("", 62009)) OrElse PrepareDateLevel(_axisLevels(iLp)) Then
                'OK it was OK so keep going
            Else
                ValidateAxisLevels = False
                Exit Function
            End If
        Next

        ValidateAxisLevels = True
    End Function
    ''' <summary>
    ''' Adds the derived column for one level to _dataTable, plus an optional display column, and
    ''' fills them for every row from that row's _dateFieldName value. A display name that begins
    ''' with the field name replaces the field name, and RequiredKeys is reset on every call. A
    ''' field name with no date codes succeeds without adding columns. Because Columns.Add rejects a
    ''' duplicate name, the same field name cannot be prepared twice on one table.
    ''' </summary>
    Private Function PrepareDateLevel(ByRef oLevel As VSCubeAxisLevel) As Boolean
        Dim sDatePart As String
        Dim rgDateCodes As String()
        Dim oNewField As DataColumn
        Dim oRow As DataRow
        Dim oKey As VSCubeKey
        Dim sDateCode As String
        Dim iLpDate As Integer

        sDatePart = ""
        sDateCode = ""
        If oLevel.DisplayFieldName.Length > 0 Then
            If oLevel.DisplayFieldName.StartsWith(oLevel.FieldName) Then
                oLevel.FieldName = oLevel.DisplayFieldName
            End If
        End If
        oLevel.DisplayFieldName = ""

        oLevel.RequiredKeys = New List(Of VSCubeKey)
        rgDateCodes = BaseDate.FieldName_to_DateCodes(oLevel.FieldName)
        If rgDateCodes.GetUpperBound(0) = -1 Then
            PrepareDateLevel = True
            Exit Function
        End If

        oNewField = New DataColumn(oLevel.FieldName, Type.GetType(StringCipher.zd("", 62024)))
        _dataTable.Columns.Add(oNewField)
        sDateCode = BaseDate.Get_DisplayFieldName_DatePart(rgDateCodes(0))
        If sDateCode.Length > 0 Then
            oNewField = New DataColumn(sDateCode, Type.GetType(StringCipher.zd("", 62024)))
            _dataTable.Columns.Add(oNewField)
            oLevel.DisplayFieldName = sDateCode
        End If

        ' A field name that does not end in a digit gets a direct per-row value: each row holds
        ' the extracted part for the first date code. A result equal to the code itself counts as
        ' an extraction failure. A message is shown and False is returned, and any columns already
        ' added stay in place.
        If Not Char.IsDigit(oLevel.FieldName, oLevel.FieldName.Length - 1) Then
            For Each oRow In _dataTable.Rows
                oRow(oLevel.FieldName) = BaseDate.Extract_DatePart(CDate(oRow(_dateFieldName)), rgDateCodes(0), sDatePart)
                If oRow(oLevel.FieldName) = rgDateCodes(0) Then
                    MsgBox(StringCipher.zd("", 59338) & rgDateCodes(0) & StringCipher.zd("", 59654))
                    PrepareDateLevel = False
                    Exit Function
                End If
                If sDateCode.Length > 0 Then
                    oRow(sDateCode) = sDatePart
                End If
            Next
            PrepareDateLevel = True
            Exit Function
        End If

        ' A field name that ends in a digit instead gets one required key per date code, taken
        ' from BaseDate.BaseYearDate. Each code is then rewritten as its first character followed
        ' by a fixed suffix, for the per-row matching below.
        For iLpDate = 0 To rgDateCodes.GetUpperBound(0)
            oKey = New VSCubeKey()
            oKey.Code = BaseDate.Extract_DatePart(BaseDate.BaseYearDate, rgDateCodes(iLpDate), sDatePart)
            oKey.Text = sDatePart

            If oKey.Code = rgDateCodes(iLpDate) Then
                MsgBox(StringCipher.zd("", 59338) & oKey.Code & StringCipher.zd("", 59654))
                PrepareDateLevel = False
                Exit Function
            End If

            oLevel.RequiredKeys.Add(oKey)

            rgDateCodes(iLpDate) = rgDateCodes(iLpDate)(0) & StringCipher.zd("", 58350)
        Next

        ' Each row starts with a default value. It then takes the required key code of the first
        ' rewritten date code whose extracted part matches that key, so the order in rgDateCodes
        ' sets precedence.
        For Each oRow In _dataTable.Rows
            oRow(oLevel.FieldName) = StringCipher.zd("", 58350)
            For iLpDate = 0 To rgDateCodes.GetUpperBound(0)
                If BaseDate.Extract_DatePart(CDate(oRow(_dateFieldName)), rgDateCodes(iLpDate), sDatePart) = oLevel.RequiredKeys(iLpDate).Code Then
                    oRow(oLevel.FieldName) = oLevel.RequiredKeys(iLpDate).Code
                    Exit For
                End If
            Next
        Next

        ' A separator is added only when a clause is already present, so the first clause has
        ' none.
        If _baseFilter.Length > 0 Then
            _baseFilter &= StringCipher.zd("", 57730)
        End If
        _baseFilter = _baseFilter & StringCipher.zd("", 60724) & oLevel.FieldName & StringCipher.zd("", 62946)
        PrepareDateLevel = True
    End Function
    ''' <summary>
    ''' Decides which axis's calculation format takes precedence for a cell. In the Row dimension,
    ''' the result is True unless the column header is a calculation flagged as priority format. In
    ''' other dimensions, it is True only when the row header is such a calculation.
    ''' </summary>
    Private Function IsPriorityCalcHeader(ByVal iRowIndex As Integer, ByVal iColumnIndex As Integer) As Boolean
        If _dimension = eCubeDimension.Row Then
            If _columnAxis.Headers(iColumnIndex).IsCalc Then
                If _columnAxis.Headers(iColumnIndex).Calc.IsPriorityFormat Then
                    IsPriorityCalcHeader = False
                    Exit Function
                End If
            End If
            IsPriorityCalcHeader = True
            Exit Function
        End If

        If _rowAxis.Headers(iRowIndex).IsCalc Then
            If _rowAxis.Headers(iRowIndex).Calc.IsPriorityFormat Then
                IsPriorityCalcHeader = True
                Exit Function
            End If
        End If
        IsPriorityCalcHeader = False
    End Function
    ''' <summary>
    ''' Checks the measure setup and places the measures on at most one level. It needs at least one
    ''' measure, and at least one that is not calculated; the first such measure becomes the
    ''' template. When no level is a measure level, there may be no more than one measure. Each
    ''' failure shows a message and returns False.
    ''' </summary>
    Private Function ApplyMeasureSelection() As Boolean
        Dim oHdrMeas As VSCubeMeasure
        Dim iMaxMeas As Integer
        Dim iLp As Integer
        Dim bSelectAll As Boolean

        bSelectAll = False
        oHdrMeas = Nothing

        If _measures.Count = 0 Then
            MsgBox(StringCipher.zd("", 57874))
            ApplyMeasureSelection = False
            Exit Function
        End If

        For iMaxMeas = 0 To _measures.Count - 1
            If _measures(iMaxMeas).IsCalc = False Then
                oHdrMeas = _measures(iMaxMeas)
                Exit For
            End If
        Next

        If oHdrMeas Is Nothing Then
            MsgBox(StringCipher.zd("", 59739))
            ApplyMeasureSelection = False
            Exit Function
        End If

        ' At each position, the column level is tested before the axis level. A second measure
        ' level anywhere is rejected, but by then the first one's column has already been added to
        ' _dataTable.
        For iLp = 0 To 2
            If ColumnLevels(iLp).IsMeasure Then
                If bSelectAll Then
                    MsgBox(StringCipher.zd("", 58307))
                    ApplyMeasureSelection = False
                    Exit Function
                End If
                AddMeasureColumn(ColumnLevels(iLp), oHdrMeas)
                _dimension = eCubeDimension.Column
                bSelectAll = True
            End If
            If _axisLevels(iLp).IsMeasure Then
                If bSelectAll Then
                    MsgBox(StringCipher.zd("", 58307))
                    ApplyMeasureSelection = False
                    Exit Function
                End If
                AddMeasureColumn(_axisLevels(iLp), oHdrMeas)
                _dimension = eCubeDimension.Row
                bSelectAll = True
            End If
        Next

        If bSelectAll Then
        Else
            _dimension = eCubeDimension.None
            If _measures.Count > 1 Then
                MsgBox(StringCipher.zd("", 59024))
                ApplyMeasureSelection = False
                Exit Function
            End If
        End If
        ApplyMeasureSelection = True
    End Function
    ''' <summary>
    ''' Adds a column to _dataTable whose value in every row is the template measure's key code. It
    ''' then appends a clone of each measure's key to the level's RequiredKeys in _measures order,
    ''' calculated measures included. RequiredKeys is appended to, not reset, so it must already
    ''' exist.
    ''' </summary>
    Private Sub AddMeasureColumn(ByRef oLevel As VSCubeAxisLevel, ByVal oHdrMeas As VSCubeMeasure)
        Dim oMeasKeyCol As DataColumn
        Dim oMeasKey As VSCubeKey
        Dim oRow As DataRow
        Dim iLoop As Integer
        Dim sKeyValue As String
        sKeyValue = ""
        'Load a datatable column for the measures in the cube.....

        oLevel.DisplayFieldName = ""
        oMeasKeyCol = New DataColumn(StringCipher.zd("", 58352), Type.GetType(StringCipher.zd("", 58153)))
        _dataTable.Columns.Add(oMeasKeyCol)
        sKeyValue = oHdrMeas.Key.Code
        For Each oRow In _dataTable.Rows
            oRow(oMeasKeyCol) = sKeyValue
        Next
        For iLoop = 0 To _measures.Count - 1
            oMeasKey = CType(_measures(iLoop).Key.Clone(), VSCubeKey)
            oLevel.RequiredKeys.Add(oMeasKey)
        Next
    End Sub
    ''' <summary>
    ''' Converts each wanted code of the calculation and of both operands to the code that
    ''' Extract_DatePart yields for BaseDate.BaseYearDate. The text returned through sDatePart is
    ''' overwritten on every call and never used.
    ''' </summary>
    Private Sub ResolveCalcDateCodes(ByRef oCalc As VSCubeCalc)
        Dim sDatePart As String
        sDatePart = ""
        oCalc.GroupName0 = BaseDate.Extract_DatePart(BaseDate.BaseYearDate, oCalc.WantedCode0, sDatePart)
        oCalc.GroupName1 = BaseDate.Extract_DatePart(BaseDate.BaseYearDate, oCalc.WantedCode1, sDatePart)
        oCalc.OperandA.OperandCode0 = BaseDate.Extract_DatePart(BaseDate.BaseYearDate, oCalc.OperandA.WantedCode0, sDatePart)
        oCalc.OperandA.OperandCode1 = BaseDate.Extract_DatePart(BaseDate.BaseYearDate, oCalc.OperandA.WantedCode1, sDatePart)
        oCalc.OperandA.OperandCode2 = BaseDate.Extract_DatePart(BaseDate.BaseYearDate, oCalc.OperandA.WantedCode2, sDatePart)
        oCalc.OperandB.OperandCode0 = BaseDate.Extract_DatePart(BaseDate.BaseYearDate, oCalc.OperandB.WantedCode0, sDatePart)
        oCalc.OperandB.OperandCode1 = BaseDate.Extract_DatePart(BaseDate.BaseYearDate, oCalc.OperandB.WantedCode1, sDatePart)
        oCalc.OperandB.OperandCode2 = BaseDate.Extract_DatePart(BaseDate.BaseYearDate, oCalc.OperandB.WantedCode2, sDatePart)
    End Sub
#End Region

End Class
