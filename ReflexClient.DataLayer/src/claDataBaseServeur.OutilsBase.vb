Imports CalreVo.Data
Imports CalreVo.Data.SQLServerTool
Imports CalreVo.Kernel
Imports ReflexClient.Common

Partial Public Class claDataBaseServeur

    Inherits claDataBaseReflex

    ' Declaration des variables globales de la classe
    Private Const ModuleName As String = "claDataBaseServeur"
    ''' <summary>
    ''' These are parts of the location text given to f_Throw_Error, joined as ModuleName.Public
    ''' Function Name(arguments), e.g. claDataBaseServeur.Public Function
    ''' Update_Detail_Traitement(ByVal ds As dsTraitement0).
    ''' </summary>
    Private Const c_Public As String = "Public Function "
    Private Const c_Update_Detail_Traitement As String = "Update_Detail_Traitement"
    Private Const c_Epure_Traitement_Anterieur_a_Session As String = "Epure_Traitement_Anterieur_a_Session"
    Private Const c_Get_Requete_Traitement_Supprime_Reference_Registre As String = "Get_Requete_Traitement_Supprime_Reference_Registre"
    Private Const c_Get_Date_Actuelle_Base As String = "Get_Date_Actuelle_Base"
    Private Const c_ExportDataTableServer_versXML As String = "ExportDataTableServer_versXML"
    ''' <summary>
    ''' A query whose single value is the database server's current date and time, read by
    ''' Get_Date_Actuelle_Base.
    ''' </summary>
    Private Const c_Get_Date_Serveur As String = "SELECT GETDATE()"
#Region "Traitement"
    ''' <summary>
    ''' Writes the dsTraitement0 changes through _dataAdapter3; on failure, Exit Function returns
    ''' False, the default Boolean.
    ''' </summary>
    Public Function Update_Detail_Traitement(ByVal ds As dsTraitement0) As Boolean


        With _dataAdapter3
            If Not .Update(ds) Then
                f_Throw_Error(.ErrorMsg, "", _
                                ModuleName + "." + c_Public + _
                                c_Update_Detail_Traitement + _
                                "(ByVal ds As dsTraitement0)", "")
                Exit Function
            End If
        End With

        Return True


    End Function

    Public Function Epure_Traitement_Anterieur_a_Session(ByVal p_id_session As Integer) As Boolean


        ' Cette fonction supprime __TRAITEMENT et __DETAIL_TRAITEMENT
        ' il faut ensuite appeler la methode Epure_Table_Traitement de la
        ' classe claDataBase pour supprimer les self-link de la table
        ' __TRAITEMENT
        '
        ' On utilise l id_session pour déterminer si un traitement
        ' peut être supprimé

        If p_id_session = 0 Then
            ' Zero gives no session bound, so nothing is deleted and the call still succeeds.
            Return True
        End If

        With _oDataObjectProvider.NewDataCommand

            ' Removes the treatments of earlier sessions, e.g. p_id_session 120 deletes sessions
            ' up to 119 and keeps session 120 itself.
            .CommandText = "Delete FROM __TRAITEMENT  " + _
                            "Where ID_SESSION < " + CStr(p_id_session)
            If Not .ExecuteNonQuery Then
                f_Throw_Error(.ErrorMsg, .CommandText, _
                            ModuleName + "." + c_Public + _
                            c_Epure_Traitement_Anterieur_a_Session + _
                            "(ByVal p_id_session As Integer)", "")
                Exit Function
            End If

        End With

        Return True

    End Function

    ''' <summary>
    ''' Builds, without running it, an UPDATE that moves references from one id to another; table
    ''' and column names go into the text as given, e.g. (T, col, 5, 3) gives UPDatE T SET col= 3
    ''' WHERE col= 5.
    ''' </summary>
    Public Function Get_Requete_Traitement_Supprime_Reference_Parametre( _
        ByVal p_nom_table_impactee As String, _
        ByVal p_nom_colonne_annule As String, _
        ByVal p_id_annule As Integer, _
        ByVal p_id_remplacement As Integer) As String

        Return "UPDatE " + p_nom_table_impactee + " " + _
               "SET " + p_nom_colonne_annule + "= " + _
                    CStr(p_id_remplacement) + " " + _
               "WHERE " + p_nom_colonne_annule + "= " + _
                    CStr(p_id_annule)

    End Function

    Public Function Get_Requete_Traitement_Supprime_Reference_Registre( _
        ByVal p_Racine As String) As String

        ' Cette méthode supprime tous les registres dont le Nrac correspond
        ' à la racine p_racine, avec la même syntaxe que la procedure
        ' SP_XREG_RS_USR dans le cas des segments

        If Not p_Racine.Length >= 6 Then

            ' A root shorter than six characters is reported through f_Throw_Error; if that call
            ' returns, the query below is still built.
            f_Throw_Error("f_Throw_InvalidLenRacine(p_Racine, TypeOf(Me))", _
                          "", ModuleName + "." + c_Public + _
                              c_Get_Requete_Traitement_Supprime_Reference_Registre + _
                              "(ByVal p_Racine As String)", "")
        End If

        ' Single quotes in the root are doubled so that it stays one SQL literal, e.g. AB'CDEF
        ' becomes 'AB''CDEF'.
        Return "delete from __SEGMENT_SUIVI_ARBORESCENT " & _
                        "where (NUM_RACINE = '" & p_Racine.Replace("'", "''") + "') "

    End Function

    Public Function Get_Date_Actuelle_Base() As Date

        ' Fonction qui retourne la date actuelle du serveur de donnees
        With _oDataObjectProvider.NewDataCommand

            .CommandText = c_Get_Date_Serveur

            If Not .ExecuteScalar() Then

                f_Throw_Error(.ErrorMsg, .CommandText, _
                    ModuleName + "." + c_Public + _
                    c_Get_Date_Actuelle_Base + "()", "")
                Exit Function

            End If

            ' The result passes through its text form and Date.Parse, which reads it with the
            ' current culture, and then through DateTimeTools.DateTimeInSeconds; a failed query
            ' makes Exit Function return the default Date value.
            Return DateTimeTools.DateTimeInSeconds(Date.Parse(CStr(.Result)))

        End With

    End Function

    Public Function ExportDataTableServer_versXML(ByVal p_nom_table As String, _
        ByVal p_nom_fichier_xml As String) As Boolean

        Dim m_ds As DataSet = New DataSet
        ' Init_Adapter_Generique_CRM prepares the dataset and adapter for the table, which
        ' Fill_Liste_Generique_CRM then fills; on failure, the stored error and last request are
        ' reported.
        Init_Adapter_Generique_CRM(m_ds, p_nom_table)

        If Not Fill_Liste_Generique_CRM(m_ds, p_nom_table) Then

            f_Throw_Error(Me._ErrorMsg, Me._LastRequest, _
                          ModuleName + "." + c_Public + _
                          c_ExportDataTableServer_versXML + _
                          "(ByVal p_nom_table As String, " + _
                          "ByVal p_nom_fichier_xml As String)", "")
            Exit Function

        End If

        ' WriteSchema stores the table's schema inline with the rows, so reading the file back
        ' gives typed columns.
        m_ds.WriteXml(p_nom_fichier_xml, XmlWriteMode.WriteSchema)

        Return True

    End Function

