' Synchronizes one field at a time between pairs of single-row CRM datasets held in fields.
' bwExecuteAction maps a section code to the source and destination dataset pair for that entity,
' and for multi-table datasets also to a table name. bwExecuteInsert then finds the column tagged
' with the field number and compares the two first-row values. If they differ, it copies one onto
' the other in the direction chosen by bMaj. Shared flags record that an update happened, and a
' value copied into the destination is also kept in one of three book fields, chosen by the
' column's data type.
Imports System.Data.OleDb
Imports ReflexClient.Common

Partial Public Class claAppSynchroCRM
    Inherits claAppRoot

    ''' <summary>
    ''' Both are set to True whenever bwExecuteInsert finds differing values and copies one side;
    ''' nothing in this file resets them, so they accumulate across calls.
    ''' </summary>
    Private _errorUpdate As Boolean
    Private _successUpdate As Boolean
    ''' <summary>
    ''' Hold the last non-null value copied into a destination row, chosen by the column's data
    ''' type; left untouched when copying into the source or when the value is DBNull.
    ''' </summary>
    Private _bookBegin As Object
    Private _bookStart As Object
    Private _bookFinish As Object
    ''' <summary>
    ''' Set only by bwExecuteAction for section 100 with field 200: the destination flag when bMaj
    ''' is True, the source flag otherwise.
    ''' </summary>
    Private _docHeaderSourceUpdated As Boolean
    Private _docHeaderDestUpdated As Boolean

    ''' <summary>
    ''' Each entity has a pair: the field ending in 1 is passed as the source and the one ending in
    ''' 2 as the destination. Both must be filled with at least one row before bwExecuteAction is
    ''' called, otherwise bwExecuteInsert returns False with an error message.
    ''' </summary>
    Private _dtParamReot1 As dsSociete0
    Private _dtParamReot2 As dsSociete0
    Private _dtParamRcon1 As dsContact0
    Private _dtParamRcon2 As dsContact0
    Private _dtParamRset1 As dsEtablissement0
    Private _dtParamRset2 As dsEtablissement0
    Private _dtParamGset1 As dsGroupe0
    Private _dtParamGset2 As dsGroupe0
    Private _dtParamFset1 As dsFiliale0
    Private _dtParamFset2 As dsFiliale0
    Private _dtParamOppd1 As dsOpport0
    Private _dtParamOppd2 As dsOpport0
    Private _dtParamOppe1 As dsOpportEtape0
    Private _dtParamOppe2 As dsOpportEtape0
    Private _dtParamOppp1 As dsOpportProd0
    Private _dtParamOppp2 As dsOpportProd0
    Private _dtParamOppt1 As dsOpportPart0
    Private _dtParamOppt2 As dsOpportPart0
    Private _dtParamOppc1 As dsOpportConc0
    Private _dtParamOppc2 As dsOpportConc0
    Private _dtParamMemo1 As dsMemo0
    Private _dtParamMemo2 As dsMemo0
    Private _dtParamMeta1 As dsMetaData0
    Private _dtParamMeta2 As dsMetaData0
    Private _dtParamDoch1 As dsDocHeader0
    Private _dtParamDoch2 As dsDocHeader0
    Private _dtParamProj1 As dsProjet0
    Private _dtParamProj2 As dsProjet0
    Private _dtParamXMLD1 As dsXmldoc0
    Private _dtParamXMLD2 As dsXmldoc0
    Private _dtParamRDV1 As dsRdv0
    Private _dtParamRDV2 As dsRdv0
    Private _dtParamABS1 As dsAbsence0
    Private _dtParamABS2 As dsAbsence0
    Private _dtParamANN1 As dsAnnonce0
    Private _dtParamANN2 As dsAnnonce0
    Private _dtParamTAC1 As dsTache0
    Private _dtParamTAC2 As dsTache0

    ''' <summary>
    ''' Dispatches on the section code bSect; bType is not read. bNo is narrowed with CByte, so a
    ''' value above 255 or below 0 raises an OverflowException before any dataset is touched.
    ''' Section 6 and any code not listed fall to Case Else.
    ''' </summary>
    Private Function bwExecuteAction(ByVal bSect As Byte, ByVal bType As Integer, ByVal bNo As Integer, ByVal bMaj As Boolean) As Boolean

        Select Case bSect

            Case 1
                Return bwExecuteInsert(_dtParamReot1, _dtParamReot2, CByte(bNo), bMaj)
            Case 2
                Return bwExecuteInsert(_dtParamRcon1, _dtParamRcon2, CByte(bNo), bMaj)
            Case 3
                Return bwExecuteInsert(_dtParamRset1, _dtParamRset2, CByte(bNo), bMaj)
            Case 4
                Return bwExecuteInsert(_dtParamGset1, _dtParamGset2, CByte(bNo), bMaj)
            Case 5
                Return bwExecuteInsert(_dtParamFset1, _dtParamFset2, CByte(bNo), bMaj)
            Case 7
                Return bwExecuteInsert(_dtParamOppd1, _dtParamOppd2, CByte(bNo), bMaj)
            Case 8
                Return bwExecuteInsert(_dtParamOppe1, _dtParamOppe2, CByte(bNo), bMaj)
            Case 9
                Return bwExecuteInsert(_dtParamOppp1, _dtParamOppp2, CByte(bNo), bMaj)
            Case 10
                Return bwExecuteInsert(_dtParamOppt1, _dtParamOppt2, CByte(bNo), bMaj)
            Case 11
                Return bwExecuteInsert(_dtParamOppc1, _dtParamOppc2, CByte(bNo), bMaj)
            Case 45
                Return bwExecuteInsert(_dtParamMemo1, _dtParamMemo2, CByte(bNo), bMaj)
            Case 50
                Return bwExecuteInsert(_dtParamMeta1, _dtParamMeta2, CByte(bNo), bMaj)
            Case 125
                Return bwExecuteInsert(_dtParamProj1, _dtParamProj2, CByte(bNo), bMaj)
            Case 184
                ' These datasets hold several tables, so the table name picks which one is
                ' compared; 184 and 185 share one dataset pair but address different tables, as do
                ' 188 and 189.
                Return bwExecuteInsert(_dtParamXMLD1, _dtParamXMLD2, CByte(bNo), bMaj, _dtParamXMLD1.crmd_xmldoc.TableName)
            Case 185
                Return bwExecuteInsert(_dtParamXMLD1, _dtParamXMLD2, CByte(bNo), bMaj, _dtParamXMLD1.crmd_xmldoc_part.TableName)
            Case 188
                Return bwExecuteInsert(_dtParamRDV1, _dtParamRDV2, CByte(bNo), bMaj, _dtParamRDV1.crmd_rdv.TableName)
            Case 189
                Return bwExecuteInsert(_dtParamRDV1, _dtParamRDV2, CByte(bNo), bMaj, _dtParamRDV1.crmd_rdv_particip.TableName)
            Case 190
                Return bwExecuteInsert(_dtParamABS1, _dtParamABS2, CByte(bNo), bMaj, _dtParamABS1.crmd_absence.TableName)
            Case 192
                Return bwExecuteInsert(_dtParamANN1, _dtParamANN2, CByte(bNo), bMaj, _dtParamANN1.crmd_annonce.TableName)
            Case 193
                Return bwExecuteInsert(_dtParamTAC1, _dtParamTAC2, CByte(bNo), bMaj, _dtParamTAC1.crmd_tache.TableName)
            Case 100
                ' The header flags are raised before the compare, so they are set even when the
                ' values turn out equal or the insert fails.
                If (bNo = 200) Then
                    If (bMaj) Then
                        _docHeaderDestUpdated = True
                    Else
                        _docHeaderSourceUpdated = True
                    End If
                End If
                Return bwExecuteInsert(_dtParamDoch1, _dtParamDoch2, CByte(bNo), bMaj)

            Case Else
                ' The unknown section code is appended to the translated message, so code 6 gives
                ' the message followed by 6.
                _ErrorMsg = ReflexClient.Tools.TranslateError(1374) & bSect
                Return False
        End Select

    End Function

    ''' <summary>
    ''' Returns False only on structural problems (missing dataset, table or row); a missing column
    ''' or equal values return True with nothing changed.
    ''' </summary>
    Private Function bwExecuteInsert(ByVal dt1 As DataSet, ByVal dt2 As DataSet, ByVal bNo As Byte, ByVal bMaj As Boolean, Optional ByVal tableN As String = "") As Boolean
        Dim dc As DataColumn = New DataColumn
        Dim dat1, dat2
        Dim dtTab1 As DataTable
        Dim dtTab2 As DataTable
        Dim r1 As DataRow
        Dim r2 As DataRow
        Dim bCol As Boolean
        Dim bResult As Boolean

        'dt1 is the source and dt2 the destination
        'check if both dataset not nothing
        If (dt1 Is Nothing Or dt2 Is Nothing) Then
            _ErrorMsg = ReflexClient.Tools.TranslateError(1373)
            Return False
        End If

        'check if both dataset contain datatable
        If (dt1.Tables.Count = 0 Or dt2.Tables.Count = 0) Then
            _ErrorMsg = ReflexClient.Tools.TranslateError(1338)
            Return False
        End If

        'get the datatable
        If (String.IsNullOrWhiteSpace(tableN)) Then
            ' Without a table name the first table of each dataset is used, so single-table
            ' datasets must keep their main table at index 0.
            dtTab1 = dt1.Tables(0)
            dtTab2 = dt2.Tables(0)
        Else
            'if dataset does not contain this table specifically
            If (Not dt1.Tables.Contains(tableN)) Then
                _ErrorMsg = ReflexClient.Tools.TranslateError(1378) & tableN & ReflexClient.Tools.TranslateError(383)
                Return False
            End If

            If (Not dt2.Tables.Contains(tableN)) Then
                _ErrorMsg = ReflexClient.Tools.TranslateError(1378) & tableN & ReflexClient.Tools.TranslateError(57786)
                Return False
            End If

            dtTab1 = dt1.Tables(tableN)
            dtTab2 = dt2.Tables(tableN)
        End If

        'check that both datatable contains at least one row
        If (dtTab1.Rows.Count = 0) Then
            _ErrorMsg = ReflexClient.Tools.TranslateError(1342)
            Return False
        End If
        If (dtTab2.Rows.Count = 0) Then
            _ErrorMsg = ReflexClient.Tools.TranslateError(1375)
            Return False
        End If

        ' Only the first row of each table is compared; further rows are ignored.
        r1 = dtTab1.Rows(0)
        r2 = dtTab2.Rows(0)

        'looking for the column with this number
        bCol = False
        For Each dc In dtTab1.Columns
            ' Columns are matched through an extended property whose value is the field number,
            ' and the first match wins. Because Exit For leaves dc on the matched column, the code
            ' below keeps using dc for the column name and data type.
            If (dc.ExtendedProperties(ReflexClient.Tools.TranslateError(1448)) <> bNo) Then Continue For
            dat1 = r1.Item(dc.ColumnName)
            dat2 = r2.Item(dc.ColumnName)
            bCol = True
            Exit For
        Next

        ' No tagged column means this field is not part of the dataset, which is treated as
        ' success.
        If (Not bCol) Then
            Return True
        End If

        'check if values are different
        bResult = False
        ' Two DBNulls count as equal and one DBNull against a value counts as different. Other
        ' values are compared by their string form, so Integer 5 and String "5" are equal while
        ' Decimal 5.00 and Integer 5 differ.
        If (IsDBNull(dat1)) Then
            If (IsDBNull(dat2) = False) Then
                bResult = True
            End If
        ElseIf (IsDBNull(dat2)) Then
            bResult = True
        ElseIf (dat1.ToString() <> dat2.ToString) Then
            bResult = True
        End If

        If (bResult = True) Then
            If (bMaj = True) Then
                'put the original value
                r2.Item(dc.ColumnName) = dat1

                ' The column's data type decides which book field receives the copied value: the
                ' first type checked feeds _bookStart, the last feeds _bookFinish and the five in
                ' between feed _bookBegin.
                If (dc.DataType Is System.Type.GetType(ReflexClient.Tools.TranslateError(1443))) Then
                    If (Not IsDBNull(dat1)) Then
                        _bookStart = dat1
                    End If
                ElseIf (dc.DataType Is System.Type.GetType(ReflexClient.Tools.TranslateError(1279))) Then
                    If (Not IsDBNull(dat1)) Then
                        _bookBegin = dat1
                    End If
                ElseIf (dc.DataType Is System.Type.GetType(ReflexClient.Tools.TranslateError(1276))) Then
                    If (Not IsDBNull(dat1)) Then
                        _bookBegin = dat1
                    End If
                ElseIf (dc.DataType Is System.Type.GetType(ReflexClient.Tools.TranslateError(1278))) Then
                    If (Not IsDBNull(dat1)) Then
                        _bookBegin = dat1
                    End If
                ElseIf (dc.DataType Is System.Type.GetType(ReflexClient.Tools.TranslateError(1445))) Then
                    If (Not IsDBNull(dat1)) Then
                        _bookBegin = dat1
                    End If
                ElseIf (dc.DataType Is System.Type.GetType(ReflexClient.Tools.TranslateError(1168))) Then
                    If (Not IsDBNull(dat1)) Then
                        _bookBegin = dat1
                    End If
                ElseIf (dc.DataType Is System.Type.GetType(ReflexClient.Tools.TranslateError(1176))) Then
                    If (Not IsDBNull(dat1)) Then
                        _bookFinish = dat1
                    End If
                Else
                    ' For any other data type the value has already been copied; only a message is
                    ' left and the method still returns True.
                    _ErrorMsg = ReflexClient.Tools.TranslateError(1447)
                End If

            Else
                'put the new value
                r1.Item(dc.ColumnName) = dat2

            End If

            ' Reached in either copy direction, so these flags do not tell which side changed.
            _errorUpdate = True
            _successUpdate = True
        End If

        Return True

    End Function

End Class
