' A text-box cell for a custom grid that recolours, decorates and toggles itself. Paint takes a
' copy of the cell style and lets the grid adjust it. For columns set to CellDefine it takes the
' back colour from the bound data. It then draws the copy outline, the drop-position line and the
' frozen-column separator on top of the base painting. Clicks cycle the value through the column's
' list or flip a Boolean column. SetValue wraps each write in the grid's Modification_Cellule and
' Valide_Modification calls. The cell assumes its grid is a VSDataGridView and its column a
' VSDataGridViewColumn, since both are reached through DirectCast.
Imports System.ComponentModel

Public Class VsDataGridViewCell
    Inherits DataGridViewTextBoxCell

    Private _ImageList As ImageList
    ''' <summary>
    ''' Set on the first click after the cell is entered and cleared again by OnEnter and OnLeave.
    ''' </summary>
    Private _Clicked As Boolean
    ''' <summary>
    ''' When True, Paint draws the dashed blue outline chosen by _BorderStyle.
    ''' </summary>
    Private _Copied As Boolean = False
    Private _Type_Copy As eDataGridViewTypeSelection
    Private _CopyReference As Boolean = False
    ''' <summary>
    ''' Bit flags for the dashed copy outline: 1 right, 2 top, 4 left, 8 bottom; for example 6 draws
    ''' only the top and left edges.
    ''' </summary>
    Private _BorderStyle As Integer
    Private _ImageSup As Object = Nothing
    Private _TextSup As Object = Nothing
    Private _InhibeRupture As Boolean = False

    Public Sub New()
        ' A cell that has just been constructed has no column yet, so the image list is left empty
        ' here and read from the column later by the ImageList getter.
        If (OwningColumn Is Nothing) Then
            _Clicked = False
            Exit Sub
        End If
        _ImageList = OwningColumn.ListeImage
        _Clicked = False
    End Sub

    Public ReadOnly Property VsDataGridView() As VSDataGridView
        Get
            ' Returns Nothing while the cell is not in a grid and throws if the grid is of another
            ' type.
            Return DirectCast(DataGridView, VSDataGridView)
        End Get
    End Property

    Public Property ImageList() As ImageList
        Get
            ' Once the cell belongs to a column, every read replaces the cached list with the
            ' column's, so a value given through the setter does not survive.
            If (OwningColumn IsNot Nothing) Then
                _ImageList = OwningColumn.ListeImage
            End If
            Return _ImageList
        End Get
        Set(ByVal value As ImageList)
            _ImageList = value
        End Set
    End Property

    Public Shadows ReadOnly Property OwningColumn() As VSDataGridViewColumn
        Get
            ' Shadows rather than overrides, so code holding a plain DataGridViewCell reference
            ' still gets the base column.
            Return DirectCast(MyBase.OwningColumn, VSDataGridViewColumn)
        End Get
    End Property

    Public ReadOnly Property Clicked() As Boolean
        Get
            Return _Clicked
        End Get
    End Property

    Public Property Copied() As Boolean
        Get
            Return _Copied
        End Get
        Set(ByVal value As Boolean)
            _Copied = value
            ' Turning Copied on also raises CopyReference, but turning it off leaves CopyReference
            ' set until it is cleared on its own.
            If (value) Then
                _CopyReference = True
            End If
            ' Invalidation repaints the outline immediately and only happens while the cell is
            ' attached to a grid.
            If (VsDataGridView Is Nothing) Then Exit Property
            VsDataGridView.InvalidateCell(Me)
        End Set
    End Property

    Public Property Type_Copy() As eDataGridViewTypeSelection
        Get
            Return _Type_Copy
        End Get
        Set(ByVal value As eDataGridViewTypeSelection)
            _Type_Copy = value
        End Set
    End Property

    Public Property CopyReference() As Boolean
        Get
            Return _CopyReference
        End Get
        Set(ByVal value As Boolean)
            _CopyReference = value
        End Set
    End Property

    Public Property ImageSup() As Image
        Get
            Return CType(_ImageSup, Image)
        End Get
        Set(ByVal value As Image)
            _ImageSup = value
        End Set
    End Property

    Public Property TextSup() As String
        Get
            Return CType(_TextSup, String)
        End Get
        Set(ByVal value As String)
            _TextSup = value
        End Set
    End Property

    Public Overloads Property Selected() As Boolean
        Get
            Return MyBase.Selected
        End Get
        Set(ByVal value As Boolean)
            ' Selection changes are ignored for cells that are not visible.
            If (Not Visible) Then Exit Property
            MyBase.Selected = value
        End Set
    End Property

    Public Property CopyBorderStyle() As Integer
        Get
            Return _BorderStyle
        End Get
        Set(ByVal value As Integer)
            _BorderStyle = value
        End Set
    End Property

    Protected Overrides Sub Paint(ByVal graphics As System.Drawing.Graphics, _
                                ByVal clipBounds As System.Drawing.Rectangle, _
                                ByVal cellBounds As System.Drawing.Rectangle, _
                                ByVal rowIndex As Integer, _
                                ByVal cellState As System.Windows.Forms.DataGridViewElementStates, _
                                ByVal value As Object, _
                                ByVal formattedValue As Object, _
                                ByVal errorText As String, _
                                ByVal cellStyle As System.Windows.Forms.DataGridViewCellStyle, _
                                ByVal advancedBorderStyle As System.Windows.Forms.DataGridViewAdvancedBorderStyle, _
                                ByVal paintParts As System.Windows.Forms.DataGridViewPaintParts)
        ' The style is copied so that the colour changes below affect only this paint and never
        ' the shared style passed in.
        Dim cs As New DataGridViewCellStyle(cellStyle)
        ' Selected cells start from the grid's default selection colours before getCellFormat and
        ' the data-driven colour below can change them.
        If (Selected) Then
            cs.BackColor = VsDataGridView.DefaultCellStyle.SelectionBackColor
            cs.ForeColor = VsDataGridView.DefaultCellStyle.SelectionForeColor
        End If
        ' getCellFormat runs before the CellDefine lookup, so a back colour it sets is overridden
        ' whenever a data colour is found.
        VsDataGridView.getCellFormat(Me, ColumnIndex, rowIndex, value, cs, advancedBorderStyle, cellState)
        If (OwningColumn.BackgroundColorType = VSDataGridViewBackGroundColorType.CellDefine) Then
            Dim val As Object = Nothing
            Dim cl As Color
            ' The Column reference reads this cell's own value through the grid, which goes
            ' through GetValue and can therefore come from a relation.
            If (OwningColumn.BackgroundColorReference = VSDataGridViewBackGroundColorReference.Column) Then
                val = DataGridView.Rows(rowIndex).Cells(ColumnIndex).Value
            ElseIf (VsDataGridView.Datasource.GetType Is GetType(DataView) OrElse VsDataGridView.Datasource.GetType.BaseType Is GetType(DataView)) Then
                If (CType(VsDataGridView.Datasource, DataView).Table.Columns.Contains(OwningColumn.BackgroundColorFieldReference)) Then
                    If (OwningColumn.BackGroundColorRelationReference.Trim.Length > 0) Then
                        Dim rowParent As DataRow = CType(VsDataGridView.Datasource, DataView).Item(rowIndex).Row.GetParentRow(OwningColumn.BackGroundColorRelationReference)
                        If (rowParent IsNot Nothing) Then val = rowParent(OwningColumn.BackgroundColorFieldReference)
                    Else
                        val = CType(VsDataGridView.Datasource, DataView).Item(rowIndex)(OwningColumn.BackgroundColorFieldReference)
                    End If
                    val = CType(VsDataGridView.Datasource, DataView).Item(rowIndex)(OwningColumn.BackgroundColorFieldReference)
                Else
                    ' A missing colour column gives White rather than leaving the current colour.
                    val = Color.White
                End If
            ElseIf (VsDataGridView.Datasource.GetType Is GetType(DataTable) OrElse VsDataGridView.Datasource.GetType.BaseType Is GetType(DataTable)) Then
                If (CType(VsDataGridView.Datasource, DataTable).Columns.Contains(OwningColumn.BackgroundColorFieldReference)) Then
                    val = CType(VsDataGridView.Datasource, DataTable).Rows(rowIndex)(OwningColumn.BackgroundColorFieldReference)
                Else
                    val = Color.White
                End If
            ElseIf (VsDataGridView.Datasource.GetType Is GetType(DataSet) OrElse VsDataGridView.Datasource.GetType.BaseType Is GetType(DataSet)) Then
                ' For a DataSet the table is chosen by the grid's DataMember, and rowIndex indexes
                ' that table's rows directly.
                If (CType(VsDataGridView.Datasource, DataSet).Tables(VsDataGridView.DataMember).Columns.Contains(OwningColumn.BackgroundColorFieldReference)) Then
                    If (OwningColumn.BackGroundColorRelationReference.Trim.Length > 0) Then
                        ' If the relation or the parent row is missing, val stays Nothing and no
                        ' colour is applied.
                        If (CType(VsDataGridView.Datasource, DataSet).Tables(VsDataGridView.DataMember).ParentRelations(OwningColumn.BackGroundColorRelationReference) IsNot Nothing) Then
                            Dim rowParent As DataRow = CType(VsDataGridView.Datasource, DataSet).Tables(VsDataGridView.DataMember).Rows(rowIndex).GetParentRow(OwningColumn.BackGroundColorRelationReference)
                            If (rowParent IsNot Nothing) Then val = rowParent(OwningColumn.BackgroundColorFieldReference)
                        End If
                    Else
                        val = CType(DataGridView.DataSource, DataSet).Tables(DataGridView.DataMember).Rows(rowIndex)(OwningColumn.BackgroundColorFieldReference)
                    End If
                Else
                    val = Color.White
                End If
            End If
            ' Integer, Decimal and Int64 values are converted to an Integer ARGB value. An Int64
            ' outside the Int32 range makes the conversion throw. Strings are treated as colour
            ' names. Any other type leaves cl empty, so the back colour is kept.
            If (val IsNot Nothing) Then
                Select Case val.GetType
                    Case GetType(Integer), GetType(Decimal), GetType(Int32), GetType(Int64)
                        cl = Color.FromArgb(CType(val, Integer))
                    Case GetType(String)
                        cl = Color.FromName(CType(val, String))
                End Select

                If (Not cl.IsEmpty) Then
                    ' A value stored without an alpha byte would paint invisibly. For example,
                    ' 0x00FF0000 has alpha 0 and is made opaque red here.
                    If (cl.A = 0) Then cl = Color.FromArgb(255, cl)
                    cs.BackColor = cl
                End If
            End If
            val = Nothing
        End If
        ' The base paints text and background with the adjusted style, and every decoration after
        ' this call is drawn on top of it.
        MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, value, formattedValue, errorText, cs, advancedBorderStyle, paintParts)
        If (_Copied) Then
            Dim pC As New Pen(Brushes.Blue)
            pC.DashStyle = Drawing2D.DashStyle.Dash
            ' Shrinking by one pixel on each side keeps the dashed lines inside the grid lines.
            ' Because cellBounds is a local copy, the later drop and frozen lines of a copied cell
            ' also use the shrunken bounds.
            cellBounds.Inflate(-1, -1)
            If ((_BorderStyle And 1) > 0) Then graphics.DrawLine(pC, New Point(cellBounds.Right, cellBounds.Top), _
                                                                    New Point(cellBounds.Right, cellBounds.Bottom))
            If ((_BorderStyle And 2) > 0) Then graphics.DrawLine(pC, New Point(cellBounds.Right, cellBounds.Top), _
                                                                    New Point(cellBounds.Left, cellBounds.Top))
            If ((_BorderStyle And 4) > 0) Then graphics.DrawLine(pC, New Point(cellBounds.Left, cellBounds.Top), _
                                                                    New Point(cellBounds.Left, cellBounds.Bottom))
            If ((_BorderStyle And 8) > 0) Then graphics.DrawLine(pC, New Point(cellBounds.Right, cellBounds.Bottom), _
                                                                    New Point(cellBounds.Left, cellBounds.Bottom))
            ' The copy reference cell is marked with a filled 5-pixel green triangle whose points
            ' are (Right-5, Top), (Right, Top) and (Right, Top+5).
            If _CopyReference Then
                Using op As New System.Drawing.Drawing2D.GraphicsPath
                    op.AddPolygon(New Point() {New Point(cellBounds.Right - 5, cellBounds.Top), New Point(cellBounds.Right, cellBounds.Top), _
                                    New Point(cellBounds.Right, cellBounds.Top + 5), New Point(cellBounds.Right - 5, cellBounds.Top)})
                    graphics.FillPath(Brushes.Green, op)
                End Using
            End If
            pC.Dispose()
            pC = Nothing
        End If

        ' RowMove_RowIndex is the drag target row. A before drop draws a 2-pixel line at the row's
        ' top edge and an after drop draws one at its bottom edge.
        If (rowIndex = VsDataGridView.RowMove_RowIndex) Then
            If (VsDataGridView.RowMove_Before) Then
                Using lp As New Pen(VsDataGridView.DropBeforeLineColor, 2)
                    graphics.DrawLine(lp, cellBounds.Left, cellBounds.Top - 1, cellBounds.Right, cellBounds.Top - 1)
                End Using
            Else
                Using lp As New Pen(VsDataGridView.DropAfterLineColor, 2)
                    graphics.DrawLine(lp, cellBounds.Left, cellBounds.Bottom - 1, cellBounds.Right, cellBounds.Bottom - 1)
                End Using
            End If
        ElseIf ((rowIndex = DataGridView.RowCount - 1) AndAlso (VsDataGridView.RowMove_RowIndex = rowIndex + 1)) Then
            If (VsDataGridView.RowMove_Before) Then
                Using lp As New Pen(VsDataGridView.DropBeforeLineColor, 2)
                    graphics.DrawLine(lp, cellBounds.Left, cellBounds.Bottom - 1, cellBounds.Right, cellBounds.Bottom - 1)
                End Using
            Else
                Using lp As New Pen(VsDataGridView.DropAfterLineColor, 2)
                    graphics.DrawLine(lp, cellBounds.Left, cellBounds.Bottom - 1, cellBounds.Right, cellBounds.Bottom - 1)
                End Using
            End If
        End If


        ' The separator is drawn on a frozen column only when the next visible column is not
        ' frozen, so it appears at the right edge of the last frozen column alone.
        If (VsDataGridView.ShowFrozenSeparationLine AndAlso (VsDataGridView.Columns(ColumnIndex).Frozen)) Then
            Dim colN As VSDataGridViewColumn = VsDataGridView.Columns.GetNextVisibleColumn(ColumnIndex)
            If (colN IsNot Nothing AndAlso (Not colN.Frozen)) Then
                Using pN As New Pen(VsDataGridView.FrozenSeparationLineColor, VsDataGridView.FrozenSeparationLineWidth)
                    graphics.DrawLine(pN, cellBounds.Right - 1, cellBounds.Top, cellBounds.Right - 1, cellBounds.Bottom)
                End Using
            End If
        End If

        If (cs IsNot Nothing) Then cs = Nothing
    End Sub

    Public Sub Bascule()
        ' ReadOnly also reflects the owning row, so cells in a read-only row never toggle.
        If ([ReadOnly]) Then Exit Sub
        ' A toggle happens when this cell is selected and not editing, or in full-row selection
        ' when the current row is selected and its cell in this column is not editing.
        If ((Selected AndAlso Not IsInEditMode) OrElse _
                (VsDataGridView.SelectionMode = DataGridViewSelectionMode.FullRowSelect AndAlso Not VsDataGridView.CurrentRow Is Nothing AndAlso _
                    VsDataGridView.CurrentRow.Selected AndAlso Not VsDataGridView.CurrentRow.Cells(OwningColumn.Index).IsInEditMode)) Then
            If (Not OwningColumn.Bascule) Then Exit Sub
            ' With a list, FindIndexList locates the current value, GetNextIndexList gives the
            ' next index, and that entry's Code is converted to the cell's ValueType before it is
            ' stored.
            If (OwningColumn.List IsNot Nothing AndAlso OwningColumn.List.Count > 0) Then
                ' A RowIndex of -1 marks a shared cell, which has no row of its own, so the
                ' current row's cell in this column is read and written instead.
                If (RowIndex = -1) Then
                    Dim index As Integer = OwningColumn.FindIndexList(VsDataGridView.CurrentRow.Cells(OwningColumn.Index).Value)
                    index = OwningColumn.GetNextIndexList(index)
                    VsDataGridView.CurrentRow.Cells(OwningColumn.Index).Value = Convert.ChangeType(OwningColumn.List.Item(index).Code, ValueType)
                Else
                    Dim index As Integer = OwningColumn.FindIndexList(Me.Value)
                    index = OwningColumn.GetNextIndexList(index)
                    Me.Value = Convert.ChangeType(OwningColumn.List.Item(index).Code, ValueType)
                End If
            Else
                If (OwningColumn.ColumnType = eTextBoxColumnType.Boolean) Then
                    If (RowIndex = -1) Then
                        ' Not is applied to an Object value, so the flip depends on late binding.
                        ' Both branches write to the current row's cell.
                        VsDataGridView.CurrentRow.Cells(OwningColumn.Index).Value = Not VsDataGridView.CurrentRow.Cells(OwningColumn.Index).Value
                    Else
                        VsDataGridView.CurrentRow.Cells(OwningColumn.Index).Value = Not Me.Value
                    End If
                End If
            End If
            ' Marking the current cell dirty lets the grid treat the toggled value as an
            ' uncommitted edit.
            VsDataGridView.NotifyCurrentCellDirty(True)
        End If
    End Sub

    Protected Overrides Sub OnClick(ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        ' While the grid is suspended the click is swallowed entirely: no toggle, no _Clicked flag
        ' and no base click handling.
        If VsDataGridView.Suspended Then Exit Sub
        ' The toggle runs before _Clicked is set, so the first click on an already selected cell
        ' changes its value.
        Bascule()
        If (Not _Clicked) Then _Clicked = True
        MyBase.OnClick(e)
    End Sub

    Protected Overrides Function GetFormattedValue(ByVal value As Object, ByVal rowIndex As Integer, ByRef cellStyle As DataGridViewCellStyle, ByVal valueTypeConverter As System.ComponentModel.TypeConverter, ByVal formattedValueTypeConverter As System.ComponentModel.TypeConverter, ByVal context As DataGridViewDataErrorContexts) As Object
        ' Both paths return the raw value, so the base formatting conversion is never applied.
        If (OwningColumn.RelationActive) Then Return value
        Return value
    End Function

    Protected Overrides Function GetValue(ByVal rowIndex As Integer) As Object
        Select Case rowIndex
            ' A shared row has no data of its own, so no value is returned for it.
            Case -1
                Return Nothing
            Case Else
                ' With an active relation the value comes from the related rows of the bound item
                ' instead of the cell's stored value.
                If (OwningColumn.RelationActive) Then Return GetValeurRelation(rowIndex) Else Return MyBase.GetValue(rowIndex)
        End Select
    End Function

    Protected Overrides Sub OnLeave(ByVal rowIndex As Integer, ByVal throughMouseClick As Boolean)
        _Clicked = False
        ' Leaving the cell clears both the click flag and _InhibeRupture.
        _InhibeRupture = False
        MyBase.OnLeave(rowIndex, throughMouseClick)
    End Sub

    Protected Overrides Sub OnEnter(ByVal rowIndex As Integer, ByVal throughMouseClick As Boolean)
        _Clicked = False
        MyBase.OnEnter(rowIndex, throughMouseClick)
    End Sub

    Protected Overrides Function SetValue(ByVal rowIndex As Integer, ByVal value As Object) As Boolean
        ' Modification_Cellule runs before the base write and Valide_Modification after it. During
        ' a paste neither is called.
        If (Not VsDataGridView Is Nothing AndAlso Not VsDataGridView.PasteInProgress) Then VsDataGridView.Modification_Cellule(Me)
        Dim ret As Boolean = CType(MyBase.SetValue(rowIndex, value), Boolean)
        If (VsDataGridView IsNot Nothing) Then
            If (Not VsDataGridView.PasteInProgress) Then VsDataGridView.Valide_Modification()
        End If
        Return ret
    End Function

    Public Overrides Property [ReadOnly]() As Boolean
        Get
            ' Reading OwningRow can fail, for example on a shared cell; the exception is swallowed
            ' and the cell's own ReadOnly setting is used.
            Try
                If (OwningRow.ReadOnly) Then Return True
            Catch ex As Exception
            End Try
            Return MyBase.ReadOnly
        End Get
        Set(ByVal value As Boolean)
            MyBase.ReadOnly = value
        End Set
    End Property

    Private Function GetValeurRelation(ByVal rowIndex As Integer) As Object
        GetValeurRelation = Nothing
        Try
            Dim row As DataGridViewRow = VsDataGridView.Item(rowIndex)
            ' Unbound rows give Nothing.
            If (row.DataBoundItem IsNot Nothing) Then
                With OwningColumn
                    Dim val As String = .RelationName
                    Dim colR As String = .ColumnRelationName
                    ' GetChildRows is a late-bound call on the bound item, and the result is then
                    ' indexed by the column's ColumnRelationName.
                    Dim childRows As Object = row.DataBoundItem.GetChildRows(val)
                    GetValeurRelation = childRows(colR)

                End With
            End If
        Catch ex As Exception
            ' Any failure in the lookup shows this marker text as the cell value instead of
            ' raising an error.
            GetValeurRelation = "*ERREUR*"
        End Try
    End Function

End Class
