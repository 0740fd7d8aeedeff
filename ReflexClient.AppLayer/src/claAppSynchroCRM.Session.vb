Imports ReflexClient.DataLayer
Imports ReflexClient.Common.BagTools
Imports ReflexClient.AppLayer.claAppContact.EN_DIR_SYNCHRO
Imports ReflexClient.AppLayer.claAppContact.EN_TYPE_SYNCHRO
Imports ReflexClient.Common

Partial Public Class claAppSynchroCRM
    Inherits claAppRoot




    ''' <summary>
    ''' Checks the session origin, reserves a new session id on the server and inserts the session
    ''' row that f_Fermer_session later completes. It returns False with _ErrorMsg set at the first
    ''' step that fails, and nothing is built locally until the id has been obtained.
    ''' </summary>
    Private Function f_Ouvrir_session() As Boolean
        Dim oSession As dsSession0.crmx_sessionRow

        ' Only the origins listed in the first Case are accepted. Any other value is rejected
        ' before anything is written, and the origin is appended to the error message.
        Select Case m_Origine_Session
            Case "", "", "", "", "", "", "", "", ""
            Case Else
                _ErrorMsg = "" & m_Origine_Session
                Return False
        End Select

        ' The id reserved here is read back from Id_Session below, so this call must succeed
        ' before the row is built.
        If Not m_oReflexDbServeur.Get_Next_Id_Session() Then
            _ErrorMsg = m_oReflexDbServeur.ErrorMsg
            Return False
        End If

        ' A fresh dataset holds exactly one row. f_Fermer_session reads Rows(0), so it depends on
        ' this method having run and succeeded.
        m_ds_Session = New dsSession0
        oSession = m_ds_Session.crmx_session.Newcrmx_sessionRow()
        oSession.id_session = m_oReflexDbServeur.Id_Session
        oSession.id_base = CShort(m_oReflexDbClientLocale.Id_Base)
        oSession.id_user = _oBag.UserInfo.Id_User
        oSession.type_session = m_Origine_Session
        oSession.session_terminee = False
        ' The start time comes from the database server clock, not the workstation. The duration
        ' computed at closing therefore uses a single clock.
        oSession.date_debut = m_oReflexDbServeur.Get_Date_Actuelle_Base()
        oSession.user_windows = Environment.UserName
        ' The counters start at zero and are overwritten with the real totals when the session is
        ' closed.
        oSession.nb_modifs_in = 0
        oSession.nb_modifs_out = 0
        oSession.message = m_Message_Erreur
        oSession.nb_erreurs = 0
        oSession.message_erreur = ""
        m_ds_Session.crmx_session.Addcrmx_sessionRow(oSession)

        ' The row is sent through Update_Detail_Session before the flag is set, so
        ' m_Flag_SessionCreee marks only a session whose row was stored.
        If Not m_oReflexDbServeur.Update_Detail_Session(m_ds_Session) Then
            _ErrorMsg = m_oReflexDbServeur.ErrorMsg
            Return False
        End If

        m_Flag_SessionCreee = True
        Return True
    End Function

    ''' <summary>
    ''' Completes and stores the session row, then builds the user report in m_CompteRendu_Session.
    ''' Failures are not returned; they are recorded by incrementing Nb_Erreurs and adding a header
    ''' in front of the report.
    ''' </summary>
    Private Sub f_Fermer_session()
        Dim oSession As dsSession0.crmx_sessionRow
        Dim tsDuree As TimeSpan
        Dim sLibelle As String
        Dim sMessageErreur As String = String.Empty

        sLibelle = CStr(IIf(m_Origine_Session = "", "" & m_Id_Session, m_Id_Session))

        ' Without a server connection the row cannot be updated. The existing report is only
        ' prefixed with the progress phase and session label, a closing line is appended, and one
        ' error is counted.
        If Not m_oReflexDbServeur.Base_est_connectee Then
            m_CompteRendu_Session = m_PhaseProgression & "" & Loc.GetText(Asy.IdRes, "", "", New String() {sLibelle}) & Environment.NewLine & m_CompteRendu_Session
            m_CompteRendu_Session &= Environment.NewLine & "" & Loc.GetText(Asy.IdRes, "", "", New String() {}) & ""
            Nb_Erreurs += 1
            Return
        End If

        ' Row 0 is the single row added by f_Ouvrir_session.
        oSession = CType(m_ds_Session.crmx_session.Rows(0), dsSession0.crmx_sessionRow)
        oSession.session_terminee = True
        oSession.date_fin = m_oReflexDbServeur.Get_Date_Actuelle_Base()
        ' Both ends come from the server clock, e.g. a start at 10:00:00 and an end at 10:02:05
        ' give 125 seconds stored in duree.
        tsDuree = oSession.date_fin.Subtract(oSession.date_debut)
        oSession.duree = CInt(tsDuree.TotalSeconds)
        m_Duree_Session = String.Format("", tsDuree.Hours, tsDuree.Minutes, tsDuree.Seconds)
        oSession.nb_modifs_in = m_Nb_Enr_In
        oSession.nb_modifs_out = m_Nb_Enr_OUT
        oSession.nb_erreurs = Nb_Erreurs
        oSession.message = m_Message_Erreur

        ' The stored message combines _ErrorMsg, then the warnings, then the info messages, and
        ' inserts a separator only when something comes before.
        sMessageErreur = _ErrorMsg
        If m_Message_Avertissement.Length > 0 Then
            If sMessageErreur.Length > 0 Then
                sMessageErreur &= ""
            End If
            sMessageErreur = sMessageErreur & "" & m_Message_Avertissement.Replace("", "")
        End If
        If m_Message_Info.Length > 0 Then
            If sMessageErreur.Length > 0 Then
                sMessageErreur &= ""
            End If
            sMessageErreur = sMessageErreur & "" & m_Message_Info.Replace("", "")
        End If
        ' A MaxLength of -1 means the column has no limit. Otherwise an overlong message keeps its
        ' first MaxLength − 8 characters before the suffix literal, e.g. 492 characters for a
        ' 500-character column.
        If m_ds_Session.crmx_session.message_erreurColumn.MaxLength > -1 AndAlso sMessageErreur.Length > m_ds_Session.crmx_session.message_erreurColumn.MaxLength Then
            sMessageErreur = sMessageErreur.Substring(0, m_ds_Session.crmx_session.message_erreurColumn.MaxLength - 8) & ""
        End If
        oSession.message_erreur = sMessageErreur

        ' If the final update fails, the report gets the header plus the server error. The method
        ' then stops before journaling or updating any last-synchronization date.
        If Not m_oReflexDbServeur.Update_Detail_Session(m_ds_Session) Then
            m_CompteRendu_Session = m_PhaseProgression & "" & Loc.GetText(Asy.IdRes, "", "", New String() {sLibelle}) & Environment.NewLine & m_CompteRendu_Session
            m_CompteRendu_Session &= Environment.NewLine & "" & Environment.NewLine & m_oReflexDbServeur.ErrorMsg
            Nb_Erreurs += 1
            Return
        End If

        ' For these origins only, the closed session is journaled and its end date is recorded as
        ' the last synchronization. It goes into both user tables unless the client base is the
        ' ERP base, and always into the local registry as an ISO date-time.
        If m_Origine_Session = "" OrElse m_Origine_Session = "" OrElse m_Origine_Session = "" Then
            Journaliser_Session(oSession)
            If Not m_Flag_Base_Cliente_est_Base_ERP Then
                m_oReflexDbClientLocale.Update_Date_dern_synchro_User(CInt(_oBag.UserInfo.Id_User), oSession.date_fin)
                m_oReflexDbServeur.Update_Date_dern_synchro_User(CInt(_oBag.UserInfo.Id_User), oSession.date_fin)
            End If
            m_oReflexDbClientLocale.Registre.WriteKey("", CalreVo.Kernel.DateTimeTools.DateTimeToISO(oSession.date_fin))
        End If

        If m_Origine_Session <> "" Then
            ' On errors, the detail already placed in m_CompteRendu_Session by the caller is kept
            ' and only prefixed with the header.
            If Nb_Erreurs > 0 Then
                m_CompteRendu_Session = m_PhaseProgression & "" & Loc.GetText(Asy.IdRes, "", "", New String() {sLibelle}) & Environment.NewLine & m_CompteRendu_Session
                Return
            End If

            ' A session without errors gets a rebuilt report: the header, the sent and received
            ' counts, the record error count only when it is non-zero, then any warnings.
            m_CompteRendu_Session = m_PhaseProgression & "" & Loc.GetText(Asy.IdRes, "", "", New String() {sLibelle}) & Environment.NewLine
            m_CompteRendu_Session &= "" & Loc.GetText(Asy.IdRes, "", "", New String() {}) & "" & CStr(m_Nb_Enr_OUT) & Environment.NewLine
            m_CompteRendu_Session &= "" & Loc.GetText(Asy.IdRes, "", "", New String() {}) & "" & CStr(m_Nb_Enr_In)
            If m_Nb_Enr_Error > 0 Then
                m_CompteRendu_Session &= Environment.NewLine & "" & Loc.GetText(Asy.IdRes, "", "", New String() {}) & "" & CStr(m_Nb_Enr_Error)
            End If
            If Nb_Erreurs = 0 AndAlso m_Message_Avertissement.Length > 0 Then
                m_CompteRendu_Session &= Environment.NewLine & "" & Loc.GetText(Asy.IdRes, "", "", New String() {}) & "" & Environment.NewLine & m_Message_Avertissement
            End If
        End If
    End Sub

    ' Compte rendu d'une session de synchronisation pour le journal de l'application (MessageJournal_session)
    Private Sub Journaliser_Session(ByVal p_Session As dsSession0.crmx_sessionRow)
        ' Uses the values just stored in the row, so the journal shows the truncated
        ' message_erreur and the final counters. {1:G} and {2:G} render the dates in the current
        ' culture's general date-time format.
        m_MessageJournal_session = m_Entete_Journal & Environment.NewLine &
            String.Format("Session {0} : {1:G} - {2:G}", p_Session.id_session, p_Session.date_debut, p_Session.date_fin) & Environment.NewLine &
            String.Format("Modifications envoyées : {0}, reçues : {1}, erreurs : {2}", p_Session.nb_modifs_out, p_Session.nb_modifs_in, p_Session.nb_erreurs)
        If p_Session.message_erreur.Length > 0 Then m_MessageJournal_session &= Environment.NewLine & p_Session.message_erreur
    End Sub

End Class
