Imports ReflexClient

Partial Public Class VSCube

    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Rows from _dataTable filtered by SortText and ordered by _sortExpression are grouped on
    ''' three level fields, compared with the previous row. An identical row is skipped. When only
    ''' level 2 changes, a leaf header is added. When level 1 changes, level-1 totals are added
    ''' before the new header. When level 0 changes, level-1 then level-0 totals are added before a
    ''' new top header. Returns False only when CheckHeaderLimit refuses.
    ''' </summary>
    Private Function BuildHeaderRows(ByRef OtherAxis As VSCubeAxis, ByVal iAxisBaseLevels() As VSCubeAxisLevel, ByVal bPrintOtherRow As Boolean) As Boolean

        ' There is one controller per level, 0 to 2, each holding the last code and text, a header
        ' count, a header index and the break and limit flags.
        Dim iEngCtrls(2) As VSCubeEngineController

        Dim rRowSelect As DataRow

        Dim oNewHeader As VSCubeHeader

        Dim bFirstLine As Boolean
        Dim bFirstHeaderCol As Boolean

        Dim iHeaderPosi As Integer
        Dim iHCol As Integer
        Dim iNextValue As Integer
        Dim iHeaderPositiveCount As Integer

        iHeaderPosi = 0

        For iNextValue = 0 To 2
            iEngCtrls(iNextValue) = New VSCubeEngineController()
        Next

        bFirstLine = True
        bFirstHeaderCol = True


        ' With a TopRows limit on level 0, bFirstHeaderCol is False, so CheckHeaderLimit never
        ' asks for confirmation and goes straight to the processing-step path.
        If Me._axisLevels(0).TopRows > 0 Then
            bFirstHeaderCol = False
        End If

        ' The position grows by the number of columns per header when the other axis is Column,
        ' otherwise by 1. For example, 20 columns and 5 headers give 100.
        iHeaderPositiveCount = IIf(OtherAxis.Dimension = Common.eCubeDimension.Column, Me._columnAxis.Count, 1)

        ' This value is only passed on to RaiseProcessingStep as the step when the limit is
        ' passed.
        iNextValue = IIf(OtherAxis.Dimension = Common.eCubeDimension.Column, 65, 55)


        ' The per-level HeaderMax caps are set only when bPrintOtherRow is True and the level has
        ' TopRows above zero.
        If bPrintOtherRow Then
            For iHCol = 0 To 2
                If iAxisBaseLevels(iHCol).TopRows > 0 Then
                    iEngCtrls(iHCol).HeaderMax = iAxisBaseLevels(iHCol).TopRows
                End If
            Next
        End If

        For Each rRowSelect In Me._dataTable.Select(Me.SortText, Me._sortExpression)

            oNewHeader = Nothing

            ' A row whose three level values all match the previous row adds nothing. Its last
            ' values would be unchanged, so the bookkeeping at the end is skipped too.
            If (Not bFirstLine) AndAlso IsSameValue(iEngCtrls(0).Last_CodeValue, rRowSelect(iAxisBaseLevels(0).FieldName)) AndAlso IsSameValue(iEngCtrls(1).Last_CodeValue, rRowSelect(iAxisBaseLevels(1).FieldName)) AndAlso IsSameValue(iEngCtrls(2).Last_CodeValue, rRowSelect(iAxisBaseLevels(2).FieldName)) Then
                Continue For
            End If

            If (Not bFirstLine) AndAlso IsSameValue(iEngCtrls(0).Last_CodeValue, rRowSelect(iAxisBaseLevels(0).FieldName)) Then


                ' Once level 1 refuses a header, every later row of the same level-0 group is
                ' ignored until level 0 changes and the flag is reset.
                If Not iEngCtrls(1).TopRows_atteint Then


                    If IsSameValue(iEngCtrls(1).Last_CodeValue, rRowSelect(iAxisBaseLevels(1).FieldName)) Then


                        ' Only level 2 changed, so a leaf header is added under the current
                        ' level-0 and level-1 headers if the level-2 controller allows it.
                        If iEngCtrls(2).CanAddHeader Then

                            If Not CheckHeaderLimit(OtherAxis, iHeaderPosi, bFirstHeaderCol, iNextValue) Then
                                Return False
                            End If


                            oNewHeader = CreateHeader(OtherAxis, iAxisBaseLevels, rRowSelect)
                            OtherAxis.ApplyRowSpansWithOther(oNewHeader, iEngCtrls(0).Index, iEngCtrls(1).Index)
                            ' The break flags are cleared so that totals are added when the next
                            ' break of levels 0 and 1 occurs.
                            iEngCtrls(0).calculs_rupture_faits = False
                            iEngCtrls(1).calculs_rupture_faits = False

                            If oNewHeader.Visible Then
                                iEngCtrls(2).HeaderCount += 1
                            End If

                            iHeaderPosi += iHeaderPositiveCount

                        End If


                    Else
                        'nouvelle rupture last

                        iHCol = AddLevelOneRows(OtherAxis, iAxisBaseLevels(1).FieldName, iEngCtrls, bPrintOtherRow)
                        ' AddLevelOneRows returns how many calculations it built, and the position
                        ' advances by that count times the per-header step.
                        iEngCtrls(1).calculs_rupture_faits = True
                        iHeaderPosi += iHeaderPositiveCount * iHCol

                        If iEngCtrls(1).CanAddHeader Then

                            If Not CheckHeaderLimit(OtherAxis, iHeaderPosi, bFirstHeaderCol, iNextValue) Then
                                Return False
                            End If

                            oNewHeader = CreateHeader(OtherAxis, iAxisBaseLevels, rRowSelect)
                            ' The new level-1 header's index is kept for the span calls of the
                            ' level-2 headers under it.
                            iEngCtrls(1).Index = OtherAxis.ApplyRowSpans(oNewHeader, iEngCtrls(0).Index, False)
                            iEngCtrls(0).calculs_rupture_faits = False
                            iEngCtrls(1).calculs_rupture_faits = False

                            If oNewHeader.Visible Then
                                iEngCtrls(1).HeaderCount += 1
                                ' A visible new level-1 header starts its level-2 count at 1. An
                                ' invisible one sets it to 0, which later makes AddLevelOneRows
                                ' add nothing.
                                iEngCtrls(2).HeaderCount = 1
                            Else
                                iEngCtrls(2).HeaderCount = 0
                            End If

                            iHeaderPosi += iHeaderPositiveCount


                        Else
                            ' When the level-1 controller refuses, TopRows_atteint stops this
                            ' level-0 group from taking more rows.
                            iEngCtrls(1).TopRows_atteint = True
                        End If


                    End If

                End If
            Else

                ' The first line has no previous group to close. Otherwise level-1 totals, if
                ' still pending, come before level-0 totals, so inner totals precede outer ones.
                If Not bFirstLine Then

                    'calcul de l'ancienne rupture
                    If Not iEngCtrls(1).calculs_rupture_faits Then
                        iHCol = AddLevelOneRows(OtherAxis, iAxisBaseLevels(1).FieldName, iEngCtrls, bPrintOtherRow)
                        iEngCtrls(1).calculs_rupture_faits = True
                        iHeaderPosi += iHeaderPositiveCount * iHCol
                    End If

                    iHCol = AddLevelZeroRows(OtherAxis, iAxisBaseLevels(0).FieldName, iEngCtrls, bPrintOtherRow)
                    iEngCtrls(0).calculs_rupture_faits = True
                    iHeaderPosi += iHeaderPositiveCount * iHCol

                End If


                ' When level 0 refuses a new header, the loop stops. The totals after the loop are
                ' still added for the last group.
                If iEngCtrls(0).CanAddHeader Then

                    If Not CheckHeaderLimit(OtherAxis, iHeaderPosi, bFirstHeaderCol, iNextValue) Then
                        Return False
                    End If

                    oNewHeader = CreateHeader(OtherAxis, iAxisBaseLevels, rRowSelect)
                    iEngCtrls(0).Index = OtherAxis.ApplyHeaderSpans(oNewHeader, False)
                    ' The level-1 index starts at the new level-0 header's index until a level-1
                    ' header replaces it.
                    iEngCtrls(1).Index = iEngCtrls(0).Index

                    If oNewHeader.Visible Then
                        iEngCtrls(0).HeaderCount += 1
                        iEngCtrls(1).HeaderCount = 1
                        iEngCtrls(2).HeaderCount = 1
                    Else
                        iEngCtrls(1).HeaderCount = 0
                        iEngCtrls(2).HeaderCount = 0
                    End If

                Else
                    Exit For
                End If


                iEngCtrls(0).calculs_rupture_faits = False
                iEngCtrls(1).calculs_rupture_faits = False
                ' A new level-0 group resets both break flags and the level-1 limit flag.
                iEngCtrls(1).TopRows_atteint = False
                iHeaderPosi += iHeaderPositiveCount
            End If

            ' These values are recorded after every row that is not skipped. They drive the
            ' comparisons above and the GroupName matching in AddLevelZeroRows and
            ' AddLevelOneRows.
            iEngCtrls(0).Last_CodeValue = rRowSelect(iAxisBaseLevels(0).FieldName)
            iEngCtrls(1).Last_CodeValue = rRowSelect(iAxisBaseLevels(1).FieldName)
            iEngCtrls(2).Last_CodeValue = rRowSelect(iAxisBaseLevels(2).FieldName)

            ' When a header was created, its group texts are reused; otherwise the texts are
            ' computed from the row.
            If oNewHeader IsNot Nothing Then
                iEngCtrls(0).Last_TextValue = oNewHeader.Group(0).Key.Text
                iEngCtrls(1).Last_TextValue = oNewHeader.Group(1).Key.Text
            Else
                iEngCtrls(0).Last_TextValue = GetDisplayTextFromRow(rRowSelect, iAxisBaseLevels(0))
                iEngCtrls(1).Last_TextValue = GetDisplayTextFromRow(rRowSelect, iAxisBaseLevels(1))
            End If

            bFirstLine = False
        Next

        ' Totals still open for the last group are added only if at least one row was read, so an
        ' empty selection adds no totals at all.
        If Not bFirstLine Then
            If Not iEngCtrls(1).calculs_rupture_faits Then
                iHCol = AddLevelOneRows(OtherAxis, iAxisBaseLevels(1).FieldName, iEngCtrls, bPrintOtherRow)
            End If

            If Not iEngCtrls(0).calculs_rupture_faits Then
                iHCol = AddLevelZeroRows(OtherAxis, iAxisBaseLevels(0).FieldName, iEngCtrls, bPrintOtherRow)
            End If

            'calcul pour totalisation
            AddCalculatedRows(OtherAxis, iEngCtrls, bPrintOtherRow)

        End If

        Me._rowAxis.OtherRowVisible = True
        Return True

    End Function

    ''' <summary>
    ''' Returns True while iHeaderPosi is at most MaxRowCount. The first overflow with bAskConfirm
    ''' asks ConfirmBuild, and acceptance clears the caller's flag by reference. Later overflows
    ''' raise a processing step, and continuing resets iHeaderPosi to 0, so with MaxRowCount 1000 a
    ''' step is raised after about every further 1000.
    ''' </summary>
    Private Function CheckHeaderLimit(ByRef OtherAxis As VSCubeAxis, ByRef iHeaderPosi As Integer, ByRef bAskConfirm As Boolean, ByVal iStepValue As Integer) As Boolean

        If iHeaderPosi <= Me.MaxRowCount Then
            Return True
        End If

        If bAskConfirm Then

            ' BuildState depends on the other axis's dimension and is reset to 0 once the build is
            ' confirmed.
            Me.BuildState = IIf(OtherAxis.Dimension = Common.eCubeDimension.Column, 8, 7)

            If Not ConfirmBuild(Me.BuildState) Then
                Return False
            End If

            Me.BuildState = 0
            bAskConfirm = False

        ElseIf RaiseProcessingStep(iStepValue, Me.RowFilter, True) Then
            iHeaderPosi = 0

        Else
            Return False

        End If

        Return True

    End Function

    ''' <summary>
    ''' Level codes are taken from the row with trailing spaces removed; a DBNull leaves the code
    ''' unset. Measure levels get no text or tooltip.
    ''' </summary>
    Private Function CreateHeader(ByRef OtherAxis As VSCubeAxis, ByVal iAxisBaseLevels() As VSCubeAxisLevel, ByVal rRowSelect As System.Data.DataRow) As VSCubeHeader

        Dim i As Integer
        Dim oNewHeader As New VSCubeHeader(OtherAxis)
        Dim oMeasure As VSCubeMeasure

        oNewHeader.ScoreVisible = Me.IsLoaded

        For i = OtherAxis.FirstLevelndex To 2
            If Not IsDBNull(rRowSelect(iAxisBaseLevels(i).FieldName)) Then
                oNewHeader(i).Key.Code = CStr(rRowSelect(iAxisBaseLevels(i).FieldName)).TrimEnd()
            End If


            If Not iAxisBaseLevels(i).IsMeasure Then
                oNewHeader(i).Key.Text = GetDisplayTextFromRow(rRowSelect, iAxisBaseLevels(i))
                ' The tooltip is the level's long name, then a new line, then the key's code
                ' label.
                oNewHeader(i).ToolTipText = iAxisBaseLevels(i).LongName & vbNewLine & oNewHeader(i).Key.GetLabel(Common.eCubeTitleDisplay.Code, False, "_")
            End If

        Next

        ' Only the first non-measure level from FirstLevelndex is looked up as a measure, because
        ' of the Exit For. A calculated measure also refreshes the header's calc.
        If Me._dimension <> Common.eCubeDimension.None Then

            For i = OtherAxis.FirstLevelndex To 2
                If iAxisBaseLevels(i).IsMeasure = False Then
                    oMeasure = FindMeasure(oNewHeader(i).Key.Code)

                    oNewHeader.ApplyMeasure(oMeasure, i)
                    If oMeasure.IsCalc Then
                        oNewHeader.RefreshCalc(oMeasure.Calc, i)
                    End If


                    Exit For
                End If

            Next


        End If

        Select Case Me._dimension

            Case Common.eCubeDimension.None


                ' With no dimension, only headers on a Row other axis copy the style and score of
                ' the first measure.
                If OtherAxis.Dimension = Common.eCubeDimension.Row Then
                    oNewHeader.CopyMeasureStyleAndScore(Me._measures(0))
                End If

        End Select


        Return oNewHeader

    End Function

    ''' <summary>
    ''' Adds the grand-total rows: calcs whose UpFieldName, upper-cased, equals
    ''' OtherAxis.ReportFieldName. Ranking calcs are skipped. With bPrintOtherRow, Sum and Calc are
    ''' skipped when level 0 allows no more other rows. Returns the number of calcs used, not the
    ''' number of headers built.
    ''' </summary>
    Private Function AddCalculatedRows(ByRef OtherAxis As VSCubeAxis, ByVal iEngCtrls() As VSCubeEngineController, ByVal bPrintOtherRow As Boolean) As Integer

        Dim Calc As VSCubeCalc
        Dim iHPosi As Integer


        ' The last indexes of levels 0 and 1 are reset to -1 before any total is built.
        iEngCtrls(0).Last_Index = -1
        iEngCtrls(1).Last_Index = -1

        For Each Calc In Me._calcs

            If Calc.UpFieldName.ToUpper <> OtherAxis.ReportFieldName Then
                Continue For
            End If

            If Calc.IsRanking Then
                Continue For
            End If

            If Calc.Operat = "Sum" OrElse Calc.Operat = "Calc" Then

                If bPrintOtherRow Then
                    If Not iEngCtrls(0).CanAddOtherRow() Then
                        Continue For
                    End If
                End If

            End If

            If Calc.MustBeDuplicated Then
                ' A duplicated calc gets one sort header for each index that the other axis lists
                ' for level 0.
                For Each iPosi In OtherAxis.Get_HeaderIndexList_ToDuplicate(0)
                    Me.BuildSortHeader(OtherAxis, iEngCtrls, Calc, OtherAxis.Headers(iPosi))
                Next

            Else
                Me.BuildHeaderRow(OtherAxis, iEngCtrls, Calc)
            End If


            iHPosi += 1

        Next

        Return iHPosi

    End Function

    ''' <summary>
    ''' Adds level-0 break totals: calcs on this field whose GroupName0 is empty or equals the code
    ''' of the level-0 group being closed. The Sum/Calc check uses the level-1 controller. Returns
    ''' the number of calcs used, which the caller multiplies by the per-header step.
    ''' </summary>
    Private Function AddLevelZeroRows(ByRef OtherAxis As VSCubeAxis, ByVal strFieldName As String, ByVal iEngCtrls() As VSCubeEngineController, ByVal bPrintOtherRow As Boolean) As Integer

        Dim Calc As VSCubeCalc
        Dim strOldValue As String
        Dim iNextIndexCalc As Integer
        Dim iHCol As Integer


        strOldValue = ""
        iEngCtrls(0).Last_Index = -1
        iEngCtrls(1).Last_Index = -1
        strFieldName = strFieldName.ToUpper
        ' The code of the group being closed is the level-0 last code recorded before the new
        ' row's values were stored.
        strOldValue = iEngCtrls(0).Last_CodeValue_ToString()

        For iNextIndexCalc = 0 To Me._calcs.Count - 1

            Calc = Me._calcs(iNextIndexCalc)

            If Calc.UpFieldName.ToUpper <> strFieldName Then
                Continue For
            End If

            If Calc.GroupName0.Length <> 0 AndAlso Calc.GroupName0 <> strOldValue Then
                Continue For
            End If

            If Calc.IsRanking Then
                Continue For
            End If


            If Calc.Operat = "Sum" OrElse Calc.Operat = "Calc" Then

                If bPrintOtherRow Then
                    If Not iEngCtrls(1).CanAddOtherRow() Then
                        Continue For
                    End If
                End If

            End If

            If Calc.MustBeDuplicated Then
                Dim l As List(Of Integer)
                ' A duplicated calc gets one total header for each index that the other axis lists
                ' for level 1.
                l = OtherAxis.Get_HeaderIndexList_ToDuplicate(1)
                For Each iPosi In l
                    Me.BuildTotalHeader(OtherAxis, strFieldName, iEngCtrls, Calc, OtherAxis.Headers(iPosi))
                Next

            Else

                Me.BuildDetailHeader(OtherAxis, strFieldName, iEngCtrls, Calc)

            End If

            iHCol += 1

        Next

        Return iHCol

    End Function

    ''' <summary>
    ''' Adds level-1 break totals for calcs on this field, where GroupName0 and GroupName1, when
    ''' set, must equal the last codes of levels 0 and 1. The Sum/Calc check uses the level-2
    ''' controller. Every matching calc goes through BuildSubDetailHeader.
    ''' </summary>
    Private Function AddLevelOneRows(ByRef OtherAxis As VSCubeAxis, ByVal strFieldName As String, ByVal iEngCtrls() As VSCubeEngineController, ByVal bPrintOtherRow As Boolean) As Integer

        Dim Calc As VSCubeCalc
        Dim strValue1, strValue2 As String
        Dim iNextIndexCalc As Integer
        Dim iHCount As Integer


        strValue1 = ""
        strValue2 = ""

        ' A level-1 group with no visible level-2 header gets no totals, and 0 is returned.
        If iEngCtrls(2).HeaderCount = 0 Then
            Return 0
        End If

        strFieldName = strFieldName.ToUpper
        strValue1 = iEngCtrls(0).Last_CodeValue_ToString()
        strValue2 = iEngCtrls(1).Last_CodeValue_ToString()

        For iNextIndexCalc = 0 To Me._calcs.Count - 1

            Calc = Me._calcs(iNextIndexCalc)

            If Calc.UpFieldName.ToUpper <> strFieldName Then
                Continue For
            End If

            If Calc.GroupName0.Length <> 0 AndAlso Calc.GroupName0 <> strValue1 Then
                Continue For
            End If

            If Calc.GroupName1.Length <> 0 AndAlso Calc.GroupName1 <> strValue2 Then
                Continue For
            End If

            If Calc.IsRanking Then
                Continue For
            End If

            If Calc.Operat = "Sum" OrElse Calc.Operat = "Calc" Then

                If bPrintOtherRow Then
                    If Not iEngCtrls(2).CanAddOtherRow() Then
                        Continue For
                    End If
                End If

            End If

            Me.BuildSubDetailHeader(OtherAxis, strFieldName, iEngCtrls, Calc)

            iHCount += 1

        Next

        Return iHCount

    End Function

End Class
