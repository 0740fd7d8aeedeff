' Keeps a Boolean flag per row in _selectedRows, plus an anchor row, and answers queries over
' those flags: first, last, previous and next selected index, and the count. SetRowBrushes reads
' the same flags, together with the grid's current row and the print state, to choose each row's
' state and brushes. CalcAutosize fits the columns of every table style to their content, their
' header text and the width left in the grid. The print overloads all pass into PrintPageContent,
' and InitPrint zeroes the print counters that a print run starts from. EnsureRowCapacity grows
' the flag array.
Imports System.ComponentModel

Partial Public Class VSDataGrid
    Inherits Windows.Forms.DataGrid

#Region " Private members "
#Region " ------------------ RowSelection Private Members "
#End Region


#End Region

#Region " Private members "
#Region " ------------------ RowSelection Private Members "
#End Region
#Region " ------------------ AutoSizeColumnWidth Private Members "
#End Region
#Region " ------------------ InDesignMode Private Members "
#End Region
#End Region

#Region " Shared Methods "

#Region " ------------------ RowSelection Shared Methods "
    ''' <summary>
    ''' Clears every flag and resets the anchor to -1. It repaints only when at least one flag was
    ''' set, but it raises SelectionChanged on every call, even when nothing was selected. The Do
    ''' loop always runs once.
    ''' </summary>
    Public Sub UnSelectAllRows()
        Dim i As Integer
        Dim mStatut As Boolean = False
        Do
            For i = 0 To _selectedRows.GetUpperBound(0)
                If _selectedRows(i) Then
                    _selectedRows(i) = False
                    mStatut = True
                End If
            Next
            _anchorRow = -1
            If mStatut Then
                Invalidate()
            End If
            RaiseEvent SelectionChanged()
            Exit Do
        Loop
    End Sub
    ''' <summary>
    ''' Scans upward and returns the lowest selected index, or -1 when no flag is set. Exit Do
    ''' leaves both the For and the Do loop at the first hit.
    ''' </summary>
    Public Function GetSelection_FirstRowIndex() As Integer
        Dim i As Integer
        Dim mMaxIndex As Integer
        GetSelection_FirstRowIndex = -1
        Do
            If _selectedRows.GetUpperBound(0) > -1 Then
                mMaxIndex = _selectedRows.GetUpperBound(0)
                For i = 0 To mMaxIndex
                    If _selectedRows(i) Then
                        GetSelection_FirstRowIndex = i
                        Exit Do
                    End If
                Next
            End If
            Exit Do
        Loop
    End Function
    ''' <summary>
    ''' Returns -1 when nothing is selected or the array is empty.
    ''' </summary>
    Public Function GetSelection_LastRowIndex() As Integer
        ' Passing upper bound + 1 makes the backward scan start at the last slot. For an empty
        ' array this passes 0, which returns -1 straight away.
        Return GetSelection_PrevRowIndex(_selectedRows.GetUpperBound(0) + 1)
    End Function
    ''' <summary>
    ''' Returns the nearest selected index strictly below Index, or -1. An Index above the array is
    ''' clamped so the scan starts at the last slot. Example: with the upper bound at 4 and rows 1
    ''' and 3 selected, Index 3 checks 2 and then 1 and returns 1.
    ''' </summary>
    Public Function GetSelection_PrevRowIndex(ByVal Index As Integer) As Integer
        Dim i As Integer
        GetSelection_PrevRowIndex = -1
        If Index <= 0 Then
            Exit Function
        End If
        If Index > _selectedRows.GetUpperBound(0) + 1 Then
            Index = _selectedRows.GetUpperBound(0) + 1
        End If
        i = Index - 1
        Do While i >= 0
            If _selectedRows(i) Then
                GetSelection_PrevRowIndex = i
                Exit Function
            Else
                i -= 1
            End If
        Loop
    End Function
    Public Function GetSelection_NextRowIndex(ByVal Index As Integer) As Integer
        Dim i As Integer
        GetSelection_NextRowIndex = -1
        ' An Index of -1 starts the scan at row 0. An Index at or past the upper bound has no
        ' later row, so the method returns -1 without scanning. Example: with the upper bound at 4
        ' and rows 1 and 3 selected, Index 1 checks 2 and then 3 and returns 3.
        Dim mIsFirstIndex As Boolean = (Index >= -1 And Index < _selectedRows.GetUpperBound(0))
        If Not mIsFirstIndex Then
            Exit Function
        End If
        i = Index + 1
        While i <= _selectedRows.GetUpperBound(0)
            If _selectedRows(i) Then
                GetSelection_NextRowIndex = i
                Exit Function
            Else
                i += 1
            End If
        End While
    End Function
    ''' <summary>
    ''' Counts the set flags and returns 0 when the array is empty.
    ''' </summary>
    Public Function GetSelection_Count() As Integer
        Dim i As Integer
        GetSelection_Count = 0
        Do
            If _selectedRows.GetUpperBound(0) > -1 Then
                For i = 0 To _selectedRows.GetUpperBound(0)
                    If _selectedRows(i) Then
                        GetSelection_Count += 1
                    End If
                Next
            End If
            Exit Do
        Loop
    End Function
    ''' <summary>
    ''' The brushes are built on the first call from the colours current at that moment. They are
    ''' not rebuilt after that, because the flag stays set. _alternateBackBrush holds the row
    ''' selection fore colour and serves as the fore brush of selected rows.
    ''' </summary>
    Public Sub SetRowBrushes(ByVal e As VSFormatCellEventArgs)
        If Not _brushesCreated Then
            _currentRowBackBrush = New SolidBrush(SelectionBackColor)
            _selectedRowBackBrush = New SolidBrush(_rowSelectionBackColor)
            _currentRowForeBrush = New SolidBrush(SelectionForeColor)
            _alternateBackBrush = New SolidBrush(_rowSelectionForeColor)
            _alternatingBackBrush = New SolidBrush(AlternatingBackColor)
            _foreBrush = New SolidBrush(MyBase.ForeColor)
            _headerBackBrush = New SolidBrush(MyBase.BackColor)
            _brushesCreated = True
        End If
        ' While printing, every row is drawn as Normal, so the current row and selected rows are
        ' not highlighted on paper. Odd rows get the alternating brush when alternating rows are
        ' on.
        If _printInProgress Then
            e.RowState = eDataGridRowState.Normal
            e.BackBrush = CType(IIf(_alternatingRows AndAlso e.Row Mod 2 = 1, _alternatingBackBrush, _headerBackBrush), Brush)
            e.ForeBrush = _foreBrush
        Else
            ' In table 0 the grid's own current row wins over the selection flags. In child tables
            ' (Table > 0) the anchor row takes that role instead.
            If e.Table = 0 AndAlso MyBase.CurrentRowIndex = e.Row Then
                e.RowState = eDataGridRowState.Current
                e.BackBrush = _currentRowBackBrush
                e.ForeBrush = _currentRowForeBrush
                Exit Sub
            End If
            If e.Table > 0 AndAlso e.Row = _anchorRow Then
                e.RowState = eDataGridRowState.Current
                e.BackBrush = _currentRowBackBrush
                e.ForeBrush = _currentRowForeBrush
                Exit Sub
            End If
            ' Rows that are neither current nor the anchor fall back to MultiRowSelection for the
            ' selected look. Otherwise they get the normal or alternating background.
            If Me.MultiRowSelection(e.Row) Then
                e.RowState = eDataGridRowState.Selected
                e.BackBrush = _selectedRowBackBrush
                e.ForeBrush = _alternateBackBrush
            Else
                e.RowState = eDataGridRowState.Normal
                e.BackBrush = CType(IIf(_alternatingRows AndAlso e.Row Mod 2 = 1, _alternatingBackBrush, _headerBackBrush), Brush)
                e.ForeBrush = _foreBrush
            End If
        End If
    End Sub
#End Region

#End Region
    Public Sub CalcAutosize()
        Dim tableStyle As Windows.Forms.DataGridTableStyle
        Dim tc As Windows.Forms.DataGridColumnStyle
        Dim myc_Autosize_List As List(Of VSDataGridTextBoxColumn)
        Dim myc_Autosize_List_Travail As List(Of VSDataGridTextBoxColumn)
        Dim mAutresize As Boolean
        Dim myc As VSDataGridTextBoxColumn
        Dim mTotalW As Integer = 0
        Dim myFixedColW As Integer = 0
        Dim myAutosizeColW As Integer = 0
        ' Each table style is sized on its own. The running total starts with the row header width
        ' when row headers are shown.
        For Each tableStyle In TableStyles

            myc_Autosize_List = New List(Of VSDataGridTextBoxColumn)

            mTotalW = 0

            myFixedColW = 0
            myAutosizeColW = 0
            mAutresize = True

            If tableStyle.RowHeadersVisible Then
                mTotalW = RowHeaderWidth
            End If

            'CHECK MIN AND MAX WIDTH FIRST
            For Each tc In tableStyle.GridColumnStyles
                If TypeOf (tc) Is VSDataGridTextBoxColumn Then
                    ' Zero-width columns are not raised to MinWidth, so hidden columns stay
                    ' hidden, but every column is capped at MaxWidth. Content sizing turns
                    ' Autosize off, so such a column counts as fixed below. Header sizing runs
                    ' after content sizing, so the header text acts as a lower bound.
                    If (tc.Width > 0) Then
                        If (tc.Width < CType(tc, VSDataGridTextBoxColumn).MinWidth) Then tc.Width = CType(tc, VSDataGridTextBoxColumn).MinWidth
                    End If
                    If (tc.Width > CType(tc, VSDataGridTextBoxColumn).MaxWidth) Then tc.Width = CType(tc, VSDataGridTextBoxColumn).MaxWidth
                    If (CType(tc, VSDataGridTextBoxColumn).AutoSizeToContent) Then
                        CType(tc, VSDataGridTextBoxColumn).Autosize = False
                        AutosizeColumn(CType(tc, VSDataGridTextBoxColumn))
                    End If
                    If (CType(tc, VSDataGridTextBoxColumn).AutoSizeToHeaderText) Then
                        AutosizeColumnHeader(CType(tc, VSDataGridTextBoxColumn))
                    End If
                End If
            Next

            For Each tc In tableStyle.GridColumnStyles
                If TypeOf (tc) Is VSDataGridTextBoxColumn Then 'Should be VSDataGridTextBoxColumn always
                    If CType(tc, VSDataGridTextBoxColumn).Autosize Then
                        myc_Autosize_List.Add(CType(tc, VSDataGridTextBoxColumn))
                    Else
                        mTotalW += tc.Width
                    End If
                Else 'if the column is not a VSDataGridTextBoxColumn, then it is not auto size but add width
                    mTotalW += tc.Width
                End If
            Next

            'WIDTH LEFT FOR THE AUTOSIZE COLUMNS
            myFixedColW = Me.Width - mTotalW - 21

            'CALCULATE EACH AUTOSIZE COLUMN
            Do While mAutresize AndAlso (myc_Autosize_List.Count > 0 AndAlso myFixedColW > 0)
                ' Splits the remaining width evenly. A column whose MinWidth reaches its share is
                ' fixed at MinWidth, its width is taken from the remainder, and it leaves the
                ' list. When that happens the loop runs again with a larger share for the rest.
                ' Example: 300 left for mins 150, 20 and 20 gives shares of 100, then 75, so the
                ' widths end as 150, 75 and 75.
                myAutosizeColW = myFixedColW \ myc_Autosize_List.Count
                myc_Autosize_List_Travail = New List(Of VSDataGridTextBoxColumn)
                myc_Autosize_List_Travail.AddRange(myc_Autosize_List)
                myc_Autosize_List = New List(Of VSDataGridTextBoxColumn)
                mAutresize = False
                For Each myc In myc_Autosize_List_Travail
                    If myc.MinWidth >= myAutosizeColW Then
                        myc.Width = myc.MinWidth
                        myFixedColW -= myc.MinWidth
                        mAutresize = True
                        Continue For
                    Else
                        myc.Width = myAutosizeColW
                    End If
                    myc_Autosize_List.Add(myc)
                Next
            Loop

            ' If the minimum widths used up more than the space left, the columns still in the
            ' list go back to their MinWidth, when it is positive.
            If myc_Autosize_List.Count > 0 AndAlso myFixedColW < 0 Then
                For Each myc In myc_Autosize_List
                    If myc.MinWidth > 0 Then
                        myc.Width = myc.MinWidth
                    End If
                Next
            End If
        Next
    End Sub
    Private Sub AutosizeColumn(ByVal c As VSDataGridTextBoxColumn)
        ' C'est lui qui fait le boulot
        Dim mOldWidth As Integer = c.Width
        Do

            ' Columns of width 0 are left as they are. Otherwise the width is rebuilt from
            ' MinWidth, so it can also shrink.
            If mOldWidth = 0 Then
                Exit Sub
            Else
                Dim myPrefSize As Drawing.Size
                Dim myMinSize As Integer = c.MinWidth
                Dim myWidth As Integer = myMinSize
                Dim rows As Integer = GetRowCount()
                Dim i As Integer = 0
                ' Any exception while reading or measuring a cell ends the scan. The widest width
                ' found so far is still applied, capped at MaxWidth.
                Try
                    For i = 0 To rows - 1
                        Dim myValue As Object = MyBase.Item(i, c.ColumnPosition)
                        If IsDBNull(myValue) Then Continue For
                        myPrefSize = c.GetPrefSize(_graphics, CStr(myValue))
                        If myPrefSize.Width > myWidth Then myWidth = myPrefSize.Width
                    Next
                Catch
                End Try

                If myWidth < c.MaxWidth Then
                    c.Width = myWidth
                Else
                    c.Width = c.MaxWidth
                End If
            End If
            Exit Do
        Loop
    End Sub
    ''' <summary>
    ''' Only ever widens the column to fit its header text, up to MaxWidth. Zero-width columns are
    ''' skipped.
    ''' </summary>
    Private Sub AutosizeColumnHeader(ByVal c As VSDataGridTextBoxColumn)
        Dim mOldWidth As Integer = c.Width
        Dim myPrefSize As Drawing.Size
        Do
            If mOldWidth = 0 Then
                Exit Sub
            End If
            myPrefSize = c.GetPrefSize(_graphics, c.HeaderText)
            If myPrefSize.Width > c.Width Then
                If myPrefSize.Width < c.MaxWidth Then
                    c.Width = myPrefSize.Width
                Else
                    c.Width = c.MaxWidth
                End If
            End If
            Exit Do
        Loop
    End Sub
    Public Sub PrintPage(ByVal e As Printing.PrintPageEventArgs)
        ' The page overloads start at the top-left of the margins and pass 0 lines and True. The
        ' frame overloads take a caller-given location and line limit and pass False. Scale
        ' defaults to 1.
        PrintPageContent(e, New Point(e.MarginBounds.X, e.MarginBounds.Y), 0, True, 1.0F)
    End Sub
    Public Sub PrintFrame(ByVal e As Printing.PrintPageEventArgs, ByVal p_Location As Point, ByVal p_MaxLines As Integer)
        PrintPageContent(e, p_Location, p_MaxLines, False, 1.0F)
    End Sub
    Public Sub PrintPage(ByVal e As Printing.PrintPageEventArgs, ByVal p_Echelle As Single)
        PrintPageContent(e, New Point(e.MarginBounds.X, e.MarginBounds.Y), 0, True, p_Echelle)
    End Sub
    Public Sub PrintFrame(ByVal e As Printing.PrintPageEventArgs, ByVal p_Location As Point, ByVal p_MaxLines As Integer, ByVal p_Echelle As Single)
        PrintPageContent(e, p_Location, p_MaxLines, False, p_Echelle)
    End Sub
    ''' <summary>
    ''' Resets the next row to print and the current page to zero.
    ''' </summary>
    Public Sub InitPrint()
        _nextRowToPrint = 0
        _currentPage = 0
    End Sub

    Public Function GetCurrentTableName() As String
        Dim myCurrencyManager As CurrencyManager
        Dim temp As String = ""


        ' Resolves the list bound through DataSource and DataMember and asks it for its ITypedList
        ' name. If the binding or the cast fails, an empty string is returned.
        Try
            myCurrencyManager = CType(BindingContext(Me.DataSource, Me.DataMember), CurrencyManager)
            temp = CType(myCurrencyManager.List, ITypedList).GetListName(Nothing)
        Catch mEx As Exception
        End Try

        Return temp
    End Function

#Region " Private Methods "

#Region " ------------------ RowSelection Private Methods "

    ''' <summary>
    ''' Grows the array so that pLenght becomes a valid index and never shrinks it. New slots start
    ''' unselected. Example: with the upper bound at 4, a call with 7 adds slots 5 to 7 as False.
    ''' </summary>
    Private Sub EnsureRowCapacity(ByVal pLenght As Integer)
        Dim i As Integer
        Dim myMaxIndex As Integer = _selectedRows.GetUpperBound(0)
        If pLenght > myMaxIndex Then
            ReDim Preserve _selectedRows(pLenght)
            For i = myMaxIndex + 1 To pLenght
                _selectedRows(i) = False
            Next
        End If
    End Sub

#End Region

#End Region

End Class
