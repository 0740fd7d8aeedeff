' Row collection for VSDataGridView that passes calls on to DataGridViewRowCollection while hiding
' its members with versions typed as VSDataGridViewRow. Because they are Shadows, calls made
' through a base-typed reference reach the base members instead.
Imports System
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Windows.Forms.Design
Imports System.Security.Permissions
Public Class VSDataGridViewRowCollection
    Inherits DataGridViewRowCollection

    Public Sub New(ByRef p_VsDataGridView As VSDataGridView)
        MyBase.New(p_VsDataGridView)

    End Sub
    ''' <summary>
    ''' Clears all rows through the base; this is the only work it does.
    ''' </summary>
    Public Shadows Sub Dispose()
        MyBase.Clear()

    End Sub

    ''' <summary>
    ''' Adds a newly built VSDataGridViewRow rather than letting the base clone the grid's
    ''' RowTemplate, and returns the new row's index.
    ''' </summary>
    Public Shadows Function Add() As Integer
        Return MyBase.Add(New VSDataGridViewRow)
    End Function


    Public Overrides Function AddCopies(ByVal indexSource As Integer, ByVal count As Integer) As Integer
        Return MyBase.AddCopies(indexSource, count)
    End Function

    Public Shadows Function Add(ByVal dataGridViewRow As VSDataGridViewRow) As Integer
        Return MyBase.Add(dataGridViewRow)
    End Function

    Public Shadows Function Contains(ByVal dataGridViewRow As VSDataGridViewRow) As Boolean
        Return MyBase.Contains(dataGridViewRow)
    End Function

    Public Shadows Function GetRowState(ByVal rowIndex As Integer) As DataGridViewElementStates
        Return MyBase.GetRowState(rowIndex)
    End Function

    ''' <summary>
    ''' The values array passes straight through to the base ParamArray, so each element fills one
    ''' cell instead of the whole array filling one cell.
    ''' </summary>
    Public Shadows Sub Insert(ByVal rowIndex As Integer, ByVal ParamArray values As Object())
        MyBase.Insert(rowIndex, values)
    End Sub

    Public Shadows Sub Insert(ByVal rowIndex As Integer, ByVal dataGridViewRow As VSDataGridViewRow)
        MyBase.Insert(rowIndex, dataGridViewRow)
    End Sub

    Public Shadows Sub InsertRange(ByVal rowIndex As Integer, ByVal ParamArray dataGridViewRows As VSDataGridViewRow())
        MyBase.InsertRange(rowIndex, dataGridViewRows)
    End Sub

    Public Shadows Sub Remove(ByVal dataGridViewRow As VSDataGridViewRow)
        MyBase.Remove(dataGridViewRow)
    End Sub

    ''' <summary>
    ''' Converts the base row implicitly, so it throws InvalidCastException for a row that is not a
    ''' VSDataGridViewRow.
    ''' </summary>
    Public Shadows Default ReadOnly Property Item(ByVal index As Integer) As VSDataGridViewRow
        Get
            Return MyBase.Item(index)
        End Get
    End Property


End Class
