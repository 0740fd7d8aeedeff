' Loads modification history into a dsModifHisto2 dataset, narrowed by any positive table, column,
' record, session or base id. Fill_Liste_Modif_Histo first builds one shared filter from those
' ids. Only when no session id is given, it then runs a reader capped by _resultLimit that yields
' a boundary value i. Two data adapters then fill two mapped tables with the same filter and i, so
' both cover the same rows. A failed step reports through f_Throw_Error and returns False.
Imports ReflexClient.Common

Partial Public Class claDataBaseServeur
    Inherits claDataBaseReflex

#Region "Membres privés de claDataBaseServeur"
#End Region

    ''' <summary>
    ''' Returns True once both fills succeed. Ids of zero or less are ignored. The filter starts
    ''' from the table id if it is positive, otherwise from the session id, otherwise from the base
    ''' id.
    ''' </summary>
    Public Function Fill_Liste_Modif_Histo( _
    ByVal ds As dsModifHisto2, _
    ByVal p_id_session As Integer, _
    ByVal p_id_base As Integer, _
    ByVal p_id_table As Integer, _
    ByVal p_id_colonne As Integer, _
    ByVal p_id_cle_table As Integer _
) As Boolean
        Dim cmd As CalreVo.Data.claDataReader
        Dim adp, adp1 As CalreVo.Data.claDataAdapter
        Dim s_condition_sql As String = ""

        Dim i, name_count, dr_count As Integer

        ConfigureSession()

        ds.crmx_modif_histo_e.Columns(TextLookup.hd("", 57550)).Expression = TextLookup.hd("", 58185)

        If p_id_table > 0 Then
            s_condition_sql = TextLookup.hd("", 59110) & p_id_table
            ' Column id 250 appends a fixed fragment with no number. For example, table 5 with
            ' column 250 gives the table fragment with 5 followed by that fragment, while column 7
            ' would append the column fragment with 7.
            If p_id_colonne = 250 Then
                s_condition_sql &= TextLookup.hd("", 61886)
            ElseIf p_id_colonne > 0 Then
                s_condition_sql &= TextLookup.hd("", 63175) & p_id_colonne
            End If
            If p_id_cle_table > 0 Then
                s_condition_sql &= TextLookup.hd("", 60951) & p_id_cle_table
            End If
            If p_id_session > 0 Then
                s_condition_sql &= TextLookup.hd("", 59577) & p_id_session
            End If
            If p_id_base > 0 Then
                s_condition_sql &= TextLookup.hd("", 60890) & p_id_base
            End If
        ElseIf p_id_session > 0 Then
            s_condition_sql = TextLookup.hd("", 61789) & p_id_session
            If p_id_base > 0 Then
                s_condition_sql &= TextLookup.hd("", 60890) & p_id_base
            End If
        ElseIf p_id_base > 0 Then
            s_condition_sql = TextLookup.hd("", 61403) & p_id_base
        End If

        ' With no session id, the reader below sets the boundary i. With a session id, i stays 0
        ' and _resultLimit is left unchanged.
        If p_id_session = 0 Then
            _resultLimit = 1000

            cmd = _oDataObjectProvider.NewDataReader
            cmd.CommandText = TextLookup.hd("", 57908) & _resultLimit.ToString() & TextLookup.hd("", 63065)
            cmd.CommandText &= TextLookup.hd("", 58376)
            If p_id_base > 0 Then
                cmd.CommandText &= TextLookup.hd("", 62441)
            End If
            cmd.CommandText &= s_condition_sql
            cmd.CommandText &= TextLookup.hd("", 60507)

            If Not cmd.ExecuteReader Then
                cmd.Close()
                f_Throw_Error(cmd.ErrorMsg, cmd.CommandText, TextLookup.hd("", 61913), "")
                Fill_Liste_Modif_Histo = False
                Exit Function
            Else
                ' An empty result leaves i at 0, the same value as the session case.
                If cmd.HasRows Then
                    dr_count = 0
                Else
                    dr_count = 1
                End If

                If dr_count = 0 Then
                    ' i keeps the first column of the last row read, and name_count counts rows.
                    ' For example, rows 10, 20 and 30 give i = 30 and name_count = 3.
                    While cmd.Read()
                        i = cmd.GetInt32(0)
                        name_count = name_count + 1
                    End While
                Else
                    i = 0
                End If
                cmd.Close()
            End If

            cmd = Nothing

            ' Fewer rows than the cap of 1000 resets _resultLimit to 0. With 3 rows it becomes 0;
            ' with 1000 rows it stays 1000.
            If name_count < _resultLimit Then
                _resultLimit = 0
            End If
        Else
            i = 0
        End If

        adp = _oDataObjectProvider.NewDataAdapter
        With adp
            .SelectText = TextLookup.hd("", 58015)
            .SelectText &= TextLookup.hd("", 59192)
            .SelectText &= TextLookup.hd("", 58376)
            .SelectText &= TextLookup.hd("", 62441)

            ' Without a filter, a separate fragment joins i directly; otherwise i follows the
            ' filter. adp1 repeats this so both tables cover the same range.
            If s_condition_sql.Length = 0 Then
                .SelectText &= TextLookup.hd("", 58462) & i
            Else
                .SelectText &= s_condition_sql
                .SelectText &= TextLookup.hd("", 58116) & i
            End If
            .SelectText &= TextLookup.hd("", 60507)
            .AddTableMappings(TextLookup.hd("", 58005))

            If Not .Fill(ds) Then
                f_Throw_Error(adp.ErrorMsg, adp.SelectText, TextLookup.hd("", 61531), "")
                Fill_Liste_Modif_Histo = False
                Exit Function
            End If
        End With
        adp = Nothing

        adp1 = _oDataObjectProvider.NewDataAdapter
        With adp1
            .SelectText = TextLookup.hd("", 62303)
            .SelectText &= TextLookup.hd("", 62891)
            ' _creationText is placed between two fixed fragments of the second query.
            .SelectText &= TextLookup.hd("", 57842) & _creationText & TextLookup.hd("", 63631)
            .SelectText &= TextLookup.hd("", 60036)
            .SelectText &= TextLookup.hd("", 62915)
            .SelectText &= TextLookup.hd("", 60274)
            .SelectText &= TextLookup.hd("", 60940)
            .SelectText &= TextLookup.hd("", 58376)
            If p_id_base > 0 Then
                .SelectText &= TextLookup.hd("", 62441)
            End If

            If s_condition_sql.Length = 0 Then
                .SelectText &= TextLookup.hd("", 58462) & i
            Else
                .SelectText &= s_condition_sql
                .SelectText &= TextLookup.hd("", 58116) & i
            End If
            .SelectText &= TextLookup.hd("", 58498)
            .AddTableMappings(TextLookup.hd("", 61054))

            If Not .Fill(ds) Then
                f_Throw_Error(adp1.ErrorMsg, adp1.SelectText, TextLookup.hd("", 60635), "")
                Fill_Liste_Modif_Histo = False
                Exit Function
            End If
        End With

        Return True
    End Function

End Class
