' Wraps a Windows Forms DataGridViewColumnCollection so that a VSDataGridView's columns can be
' used as a typed collection of VSDataGridViewColumn. The constructor stores only the grid. The
' wrapped collection comes in separately through Columns and must be assigned before any other
' member is used. Add, Remove, Contains, CopyTo, Count and IsReadOnly pass straight through to it,
' while Clear also resets state on the owning grid. Enumeration goes through
' VsDataGridViewColumnEnumerator, which walks the wrapped collection by index and casts each
' column.
#Region "Imports"
Imports System.Windows.Forms
#End Region

Public Class VSDataGridViewColumnCollection
    Implements ICollection(Of VSDataGridViewColumn)

    ''' <summary>
    ''' Wrapped column collection. It is Nothing until Columns is set, and every member except the
    ''' constructor dereferences it.
    ''' </summary>
    Private m_DGV As DataGridViewColumnCollection
    Private m_Grid As VSDataGridView
    Public Sub New(ByRef p_DataGrid As VSDataGridView)
        m_Grid = p_DataGrid
    End Sub
    ''' <summary>
    ''' Disposes every column through this collection's own enumerator before emptying and releasing
    ''' the wrapped collection. The grid reference is dropped first.
    ''' </summary>
    Public Overloads Sub Dispose()
        m_Grid = Nothing
        For Each Item In Me
            Item.Dispose()
        Next
        m_DGV.Clear()
        m_DGV = Nothing
    End Sub

    Public Property Columns() As DataGridViewColumnCollection
        Get
            Return m_DGV
        End Get
        Set(ByVal value As DataGridViewColumnCollection)
            m_DGV = value
        End Set
    End Property
    ''' <summary>
    ''' The column at this index, or Nothing when it is not a VSDataGridViewColumn.
    ''' </summary>
    Default Public ReadOnly Property ColumnAt(ByVal index As Integer) As VSDataGridViewColumn
        Get
            ' TryCast yields Nothing for a column of another type, but an index outside the
            ' collection still raises the wrapped collection's exception.
            Return TryCast(m_DGV(index), VSDataGridViewColumn)
        End Get
    End Property
#Region "Ajout"
    Public Overloads Sub Add(ByVal item As VSDataGridViewColumn) Implements System.Collections.Generic.ICollection(Of VSDataGridViewColumn).Add
        m_DGV.Add(item)
    End Sub
#End Region
#Region "Vider"
    ''' <summary>
    ''' Unlike the other members, Clear also resets the owning grid's selection, Groupes, row header
    ''' cells and GetCopieEnCours before the columns go.
    ''' </summary>
    Public Overloads Sub Clear() Implements System.Collections.Generic.ICollection(Of VSDataGridViewColumn).Clear
        m_Grid.ClearSelection()
        m_Grid.Groupes.Clear()
        m_Grid.RowTemplate.HeaderCell.RemoveHeaders()
        m_Grid.GetCopieEnCours.Clear()

        m_DGV.Clear()
    End Sub
#End Region
#Region "Retrait"
    Public Overloads Function Remove(ByVal item As VSDataGridViewColumn) As Boolean Implements System.Collections.Generic.ICollection(Of VSDataGridViewColumn).Remove
        ' An absent item gives False without touching the wrapped collection, which meets the
        ' ICollection contract.
        If Not m_DGV.Contains(item) Then Return False
        m_DGV.Remove(item)
        Return True
    End Function
#End Region
#Region "Contient"
    Public Overloads Function Contains(ByVal item As VSDataGridViewColumn) As Boolean Implements System.Collections.Generic.ICollection(Of VSDataGridViewColumn).Contains
        Return m_DGV.Contains(item)
    End Function
#End Region
#Region "CopyTo"
    Public Overloads Sub CopyTo(ByVal array() As VSDataGridViewColumn, ByVal arrayIndex As Integer) Implements System.Collections.Generic.ICollection(Of VSDataGridViewColumn).CopyTo
        m_DGV.CopyTo(array, arrayIndex)
    End Sub
#End Region
#Region "Count"
    Public Overloads ReadOnly Property Count() As Integer Implements System.Collections.Generic.ICollection(Of VSDataGridViewColumn).Count
        Get
            Return m_DGV.Count
        End Get
    End Property
#End Region
#Region "IsReadOnly"
    Public Overloads ReadOnly Property IsReadOnly() As Boolean Implements System.Collections.Generic.ICollection(Of VSDataGridViewColumn).IsReadOnly
        Get
            Return m_DGV.IsReadOnly
        End Get
    End Property
#End Region
#Region "GetEnumerator"
    Public Overloads Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of VSDataGridViewColumn) Implements System.Collections.Generic.IEnumerable(Of VSDataGridViewColumn).GetEnumerator
        Return New VsDataGridViewColumnEnumerator(Me)
    End Function

    ''' <summary>
    ''' Scans from the column after ColumnIndex to the last one and returns the first visible
    ''' column. For example, with five columns, ColumnIndex 1, column 2 hidden and column 3 visible,
    ''' it returns column 3. It returns Nothing when no later column is visible, or when ColumnIndex
    ''' is already at or past the last index, since the loop condition then fails at once.
    ''' </summary>
    Public Function GetNextVisibleColumn(ByVal ColumnIndex As Integer) As VSDataGridViewColumn
        Dim ColumnNumber As Integer = ColumnIndex
        While ColumnNumber < m_DGV.Count - 1
            Dim NextColIndex As Integer = ColumnIndex + 1
            For index = NextColIndex To m_DGV.Count - 1
                If m_DGV(index).Visible = True Then
                    Return m_DGV(index)
                End If
            Next
            Return Nothing
        End While
        Return Nothing
    End Function

    Public Function GetEnumerator1() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return New VsDataGridViewColumnEnumerator(Me)
    End Function

#End Region


End Class

''' <summary>
''' Index-based enumerator over a VSDataGridViewColumnCollection. It starts before the first column
''' at index -1.
''' </summary>
Public Class VsDataGridViewColumnEnumerator
    Implements IEnumerator(Of VSDataGridViewColumn)
    Private collection As VSDataGridViewColumnCollection
    Private currentIndex As Integer
    Private m_Current As VSDataGridViewColumn

    Public Sub New(ByVal collection As VSDataGridViewColumnCollection)
        Me.collection = collection
        Me.currentIndex = -1
        Me.m_Current = Nothing
    End Sub

#Region "Current"
    Public ReadOnly Property Current() As VSDataGridViewColumn Implements System.Collections.Generic.IEnumerator(Of VSDataGridViewColumn).Current
        Get
            ' m_Current stays Nothing until the first successful MoveNext, so reading Current
            ' before then throws.
            If m_Current Is Nothing Then
                Throw New InvalidOperationException()
            End If
            Return m_Current
        End Get
    End Property

    Private ReadOnly Property Current1() As Object Implements System.Collections.IEnumerator.Current
        Get
            If m_Current Is Nothing Then
                Throw New InvalidOperationException()
            End If
            Return m_Current
        End Get
    End Property
#End Region
#Region "MoveNext"

    Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
        Me.currentIndex = Me.currentIndex + 1
        ' Reaching Count ends the walk. m_Current keeps the last column it was given.
        If Me.currentIndex = Me.collection.Count Then
            Return False
        End If
        ' DirectCast throws InvalidCastException when a column in the wrapped collection is not a
        ' VSDataGridViewColumn, unlike ColumnAt, which returns Nothing.
        Me.m_Current = DirectCast(Me.collection.Columns(Me.currentIndex), VSDataGridViewColumn)
        Return True
    End Function
#End Region

#Region "Reset"

    ''' <summary>
    ''' Only the index is rewound, so the next MoveNext starts again at column 0.
    ''' </summary>
    Public Sub Reset() Implements System.Collections.IEnumerator.Reset
        Me.currentIndex = -1
    End Sub
#End Region
#Region "Dispose IEnumerator"
    ''' <summary>
    ''' Set by Dispose(Boolean). It is the only state that disposal changes.
    ''' </summary>
    Private disposed As Boolean

    ' Implement IDisposable.  
    ' Do not make this method virtual.  
    ' A derived class should not be able to override this method.  
    Public Overloads Sub Dispose() Implements System.IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ' Dispose(bool disposing) executes in two distinct scenarios.  
    ' If disposing equals true, the method has been called directly  
    ' or indirectly by a user's code. Managed and unmanaged resources  
    ' can be disposed.  
    ' If disposing equals false, the method has been called by the  
    ' runtime from inside the finalizer and you should not reference  
    ' other objects. Only unmanaged resources can be disposed.  
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        ' Check to see if Dispose has already been called.  
        If Not Me.disposed Then
            ' Note disposing has been done.  
            Me.disposed = True
        End If
    End Sub
#End Region
End Class
