''' <summary>DataSet/DataRow helpers.</summary>
Public NotInheritable Class DatasetTools

    Private Sub New()
    End Sub

    ''' <summary>
    ''' True when rows were added or deleted, or a modified row holds a value that differs from
    ''' its original one (a field edited and put back does not count).
    ''' </summary>
    Public Shared Function HasChanges(ByVal p_DataSet As DataSet) As Boolean
        If p_DataSet Is Nothing OrElse Not p_DataSet.HasChanges() Then Return False
        For Each l_Table As DataTable In p_DataSet.Tables
            For Each l_Row As DataRow In l_Table.Rows
                Select Case l_Row.RowState
                    Case DataRowState.Added, DataRowState.Deleted
                        Return True
                    Case DataRowState.Modified
                        For Each l_Col As DataColumn In l_Table.Columns
                            If Not Object.Equals(l_Row(l_Col, DataRowVersion.Original), l_Row(l_Col, DataRowVersion.Current)) Then Return True
                        Next
                End Select
            Next
        Next
        Return False
    End Function

    ''' <summary>Copies the values of the columns both rows have, except the read-only ones of the target.</summary>
    Public Shared Sub CopyRow(ByVal p_Source As DataRow, ByVal p_Cible As DataRow)
        For Each l_Col As DataColumn In p_Cible.Table.Columns
            If Not l_Col.ReadOnly AndAlso l_Col.Expression = "" AndAlso p_Source.Table.Columns.Contains(l_Col.ColumnName) Then
                p_Cible(l_Col) = p_Source(l_Col.ColumnName)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Turns the Decimal columns of an empty (not yet filled) data set into Double columns, the
    ''' type the cube computations work with.
    ''' </summary>
    Public Shared Sub ChangeDatatypeDecimal(ByVal p_DataSet As DataSet)
        For Each l_Table As DataTable In p_DataSet.Tables
            If l_Table.Rows.Count > 0 Then Continue For
            For Each l_Col As DataColumn In l_Table.Columns
                If l_Col.DataType Is GetType(Decimal) AndAlso l_Col.Expression = "" Then l_Col.DataType = GetType(Double)
            Next
        Next
    End Sub

    ''' <summary>A column name made safe inside the brackets of a DataColumn expression.</summary>
    Public Shared Function PrepareColumnName(ByVal p_Nom As String) As String
        Return If(p_Nom, "").Replace("\", "\\").Replace("]", "\]")
    End Function

    ''' <summary>Marks every row as added, so that the next update inserts them all.</summary>
    Public Shared Sub SetRowsAdded(ByVal p_DataSet As DataSet)
        For Each l_Table As DataTable In p_DataSet.Tables
            For Each l_Row As DataRow In l_Table.Rows
                If l_Row.RowState = DataRowState.Deleted Then Continue For
                If l_Row.RowState <> DataRowState.Unchanged Then l_Row.AcceptChanges()
                l_Row.SetAdded()
            Next
        Next
    End Sub

End Class
