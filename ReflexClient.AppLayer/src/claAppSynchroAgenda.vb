Imports CalreVo.Sync.SyncOutlook
Imports ReflexClient.DataLayer
Imports VSKernel.CollectionHelper
Imports VSKernel.DataTableHelper
Imports ReflexClient.Common
Imports VSKernel
Imports CalreVo.Kernel
Imports CalreVo.Sync

Partial Public Class claAppSynchroAgenda
    Inherits claAppRoot

    ''' <summary>
    ''' Application layer that provides the sync configuration and the label caches used in journal
    ''' lines.
    ''' </summary>
    Private m_bd As ClaAppLayer
    Private m_config_synchro As claAppConfigSynchroAgenda

    Private m_synchroAgenda As CalreVo.Sync.ISourceSyncAgenda

    Private m_appModif As claAppModif
    Private m_appRdv As claAppRdv
    Private m_claApptache As claAppTache
    Private m_appAbsence As claAppAbsence
    Private m_appAnnonce As claAppAnnonce

    ''' <summary>
    ''' Event rows synchronised toward the CRM; the date handler reads original column values
    ''' through this dataset's column names.
    ''' </summary>
    Private m_synchroEvtArray As dsAgendaEvt2

    Private m_dataAgenda As claDataAgenda

    Private m_synchroEvtSourceList As List(Of CalreVo.Sync.CalendarEvent)
    Private m_synchroEvtDestList As List(Of CalreVo.Sync.CalendarEvent)
    Private m_listAllReflex As List(Of String)
    Private m_listAgendaToCreate As List(Of String)

    Private m_listAgendaToDelete As List(Of String)
    Private m_listAgendaToUpdate As List(Of String)
    'x table de mapping entre les types reflex et les messengers correspondants
    Private m_list_Messenger As Dictionary(Of eSchemaTable, claMessengerSelection)

    ''' <summary>
    ''' Attachment lists, each created empty in the constructor.
    ''' </summary>
    Private m_list_Rattachement_Rdv_Parent As List(Of Tuple(Of Integer, String, Byte))
    Private m_list_Rattachement_Evt_Parent As List(Of Tuple(Of Integer, String, Byte))
    Private m_list_Rattachement_Participant As List(Of Tuple(Of Integer, String, Byte))

    ''' <summary>
    ''' These four horizon dates are set once in the constructor from the past and future day counts
    ''' in the configuration.
    ''' </summary>
    Private m_dtDebut_Synchro As DateTime
    Private m_dtFin_Synchro As DateTime
    Private m_dtDebut_Synchro_Retro_Active As DateTime
    Private m_dtFin_Synchro_Retro_Active As DateTime

    ''' <summary>
    ''' Holds the column id that ColumnName_2_IdColumn returns for agenda_uid_orga in crmd_rdv.
    ''' </summary>
    Private m_id_session_utilisateur As Integer
    Private m_libelle_source As String
    Private m_retour_echec_connexion As Boolean
    Private m_Journal As CalreVo.Kernel.claJournal

    Private m_compte_rendu As String

    Private m_dtDebut_session As DateTime

    Private m_duree_session As String

    Const C_Tabulation As String = "    "
    Const C_Tabulation_L2 As String = "          "

    Const C_Tabulation_Mess_Interne As String = "      [i] "

    Const C_Tabulation_Insert As String = "      [+] "
    Const C_Tabulation_Delete As String = "      [-] "
    Const C_Tabulation_Update As String = "      [M] "
    Const C_Tabulation_Error As String = "******" & "[!] "

    Const C_Tabulation_TRACE As String = "[TRACE] "

    Const C_Relation_Participant As String = "dtEvenement_dtEvenement_particip"


    Const C_TEMPS_SYNCHRO_ACTIVE As Integer = 200
    Const C_TEMPS_SYNCHRO_RETRO_ACTIVE As Integer = 2000

    ''' <summary>
    ''' Builds the application objects used by the push-to-CRM handlers. The announcement layer
    ''' takes only the bag. The sync horizons are computed at the end from the configuration read
    ''' here.
    ''' </summary>
    Public Sub New(ByVal p_oBag As claBag, ByVal p_oBaseCliente As ClaAppLayer)

        MyBase.New(p_oBag)

        m_list_Rattachement_Rdv_Parent = New List(Of Tuple(Of Integer, String, Byte))
        m_list_Rattachement_Evt_Parent = New List(Of Tuple(Of Integer, String, Byte))
        m_list_Rattachement_Participant = New List(Of Tuple(Of Integer, String, Byte))

        m_retour_echec_connexion = False
        m_compte_rendu = ""
        m_duree_session = ""

        m_bd = p_oBaseCliente
        m_config_synchro = m_bd.Config_Synchro_Agenda
        m_appModif = New claAppModif

        m_appRdv = New claAppRdv(_oBag, m_bd)

        m_claApptache = New claAppTache(_oBag, m_bd)
        m_appAbsence = New claAppAbsence(_oBag, m_bd)
        m_appAnnonce = New claAppAnnonce(_oBag)

        Dim oDataSet As New dsRdv0
        'mapping outlook pour synchronisation 
        oDataSet.crmd_rdv.IdentifyColumns()
        m_id_session_utilisateur = m_appModif.ColumnName_2_IdColumn(oDataSet.crmd_rdv, oDataSet.crmd_rdv.agenda_uid_orgaColumn.ColumnName)

        m_libelle_source = m_bd.Config_Synchro_Agenda.Libelle_Source

        f_CalcDatesHorizon(m_config_synchro.Nb_Jours_Passe, m_config_synchro.Nb_Jours_Futur, m_dtDebut_Synchro, m_dtFin_Synchro, m_dtDebut_Synchro_Retro_Active, m_dtFin_Synchro_Retro_Active)
    End Sub

    ''' <summary>
    ''' Writes to the journal only when agenda trace mode is on in the bag.
    ''' </summary>
    Private Sub AjouterInfo_Trace(ByVal x As String)

        If (_oBag.GlobalInfo.ModeTrace_Agenda) Then

            m_Journal.AjouterInfo("" & x)

        End If

    End Sub

    ''' <summary>
    ''' Set to True only when Debuter_Synchro_Agenda cannot initialise the sync source.
    ''' </summary>
    Public ReadOnly Property Retour_Echec_Connexion As Boolean

        Get
            Return m_retour_echec_connexion
        End Get

    End Property
    ''' <summary>
    ''' The messenger map that the DoSynchroToRefl handlers fill with updated record ids, exposed to
    ''' the caller.
    ''' </summary>
    Public ReadOnly Property List_Rechargement As Dictionary(Of eSchemaTable, claMessengerSelection)

        Get
            Return m_list_Messenger
        End Get


    End Property

    Public ReadOnly Property CompteRendu_Session As String
        Get
            Return m_compte_rendu
        End Get
    End Property

    Public ReadOnly Property Duree_Session As String
        Get
            Return m_duree_session
        End Get
    End Property

    ''' <summary>
    ''' Must run before Effectuer_Synchro_Agenda. The session is started only after the sync source
    ''' initialises; otherwise it returns False and flags the connection failure.
    ''' </summary>
    Public Function Debuter_Synchro_Agenda(ByVal p_ModeSynchro As eModeSynchro) As Boolean

        _oBag.AddTraceIn("Nom_fonction")

        Init_Debut_Synchro_Agenda(p_ModeSynchro)

        If (Not Initialiser_Source_Synchro()) Then
            m_retour_echec_connexion = True
            _oBag.AddTraceOut("Nom_fonction")
            Return False
        End If

        Demarrer_Session()
        _oBag.AddTraceOut("Nom_fonction")
        Return True

    End Function

    ''' <summary>
    ''' Runs the four passes in a fixed order, primary then secondary, Reflex side then source side,
    ''' and stops at the first one that returns False. Messengers are exported and the sync
    ''' configuration is updated only after all four succeed. An exception has its message and stack
    ''' trace journaled and is rethrown as a new exception that carries only the message.
    ''' </summary>
    Public Function Effectuer_Synchro_Agenda() As Boolean


        _oBag.AddTraceIn("Nom_fonction")
        Dim mesg_erreur As String
        Try
            Init_Listes_Synchro()

            If (Init_Snapshot() <> True) Then

                _oBag.AddTraceOut("Nom_fonction")
                Return False
            End If

            m_Journal.AjouterInfo(String.Format("", m_libelle_source, m_synchroEvtSourceList.Count, m_synchroEvtArray.dtEvenement.Count))

            If (Traitement_Synchro_Rdv_Primaire_Reflex() <> True) Then

                _oBag.AddTraceOut("Nom_fonction")
                Return False
            End If

            If (Traitement_Synchro_Rdv_Primaire_Source() <> True) Then

                _oBag.AddTraceOut("Nom_fonction")
                Return False
            End If

            If (Traitement_Synchro_Rdv_Secondaire_Reflex() <> True) Then

                _oBag.AddTraceOut("Nom_fonction")
                Return False
            End If

            If (Traitement_Synchro_Rdv_Secondaire_Source() <> True) Then
                _oBag.AddTraceOut("Nom_fonction")
                Return False
            End If
            Export_Messengers()
            Mettre_A_Jour_Config_Synchro()


        Catch ex As Exception


            mesg_erreur = "" & ex.Message

            m_Journal.AjouterInfo("" & mesg_erreur)
            m_Journal.AjouterInfo(ex.StackTrace)

            Throw New Exception(mesg_erreur)

        Finally
            _oBag.AddTraceOut("Nom_fonction")
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Releases the sync source and journals the session duration. m_Journal is then set to
    ''' Nothing, so no journaling method of this instance can run until a journal is assigned again.
    ''' </summary>
    Public Sub Terminer_Synchro_Agenda()

        Dim dtFin_Sesson As DateTime
        Dim oDuree As TimeSpan

        m_synchroAgenda = Nothing

        dtFin_Sesson = Now
        oDuree = dtFin_Sesson.Subtract(m_dtDebut_session)
        m_duree_session = String.Format("", oDuree.Hours, oDuree.Minutes, oDuree.Seconds)

        m_Journal.AjouterInfo("" & m_duree_session)

        m_Journal = Nothing


    End Sub
    ''' <summary>
    ''' Resets the synchronisation configuration for the appointment, task, absence and announcement
    ''' tables, one call each.
    ''' </summary>
    Public Sub RAZ_Config_Agenda()

        AjouterInfo_Journal("Nom_fonction")

        RAZ_Config_Table(eSchemaTable.crmd_rdv)
        RAZ_Config_Table(eSchemaTable.crmd_tache)
        RAZ_Config_Table(eSchemaTable.crmd_absence)
        RAZ_Config_Table(eSchemaTable.crmd_annonce)

    End Sub
End Class
