Imports System.ComponentModel

''' <summary>
''' Data of a cell or row header being painted, handed to CellFormat and CellHeaderFormating so
''' a handler can change its style.
''' </summary>
Public Class VSDataGridViewCellFormatEventArg
    Inherits EventArgs

    Public Sub New(ByVal p_Cell As VsDataGridViewCell, ByVal p_ColumnIndex As Integer, ByVal p_RowIndex As Integer, ByVal p_Value As Object,
                   ByVal p_CellStyle As DataGridViewCellStyle, ByVal p_AdvancedBorderStyle As DataGridViewAdvancedBorderStyle, ByVal p_CellState As DataGridViewElementStates)
        Cell = p_Cell
        ColumnIndex = p_ColumnIndex
        RowIndex = p_RowIndex
        Value = p_Value
        CellStyle = p_CellStyle
        AdvancedBorderStyle = p_AdvancedBorderStyle
        CellState = p_CellState
    End Sub

    Public ReadOnly Property Cell As VsDataGridViewCell
    Public ReadOnly Property ColumnIndex As Integer
    Public ReadOnly Property RowIndex As Integer
    Public ReadOnly Property Value As Object
    Public ReadOnly Property CellStyle As DataGridViewCellStyle
    Public ReadOnly Property AdvancedBorderStyle As DataGridViewAdvancedBorderStyle
    Public ReadOnly Property CellState As DataGridViewElementStates
End Class

''' <summary>
''' The data grid view that the VS columns, cells, row headers, header groups, undo/redo and
''' VSDataGridViewFilterBar work with: typed rows and columns, row and column selection from the
''' headers, sorting on several columns, and one undo step per edited cell.
''' </summary>
Public Class VSDataGridView
    Inherits DataGridView

    ''' <summary>
    ''' Wraps the base column collection. Because Columns is declared Shadows, code holding this
    ''' grid as a plain DataGridView still gets MyBase.Columns rather than this wrapper.
    ''' </summary>
    Private ReadOnly _columns As VSDataGridViewColumnCollection
    Private ReadOnly _undoRedo As vsDataGridViewUndoRedoCollection
    ''' <summary>
    ''' Sort keys in priority order: the first entry is the main key, and later entries break ties.
    ''' Each column appears at most once, because AddSort replaces an existing entry instead of
    ''' adding a second one.
    ''' </summary>
    Private ReadOnly _sorts As New List(Of KeyValuePair(Of DataGridViewColumn, ListSortDirection))
    ''' <summary>
    ''' -1 means no row has been added to the selection yet; RowSelectionRange then starts its range
    ''' at the clicked row.
    ''' </summary>
    Private _anchorRow As Integer = -1
    Private _anchorColumn As Integer = -1

    Public Event CellFormat As EventHandler(Of VSDataGridViewCellFormatEventArg)
    Public Event CellHeaderFormating As EventHandler(Of VSDataGridViewCellFormatEventArg)

    Public Sub New()
        MyBase.New()
        ' The wrapper gets the base collection through the initializer, so it is assigned just
        ' after the wrapper's own constructor has run.
        _columns = New VSDataGridViewColumnCollection(Me) With {.Columns = MyBase.Columns}
        _undoRedo = New vsDataGridViewUndoRedoCollection(Me)
        Groupes = New VSDatagridViewHeaderGroupCollection(Me)
        ' The base grid clones RowTemplate for each new row, so rows created here are
        ' VSDataGridViewRow; the casts in Item and RowTemplate depend on that.
        MyBase.RowTemplate = New VSDataGridViewRow()
    End Sub

