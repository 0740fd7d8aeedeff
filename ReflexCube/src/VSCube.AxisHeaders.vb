Imports ReflexClient.Common

Partial Public Class VSCube
    Inherits UserControl


#Region " Cube Axis (Grids, Diagrams, Graphs) "

#Region " Axis Class Members "

#End Region

#Region " Calculation Header Row "

    ' Build the Calculation Header Row
    Private Sub BuildHeaderRow(ByRef piAxis As VSCubeAxis, ByVal paEngineCtrl() As VSCubeEngineController, ByVal pCalc As VSCubeCalc)
        ' Builds one header for a calculation on piAxis: group 0 is keyed by the calc code, and
        ' groups 1 and 2 by two fixed keys. On a column axis whose third level is a measure, the
        ' calc name is split in two and merged with the previous header through paEngineCtrl(0).
        ' On any other axis the header is added on its own, with the full name and a tooltip. Each
        ' path ends with exactly one Apply...Spans call.
        Dim sSeg() As String
        Dim sMsg() As String
        Dim sOp As String

        Dim oLevel1Key As VSCubeKey
        Dim oLevel2Key As VSCubeKey

        Dim oHeader As New VSCubeHeader(piAxis)

        ' New String(1) {} makes two slots, 0 and 1, which BuildText receives as its message
        ' arguments on both paths.
        sMsg = New String(1) {}
        oLevel1Key = New VSCubeKey(StringCipher.zd("", 59206), "")
        oLevel2Key = New VSCubeKey(StringCipher.zd("", 59206), "")

        With oHeader

            ' Set Header Key Code for the table unique reference.
            .Group(0).Key.Code = pCalc.CalcCode
            .Group(1).Key.Code = oLevel1Key.Code
            .Group(2).Key.Code = oLevel2Key.Code
            ' Group 0 is passed because in this header the calculation itself sits in group 0,
            ' while BuildDetailHeader and BuildTotalHeader pass 1.
            .ApplyDuplicatedCalc(pCalc, 0)

            ' Initialize operator
            sOp = pCalc.Operat
            ' When the operator matches either of two fixed values, the header's calc gets a fixed
            ' background color.
            If sOp = StringCipher.zd("", 58493) OrElse sOp = StringCipher.zd("", 58482) Then
                .Calc.Style.BackColor = Color.FromArgb(-6763009)
            End If

        End With

        ' In this layout the first name segment labels group 0, group 1 stays blank and the rest
        ' of the name labels group 2. So sSeg must hold two items, and Get_CalcName_2Segments
        ' always returns two.
        If piAxis.Dimension = eCubeDimension.Column AndAlso ColumnLevels(2).IsMeasure Then

            ' Decode the Calculation Label Source Code
            sSeg = pCalc.Get_CalcName_2Segments()

            sMsg(0) = ""
            sMsg(1) = ""

            With oHeader
                ' Set the Calculation Name
                .Group(0).Key.BuildText("", "", pCalc, sSeg(0), sMsg)

                ' Set the 2 other headers
                .Group(1).Key.Text = ""
                .Group(2).Key.BuildText("", "", pCalc, sSeg(1), sMsg)
            End With

            ' A hidden calc is added with ApplyHeaderSpans and leaves paEngineCtrl(0) as it was,
            ' so the next visible calc is still compared with the last visible heading.
            If Not oHeader.Calc.Visible Then
                piAxis.ApplyHeaderSpans(oHeader, True)
                Exit Sub
            End If

            ' Last_Index = -1 means no heading has been made yet. For example, with calcs whose
            ' group-0 text comes out as Sales, Sales, Costs, the first call opens a heading and
            ' stores its index and Sales. The second finds the same text and passes that index, so
            ' it joins the heading. The third differs and opens a new one.
            If paEngineCtrl(0).Last_Index = -1 OrElse paEngineCtrl(0).Last_CodeValue <> oHeader.Group(0).Key.Text Then
                paEngineCtrl(0).Last_Index = piAxis.ApplyColumnSpans(oHeader, -1)
                paEngineCtrl(0).Last_CodeValue = oHeader.Group(0).Key.Text
                Exit Sub
            End If

            ' Existing Heading. Update it
            piAxis.ApplyColumnSpans(oHeader, paEngineCtrl(0).Last_Index)
            Exit Sub

        End If

        ' On every other axis the header is added first, and its texts are filled in afterwards on
        ' the same object.
        piAxis.ApplyHeaderSpans(oHeader, True)

        ' Here the message slots carry the texts of the two fixed level keys instead of the blanks
        ' set on the column path.
        sMsg(0) = oLevel1Key.Text
        sMsg(1) = oLevel2Key.Text

        With oHeader
            ' Set the Calculation Name
            .Group(0).Key.BuildText("", "", pCalc, pCalc.CalcName, sMsg)
            .Group(1).Key.Text = ""
            .Group(2).Key.Text = ""

            ' Set Calculation Label Tooltip text
            .Group(0).ToolTipText = .Group(0).Key.GetLabel(eCubeTitleDisplay.CodeAndName, False, StringCipher.zd("", 60213))
        End With
    End Sub

