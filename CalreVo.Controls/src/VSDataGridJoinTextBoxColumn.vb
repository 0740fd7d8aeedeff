' Grid text-box column that shows, for each row, a field of the parent row reached through a named
' data relation instead of the row's own value. Looked-up text is cached per row index. The cache
' is emptied when the relation name or parent field changes and when OnReset runs. Rows that are
' added or modified are looked up again on every read.
Option Strict On
Option Explicit On
Imports System.Windows.Forms

Public Class VSDataGridJoinTextBoxColumn
    Inherits VSDataGridTextBoxColumn
    Private m_RelationName As String
    Private m_ParentField As DataColumn
    ''' <summary>
    ''' Cache from row index to display text; rows whose lookup failed hold an empty string here.
    ''' </summary>
    Private m_Values As New SortedList(Of Integer, String)
    Public Sub New(ByVal Table As Integer, ByVal Column As Integer, ByVal RelationName As String, ByVal ParentField As DataColumn)
        MyBase.New(Table, Column)
        m_RelationName = RelationName
        m_ParentField = ParentField
    End Sub
    Public Sub New(ByVal p_ColumnIndex As Integer, ByVal RelationName As String, ByVal ParentField As DataColumn)
        MyBase.New(p_ColumnIndex)
        m_RelationName = RelationName
        m_ParentField = ParentField
    End Sub
    Public Property RelationName() As String
        Get
            Return m_RelationName
        End Get
        Set(ByVal value As String)
            m_RelationName = value
            m_Values.Clear()
        End Set
    End Property
    Public Property ParentField() As DataColumn
        Get
            Return m_ParentField
        End Get
        Set(ByVal value As DataColumn)
            m_ParentField = value
            m_Values.Clear()
        End Set
    End Property
    Protected Overrides Function GetColumnValueAtRow(ByVal cm As System.Windows.Forms.CurrencyManager, ByVal RowNum As Integer) As Object
        Dim rowValue As Object = Nothing
        Dim parentValue As String
        Dim dr As DataRow
        Try
            ' The currency manager's list is cast to a DataView; any other list type throws and is
            ' handled by the Catch below.
            With CType(cm.List, DataView)
                dr = .Item(RowNum).Row
            End With
            ' Look up when the row is not cached or its state is Modified or Added. Example: row 3
            ' cached as "North" and unchanged returns "North" directly, but after an edit row 3 is
            ' read from its parent again.
            If Not m_Values.ContainsKey(RowNum) Or dr.RowState = DataRowState.Modified OrElse dr.RowState = DataRowState.Added Then
                parentValue = dr.GetParentRow(m_RelationName)(m_ParentField).ToString
                m_Values(RowNum) = parentValue
                rowValue = parentValue
            Else
                rowValue = m_Values(RowNum)
            End If
        Catch
            m_Values(RowNum) = ""
            rowValue = ""
        End Try
        Return rowValue
    End Function
    Friend Overrides Sub OnReset()
        m_Values.Clear()
    End Sub
End Class