#Region "Typed rows and columns"

    ''' <summary>
    ''' The base grid calls this to build its Rows collection, so Rows is a
    ''' VSDataGridViewRowCollection.
    ''' </summary>
    Protected Overrides Function CreateRowsInstance() As DataGridViewRowCollection
        Return New VSDataGridViewRowCollection(Me)
    End Function

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows ReadOnly Property Columns As VSDataGridViewColumnCollection
        Get
            Return _columns
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property RowTemplate As VSDataGridViewRow
        Get
            ' CType throws InvalidCastException if the base template was replaced, through a
            ' DataGridView reference, by a row of another type.
            Return CType(MyBase.RowTemplate, VSDataGridViewRow)
        End Get
        Set(ByVal value As VSDataGridViewRow)
            MyBase.RowTemplate = value
        End Set
    End Property

    Default Public Overloads ReadOnly Property Item(ByVal rowIndex As Integer) As VSDataGridViewRow
        Get
            Return CType(Rows(rowIndex), VSDataGridViewRow)
        End Get
    End Property

    Public ReadOnly Property Cells(ByVal rowIndex As Integer, ByVal columnIndex As Integer) As VsDataGridViewCell
        Get
            ' The cast fails when the column's cell is not a VsDataGridViewCell.
            Return CType(Rows(rowIndex).Cells(columnIndex), VsDataGridViewCell)
        End Get
    End Property

    ''' <summary>The VS columns in the order they are shown.</summary>
    Public Function getColumnsByDisplayOrder() As List(Of VSDataGridViewColumn)
        Dim result As New List(Of VSDataGridViewColumn)
        For Each col As DataGridViewColumn In MyBase.Columns
            ' Base columns that are not VS columns are left out of the result.
            If TypeOf col Is VSDataGridViewColumn Then result.Add(CType(col, VSDataGridViewColumn))
        Next
        ' Sorts by DisplayIndex, not Index. For example, columns with display indexes 2, 0 and 1
        ' come back as the second, the third, then the first.
        result.Sort(Function(a, b) a.DisplayIndex.CompareTo(b.DisplayIndex))
        Return result
    End Function

#End Region

#Region "State read by the cells and headers"

    ''' <summary>
    ''' Assigned only in the constructor, so it is set for the grid's whole life; GroupExiste
    ''' reports whether it holds at least one group.
    ''' </summary>
    <Browsable(False)> Public ReadOnly Property Groupes As VSDatagridViewHeaderGroupCollection

    Public Function GroupExiste() As Boolean
        Return Groupes.Count > 0
    End Function

    ''' <summary>Cells marked as copied, waiting to be pasted.</summary>
    <Browsable(False)> Public ReadOnly Property GetCopieEnCours As New List(Of VsDataGridViewCell)

    <Browsable(False)> Public Property FilterBar As VSDataGridViewFilterBar

    <DefaultValue(False)> Public Property ActivateColumnSelectionOnClick As Boolean
    <DefaultValue(False)> Public Property Suspended As Boolean
    <Browsable(False)> Public Property PasteInProgress As Boolean

    <Browsable(False)> Public Property RowMove_RowIndex As Integer = -1
    <Browsable(False)> Public Property RowMove_Before As Boolean
    Public Property DropBeforeLineColor As Color = Color.Blue
    Public Property DropAfterLineColor As Color = Color.Red

    <DefaultValue(False)> Public Property ShowFrozenSeparationLine As Boolean
    Public Property FrozenSeparationLineColor As Color = Color.Black
    ''' <summary>
    ''' DefaultValue matches the initial value, so the designer does not write out a width of 2.
    ''' </summary>
    <DefaultValue(2)> Public Property FrozenSeparationLineWidth As Integer = 2

    ''' <summary>True while the user drags a column border.</summary>
    <Browsable(False)> Public ReadOnly Property Resizing As Boolean

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        ' The base grid shows the SizeWE cursor over a column border. The flag is set before the
        ' base handles the press, so handlers raised from the base handler already see it.
        _Resizing = (Me.Cursor = Cursors.SizeWE)
        MyBase.OnMouseDown(e)
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        ' The flag is cleared only after the base has handled the release, so handlers run during
        ' the release still see it as true.
        MyBase.OnMouseUp(e)
        _Resizing = False
    End Sub

    ''' <summary>The mouse position in the grid's client coordinates.</summary>
    Public Function CurrentClickPosition() As Point
        ' Reads the mouse position at the moment of the call, not at the moment of an earlier
        ' click.
        Return Me.PointToClient(Control.MousePosition)
    End Function

    Friend Sub getCellFormat(ByVal p_Cell As VsDataGridViewCell, ByVal p_ColumnIndex As Integer, ByVal p_RowIndex As Integer, ByVal p_Value As Object,
                             ByVal p_CellStyle As DataGridViewCellStyle, ByVal p_AdvancedBorderStyle As DataGridViewAdvancedBorderStyle, ByVal p_CellState As DataGridViewElementStates)
        ' A new argument object is built for each call. The style object passed in is the caller's
        ' own, so changes a handler makes to it reach the caller.
        RaiseEvent CellFormat(Me, New VSDataGridViewCellFormatEventArg(p_Cell, p_ColumnIndex, p_RowIndex, p_Value, p_CellStyle, p_AdvancedBorderStyle, p_CellState))
    End Sub

    Friend Sub OnCellHeaderFormating(ByVal e As VSDataGridViewCellFormatEventArg)
        RaiseEvent CellHeaderFormating(Me, e)
    End Sub

#End Region

#Region "Undo / redo"

    ''' <summary>Keeps the value a cell had before the edit in the current undo step.</summary>
    Friend Sub Modification_Cellule(ByVal p_Cell As VsDataGridViewCell)
        ' A new undo step is started when there is none, or when the current one's StartPosition
        ' is False. Otherwise the cell joins the step already open, so several cells edited before
        ' Valide_Modification share one step.
        If _undoRedo.CurrentModification Is Nothing OrElse Not _undoRedo.CurrentModification.StartPosition Then
            _undoRedo.Add()
        End If
        _undoRedo.CurrentModification.AddModification(p_Cell)
    End Sub

    ''' <summary>Closes the current undo step with the values the cells now hold.</summary>
    Friend Sub Valide_Modification()
        ' Does nothing unless a step is open with StartPosition True.
        If _undoRedo.CurrentModification IsNot Nothing AndAlso _undoRedo.CurrentModification.StartPosition Then
            _undoRedo.CurrentModification.Valider()
        End If
    End Sub

    Public Function Undo() As Boolean
        Return _undoRedo.Undo()
    End Function

    Public Function Redo() As Boolean
        Return _undoRedo.Redo()
    End Function

#End Region

#Region "Row and column selection"

    Public Sub RowSelectionAdd(ByVal p_RowIndex As Integer)
        ' Remembers this row as the anchor that the next RowSelectionRange starts from.
        ' RowSelectionRemove leaves the anchor unchanged.
        Item(p_RowIndex).Selected = True
        _anchorRow = p_RowIndex
    End Sub

    Public Sub RowSelectionRemove(ByVal p_RowIndex As Integer)
        Item(p_RowIndex).Selected = False
    End Sub

    Public Sub RowSelectionChange(ByVal p_RowIndex As Integer)
        ClearSelection()
        RowSelectionAdd(p_RowIndex)
    End Sub

    ''' <summary>Selects the rows from the last one clicked to p_RowIndex.</summary>
    Public Sub RowSelectionRange(ByVal p_RowIndex As Integer, ByVal p_KeepSelection As Boolean)
        If Not p_KeepSelection Then ClearSelection()
        ' With no anchor, the range is only the clicked row. Example: anchor 5 and a click on row
        ' 2 select rows 2 to 5. The anchor is not moved, so repeated range clicks all extend from
        ' the same row.
        Dim first As Integer = If(_anchorRow < 0, p_RowIndex, _anchorRow)
        For i As Integer = Math.Min(first, p_RowIndex) To Math.Max(first, p_RowIndex)
            Item(i).Selected = True
        Next
    End Sub

    Private Sub SelectColumnCells(ByVal p_ColumnIndex As Integer)
        ' Covers every entry in Rows, including the new-row placeholder when the grid shows one.
        For Each row As DataGridViewRow In Rows
            row.Cells(p_ColumnIndex).Selected = True
        Next
    End Sub

    Public Sub ColumnSelectionAdd(ByVal p_ColumnIndex As Integer)
        SelectColumnCells(p_ColumnIndex)
        ' Sets the anchor that ColumnSelectionRange reads; like _anchorRow, it starts at -1.
        _anchorColumn = p_ColumnIndex
    End Sub

    Public Sub ColumnSelectionChange(ByVal p_ColumnIndex As Integer)
        ClearSelection()
        ColumnSelectionAdd(p_ColumnIndex)
    End Sub

    ''' <summary>Selects the columns, in display order, from the last one clicked to this one.</summary>
    Public Sub ColumnSelectionRange(ByVal p_ColumnIndex As Integer)
        Dim first As Integer = If(_anchorColumn < 0, p_ColumnIndex, _anchorColumn)
        ' The range is taken over display positions, so it follows the order the user sees.
        ' Example: the anchor column has index 0 and is shown at position 3, and the clicked
        ' column has index 4 and is shown at position 1; then the columns shown at positions 1 to
        ' 3 are selected.
        Dim low As Integer = Math.Min(MyBase.Columns(first).DisplayIndex, MyBase.Columns(p_ColumnIndex).DisplayIndex)
        Dim high As Integer = Math.Max(MyBase.Columns(first).DisplayIndex, MyBase.Columns(p_ColumnIndex).DisplayIndex)
        ' Unlike RowSelectionRange, this always clears the earlier selection first.
        ClearSelection()
        For Each col As DataGridViewColumn In MyBase.Columns
            ' Hidden columns inside the range are skipped.
            If col.Visible AndAlso col.DisplayIndex >= low AndAlso col.DisplayIndex <= high Then SelectColumnCells(col.Index)
        Next
    End Sub

#End Region

#Region "Sorting on several columns"

    ''' <summary>Sorts on this column alone.</summary>
    Public Shadows Sub Sort(ByVal p_Column As DataGridViewColumn, ByVal p_Direction As ListSortDirection)
        ' Hides the base Sort, so every earlier key is dropped before this one is added.
        _sorts.Clear()
        AddSort(p_Column, p_Direction)
    End Sub

    ''' <summary>Adds the column to the sort, or changes its direction, after the columns already sorted.</summary>
    Public Sub AddSort(ByVal p_Column As DataGridViewColumn, ByVal p_Direction As ListSortDirection)
        ' Columns are matched by reference. An existing key keeps its position and only its
        ' direction changes. Example: [A asc, B asc] followed by AddSort(A, Descending) gives [A
        ' desc, B asc].
        Dim index As Integer = _sorts.FindIndex(Function(s) s.Key Is p_Column)
        If index > -1 Then
            _sorts(index) = New KeyValuePair(Of DataGridViewColumn, ListSortDirection)(p_Column, p_Direction)
        Else
            _sorts.Add(New KeyValuePair(Of DataGridViewColumn, ListSortDirection)(p_Column, p_Direction))
        End If
        ApplySort()
    End Sub

    Public Sub RemoveSort(ByVal p_Column As DataGridViewColumn)
        ' Removes every entry for the column; a column that is not in the list changes nothing,
        ' but the sort is still applied again.
        _sorts.RemoveAll(Function(s) s.Key Is p_Column)
        ApplySort()
    End Sub

    Public Sub UnSort()
        _sorts.Clear()
        ApplySort()
    End Sub

    ''' <summary>The view the grid shows, when its source is a table, a view or a data set member.</summary>
    Private Function SourceView() As DataView
        ' Checked in this order. The DataSet case needs DataMember to name one of its tables. Any
        ' other source, such as a list or a BindingSource, gives Nothing.
        If TypeOf DataSource Is DataView Then Return CType(DataSource, DataView)
        If TypeOf DataSource Is DataTable Then Return CType(DataSource, DataTable).DefaultView
        If TypeOf DataSource Is DataSet AndAlso CType(DataSource, DataSet).Tables.Contains(DataMember) Then
            Return CType(DataSource, DataSet).Tables(DataMember).DefaultView
        End If
        Return Nothing
    End Function

    Private Sub ApplySort()
        Dim view As DataView = SourceView()
        If view IsNot Nothing Then
            Dim keys As New List(Of String)
            For Each s As KeyValuePair(Of DataGridViewColumn, ListSortDirection) In _sorts
                ' Brackets let column names with spaces work in the DataView sort expression.
                ' Example: [Nom] ASC, [Date] DESC.
                keys.Add("[" & s.Key.DataPropertyName & "]" & If(s.Value = ListSortDirection.Descending, " DESC", " ASC"))
            Next
            ' With no keys, the join gives an empty sort expression, so the view loses its sort
            ' order.
            view.Sort = String.Join(", ", keys.ToArray())
        ElseIf _sorts.Count > 0 Then
            ' Without a data view, only the last key added is used, because the base Sort takes a
            ' single column. With no keys nothing is called, so UnSort and the removal of the last
            ' key leave the rows in their current order.
            MyBase.Sort(_sorts(_sorts.Count - 1).Key, _sorts(_sorts.Count - 1).Value)
        End If
    End Sub

#End Region

End Class