#End Region

#Region " Sort Header "

    ' Build a header from the Parent keys
    Private Sub BuildSortHeader(ByRef piAxis As VSCubeAxis, ByVal paEngineCtrl() As VSCubeEngineController, ByVal pCalc As VSCubeCalc, _
                                ByVal piParent As VSCubeHeader)
        ' Builds the header of a sort calculation under an existing header piParent. Groups 1 and
        ' 2 take the parent's key codes, both operands of the calc are pointed at those codes, and
        ' SourceIndex records the parent's index. On a column axis with a measure at level 1 or 2,
        ' the header is merged on two levels through paEngineCtrl(0) and paEngineCtrl(1);
        ' otherwise it is added with ApplyHeaderSpans.
        Dim sMsg() As String
        Dim oMeasure As VSCubeMeasure

        Dim oLevel1Key As VSCubeKey
        Dim oLevel2Key As VSCubeKey

        Dim oHeader As New VSCubeHeader(piAxis)

        sMsg = New String(1) {}
        oLevel1Key = New VSCubeKey()
        oLevel2Key = New VSCubeKey()

        ' Get the Axis items keys from the Parent
        oLevel1Key = piParent.Group(1).Key
        ' From here on the level keys are the parent's keys, so the codes written below are the
        ' parent's codes.
        oLevel2Key = piParent.Group(2).Key

        With oHeader

            ' Set Header Key Code ==> Formula Index !
            .Group(0).Key.Code = pCalc.CalcCode
            .Group(1).Key.Code = oLevel1Key.Code
            .Group(2).Key.Code = oLevel2Key.Code
            .ApplyDuplicatedCalc(pCalc, 0)

            ' Set Style according to Measure
            If piAxis.Level(1).IsMeasure Then
                ' Level 1 is tested before level 2, so when both are measures the style comes from
                ' the level-1 measure. When neither is a measure, no measure style is applied.
                oMeasure = FindMeasure(oLevel1Key.Code)
                oHeader.ApplyMeasureStyle(oMeasure, 1, pCalc.StyleMustBeDuplicated)
            ElseIf piAxis.Level(2).IsMeasure Then
                oMeasure = FindMeasure(oLevel2Key.Code)
                oHeader.ApplyMeasureStyle(oMeasure, 2, pCalc.StyleMustBeDuplicated)
            End If

            ' Operands A and B both receive the same code pair: the parent's level-1 and level-2
            ' codes.
            .Calc.OperandA.OperandCode1 = oLevel1Key.Code
            .Calc.OperandA.OperandCode2 = oLevel2Key.Code
            .Calc.OperandB.OperandCode1 = oLevel1Key.Code
            .Calc.OperandB.OperandCode2 = oLevel2Key.Code

            ' Who is the source ?
            .SourceIndex = piParent.Index

        End With

        If piAxis.Dimension = eCubeDimension.Column AndAlso (ColumnLevels(2).IsMeasure OrElse ColumnLevels(1).IsMeasure) Then

            ' On this path BuildText gets a zero-length message array. Groups 1 and 2 copy the
            ' parent's texts, so the merge tests below compare the parent's labels.
            sMsg = New String() {}

            With oHeader
                ' Set the Calculation Name
                .Group(0).Key.BuildText("", "", pCalc, pCalc.CalcName, sMsg)
                .Group(1).Key.Text = piParent.Group(1).Key.Text
                .Group(2).Key.Text = piParent.Group(2).Key.Text
            End With

            ' Two-level merge: paEngineCtrl(0) holds the last group-0 text and heading index, and
            ' paEngineCtrl(1) holds the last group-1 text and sub-heading index. A new group-0
            ' text, or no heading yet, opens a new heading with no outer parent (-1) and points
            ' both controllers at it.
            If paEngineCtrl(0).Last_Index = -1 OrElse paEngineCtrl(0).Last_CodeValue <> oHeader.Group(0).Key.Text Then
                paEngineCtrl(0).Last_Index = piAxis.ApplyColumnSpansWithOther(oHeader, -1, -1)
                paEngineCtrl(1).Last_Index = paEngineCtrl(0).Last_Index
                paEngineCtrl(0).Last_CodeValue = oHeader.Group(0).Key.Text
                paEngineCtrl(1).Last_CodeValue = oHeader.Group(1).Key.Text
                Exit Sub
            End If

            ' The same group-0 text with a new group-1 text opens a sub-heading inside the stored
            ' level-0 heading. For successive headers whose group-0 and group-1 texts are (A,x),
            ' (A,x), (A,y), (B,y): the first opens both, the second joins both, the third opens a
            ' sub-heading under A, and the fourth opens a new heading.
            If paEngineCtrl(1).Last_CodeValue <> oHeader.Group(1).Key.Text Then
                paEngineCtrl(1).Last_Index = piAxis.ApplyColumnSpansWithOther(oHeader, paEngineCtrl(0).Last_Index, -1)
                paEngineCtrl(1).Last_CodeValue = oHeader.Group(1).Key.Text
                Exit Sub
            End If

            ' This heading matches the last parent heading
            piAxis.ApplyColumnSpansWithOther(oHeader, paEngineCtrl(0).Last_Index, paEngineCtrl(1).Last_Index)
            Exit Sub

        End If

        ' On the row or non-measure path, slot 0 carries the generic text of the parent's level-1
        ' key and slot 1 the level-2 key's text.
        sMsg = New String(1) {}
        sMsg(0) = oLevel1Key.GenericText
        sMsg(1) = oLevel2Key.Text

        piAxis.ApplyHeaderSpans(oHeader, True)

        With oHeader
            ' Set the Calculation Name
            .Group(0).Key.BuildText("", "", pCalc, pCalc.CalcName, sMsg)
            .Group(1).Key.Text = ""
            .Group(2).Key.Text = ""
            .Group(0).ToolTipText = .Group(0).Key.GetLabel(eCubeTitleDisplay.CodeAndName, False, StringCipher.zd("", 60885))
        End With
    End Sub