#End Region
#Region "Outils Base"
    ''' <summary>
    ''' Like the other tools below, this calls a LoadScript method that fills al_ScriptTool, the
    ''' shared script list, and then runs each script in order; the first exception stops the loop
    ''' with False, and scripts already run are not undone.
    ''' </summary>
    Public Function BackupBase(ByVal p_NomBase As String, ByVal p_FichierBackup As String) As Boolean

        LoadScript_BackupBase(p_NomBase, _backupFolder, p_FichierBackup)

        Dim strScript As String

        For Each strScript In al_ScriptTool
            Try
                Executer_Commande(strScript)
            Catch
                Return False
            End Try
        Next

        Return True

    End Function

    ''' <summary>
    ''' Uses _backupFolder as the folder.
    ''' </summary>
    Public Function VerifBackupBase(ByVal p_FichierBackup As String) As Boolean

        Return VerifBackupBase(_backupFolder, p_FichierBackup)

    End Function

    Public Function VerifBackupBase(ByVal p_DossierBackup As String, ByVal p_FichierBackup As String) As Boolean

        LoadScript_VerifBackupBase(p_DossierBackup, p_FichierBackup)

        Dim strScript As String

        For Each strScript In al_ScriptTool
            Try
                Executer_Commande(strScript)
            Catch
                Return False
            End Try
        Next

        Return True

    End Function

    Public Function RestoreBase(ByVal p_NomBase As String, _
                                ByVal p_DossierBackup As String, _
                                ByVal p_FichierBackup As String) As Boolean


        LoadScript_RestoreBase(p_NomBase, p_DossierBackup, p_FichierBackup)

        Dim strScript As String

        For Each strScript In al_ScriptTool
            Try
                Executer_Commande(strScript)
            Catch
                Return False
            End Try
        Next

        Return True

    End Function

    ''' <summary>
    ''' Needs at least three scripts in al_ScriptTool: the first and third run as commands around
    ''' the second, a query where any returned row means the job exists; a failed query just counts
    ''' as no job, while a failed first or third script gives False even when the job was found.
    ''' </summary>
    Public Function Exists_Job(ByVal p_NomBase As String, _
                               ByVal p_DayOfWeek As DayOfWeek) As Boolean

        Dim bMotifJob As Boolean = False
        LoadScript_GetJob_Base(p_NomBase, p_DayOfWeek)
        Dim strScript As String

        strScript = CStr(al_ScriptTool.Item(0))

        Try
            Executer_Commande(strScript)
        Catch
            Return False
        End Try

        With _oDataObjectProvider.NewDataReader
            .CommandText = CStr(al_ScriptTool.Item(1))

            If .ExecuteReader Then
                If .HasRows Then
                    bMotifJob = True
                End If
            End If

            .Close()

        End With

        strScript = CStr(al_ScriptTool.Item(2))

        Try
            Executer_Commande(strScript)
        Catch
            Return False
        End Try

        Exists_Job = bMotifJob
    End Function

    ''' <summary>
    ''' The script loader gets the backup folder from _backupFolder.
    ''' </summary>
    Public Function CreateJob_BackupBase(ByVal p_NomBase As String, ByVal p_FichierBackup As String, ByVal p_FichierRapport As String, _
                                                ByVal p_DayOfWeek As DayOfWeek, _
                                                ByVal p_Heure As Byte, ByVal p_Minute As Byte) As Boolean

        LoadScript_CreateJob_BackupBase(p_NomBase, _backupFolder, p_FichierBackup, p_FichierRapport, p_DayOfWeek, p_Heure, p_Minute)

        Dim strScript As String

        For Each strScript In al_ScriptTool
            Try
                Executer_Commande(strScript)
            Catch
                Return False
            End Try
        Next

        Return True

    End Function

    ''' <summary>
    ''' Finds the job by the name Get_JobName gives for this base and day, then deletes it the same
    ''' way as the overload that takes a job name.
    ''' </summary>
    Public Function DeleteJob_BackupBase(ByVal p_NomBase As String, ByVal p_DayOfWeek As DayOfWeek) As Boolean

        Dim strJobName As String = Get_JobName(p_NomBase, p_DayOfWeek)

        LoadScript_DeleteJob_BackupBase(p_NomBase, strJobName)

        Dim strScript As String

        For Each strScript In al_ScriptTool
            Try
                Executer_Commande(strScript)
            Catch
                Return False
            End Try
        Next

        Return True


    End Function

    Public Function DeleteJob_BackupBase(ByVal p_NomBase As String, ByVal p_JobName As String) As Boolean

        LoadScript_DeleteJob_BackupBase(p_NomBase, p_JobName)

        Dim strScript As String

        For Each strScript In al_ScriptTool
            Try
                Executer_Commande(strScript)
            Catch
                Return False
            End Try
        Next

        Return True


    End Function
