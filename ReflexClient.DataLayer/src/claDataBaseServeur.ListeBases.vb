Imports ReflexClient.Common
Imports CalreVo.Data

Partial Public Class claDataBaseServeur
    Inherits claDataBaseReflex

#Region "Gestion des bases dans l'espace Serveur"

#Region "GetListe bases espace serveur"

    ''' <summary>
    ''' Lists client bases with the read date of their last replica session, that session's machine
    ''' name and holder, and the last client session id; the inner joins leave out any base missing
    ''' one of these, and BASC_ID &gt; 0 leaves out ids of zero and below.
    ''' </summary>
    Public Function Fill_Liste_Base(ByVal ds As dsBase0) As Boolean
        Dim cmd As claDataAdapter = _oDataObjectProvider.NewDataAdapter()

        cmd.SelectText =
        "SELECT " & _
            "BASC_ID, " & _
            "BASC_NOM, " & _
            "SESR_DATE_LECTURE, " & _
            "MAT_NOM, " & _
            "MAT_PATRONYME, " & _
            "BASC_ACTIVE, " & _
            "SESC.SESR_ID " & _
        "FROM BASE_CLIENTE BASC " & _
        "INNER JOIN SESR_SESSION_REPLICA SESR " & _
        "ON SESR.SESR_ID = BASC.SESR_ID_DERNIERE_SESSION " & _
        "INNER JOIN MATERIEL MAT " & _
        "ON MAT.MAT_ID = SESR.MAT_ID " & _
        "INNER JOIN SESC_SESSION_CLIENTE SESC " & _
        "ON SESC.SESC_ID = BASC.SESC_ID_DERNIERE_SESSION "
        cmd.SelectText &= "WHERE BASC.BASC_ID > 0 "

        ' The rows are mapped to the crmx_base table name in dsBase0.
        cmd.AddTableMappings(gcst_table_LISTE_BASES_CLIENTES)


        If Not (cmd.Fill(ds)) Then
            f_Throw_Error(cmd.ErrorMsg, cmd.SelectText, "Business class error", "")
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Returns only bases with an ERP id above zero, with just that id and the name.
    ''' </summary>
    Public Function Fill_Liste_Base_ERP(ByVal ds As dsBase0) As Boolean
        Dim cmd As claDataAdapter = _oDataObjectProvider.NewDataAdapter()

        cmd.SelectText = "   SELECT BASC_ID_ERP, BASC_NOM  "
        cmd.SelectText &= " from BASE_CLIENTE  "
        cmd.SelectText &= "WHERE BASC_ID_ERP > 0  "
        cmd.AddTableMappings(gcst_table_LISTE_BASES_CLIENTES_ERP)

        If Not (cmd.Fill(ds)) Then
            f_Throw_Error(cmd.ErrorMsg, cmd.SelectText, "Business class error", "")
            Return False
        End If

        Return True
    End Function

    ''' <summary>Les bases clientes actives synchronisées à distance avec l'ERP.</summary>
    Public Function Fill_Liste_Base_ERP_sync_a_distance(ByVal ds As dsBase0) As Boolean
        Dim cmd As claDataAdapter = _oDataObjectProvider.NewDataAdapter()

        ' Selects every column of the active, remotely synchronised bases, ordered by name.
        cmd.SelectText = "SELECT * FROM crmx_base WHERE sync_a_distance = 1 AND actif = 1 ORDER BY nom_base"
        cmd.AddTableMappings(gcst_table_LISTE_BASES_CLIENTES_ERP)

        If Not (cmd.Fill(ds)) Then
            f_Throw_Error(cmd.ErrorMsg, cmd.SelectText, "Fill_Liste_Base_ERP_sync_a_distance", "")
            Return False
        End If

        Return True
    End Function

#End Region

    ''' <summary>
    ''' Stores the lowest id_session_sync among active bases in _oldestSessionId, e.g. ids 40 and 55
    ''' give 40; NULL, when no base is active, gives 0. The Boolean only tells whether the query
    ''' ran.
    ''' </summary>
    Public Function Get_Session_la_plus_vielle_parmis_les_Bases() As Boolean
        Dim cmd As claDataCommand = _oDataObjectProvider.NewDataCommand

        _oldestSessionId = 0

        cmd.CommandText = pcps_SESR_SESSION_REPLICA_la_plus_vielle_parmis_les_bases()

        If cmd.ExecuteScalar() Then
            If IsDBNull(cmd.Result) Then
                _oldestSessionId = 0
            Else
                _oldestSessionId = cmd.Result
            End If
        Else
            f_Throw_Error(cmd.ErrorMsg, cmd.CommandText, "Command error", "")
            Return False
        End If

        cmd = Nothing
        Return True
    End Function

    ''' <summary>
    ''' Follows the same pattern for the highest crmx_modif_histo session, writing the same
    ''' _oldestSessionId field; an empty history gives 0.
    ''' </summary>
    Public Function Get_Session_la_plus_recente_avec_modifs_serveur() As Boolean
        Dim cmd As claDataCommand = _oDataObjectProvider.NewDataCommand

        _oldestSessionId = 0

        cmd.CommandText = pcps_SESR_plus_recnte_avec_modifs_Serveur()

        If cmd.ExecuteScalar() Then
            If IsDBNull(cmd.Result) Then
                _oldestSessionId = 0
            Else
                _oldestSessionId = cmd.Result
            End If
        Else
            f_Throw_Error(cmd.ErrorMsg, cmd.CommandText, "Command error", "")
            Return False
        End If

        cmd = Nothing
        Return True
    End Function

    ''' <summary>
    ''' Computes the next base id into _assignedBaseId: NULL (empty table) or -1 gives 1, otherwise
    ''' max + 1, e.g. a highest id of 7 gives 8.
    ''' </summary>
    Public Function Set_New_Id_Base() As Boolean
        Dim cmd As claDataCommand = _oDataObjectProvider.NewDataCommand

        _assignedBaseId = 0

        cmd.CommandText = pcps_Base_Serveur_Get_New_Id()

        If cmd.ExecuteScalar() Then
            If IsDBNull(cmd.Result) Then
                _assignedBaseId = 1
            Else
                If cmd.Result = -1 Then
                    _assignedBaseId = 1
                Else
                    _assignedBaseId = cmd.Result + 1
                End If
            End If
        Else
            f_Throw_Error(cmd.ErrorMsg, cmd.CommandText, "Command error", "")
            Return False
        End If

        cmd = Nothing
        Return True
    End Function

    ''' <summary>
    ''' Keeps the row and sets BASC_ACTIVE to 0, unlike Supprimer_BaseCliente, which deletes it; the
    ''' id is joined into the SQL text as a number.
    ''' </summary>
    Public Function Desactiver_BaseCliente(ByVal p_id_base As Integer) As Boolean
        Dim ls_sql_command As String
        Dim cmd As claDataCommand = _oDataObjectProvider.NewDataCommand

        ls_sql_command = "UPDATE BASE_CLIENTE SET BASC_ACTIVE = 0 WHERE BASC_ID = " & p_id_base
        cmd.CommandText = ls_sql_command

        If cmd.ExecuteNonQuery() Then
            cmd = Nothing
        Else
            f_Throw_Error(cmd.ErrorMsg, cmd.CommandText, "Command error", "")
            Return False
        End If

        Return True
    End Function

    Public Function Supprimer_BaseCliente(ByVal p_id_base As Integer) As Boolean
        Dim ls_sql_command As String
        Dim cmd As claDataCommand = _oDataObjectProvider.NewDataCommand

        ls_sql_command = "DELETE FROM BASE_CLIENTE WHERE BASC_ID = " & p_id_base
        cmd.CommandText = ls_sql_command

        If cmd.ExecuteNonQuery() Then
            cmd = Nothing
        Else
            f_Throw_Error(cmd.ErrorMsg, cmd.CommandText, "Command error", "")
            Return False
        End If

        Return True
    End Function

    Private Sub InitializeCommand()
        Dim ls_sql_command As String
        Dim cmd As claDataCommand = _oDataObjectProvider.NewDataCommand

        _histoCommand = cmd

        ls_sql_command = "INSERT INTO BASE_SERVEUR (BASS_ACTIVE) VALUES(@BASS_ACTIVE)"

        _histoCommand.CommandText = ls_sql_command
    End Sub

#End Region

End Class
