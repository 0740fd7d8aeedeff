' Mouse, drag and keyboard handling for the grid. OnMouseDown hit-tests each press and then does
' several things: it sets the current cell, updates the _selectedRows multi-selection around
' _anchorRow, and raises the click events. For a left press it also arms a drag by storing
' _dragRectangle and a VSGridDragEventArgs. OnMouseMove starts DoDragDrop once the held left
' button leaves that rectangle, and otherwise manages the column header tooltip.
' OnQueryContinueDrag, OnDragOver and OnDragDrop then cancel, accept or finish the drag:
' header-to-header drops reorder columns, and other drops raise DragDrop with source and target
' arguments. _dragPending, set on press, decides whether OnMouseUp lets the base grid see the
' release.
Partial Public Class VSDataGrid
    Inherits DataGrid
    ''' <summary>
    ''' Shadows the inherited Control.DragDrop event and is raised only from OnDragDrop, with the
    ''' drag source arguments first and the drop target arguments second.
    ''' </summary>
    Public Shadows Event DragDrop As VSGridDragEventHandler
    Public Event ColumnMoved As VSGridColumnMovedEventHandler


    Public Delegate Sub BackgroundDoubleClickEventHandler()

    Public Delegate Sub SelectionChangedEventHandler()

    ''' <summary>
    ''' Every press first clears the armed drag so a rectangle left from an earlier press can never
    ''' start a drag; only left and right buttons get custom handling.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim sel As String
        _dragRectangle = Rectangle.Empty
        _dragEventArgs = Nothing
        If e.Button = MouseButtons.Left Or e.Button = MouseButtons.Right Then
            Dim info As DataGrid.HitTestInfo = Me.HitTest(e.X, e.Y)
            Select Case info.Type
                Case DataGrid.HitTestType.Cell
                    SetLastColumn(info.Column)
                    ' True here means OnMouseUp will not pass the release to the base grid.
                    Me._dragPending = True
                    ' Clears the grid's own highlight before selecting just the clicked row, so
                    ' the base grid shows one row while multi-selection lives in _selectedRows.
                    Me.ResetSelection()
                    Me.CurrentCell = New DataGridCell(info.Row, info.Column)
                    MyBase.Select(info.Row)
                    ' Runs before any _selectedRows(info.Row) access below.
                    EnsureRowCapacity(info.Row)
                    If e.Button = MouseButtons.Left Then

                        If e.Clicks = 2 Then
                            ' A double-click only moves the anchor and raises DoubleClick; it arms
                            ' no drag and does not touch _selectedRows.
                            Me._anchorRow = info.Row

                            If DoubleClickEvent IsNot Nothing Then
                                DoubleClickEvent.Invoke(Me, New VSCellPositionEventArgs(info.Row, info.Column, e.X, e.Y))
                            End If

                        ElseIf e.Clicks = 1 Then
                            If Me._multiSelect Then
                                ' Ctrl toggles the clicked row and leaves every other row as it
                                ' was.
                                If (Control.ModifierKeys And Keys.Control) = Keys.Control Then
                                    _selectedRows(info.Row) = Not _selectedRows(info.Row)
                                ElseIf (Control.ModifierKeys And Keys.Shift) = Keys.Shift AndAlso Me._anchorRow > -1 Then
                                    ' Shift marks the inclusive range from the anchor to the
                                    ' clicked row without clearing rows outside it, e.g. anchor 2
                                    ' and click 5 marks 2..5, while anchor 3 and click 0 walks
                                    ' 3,2,1,0 with Step -1; when anchor equals the row, the Else
                                    ' loop runs once.
                                    If _anchorRow < info.Row Then
                                        For ig As Integer = _anchorRow To info.Row
                                            _selectedRows(ig) = True
                                        Next
                                    Else
                                        For ig As Integer = _anchorRow To info.Row Step -1
                                            _selectedRows(ig) = True
                                        Next
                                    End If
                                    ' Only the Shift path repaints here.
                                    Invalidate()
                                Else
                                    ' A plain click leaves exactly one row selected.
                                    UnSelectAllRows()
                                    _selectedRows(info.Row) = True
                                End If
                            End If
                            ' The drag rectangle is centred on the press point, e.g. a 4x4
                            ' _dragSize at (100,50) gives a rectangle from (98,48); a drag starts
                            ' only after the pointer leaves it.
                            Me._dragRectangle = New Rectangle(New Point(CInt(e.X - Me._dragSize.Width / 2), _
                                                             CInt(e.Y - Me._dragSize.Height / 2)), Me._dragSize)
                            ' DBNull becomes an empty string so the drag payload always carries
                            ' text.
                            If IsDBNull(MyBase.Item(info.Row, info.Column)) Then
                                sel = ""
                            Else
                                sel = MyBase.Item(info.Row, info.Column).ToString
                            End If

                            Me._dragEventArgs = New VSGridDragEventArgs(Me, info.Row, info.Column, _
                                                             info.Type, sel)
                            ' The anchor moves after the Shift range is applied, so the next
                            ' Shift-click extends from this row.
                            Me._anchorRow = info.Row

                            ' On cells, the base handler runs only for a single left click.
                            MyBase.OnMouseDown(e)

                            If LeftClickEvent IsNot Nothing Then
                                LeftClickEvent.Invoke(Me, New VSCellPositionEventArgs(info.Row, info.Column, e.X, e.Y))
                            End If
                            If SelectionChangedEvent IsNot Nothing Then
                                SelectionChangedEvent.Invoke()
                            End If
                        End If
                    ElseIf e.Button = MouseButtons.Right Then
                        If e.Clicks = 1 Then
                            If Me._multiSelect Then
                                ' A right-click on an unselected row replaces the selection; on an
                                ' already selected row the existing multi-selection is kept.
                                If _selectedRows(info.Row) = False Then
                                    UnSelectAllRows()
                                    _selectedRows(info.Row) = True
                                End If
                            End If
                            ' Right-clicks never arm a drag, since _dragRectangle stays empty.
                            Me._anchorRow = info.Row
                            If RightClickEvent IsNot Nothing Then
                                RightClickEvent.Invoke(Me, New VSCellPositionEventArgs(info.Row, info.Column, e.X, e.Y))
                            End If
                            If SelectionChangedEvent IsNot Nothing Then
                                SelectionChangedEvent.Invoke()
                            End If
                        End If
                    End If
                Case DataGrid.HitTestType.ColumnHeader
                    SetLastColumn(info.Column)
                    ' A single left click on a header arms a drag with empty text, which
                    ' OnDragDrop uses to reorder columns.
                    If e.Button = MouseButtons.Left And e.Clicks = 1 Then
                        Me._dragRectangle = New Rectangle(New Point(CInt(e.X - Me._dragSize.Width / 2), _
                                                         CInt(e.Y - Me._dragSize.Height / 2)), Me._dragSize)
                        Me._dragEventArgs = New VSGridDragEventArgs(Me, info.Row, info.Column, _
                                                         info.Type, "")

                        ' Field Sorting
                        If TableStyles(0).GridColumnStyles(info.Column).GetType Is GetType(VSDataGridJoinTextBoxColumn) Then
                            ' A join column is sorted on a computed column named "Relation.Field"
                            ' with the expression Parent(Relation).Field, added once. For relation
                            ' R and field Name, the first click sorts "R.Name", the next "R.Name
                            ' DESC", then ascending again. The DESC test checks the whole Sort
                            ' string.
                            Dim joinCol As VSDataGridJoinTextBoxColumn
                            joinCol = DirectCast(TableStyles(0).GridColumnStyles(info.Column), VSDataGridJoinTextBoxColumn)
                            ' Only a DataView source is sorted; any other source just gets its
                            ' column styles reset.
                            If DataSource.GetType Is GetType(DataView) Then
                                Dim theView As DataView = DirectCast(DataSource, DataView)
                                If theView.Table.Columns(joinCol.RelationName & "." & joinCol.ParentField.ColumnName) Is Nothing Then
                                    theView.Table.Columns.Add(joinCol.RelationName & "." & joinCol.ParentField.ColumnName, _
                                                       joinCol.ParentField.DataType, _
                                                       "Parent(" & joinCol.RelationName & ")." & joinCol.ParentField.ColumnName)
                                End If
                                If theView.Sort.Contains(joinCol.RelationName & "." & joinCol.ParentField.ColumnName) = True Then
                                    If Not theView.Sort.Contains("DESC") Then
                                        theView.Sort = joinCol.RelationName & "." & joinCol.ParentField.ColumnName & " DESC"
                                    Else
                                        theView.Sort = joinCol.RelationName & "." & joinCol.ParentField.ColumnName
                                    End If
                                Else
                                    theView.Sort = joinCol.RelationName & "." & joinCol.ParentField.ColumnName
                                End If

                            End If
                            ResetColumnStyles()
                            ' Leaving here skips the header click event, the _dragPending reset
                            ' and the base handler, so the base grid does no header handling of
                            ' its own for this click.
                            Exit Sub
                        End If

                        If ColumnHeaderLeftClickEvent IsNot Nothing Then
                            ColumnHeaderLeftClickEvent.Invoke(Me, New VSCellPositionEventArgs(info.Row, info.Column, e.X, e.Y))
                        End If
                    ElseIf e.Button = MouseButtons.Right And e.Clicks = 1 Then
                        If ColumnHeaderRightClickEvent IsNot Nothing Then
                            ColumnHeaderRightClickEvent.Invoke(Me, New VSCellPositionEventArgs(info.Row, info.Column, e.X, e.Y))
                        End If
                    End If
                    ' Header presses let the release reach the base grid.
                    _dragPending = False
                    MyBase.OnMouseDown(e)
                Case DataGrid.HitTestType.None
                    SetLastColumn(-1)
                    ' Background double-clicks and right-clicks bypass the base handler and also
                    ' block the matching mouse-up.
                    If e.Button = MouseButtons.Left And e.Clicks = 2 Then
                        _dragPending = True
                        If BackgroundDoubleClickEvent IsNot Nothing Then
                            BackgroundDoubleClickEvent.Invoke()
                        End If
                    ElseIf e.Button = MouseButtons.Right And e.Clicks = 1 Then
                        _dragPending = True
                        If BackgroundRightClickEvent IsNot Nothing Then
                            BackgroundRightClickEvent.Invoke(Me, New VSCellPositionEventArgs(info.Row, info.Column, e.X, e.Y))
                        End If
                    Else
                        _dragPending = False
                        MyBase.OnMouseDown(e)
                    End If
                ' Other hit areas, such as row headers, are left entirely to the base grid.
                Case Else
                    SetLastColumn(-1)
                    _dragPending = False
                    MyBase.OnMouseDown(e)
            End Select
        Else
            ' Other buttons, such as the middle button, are left entirely to the base grid.
            _dragPending = False
            MyBase.OnMouseDown(e)
        End If
    End Sub

    ''' <summary>
    ''' Drag state is always cleared on release, so moving afterwards with no button held cannot
    ''' start a drag.
    ''' </summary>
    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        If _dragPending = False Then
            MyBase.OnMouseUp(e)
        End If
        _dragRectangle = Rectangle.Empty
        _dragEventArgs = Nothing
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)

        ' Handles Mouse Moving in Grid

        If (e.Button And MouseButtons.Left) = MouseButtons.Left Then
            ' An empty rectangle means no drag is armed.
            If Me._dragRectangle <> Rectangle.Empty Then
                If Me._dragRectangle.Contains(e.X, e.Y) = False Then
                    ' The working-area origin is stored as the offset OnQueryContinueDrag
                    ' subtracts from the pointer position.
                    Me._dragOrigin = SystemInformation.WorkingArea.Location
                    ' The payload is the VSGridDragEventArgs object itself, which is what
                    ' OnDragOver and OnDragDrop test for by type.
                    Me.DoDragDrop(Me._dragEventArgs, DragDropEffects.All)
                End If
            End If

            ' While the left button is held, the header tooltip is hidden and no new one is shown.
            If _headerToolTip.Active = True Then
                _headerToolTip.Hide(Me)
                _toolTipColumnIndex = -1
            End If
            Exit Sub
        End If

        If _showColumnHeaderToolTip = False Then
            Exit Sub
        End If
        Dim ht As DataGrid.HitTestInfo = Me.HitTest(e.X, e.Y)
        If ht.Type = DataGrid.HitTestType.ColumnHeader Then

            ' Staying on the same header column does not re-show the tooltip on every move.
            If ht.Column = _toolTipColumnIndex Then
                Return
            End If
            ' The index is recorded before the lookup, so if the lookup or Show throws, the empty
            ' Catch swallows it and the same column is not retried until the pointer leaves it.
            Try
                _toolTipColumnIndex = ht.Column
                Dim gcs As DataGridColumnStyle
                gcs = Me.TableStyles(0).GridColumnStyles(ht.Column)
                Me._headerToolTip.Show(gcs.HeaderText, Me, e.X + 5, e.Y)
            Catch
            End Try
        Else
            If Me._headerToolTip.Active = True Then
                Me._headerToolTip.Hide(Me)
                _toolTipColumnIndex = -1
            End If
        End If

    End Sub

    ''' <summary>
    ''' Gives the grid focus and selects row 0.
    ''' </summary>
    Public Sub SetFocus()
        Me.Focus()
        Me.Select(0)
    End Sub

    ''' <summary>
    ''' Runs on LostFocus and hides any visible header tooltip.
    ''' </summary>
    Private Sub HideHeaderTipOnTimer(ByVal sender As Object, ByVal e As EventArgs) Handles Me.LostFocus
        If _headerToolTip.Active = True Then
            _headerToolTip.Hide(Me)
            _toolTipColumnIndex = -1
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Cancels the drag once the pointer, shifted by _dragOrigin, falls outside the form's desktop
    ''' bounds. With a working area at (0,0) this compares the raw screen position. Cancelling also
    ''' disarms the drag state.
    ''' </summary>
    Protected Overrides Sub OnQueryContinueDrag(ByVal e As System.Windows.Forms.QueryContinueDragEventArgs)
        MyBase.OnQueryContinueDrag(e)
        Select Case True
            Case Control.MousePosition.X - Me._dragOrigin.X < Me.FindForm.DesktopBounds.Left _
            Or Control.MousePosition.X - Me._dragOrigin.X > Me.FindForm.DesktopBounds.Right _
            Or Control.MousePosition.Y - Me._dragOrigin.Y < Me.FindForm.DesktopBounds.Top _
            Or Control.MousePosition.Y - Me._dragOrigin.Y > Me.FindForm.DesktopBounds.Bottom
                e.Action = DragAction.Cancel
                Me._dragRectangle = Rectangle.Empty
                Me._dragEventArgs = Nothing
        End Select
    End Sub

    Protected Overrides Sub OnDragOver(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragOver(e)
        ' Only payloads of type VSGridDragEventArgs are accepted, and only as a Move.
        Select Case e.Data.GetDataPresent(GetType(VSGridDragEventArgs))
            Case True
                e.Effect = DragDropEffects.Move
            Case False
                e.Effect = DragDropEffects.None
        End Select
    End Sub

    Protected Overrides Sub OnDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragDrop(e)
        Select Case e.Data.GetDataPresent(GetType(VSGridDragEventArgs))
            Case True
                Dim ea As VSGridDragEventArgs = _
                                            CType(e.Data.GetData(GetType(VSGridDragEventArgs)), VSGridDragEventArgs)

                Dim ct As DataGrid.HitTestInfo
                Dim cp As Point
                Dim cs As String

                ' e.X and e.Y are screen coordinates, so they are converted before hit-testing.
                cp = Me.PointToClient(New Point(e.X, e.Y))
                ct = Me.HitTest(cp)
                ' A header drop reorders columns only when the drag came from this grid's own
                ' header; any other drop on a header does nothing.
                If ct.Type = DataGrid.HitTestType.ColumnHeader Then
                    If (ea.Grid Is Me) = False Then
                        Exit Sub
                    End If
                    If ea.HitType <> DataGrid.HitTestType.ColumnHeader Then
                        Exit Sub
                    End If
                    MoveColumn(ea.Column, ct.Column, cp.X)
                    Exit Sub
                End If

                If ct.Type = DataGrid.HitTestType.Cell Then
                    If IsDBNull(MyBase.Item(ct.Row, ct.Column)) = False Then
                        cs = MyBase.Item(ct.Row, ct.Column).ToString
                    Else
                        cs = ""
                    End If
                Else
                    cs = ""
                End If
                ' These arguments describe the drop target, with empty text for non-cell areas or
                ' DBNull cells.
                Dim dea As VSGridDragEventArgs = New VSGridDragEventArgs(Me, ct.Row, ct.Column, _
                                                                         ct.Type, cs)

                ' Only a Move effect, as set by OnDragOver, raises DragDrop.
                Select Case e.Effect
                    Case DragDropEffects.Move
                    Case Else
                        Exit Sub
                End Select

                'Raise Drag Receive event ...

                RaiseEvent DragDrop(ea, dea)
            Case Else
                e.Effect = DragDropEffects.None
        End Select
    End Sub

    Private Sub HandleCellEvent(ByVal sender As Object, ByVal cp As VSCellPositionEventArgs)
        ResetColumnStyles()
    End Sub

    Private Sub HandleDataChanged(ByVal sender As Object, ByVal e As EventArgs)
        ResetColumnStyles()
    End Sub

    ''' <summary>
    ''' Navigating between tables clears the row flags so they don't carry over.
    ''' </summary>
    Private Sub HandleNavigated(ByVal sender As Object, ByVal e As System.Windows.Forms.NavigateEventArgs)
        UnSelectAllRows()
    End Sub

    ''' <summary>
    ''' Entering the grid resets the tracked current column to -1.
    ''' </summary>
    Protected Overrides Sub OnEnter(ByVal e As System.EventArgs)
        MyBase.OnEnter(e)
        Me._currentColumn = -1
    End Sub

    ''' <summary>
    ''' Type-ahead runs after the base handling and reacts only to letters, digits, punctuation and
    ''' symbols; spaces and control keys are ignored.
    ''' </summary>
    Protected Overrides Sub OnKeyPress(ByVal kpe As System.Windows.Forms.KeyPressEventArgs)
        MyBase.OnKeyPress(kpe)
        If (Char.IsLetterOrDigit(kpe.KeyChar) _
        Or Char.IsPunctuation(kpe.KeyChar) _
        Or Char.IsSymbol(kpe.KeyChar)) = False Then
            Exit Sub
        End If
        Me.SelectRowStartingWith(kpe.KeyChar)
    End Sub

End Class
