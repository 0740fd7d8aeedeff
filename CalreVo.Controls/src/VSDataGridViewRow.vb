''' <summary>
''' Extends the grid row so its header cell is a VSDataGridViewRowHeaderCell, and hides the base
''' HeaderCell, Cells, Selected and Dispose with versions typed for the VS control classes. It also
''' keeps its own selected and copied flags and can find the first visible cell in a selectable
''' column.
''' </summary>
Public Class VSDataGridViewRow
    Inherits DataGridViewRow

    ''' <summary>
    ''' The getter converts the base header cell implicitly, so it throws InvalidCastException if a
    ''' different header cell type was assigned there.
    ''' </summary>
    Public Property HeaderCell() As VSDataGridViewRowHeaderCell
        Get
            Return MyBase.HeaderCell
        End Get
        Set(ByVal value As VSDataGridViewRowHeaderCell)
            MyBase.HeaderCell = value
        End Set
    End Property

    Public Sub New()
        MyBase.New()
        Me.HeaderCell = New VSDataGridViewRowHeaderCell
    End Sub

    ''' <summary>
    ''' Because this is Shadows, it runs only through a VSDataGridViewRow reference. It disposes the
    ''' cells only while the row belongs to a grid, one per column.
    ''' </summary>
    Public Shadows Sub Dispose()
        Me.HeaderCell.Dispose()
        Me.HeaderCell = Nothing
        If Not Me.VsDataGridView Is Nothing Then
            Dim i As Integer
            For i = 0 To Me.VsDataGridView.Columns.Count - 1
                Me.Cells(i).Dispose()
            Next
        End If
    End Sub


    ''' <summary>
    ''' The setter writes both the base flag and the local copy, but the getter returns only the
    ''' local copy.
    ''' </summary>
    Public Shadows Property Selected() As Boolean
        Get
            Return _Selected
        End Get
        Set(ByVal value As Boolean)
            MyBase.Selected = value
            _Selected = value
        End Set
    End Property
    Private _Selected As Boolean = False

    Default Public Shadows ReadOnly Property Cells(ByVal p_intColumn As Integer) As VsDataGridViewCell
        Get
            Return MyBase.Cells(p_intColumn)
        End Get
    End Property
    Public ReadOnly Property VsDataGridView() As VSDataGridView
        Get
            Return Me.DataGridView
        End Get
    End Property

    Private _Copied As Boolean
    Public Property Copied() As Boolean
        Get
            Return _Copied
        End Get
        Set(ByVal value As Boolean)
            _Copied = value
        End Set
    End Property
    ''' <summary>
    ''' Scans columns by index, not display order, and needs the row to be in a grid. With column 0
    ''' not selectable, column 1 hidden and column 2 visible, it returns cell 2; it returns Nothing
    ''' if no cell qualifies.
    ''' </summary>
    Public Function GetFirstVisibleCell() As VsDataGridViewCell
        Dim i As Integer
        For i = 0 To Me.DataGridView.ColumnCount - 1
            If Me.VsDataGridView.Columns(i).Selectable Then

                If True = Me.Cells(i).Visible Then

                    Return Me.Cells(i)
                End If
            End If
        Next

        Return Nothing

    End Function
End Class
