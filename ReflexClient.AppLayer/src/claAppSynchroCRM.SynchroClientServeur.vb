Partial Public Class claAppSynchroCRM
    Inherits claAppRoot


    ''' <summary>
    ''' Runs one client/server synchronization pass in a fixed order: connection check, purge of
    ''' earlier sessions, session opening, table rebuild and retrieval, registry and parameter
    ''' updates, a processing step, sending client changes, then copying CRM tables to the client.
    ''' The first step that fails increments Nb_Erreurs, puts its error text in
    ''' m_CompteRendu_Session and makes the method return False.
    ''' </summary>
    Public Function Effectue_Session_Synchro_Client_Serveur() As Boolean
        ' The four document header flags are reset so each pass starts without values set by an
        ' earlier pass.
        m_Flag_DocHeader_Creation_Client = False
        m_Flag_DocHeader_Creation_Serveur = False
        m_Flag_DocHeader_Annulation_Client = False
        m_Flag_DocHeader_Annulation_Serveur = False
        _oBag.AddTraceIn("Effectue_Session_Synchro_Client_Serveur")
        ' Failures before f_Ouvrir_session return without closing, since no session row exists yet
        ' to complete.
        If Not Verifier_Connexion_Serveur() Then
            Nb_Erreurs += 1
            m_CompteRendu_Session = _ErrorMsg
            _oBag.AddTraceOut("Effectue_Session_Synchro_Client_Serveur")
            Return False
        End If
        If Not Epurer_Anterieur_Session() Then
            Nb_Erreurs += 1
            m_CompteRendu_Session = _ErrorMsg
            _oBag.AddTraceOut("Effectue_Session_Synchro_Client_Serveur")
            Return False
        End If

        riseProgress(5, Loc.GetText(Asy.IdRes, "Synchro session started", "Session Synchro démarrée", New String() {}))
        ModifyKpiServer("1ere Passe - Serveur --> Client")

        ' From here on, every failure calls f_Fermer_session after counting the error. Because
        ' Nb_Erreurs is already above zero, closing keeps the error text set here and only adds
        ' the session header in front of it.
        If Not f_Ouvrir_session() Then
            Nb_Erreurs += 1
            m_CompteRendu_Session = Loc.GetText(Asy.IdRes, "Synchro session ended with technical error", "Session Synchro terminée avec erreur technique", New String() {}) & System.Environment.NewLine & _ErrorMsg
            _oBag.AddTraceOut("Effectue_Session_Synchro_Client_Serveur")
            Return False
        End If

        If Not Reconstruction_Recuperation_Tables_Base(1) Then
            Nb_Erreurs += 1
            m_CompteRendu_Session = Loc.GetText(Asy.IdRes, "Synchro session ended with technical error", "Session Synchro terminée avec erreur technique", New String() {}) & System.Environment.NewLine & _ErrorMsg
            ModifyKpiServer("Effectue_Session_Synchro_Client_Serveur - KO BREAK 0")
            _oBag.AddTraceOut("Effectue_Session_Synchro_Client_Serveur")
            f_Fermer_session()
            Return False
        End If

        riseProgress(48, Loc.GetText(Asy.IdRes, "Processing skipped as no new data since last synchro", "Traitement ignoré car pas de nouvelles données depuis dernière synchro", New String() {}))
        ' The registry and system parameter updates run before client changes are sent, and their
        ' outcome does not affect the return value.
        pMiseAJourRegistre()
        pMiseAJourReflexParamSystem()

        If Not ExecuteTraitementBC_RJ_DEBUG() Then
            Nb_Erreurs += 1
            m_CompteRendu_Session = Loc.GetText(Asy.IdRes, "Synchro session ended with technical error", "Session Synchro terminée avec erreur technique", New String() {}) & System.Environment.NewLine & _ErrorMsg
            ModifyKpiServer("Effectue_Session_Synchro_Client_Serveur - KO BREAK A")
            _oBag.AddTraceOut("Effectue_Session_Synchro_Client_Serveur")
            f_Fermer_session()
            Return False
        End If

        If Not Envoyer_Modifications_Client() Then
            Nb_Erreurs += 1
            m_CompteRendu_Session = Loc.GetText(Asy.IdRes, "Synchro session ended with technical error", "Session Synchro terminée avec erreur technique", New String() {}) & System.Environment.NewLine & _ErrorMsg
            ModifyKpiServer("Effectue_Session_Synchro_Client_Serveur - KO BREAK B")
            _oBag.AddTraceOut("Effectue_Session_Synchro_Client_Serveur")
            f_Fermer_session()
            Return False
        End If

        If Not Copy_TableFromCRM_ToClient() Then
            Nb_Erreurs += 1
            m_CompteRendu_Session = Loc.GetText(Asy.IdRes, "Synchro session ended with technical error", "Session Synchro terminée avec erreur technique", New String() {}) & System.Environment.NewLine & _ErrorMsg
            ModifyKpiServer("Effectue_Session_Synchro_Client_Serveur - KO BREAK C")
            _oBag.AddTraceOut("Effectue_Session_Synchro_Client_Serveur")
            f_Fermer_session()
            Return False
        End If

        ' Normal completion also goes through f_Fermer_session, which writes the final counts and
        ' builds the success report.
        ModifyKpiServer("Fin de session synchro")
        f_Fermer_session()
        Return True

    End Function

    ''' <summary>
    ''' Releases the synchronization lock before Fin_Process, so the lock is freed whether or not a
    ''' closing message is shown.
    ''' </summary>
    Public Sub Termine_Synchro_Client_Serveur(ByVal p_avec_message As Boolean)
        Supprimer_Lock_Synchronisation()

        If p_avec_message Then
            Fin_Process(Loc.GetText(Asy.IdRes, "End of Synchro session Client/Server", "Fin Synchro session Client/Serveur", New String() {}))
        Else
            Fin_Process("")
        End If
    End Sub

    Public Function Debute_Synchro_Documents_Ponctuelle() As Boolean
        _oBag.AddTraceIn("Debute_Synchro_Documents_Ponctuelle")

        InitSession("Démarrage Session Synchro des Documents Ponctuels")
        ' m_Id_Session holds a display label here, not a numeric id, and f_Fermer_session inserts
        ' it into the report header.
        m_Id_Session = Loc.GetText(Asy.IdRes, "Error receiving data from server.", "Erreur à la réception des données du serveur.", New String() {})

        ' Returns False if initialization fails or the SynchroCRM connection is disabled. This
        ' method takes no lock.
        If Not Pb_init("") Then
            _oBag.AddTraceOut("Debute_Synchro_Documents_Ponctuelle")
            Return False
        End If

        If Not Is_Connexion_SynchroCRM_Enabled() Then
            _oBag.AddTraceOut("Debute_Synchro_Documents_Ponctuelle")
            Return False
        Else
            _oBag.AddTraceOut("Debute_Synchro_Documents_Ponctuelle")
            Return True
        End If

    End Function

    Public Sub Termine_Synchro_Documents_Ponctuelle()
        Fin_Process(Loc.GetText(Asy.IdRes, "End of Synchro of Punctual Documents", "Fin Synchro des Documents Ponctuels", New String() {}))
        Fin_Process("")
    End Sub

    ''' <summary>
    ''' Copies p_Flag_Ignorer_commune_fr into _Flag_Ignorer_Commune_FR only after Pb_init succeeds,
    ''' and runs the standard synchronization only while the lock is held. Fin_Process runs even
    ''' when the lock could not be obtained.
    ''' </summary>
    Public Function Reconstruction_Complete_du_Serveur(ByVal p_Flag_Ignorer_commune_fr As Boolean) As Boolean
        Dim lMessageAffiche As String

        lMessageAffiche = "Reconstruction_Complete_du_Serveur"
        InitSession(lMessageAffiche)

        If Not Pb_init("") Then
            Return False
        End If

        _Flag_Ignorer_Commune_FR = p_Flag_Ignorer_commune_fr

        If Poser_Lock_Synchronisation() Then
            Executer_Synchro_Standard()
            Supprimer_Lock_Synchronisation()
        End If

        Fin_Process(Loc.GetText(Asy.IdRes, "End of Complete Rebuild of Server", "Fin de Reconstruction Complete du Serveur", New String() {}))
        ' True only when no error was counted during the run, so a single counted error makes the
        ' result False even though Fin_Process has already run.
        Return (Nb_Erreurs = 0)
    End Function

End Class