#End Region

    ''' <summary>
    ''' Les sauvegardes planifiées d'une base (travaux SQL Server nommés par Get_JobName) : nom, résultat et date
    ''' de leur dernière exécution, et les colonnes Etat et "Nom du travaux" que l'appelant remplit.
    ''' </summary>
    Public Sub Fill_Liste_Jobs(ByRef p_ds As DataSet, ByVal p_NomBase As String)

        ' Dropping the last six characters, the length of Sunday, from the Sunday job name gives
        ' the prefix; LEFT(name, LEN(@prefixe)) = @prefixe then keeps the jobs whose names start
        ' with it.
        Dim l_Prefixe As String = Get_JobName(p_NomBase, DayOfWeek.Sunday)
        l_Prefixe = l_Prefixe.Substring(0, l_Prefixe.Length - DayOfWeek.Sunday.ToString().Length)

        With _oDataObjectProvider.NewFillAdapter
            .AddTableMappings("sysjobs")
            ' A job that has never run has last_run_date 0, for which the CASE gives NULL instead
            ' of calling agent_datetime; the LEFT OUTER JOIN keeps jobs with no sysjobservers row,
            ' with a NULL outcome.
            .SelectText = "SELECT j.name, s.last_run_outcome," _
                & " CASE WHEN s.last_run_date > 0 THEN msdb.dbo.agent_datetime(s.last_run_date, s.last_run_time) END AS last_run_date," _
                & " CAST('' AS nvarchar(100)) AS [Etat], CAST('' AS nvarchar(100)) AS [Nom du travaux]" _
                & " FROM msdb.dbo.sysjobs j LEFT OUTER JOIN msdb.dbo.sysjobservers s ON s.job_id = j.job_id" _
                & " WHERE LEFT(j.name, LEN(@prefixe)) = @prefixe ORDER BY j.name"
            .AddSelectParameter("@prefixe", "name", eDataType.String, False)
            .SelectParameters("@prefixe") = l_Prefixe

            ' As a Sub, this method reports a failed fill only through f_Throw_Error.
            If Not .Fill(p_ds) Then
                f_Throw_Error(.ErrorMsg, .SelectText, "Fill_Liste_Jobs", p_NomBase)
            End If
        End With

    End Sub

End Class