#End Region

#Region " Detail Header "

    ''' <summary>
    ''' Builds the detail header of one measure under the current level-0 value held by
    ''' paEngineCtrl(0). Group 0 takes that value's code and text, group 1 the measure's calc code,
    ''' and group 2 a fixed key. On a column axis whose third level is a measure, the measure name
    ''' is split across groups 1 and 2 and merged under paEngineCtrl(0).Index; otherwise the header
    ''' is added with ApplyRowSpans.
    ''' </summary>
    Private Sub BuildDetailHeader(ByRef piAxis As VSCubeAxis, _
                                  ByVal psLabelText As String, _
                                  ByVal paEngineCtrl() As VSCubeEngineController, _
                                  ByVal pMeasure As VSCubeCalc)

        Dim oHeaderKey As VSCubeKey
        Dim oCodeKey As VSCubeKey

        Dim sOp As String
        Dim sMsg() As String
        Dim sSeg() As String

        ' Create a new Header
        Dim oHeader As New VSCubeHeader(piAxis)

        oHeaderKey = New VSCubeKey()
        ' There is one slot only; it is filled from the fixed code key and passed to BuildText on
        ' both paths.
        sMsg = New String(0) {}

        ' Initialize Header Text and Code
        oHeaderKey.Code = paEngineCtrl(0).Last_CodeValue_ToString()
        oHeaderKey.Text = paEngineCtrl(0).Last_TextValue_ToString()
        oCodeKey = New VSCubeKey(StringCipher.zd("", 61769), "")

        With oHeader

            .Group(0).Key.Code = oHeaderKey.Code
            .Group(1).Key.Code = pMeasure.CalcCode
            .Group(2).Key.Code = oCodeKey.Code
            ' The calc sits in group 1 here, hence group index 1.
            .ApplyDuplicatedCalc(pMeasure, 1)

            ' Initialize operator
            sOp = pMeasure.Operat
            ' SUM and AVG are compared exactly against the untrimmed operator, so a different case
            ' or surrounding spaces get no color.
            If sOp = "SUM" OrElse sOp = "AVG" Then
                .Calc.Style.BackColor = Color.FromArgb(-5576961)
            End If

        End With

        sMsg(0) = oCodeKey.Text

        If piAxis.Dimension = eCubeDimension.Column AndAlso ColumnLevels(2).IsMeasure Then

            ' Decode the Calculation Label Source Code
            sSeg = pMeasure.Get_CalcName_2Segments()

            With oHeader
                .Group(0).Key.Text = oHeaderKey.Text
                .Group(1).Key.BuildText(psLabelText, oHeaderKey.Code, pMeasure, sSeg(0), sMsg)
                .Group(2).Key.BuildText(psLabelText, oHeaderKey.Code, pMeasure, sSeg(1), sMsg)
            End With

            ' Only the group-1 level is tracked here, and the outer heading is always
            ' paEngineCtrl(0).Index, not its Last_Index. A new group-1 text, or none stored yet,
            ' opens a sub-heading; a repeated one joins paEngineCtrl(1).Last_Index.
            If paEngineCtrl(1).Last_Index = -1 OrElse paEngineCtrl(1).Last_CodeValue <> oHeader.Group(1).Key.Text Then
                paEngineCtrl(1).Last_Index = piAxis.ApplyColumnSpansWithOther(oHeader, paEngineCtrl(0).Index, -1)
                paEngineCtrl(1).Last_CodeValue = oHeader.Group(1).Key.Text
                Exit Sub
            End If

            piAxis.ApplyColumnSpansWithOther(oHeader, paEngineCtrl(0).Index, paEngineCtrl(1).Last_Index)
            Exit Sub

        End If

        ' On the row path the header is placed under paEngineCtrl(0).Index before its texts are
        ' set.
        piAxis.ApplyRowSpans(oHeader, paEngineCtrl(0).Index, True)

        With oHeader
            .Group(0).Key.Text = oHeaderKey.Text
            .Group(1).Key.BuildText(psLabelText, oHeaderKey.Code, pMeasure, pMeasure.CalcName, sMsg)
            .Group(2).Key.Text = ""

            ' Set the Calculation Label Tooltip
            If pMeasure.UpFieldName.ToUpper() = piAxis.ReportFieldName Then
                ' Only the calc's field name is upper-cased before the comparison; ReportFieldName
                ' is compared as it stands. When they match, the tooltip is the label alone;
                ' otherwise it is the level-1 long name, a tab, then the label.
                .Group(1).ToolTipText = .Group(1).Key.GetLabel(eCubeTitleDisplay.CodeAndName, False, "messages")
            Else
                .Group(1).ToolTipText = piAxis.Level(1).LongName + vbTab + oHeader(1).Key.GetLabel(eCubeTitleDisplay.CodeAndName, False, "messages")
            End If
        End With
    End Sub

#End Region

#Region " Total Header "

    ''' <summary>
    ''' Builds a total header. Group 0 takes the current level-0 code and text from paEngineCtrl(0),
    ''' group 1 takes the calc code with psOperator passed to BuildText, and group 2 takes the
    ''' parent's level-2 key. Placement follows BuildDetailHeader: under paEngineCtrl(0).Index, with
    ''' paEngineCtrl(1) tracking the last group-1 text on a column axis whose third level is a
    ''' measure.
    ''' </summary>
    Private Sub BuildTotalHeader(ByRef piAxis As VSCubeAxis, ByVal psOperator As String, ByVal paEngineCtrl() As VSCubeEngineController, ByVal pCalc As VSCubeCalc, _
                                 ByVal piParent As VSCubeHeader)

        Dim sMsg As String()
        Dim oMeasure As VSCubeMeasure

        Dim oLevel1Key As VSCubeKey
        Dim oLevel2Key As VSCubeKey

        Dim oHeader As New VSCubeHeader(piAxis)

        oLevel1Key = New VSCubeKey()
        oLevel2Key = New VSCubeKey()
        sMsg = New String() {}

        oLevel1Key.Code = paEngineCtrl(0).Last_CodeValue_ToString()
        oLevel1Key.Text = paEngineCtrl(0).Last_TextValue_ToString()
        ' The level-2 key is the parent's, so the total stays tied to the parent's level-2 member.
        oLevel2Key = piParent.Group(2).Key

        With oHeader

            ' Set Header Key Code for the table unique reference.
            .Group(0).Key.Code = oLevel1Key.Code
            .Group(1).Key.Code = pCalc.CalcCode
            .Group(2).Key.Code = oLevel2Key.Code
            .ApplyDuplicatedCalc(pCalc, 1)

            ' Set Style according to Measure
            If piAxis.Level(0).IsMeasure Then
                ' Level 0 is tested before level 2, so level 0 wins when both are measures; level
                ' 1 holds the calc itself here and is not tested.
                oMeasure = FindMeasure(oLevel1Key.Code)
                oHeader.ApplyMeasureStyle(oMeasure, 0, pCalc.StyleMustBeDuplicated)
            ElseIf piAxis.Level(2).IsMeasure Then
                oMeasure = FindMeasure(oLevel2Key.Code)
                oHeader.ApplyMeasureStyle(oMeasure, 2, pCalc.StyleMustBeDuplicated)
            End If

            ' Only the second operand codes are set here, both to the parent's level-2 code;
            ' OperandCode1 of each operand is not written.
            .Calc.OperandA.OperandCode2 = oLevel2Key.Code
            .Calc.OperandB.OperandCode2 = oLevel2Key.Code

            .SourceIndex = piParent.Index

        End With

        If piAxis.Dimension = eCubeDimension.Column AndAlso ColumnLevels(2).IsMeasure Then

            sMsg = New String() {}

            With oHeader
                .Group(0).Key.Text = oLevel1Key.Text
                .Group(1).Key.BuildText(psOperator, oLevel1Key.Code, pCalc, pCalc.CalcName, sMsg)
                ' Group 2 copies the parent's text, while group 1's text decides the merge below.
                .Group(2).Key.Text = piParent.Group(2).Key.Text
            End With

            ' Same rule as in BuildDetailHeader: a new group-1 text opens a sub-heading under
            ' paEngineCtrl(0).Index, and a repeated one joins paEngineCtrl(1).Last_Index.
            If paEngineCtrl(1).Last_Index = -1 OrElse paEngineCtrl(1).Last_CodeValue <> oHeader.Group(1).Key.Text Then
                paEngineCtrl(1).Last_Index = piAxis.ApplyColumnSpansWithOther(oHeader, paEngineCtrl(0).Index, -1)
                paEngineCtrl(1).Last_CodeValue = oHeader.Group(1).Key.Text
                Exit Sub
            End If

            piAxis.ApplyColumnSpansWithOther(oHeader, paEngineCtrl(0).Index, paEngineCtrl(1).Last_Index)
            Exit Sub

        End If

        ' The row-path message is one slot holding the generic text of the parent's level-2 key.
        sMsg = New String(0) {}
        sMsg(0) = oLevel2Key.GenericText

        piAxis.ApplyRowSpans(oHeader, paEngineCtrl(0).Index, True)

        With oHeader
            .Group(0).Key.Text = oLevel1Key.Text
            .Group(1).Key.BuildText(psOperator, oLevel1Key.Code, pCalc, pCalc.CalcName, sMsg)
            .Group(2).Key.Text = ""

            If pCalc.UpFieldName.ToUpper() = piAxis.ReportFieldName Then
                ' Same tooltip rule as in BuildDetailHeader: the label alone when the upper-cased
                ' field name matches ReportFieldName, otherwise the level-1 long name, a fixed
                ' separator and the label.
                .Group(1).ToolTipText = .Group(1).Key.GetLabel(eCubeTitleDisplay.CodeAndName, False, StringCipher.zd("", 57934))
            Else
                .Group(1).ToolTipText = piAxis.Level(1).LongName + StringCipher.zd("", 59703) + oHeader(1).Key.GetLabel(eCubeTitleDisplay.CodeAndName, False, StringCipher.zd("", 57934))
            End If
        End With
    End Sub

