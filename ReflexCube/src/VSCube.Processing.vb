Imports ReflexClient.Common

Partial Public Class VSCube
    Inherits UserControl


    ''' <summary>
    ''' Assigns one Font object to the style of column levels 0, 1 and 2, so all three slots share
    ''' it even when the column axis uses fewer levels.
    ''' </summary>
    Public Sub SetColumnAxisFont(ByVal Value As Font)
        Dim i As Integer
        For i = 0 To 2
            ColumnLevels(i).Style.Font = Value
        Next i
    End Sub

#Region "Processing"

    ''' <summary>
    ''' Runs the build as a chain of gated steps, and the first step that returns False ends the
    ''' build with False. A failure before the result table is copied leaves IsBuilt False, so Sort,
    ''' Refresh, UnSelectAll and ClickInBackground ignore the control until a later build succeeds.
    ''' </summary>
    Public Function Build() As Boolean
        'Indicate that cube data is not available
        IsBuilt = False
        ' The other status flags are cleared with IsBuilt so a partial build keeps no earlier
        ' state; IsExpanded must start False because RemoveEmptyRows sets it and the end of this
        ' method reads it.
        HasChanges = False
        IsValid = False
        IsSorted = False
        IsFiltered = False
        IsExpanded = False
        ' BuildState holds 1 while work is in progress; Sort sets it back to 0, and FitLayout
        ' leaves 5 or 6 when a size cap is not confirmed.
        BuildState = 1
        ReservedNoOp("")
        ReservedNoOp("")

        ' The step codes given to RaiseProcessingStep rise from 40 here to 80, and Sort continues
        ' with 82, 85 and 90; a False result cancels the build at that point.
        If Not RaiseProcessingStep(40, SourceFilter, False) Then Return False
        ClearSelection()
        AddDataColumn()
        If Not RaiseProcessingStep(42, "", False) Then Return False
        If Not ValidateAxisLevels() Then Return False
        If Not RaiseProcessingStep(45, "", False) Then Return False
        If Not ApplyMeasureSelection() Then Return False
        PrepareMeasures()
        If Not ValidateSettings() Then Return False
        PrepareAxes()
        If Not RaiseProcessingStep(50, RowFilter, False) Then Return False
        If Not RefreshCube() Then Return False
        If Not ConfirmBuild(0) Then Return False
        ' FitLayout(False) runs before the first UpdateLayout so that axes exceeding 32767 in
        ' width or height get their column or row MaxCount capped and confirmed before the layout
        ' is computed.
        If Not FitLayout(False) Then Return False
        If Not UpdateLayout() Then Return False
        If Not RaiseProcessingStep(70, ColumnFilter, False) Then Return False
        ' BuildResultTable creates the zero-filled rows that AggregateMeasures looks up by their
        ' three group codes; AggregateMeasures stops with a message when such a row is missing, so
        ' this step must come first.
        If Not BuildResultTable() Then Return False
        If Not RaiseProcessingStep(75, "", False) Then Return False
        If Not AggregateMeasures() Then Return False
        ' HideEmptyColumns evaluates totals over _reportTable, so it has to run after
        ' AggregateMeasures has summed the values into the data columns.
        HideEmptyColumns()
        If Not ProcessAxis() Then Return False
        If Not RaiseProcessingStep(77, MeasureFilter, False) Then Return False
        If Not ValidateCalcHeaders() Then Return False
        If Not RaiseProcessingStep(80, "", False) Then Return False
        If Not ApplyHighlightGroups() Then Return False

        'Copy the data result to the canvas
        BuildTable = _reportTable.Copy()

        ' BuildTable now holds the aggregated rows; ImportLookupRows, called from Sort, copies
        ' each row header's row back from it by the same three group codes.
        InitializeCells()

        'Indicate that cube data is available
        IsBuilt = True

        ReservedNoOp("")
        If Not Sort() Then Return False

        ' RemoveEmptyRows sets IsExpanded when the first Sort deletes a row, which triggers this
        ' second Sort; in that pass the same flag makes Sort skip both ApplyColumnDimension and
        ' RemoveEmptyRows.
        If IsExpanded Then
            If Not Sort() Then Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Shows a message and fails when IsBuilt is False, and succeeds without sorting while
    ''' HasChanges is set. Otherwise it rebuilds the sort keys, the cube and the layout from
    ''' _reportTable before setting BuildState back to 0.
    ''' </summary>
    Public Function Sort() As Boolean
        BuildState = 1

        If Not IsBuilt Then
            MsgBox("", MsgBoxStyle.OkOnly)
            Return False
        End If

        ' Pending changes count as success: BuildState returns to 0 and True is returned with the
        ' current layout untouched.
        If HasChanges Then
            ReservedNoOp("")
            BuildState = 0
            Return True
        End If

        ReservedNoOp("")
        If Not RaiseProcessingStep(82, DetailFilter, False) Then Return False

        ' IsBuilt is held False for the rest of the sort, so the selection and refresh methods do
        ' nothing meanwhile, and it remains False if a later step fails.
        IsBuilt = False
        IsSorted = False
        IsFiltered = False
        TryBuildSortKeys()
        If Not ValidateSorting() Then Return False

        If Not RaiseProcessingStep(85, "", False) Then Return False

        _dataTable = _reportTable.Copy()

        If Not BuildCube() Then Return False
        If Not ApplyDimensionLayout() Then Return False
        ' In update mode FitLayout skips the width check and the top-rows exemption, so only the
        ' height limit is re-applied to the sorted layout.
        If Not FitLayout(True) Then Return False
        ApplySortArrows()
        If Not UpdateLayout() Then Return False
        If Not ImportLookupRows() Then Return False
        If Not RaiseProcessingStep(90, "", False) Then Return False
        If Not CheckCalcColumns() Then Return False

        ' When IsExpanded is already set neither step runs; otherwise the column dimension takes
        ' ApplyColumnDimension and any other dimension takes RemoveEmptyRows.
        If Not IsExpanded Then
            If _dimension = eCubeDimension.Column Then
                ApplyColumnDimension()
            Else
                RemoveEmptyRows()
            End If
        End If

        If Not RefreshHighlights() Then Return False
        BuildRowScores()

        IsBuilt = True

        If Not IsValid Then Me.Invalidate()

        ReservedNoOp("")
        BuildState = 0

        Return True

    End Function

    ''' <summary>
    ''' Clears the sorted and filtered flags and requests a repaint through Invalidate when the cube
    ''' is built; otherwise the call does nothing, and the base Refresh is not invoked.
    ''' </summary>
    Public Overrides Sub Refresh()
        If IsBuilt Then
            IsSorted = False
            IsFiltered = False
            Me.Invalidate()
        End If
    End Sub

    Public Sub UnSelectAll()
        If IsBuilt Then
            ClearSelection()
            Me.Invalidate()
        End If
    End Sub

    Public Sub ClickInBackground()
        If IsBuilt Then
            ClearSelection()
            Me.Invalidate()
            ' The handler is copied to a local before the Nothing test, so an unsubscribe between
            ' the test and the call cannot leave a null delegate; the event carries no cell, the
            ' right mouse button and coordinates 0, 0.
            Dim handler As VSCubeCellClicEventHandler = BackgroundClickEvent
            If handler IsNot Nothing Then
                handler.Invoke(Me, New VSCubeCellClicEventArgs(Nothing, MouseButtons.Right, 0, 0))
            End If
        End If
    End Sub

