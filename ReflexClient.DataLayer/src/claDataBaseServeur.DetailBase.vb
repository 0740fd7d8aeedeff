Imports CalreVo.Data
Imports ReflexClient.Common

Partial Public Class claDataBaseServeur
    Inherits claDataBaseReflex

    ''' <summary>
    ''' Lists sessions with their base details, newest first; a zero or negative limit, session id
    ''' or base id drops that filter, e.g. p_limite 50 gives SELECT TOP 50.
    ''' </summary>
    Public Function Fill_Liste_Session(ByVal ds As dsSession1, ByVal p_Id_session As Integer, ByVal p_Id_base As Integer, ByVal p_date_debut As Date, ByVal p_date_fin As Date, ByVal p_limite As Integer) As Boolean
        Dim oDA As claDataAdapter = _oDataObjectProvider.NewDataAdapter

        With oDA
            .SelectText = "SELECT "
            If p_limite > 0 Then
                .SelectText &= "TOP " & p_limite.ToString()
            End If
            .SelectText &= " f_session.id_session, f_session.id_base, f_session.debut_session, f_session.fin_session"
            .SelectText &= ", f_session.nb_versions_sendrows, f_session.nb_lignes_sendrows"
            .SelectText &= ", f_session.nom_machine, f_session.type_session"
            .SelectText &= ", crmx_base.nom_base, crmx_base.nom_machine, crmx_base.nom_proprietaire, crmx_base.type_client, crmx_base.num_version_rfx"
            .SelectText &= " FROM f_session"
            .SelectText &= " LEFT OUTER JOIN crmx_base ON f_session.id_base = crmx_base.id_base"
            ' WHERE 1=1 lets every later condition start with AND.
            .SelectText &= " WHERE 1=1"

            .SelectText &= " AND f_session.debut_session BETWEEN " & _oDataObjectProvider.SQLvalue_Date(p_date_debut)
            ' The upper bound is one day past p_date_fin, so with dates at midnight the sessions
            ' of the whole end day are kept; BETWEEN is inclusive, so a session starting exactly
            ' at that bound is kept too.
            .SelectText &= " AND " & _oDataObjectProvider.SQLvalue_Date(p_date_fin.AddDays(1))

            If p_Id_session > 0 Then
                .SelectText &= " AND id_session = " & p_Id_session
            End If

            If p_Id_base > 0 Then
                .SelectText &= " AND crmx_base.id_base = " & p_Id_base
            End If

            .SelectText &= " ORDER BY debut_session DESC"

            ' Rows go to the crmx_session table of dsSession1; a failed fill is passed to
            ' f_Throw_Error and the method returns False.
            .AddTableMappings("crmx_session")

            If Not .Fill(ds) Then
                f_Throw_Error(.ErrorMsg, .SelectText, "", "")
                Return False
            End If
        End With

        Return True
    End Function

#Region " Update_Base_Serveur "

    Public Function DetermineBaseServeurInitialisee() As Boolean
        Return Me.DetermineBaseInitialisee(eConnexion.Defaut)
    End Function

    ''' <summary>
    ''' Builds _dataAdapter2, the adapter that Fill_Detail_Base and Update_Detail_Base share, so it
    ''' must run before either of them: it reads one crmx_base row by id and writes rows back.
    ''' </summary>
    Private Sub InitializeAdapter()
        _dataAdapter2 = _oDataObjectProvider.NewDataAdapter

        With _dataAdapter2

            .AddTableMappings("crmx_base")

            .AddSelectParameter("@id_base", "d", eDataType.Integer, False)
            .SelectText = "SELECT id_base FROM crmx_base WHERE id_base = @id_base"

            ' Command : Write sur la TABLE crmx_base
            .AddWriteParameter("nom_base", "nom_base", eDataType.String, False)
            .AddWriteParameter("type_client", "type_client", eDataType.String, False)
            .AddWriteParameter("date_dern_sync_cube", "date_dern_sync_cube", eDataType.Date, False)
            .AddWriteParameter("host_sync_cube", "host_sync_cube", eDataType.String, False)
            .AddWriteParameter("last_synchronization", "last_synchronization", eDataType.Integer, False)

            .AddWriteParameter("actif", "actif", eDataType.Smallint, False)

            .AddWriteParameter("nom_machine", "nom_machine", eDataType.String, False)
            .AddWriteParameter("nom_proprietaire", "nom_proprietaire", eDataType.String, False)
            .AddWriteParameter("id_utilisateur", "id_utilisateur", eDataType.String, False)
            .AddWriteParameter("date_derniere_synchro", "date_derniere_synchro", eDataType.String, False)
            .AddWriteParameter("complements", "complements", eDataType.String, False)
            .AddWriteParameter("sync_a_distance", "sync_a_distance", eDataType.String, False)
            .AddWriteParameter("sync_est_client", "sync_est_client", eDataType.String, False)
            .AddWriteParameter("sync_est_serveur", "sync_est_serveur", eDataType.String, False)
            .AddWriteParameter("id_session_sync", "id_session_sync", eDataType.Smallint, False)

            .AddWriteParameter("type_moteur", "type_moteur", eDataType.String, False)

            .AddWriteParameter("num_version_rfx", "num_version_rfx", eDataType.String, False)
            .AddWriteParameter("last_version", "last_version", eDataType.Bigint, False)


            ' id_base is declared as an insert parameter and as the where key, but not as a write
            ' parameter, so a new row needs its id set first, e.g. from Set_New_Id_Base.
            .AddInsertParameter("id_base", "id_base", eDataType.Integer, False)

            .AddWhereParameter("id_base", "id_base", eDataType.Integer, False)

            ' This call comes after every write, insert and where parameter has been declared.
            .BuildWriteCommands()

        End With

    End Sub

    ''' <summary>
    ''' A new base is active and synchronised remotely by default, so once saved it meets the
    ''' sync_a_distance = 1 AND actif = 1 filter of Fill_Liste_Base_ERP_sync_a_distance.
    ''' </summary>
    Public Sub Init_Row_Base(ByVal Row As dsBase0.crmx_baseRow)
        With Row
            .id_base = 0
            .nom_base = ""
            .nom_machine = ""
            .nom_proprietaire = ""
            .actif = True
            .sync_a_distance = True
            .id_session_sync = 0
            .type_client = ""
            .type_moteur = ""
            ' The date column gets Constantes.ctDATE_MIN instead of staying empty.
            .date_dern_sync_cube = Constantes.ctDATE_MIN
            .host_sync_cube = ""
            .num_version_rfx = 0
        End With
    End Sub


    Public Function Fill_Detail_Base(ByVal ds As dsBase0, ByVal p_id_base As Integer) As Boolean
        With _dataAdapter2
            ' The adapter is reused, so the parameter is set on each call before Fill.
            .SelectParameters("@id_base") = p_id_base
            If Not .Fill(ds) Then
                f_Throw_Error(.ErrorMsg, .SelectText, "", "")
                Return False
            End If
        End With
        Return True
    End Function

    Public Function Update_Detail_Base(ByVal ds As dsBase0) As Boolean
        With _dataAdapter2
            ' Writes the changed rows of ds through the commands built in InitializeAdapter; a
            ' failure goes to f_Throw_Error with no query text.
            If Not .Update(ds) Then
                f_Throw_Error(.ErrorMsg, "", "", "")
                Return False
            End If
        End With
        Return True
    End Function

#End Region
End Class