#End Region

#Region " Ranking, Sort Keys "

    ' Highlight the first Ranking Calculation of the Axis
    Private Function HighlightRankedCalcs(ByVal piGroup As Integer) As Integer
        ' Scans _calcs in order and stops at the first ranking calc (Operat exactly RANK) whose
        ' upper-cased field name equals the column axis's ReportFieldName. That calc's style is
        ' colored, and a header is added to _columnAxis with the calc in group piGroup. Returns 1
        ' when such a calc is found, 0 otherwise.
        Dim iCount As Integer = 0
        Dim oCalc As VSCubeCalc
        Dim oHeader As VSCubeHeader

        For iCalc As Integer = 0 To _calcs.Count - 1

            oCalc = _calcs(iCalc)
            If oCalc.UpFieldName.ToUpper() = _columnAxis.ReportFieldName AndAlso oCalc.IsRanking Then

                ' The color is written to the calc object held in _calcs, so it stays on it after
                ' this call. It is set before ApplyDuplicatedCalc receives the calc.
                oCalc.Style.BackColor = Color.FromArgb(-135483)

                oHeader = New VSCubeHeader(_columnAxis)
                oHeader.ApplyDuplicatedCalc(oCalc, piGroup)

                ' A piGroup of 0 puts the calc in group 0 with header spans, and 1 puts it in
                ' group 1 with row spans and no parent. Any other value puts it in group 2 with
                ' row spans and no outer headings.
                Select Case piGroup
                    Case 0
                        oHeader.Group(0).Key.Code = oCalc.CalcCode
                        oHeader.Group(0).Key.Text = oCalc.CalcName
                        oHeader.Group(1).Key.Code = StringCipher.zd("", 58265)
                        oHeader.Group(2).Key.Code = StringCipher.zd("", 58265)
                        _columnAxis.ApplyHeaderSpans(oHeader, True)

                    Case 1
                        oHeader.Group(0).Key.Code = ""
                        oHeader.Group(1).Key.Code = oCalc.CalcCode
                        oHeader.Group(1).Key.Text = oCalc.CalcName
                        oHeader.Group(2).Key.Code = StringCipher.zd("", 58265)
                        _columnAxis.ApplyRowSpans(oHeader, -1, True)

                    Case Else
                        oHeader.Group(0).Key.Code = ""
                        oHeader.Group(1).Key.Code = ""
                        oHeader.Group(2).Key.Code = oCalc.CalcCode
                        oHeader.Group(2).Key.Text = oCalc.CalcName
                        _columnAxis.ApplyRowSpansWithOther(oHeader, -1, -1)
                End Select

                oHeader.Group(piGroup).ToolTipText = oCalc.CalcName
                iCount += 1
                ' Only the first match is handled, so the count never goes above 1.
                Exit For

            End If

        Next

        Return iCount
    End Function

    Private Sub RefreshSortFilter()
        ' Only level 2 gets the sort expression appended; levels 0 and 1 are not touched.
        _axisLevels(2).AppendSortExpression(_sortExpression)
    End Sub

    ' Build the Sort Keys of each Axis Level from the Base Date
    Private Function TryBuildSortKeys() As Boolean
        ' For each of the three axis levels with at least one non-empty sort value, each of its
        ' three sort keys gets as code the part that BaseDate.Extract_DatePart extracts from
        ' BaseDate.BaseYearDate. SortDataColumnKey then joins the three codes with a fixed
        ' separator. Levels whose three sort values are all empty keep their previous keys, and
        ' the same sDatePart variable is handed to every extraction.
        Dim sDatePart As String = ""

        For iLevel As Integer = 0 To 2

            If _axisLevels(iLevel).SortValue(0).Length > 0 OrElse _
               _axisLevels(iLevel).SortValue(1).Length > 0 OrElse _
               _axisLevels(iLevel).SortValue(2).Length > 0 Then

                For iKey As Integer = 0 To 2
                    _axisLevels(iLevel).SortKey(iKey).Code = BaseDate.Extract_DatePart(BaseDate.BaseYearDate, _axisLevels(iLevel).SortValue(iKey), sDatePart)
                Next

                _axisLevels(iLevel).SortDataColumnKey = _axisLevels(iLevel).SortKey(0).Code & StringCipher.zd("", 59484) & _
                                                        _axisLevels(iLevel).SortKey(1).Code & StringCipher.zd("", 59484) & _
                                                        _axisLevels(iLevel).SortKey(2).Code
            End If

        Next

        ' The result is True on every path, so callers cannot tell from it whether any level was
        ' built.
        Return True
    End Function

#End Region

#End Region

End Class