#End Region

#Region "Calc"

    Public Sub AddCalc(ByVal CubeCalc As VSCubeCalc)
        If CubeCalc.Style.Font Is Nothing Then CubeCalc.Style.Font = Me.Font
        _calcs.Add(CubeCalc)
    End Sub

    Public Function ExistsCalc(ByVal p_CalcCode As String) As Boolean
        Dim oCurCalc As VSCubeCalc
        For Each oCurCalc In _calcs
            If oCurCalc.CalcCode = p_CalcCode Then Return True
        Next
        Return False
    End Function

#End Region

#Region "Measures"

    Public Sub AddMeasure(ByVal p_Measure As VSCubeMeasure)

        If p_Measure.IsCalc Then
            If p_Measure.Calc.Style.Font Is Nothing Then p_Measure.Calc.Style.Font = Me.Font
        End If

        If p_Measure.Style.Font Is Nothing Then p_Measure.Style.Font = Me.Font

        _measures.Add(p_Measure)

    End Sub

#End Region

#Region "Debug"

    Public Function GetDebugInfos() As String
        Dim lResult As String = ""
        Dim lMeasure As VSCubeMeasure
        Dim lLine As VSCubeHeader
        Dim lCol As VSCubeHeader
        Dim lLevel As Integer
        Dim lCpt As Integer

        lResult += vbCrLf + vbCrLf + vbCrLf + StrDup(50, "*") + "*" + vbCrLf + "*** Measures ***" + vbCrLf + vbCrLf + vbCrLf

        For Each lMeasure In _measures
            lResult += lMeasure.GetDebugInfos()
        Next

        lResult += vbCrLf + vbCrLf + vbCrLf + StrDup(50, "*") + "*" + vbCrLf + "*** Columns Axis Headers ***" + vbCrLf + vbCrLf + vbCrLf

        ' Levels occupy the last slots of three, so the loop starts at 3 - NbLevels; with two
        ' levels it visits levels 1 and 2, and with one level it visits only level 2.
        For lLevel = 3 - _columnAxis.NbLevels To 2
            lResult += _columnAxis.Level(lLevel).BuildSortDescriptor()
        Next

        For Each lCol In _columnAxis.Headers
            lResult += lCol.GetDebugInfos()
        Next

        lResult += vbCrLf + vbCrLf + vbCrLf + StrDup(50, "*") + "*" + vbCrLf + "*** Line Axis Headers ***" + vbCrLf + vbCrLf + vbCrLf

        For lLevel = 3 - _rowAxis.NbLevels To 2
            lResult += _rowAxis.Level(lLevel).BuildSortDescriptor()
        Next

        lCpt = 0
        For Each lLine In _rowAxis.Headers
            lCpt += 1
            ' The row header dump stops after 100 headers, while measures and column headers are
            ' not limited.
            If lCpt > 100 Then
                lResult += ""
                Exit For
            Else
                lResult += lLine.GetDebugInfos()
            End If
        Next

        Return lResult
    End Function

    Public Function GetDebugMeasureInfos() As String
        Dim lResult As String = ""
        Dim lMeasure As VSCubeMeasure

        lResult = ""

        For Each lMeasure In _measures
            lResult += "Measure:" + lMeasure.Key.Code + ", " + lMeasure.Key.CondensedText
        Next

        Return lResult
    End Function

#End Region

End Class
