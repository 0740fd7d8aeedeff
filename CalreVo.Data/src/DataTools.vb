''' <summary>
''' Builds a readable report of the row and column errors in a DataSet. Find_Errors_In_Dataset walks
''' every table and each row flagged with errors, writing the row state, primary key values, row and
''' column error texts, and the original and current values. It stops after ten error rows counted
''' across all tables.
''' </summary>
Public Class DataTools

#Region "Error Handling"

    Public Shared Function Find_Errors_In_Dataset(ByVal p_ds As DataSet) As String

        Dim l_message As String = ""
        Dim l_i As Short = 0

        ' When no errors are flagged, returns at once with a single line naming the dataset and
        ' skips the scan.
        If p_ds.HasErrors = False Then Return Environment.NewLine & "Errors found in " & p_ds.DataSetName

        Try

            l_message = "EC = " & p_ds.EnforceConstraints.ToString

            For Each l_dt As DataTable In p_ds.Tables

                l_message &= Environment.NewLine

                l_message &= "Errors found in table " & p_ds.DataSetName & " / " & l_dt.TableName & " ** "
                Dim l_pk_arr() As DataColumn = l_dt.PrimaryKey

                Dim l_dc As DataColumn
                Dim l_row As DataRow
                Dim l_row_message As String

                For Each l_row In l_dt.Rows

                    If l_row.HasErrors = False Then Continue For
                    ' The counter spans all tables, so the eleventh error row anywhere ends the
                    ' report with "...".
                    l_i += 1S
                    If l_i > 10 Then

                        l_row_message = "..."
                        l_message &= Environment.NewLine & l_row_message
                        Return l_message

                    End If

                    ' Deleted rows have no current version, so their key values are not read.
                    If l_row.RowState = DataRowState.Deleted Then
                        l_row_message = "Deleted row"
                    Else
                        l_row_message = "Row in state " & l_row.RowState.ToString & ", PK = "
                        Dim l_first_time As Boolean = True
                        ' Key values are joined with ", "; a table without a primary key yields an
                        ' empty list after "PK = ".
                        For n As Integer = 0 To l_pk_arr.Length - 1

                            l_dc = l_pk_arr(n)
                            If l_first_time Then
                                l_first_time = False
                            Else
                                l_row_message &= ", "
                            End If
                            l_row_message &= l_row.Item(l_dc.ColumnName)

                        Next n
                    End If

                    l_row_message &= ", Error = '" & l_row.RowError

                    l_message &= Environment.NewLine & l_row_message

                    For Each l_dc In l_row.GetColumnsInError

                        l_row_message = "Column " & l_dc.ColumnName & " = '" & l_row.Item(l_dc) & "', Error = '" & l_row.GetColumnError(l_dc)

                        l_message &= Environment.NewLine & l_row_message

                    Next l_dc


                    ' Only rows that have an original version get this line; added rows skip it.
                    If l_row.HasVersion(DataRowVersion.Original) Then

                        l_row_message = "Original row: "

                        For Each l_dc In l_dt.Columns

                            l_row_message &= l_row.Item(l_dc, DataRowVersion.Original).ToString() & ", "

                        Next l_dc

                        l_message &= Environment.NewLine & l_row_message

                    End If

                    ' Deleted rows have no current version, so they skip this line.
                    If l_row.HasVersion(DataRowVersion.Current) Then

                        l_row_message = "Current row: "

                        For Each l_dc In l_dt.Columns

                            l_row_message &= l_row.Item(l_dc, DataRowVersion.Current).ToString() & ", "

                        Next l_dc

                        l_message &= Environment.NewLine & l_row_message

                    End If
                Next l_row

            Next l_dt

        Catch ex As Exception

            ' Any exception ends the scan, and its message is appended after whatever text was
            ' gathered so far.
            l_message &= Environment.NewLine & ex.Message

        End Try

        Return l_message

    End Function

#End Region

End Class
