Imports ReflexClient.Common
Imports CalreVo.Kernel
Imports CalreVo.Sync
Imports CalreVo.Sync.Outlook_Local

Partial Public Class claAppSynchroAgenda
    Inherits claAppRoot

#Region "Méthodes privés"

    ''' <summary>
    ''' Despite its name, this removes a contact's participation from the event's agenda through
    ''' m_synchroAgenda.SupprimerParticEvt, writes the result to m_Journal, and returns True only
    ''' when the removal succeeded. The parent event row provides both the agenda uid and the short
    ''' label used in every log line.
    ''' </summary>
    Private Function ImporterPartic_Evt(ByVal pEvtSynchro As dsAgendaEvt2.dtEvenement_participRow, ByVal pCodeContactExt As String) As Boolean

        Dim bRet As Boolean

        ' A blank or whitespace contact code means the participant could not be matched, so no
        ' removal is attempted: one journal line is written with the row's id_rdv_particip and the
        ' function returns False.
        If Not String.IsNullOrWhiteSpace(pCodeContactExt) Then

            Try

                ' A False result and a thrown exception are treated the same way: a line naming
                ' the contact and the appointment, then m_synchroAgenda.MsgLog, then an immediate
                ' return of False.
                If m_synchroAgenda.SupprimerParticEvt(pEvtSynchro.dtEvenementRowParent.agenda_uid, pCodeContactExt, True) Then

                    m_Journal.AjouterInfo(vbCrLf & "Synchro agenda " & ObjetEtatennuiAffichageCourt(pEvtSynchro.dtEvenementRowParent) & String.Format(" Suppr. particip. {0} dans Rdv {1} ({2})", pCodeContactExt, pEvtSynchro.id_rdv_particip, m_libelle_source))

                Else

                    m_Journal.AjouterInfo(vbCrLf & "Synchro agenda " & ObjetEtatennuiAffichageCourt(pEvtSynchro.dtEvenementRowParent) & String.Format(" Ajout suppr. Rdv {1} avec contact {0}", pCodeContactExt, pEvtSynchro.id_rdv_particip))

                    m_Journal.AjouterInfo(m_synchroAgenda.MsgLog)

                    bRet = False

                    Return bRet

                End If

            Catch ex As Exception

                ' The exception's own message is not written; only the synchronizer's MsgLog is
                ' logged, as in the False branch above.
                m_Journal.AjouterInfo(vbCrLf & "Synchro agenda " & ObjetEtatennuiAffichageCourt(pEvtSynchro.dtEvenementRowParent) & String.Format(" Ajout suppr. Rdv {1} avec contact {0}", pCodeContactExt, pEvtSynchro.id_rdv_particip))

                m_Journal.AjouterInfo(m_synchroAgenda.MsgLog)

                bRet = False

                Return bRet

            End Try

            ' A successful removal can still leave a message in MsgLog, which is written only when
            ' it is not blank.
            If String.IsNullOrWhiteSpace(m_synchroAgenda.MsgLog) = False Then

                m_Journal.AjouterInfo(vbCrLf & "Synchro agenda " & m_synchroAgenda.MsgLog)

            End If

            bRet = True

        Else

            m_Journal.AjouterInfo(vbCrLf & "Synchro agenda " & ObjetEtatennuiAffichageCourt(pEvtSynchro.dtEvenementRowParent) & String.Format(" identification contact impossible {0}", pEvtSynchro.id_rdv_particip))

            bRet = False

        End If

        Return bRet

    End Function

    ''' <summary>Obtient le type d'événement en fonction du type carnet d'adresse</summary>
    ''' <param name="pIDFonction">ID de la fonction</param>
    ''' <param name="pIsInitEvt">Prend la valeur True si c'est un initiateur de l'événement</param>
    ''' <returns>Type d'événement</returns>
    Private Function ObtListTypeEvt(ByVal pIDFonction As Int16, ByVal pIsInitEvt As Boolean) As eTypeEvt

        ' Maps a table id to the event type used by the sync sources; ObtbTypeFonction does the
        ' reverse. The flag matters only for appointments: crmd_rdv with pIsInitEvt True gives
        ' Rdv_Recur, and with False gives Rdv.
        Select Case pIDFonction

            Case eSchemaTable.crmd_rdv

                Return If(pIsInitEvt, eTypeEvt.Rdv_Recur, eTypeEvt.Rdv)

            Case eSchemaTable.crmd_absence

                Return eTypeEvt.Absence

            Case eSchemaTable.crmd_annonce

                Return eTypeEvt.Annonce

            Case eSchemaTable.crmd_tache

                Return eTypeEvt.Tache

            Case Else

                ' Any table id not listed gives Inconnu, so callers must check for it before using
                ' the result.
                Return eTypeEvt.Inconnu

        End Select

    End Function

    ''' <summary>Obtient le type de fonction en fonction du type d'événement </summary>
    ''' <param name="pTypeEvt">Type d'événement</param>
    ''' <param name="pIsInitEvt">Prend la valeur True si c'est un initiateur de l'événement</param>
    ''' <returns>ID fonction</returns>
    Private Function ObtbTypeFonction(ByVal pTypeEvt As eTypeEvt, ByRef pIsInitEvt As Boolean) As Int16

        Dim typeFonc As eSchemaTable

        ' The ByRef flag is cleared first, so only Rdv_Recur returns it as True. This makes the
        ' two functions round-trip: ObtbTypeFonction(Rdv_Recur) gives crmd_rdv and True, and
        ' ObtListTypeEvt(crmd_rdv, True) gives Rdv_Recur again.
        pIsInitEvt = False

        Select Case pTypeEvt

            Case eTypeEvt.Rdv

                typeFonc = eSchemaTable.crmd_rdv

            ' Both appointment types map to the same table; the recurring case is carried only by
            ' the output flag.
            Case eTypeEvt.Rdv_Recur

                typeFonc = eSchemaTable.crmd_rdv

                pIsInitEvt = True

            Case eTypeEvt.Absence

                typeFonc = eSchemaTable.crmd_absence

            Case eTypeEvt.Annonce

                typeFonc = eSchemaTable.crmd_annonce

            Case eTypeEvt.Tache

                typeFonc = eSchemaTable.crmd_tache

            Case Else

                ' Unknown types return the numeric value of eTypeEvt.Inconnu, not a member of
                ' eSchemaTable.
                typeFonc = CInt(eTypeEvt.Inconnu)

        End Select

        Return typeFonc

    End Function

#End Region


#Region "Méthodes partagé"

    ''' <summary>
    ''' Builds and configures the Google or local Outlook calendar source described by
    ''' p_configAgenda and returns it through p_ret_sourceSync. The Boolean result says whether a
    ''' source was produced, and p_ret_msgErr holds the reason when the config is incomplete or an
    ''' exception occurs.
    ''' </summary>
    Public Shared Function Initialiser_Source_Syncronisation_Agenda(ByVal p_typeSource As eAgendaSource,
                                                                    ByVal p_configAgenda As claAppConfigSynchroAgenda,
                                                                    ByRef p_ret_sourceSync As ISourceSyncAgenda,
                                                                    ByRef p_ret_msgErr As String,
                                                                    Optional ByVal p_dateDebutHorizon As DateTime? = Nothing,
                                                                    Optional ByVal p_dateFinHorizon As DateTime? = Nothing,
                                                                    Optional ByVal p_dateDebutHorizonRec As DateTime? = Nothing,
                                                                    Optional ByVal p_dateFinHorizonRec As DateTime? = Nothing) As Boolean

        Dim strPrefixCategMail As String

        Try

            'Nouvelle source de synchronisation

            p_ret_sourceSync = Nothing

            ' Both outputs are reset first, so a False return never leaves a source or message
            ' from an earlier call in place.
            p_ret_msgErr = ""

            Select Case p_typeSource

                ' For Google, an e-mail address is required; without one the function returns
                ' False with a message and builds no source.
                Case eAgendaSource.google

                    'Google

                    If String.IsNullOrWhiteSpace(p_configAgenda.Email) Then

                        p_ret_msgErr = "Aucune adresse e-mail configurée pour la synchronisation de l'agenda"

                        Return False

                    End If

                    Dim sourceGoogle As CalreVo.Sync.Google.claSourceGoogle

                    ' Without a calendar id, the source is built from the e-mail alone and no
                    ' colour list is set. With an id, each of the five event types gets its own
                    ' Google event colour.
                    If String.IsNullOrWhiteSpace(p_configAgenda.Id_Calend) Then

                        sourceGoogle = New CalreVo.Sync.Google.claSourceGoogle(p_configAgenda.Email)

                    Else

                        Dim clCalendGoogle = New CalreVo.Sync.claCalend(p_configAgenda.Id_Calend, p_configAgenda.Nom_Calend, p_configAgenda.est_Principal)

                        sourceGoogle = New CalreVo.Sync.Google.claSourceGoogle(p_configAgenda.Email, clCalendGoogle)

                        Dim listAttribCouleurGoogle = New List(Of CalreVo.Sync.Google.claAttributEvtCouleurGoogle)

                        listAttribCouleurGoogle.Add(New CalreVo.Sync.Google.claAttributEvtCouleurGoogle(CalreVo.Sync.Google.eCouleurEvtGoogle.peacock, eTypeEvt.Rdv))

                        listAttribCouleurGoogle.Add(New CalreVo.Sync.Google.claAttributEvtCouleurGoogle(CalreVo.Sync.Google.eCouleurEvtGoogle.blueberry, eTypeEvt.Rdv_Recur))

                        listAttribCouleurGoogle.Add(New CalreVo.Sync.Google.claAttributEvtCouleurGoogle(CalreVo.Sync.Google.eCouleurEvtGoogle.sage, eTypeEvt.Tache))

                        listAttribCouleurGoogle.Add(New CalreVo.Sync.Google.claAttributEvtCouleurGoogle(CalreVo.Sync.Google.eCouleurEvtGoogle.flamingo, eTypeEvt.Absence))

                        listAttribCouleurGoogle.Add(New CalreVo.Sync.Google.claAttributEvtCouleurGoogle(CalreVo.Sync.Google.eCouleurEvtGoogle.banana, eTypeEvt.Annonce))

                        sourceGoogle.ListAttribCouleur = listAttribCouleurGoogle

                    End If

                    ' Horizon dates are applied only when all four are supplied; if any one is
                    ' missing, none is passed to the source.
                    If Not p_dateDebutHorizon Is Nothing AndAlso Not p_dateFinHorizon Is Nothing AndAlso Not p_dateDebutHorizonRec Is Nothing AndAlso Not p_dateFinHorizonRec Is Nothing Then

                        sourceGoogle.SetDatesHorizon(CDate(p_dateDebutHorizon), CDate(p_dateFinHorizon), CDate(p_dateDebutHorizonRec), CDate(p_dateFinHorizonRec))

                    End If

                    sourceGoogle.NomAppCli = "Reflex Client"

                    ' The client name, id and secret identify this application to the Google
                    ' sign-in process used by the source.
                    sourceGoogle.IdAppCli = "YOUR_GOOGLE_CLIENT_ID"

                    sourceGoogle.SecretAppCli = "YOUR_GOOGLE_CLIENT_SECRET"

                    ' The value is in milliseconds: 120000 gives the user two minutes to finish
                    ' signing in.
                    sourceGoogle.TimeOutMsAuthUser = 120000

                    ' The tokens obtained at sign-in are stored under the user's application data
                    ' folder, so later runs can reuse them.
                    sourceGoogle.CheminStockageTokens = claXmlIniManager.Get_UserAppData_Path

                    p_ret_sourceSync = sourceGoogle


                Case eAgendaSource.outlook_local

                    'Outlook local

                    Dim sourceOutlookLocal As claSourceOutlookLocal

                    ' A specific Outlook mailbox and calendar are used only when both ids are set.
                    ' If either is blank, the parameterless constructor is used and no category
                    ' list is assigned.
                    If String.IsNullOrWhiteSpace(p_configAgenda.Id_Mailbox) = False AndAlso String.IsNullOrWhiteSpace(p_configAgenda.Id_Calend) = False Then

                        Dim compteMail = New claCompteMailOutlook(p_configAgenda.Email, p_configAgenda.Id_Mailbox)

                        Dim calend = New claCalend(p_configAgenda.Id_Calend, p_configAgenda.Nom_Calend, p_configAgenda.est_Principal)

                        sourceOutlookLocal = New claSourceOutlookLocal(compteMail, calend)

                        Dim listCategMail = New List(Of claCategOutlookLocal)

                        ' Each category name is this prefix followed by the localized colour name.
                        ' Each of the five event types is tied to one Outlook category colour.
                        strPrefixCategMail = "Reflex - "

                        listCategMail.Add(New claCategOutlookLocal(strPrefixCategMail & Loc.GetText(Asy.IdRes, "synch_catg_bleu", "Bleu", New String() {}), Microsoft.Office.Interop.Outlook.OlCategoryColor.olCategoryColorBlue, eTypeEvt.Rdv))

                        listCategMail.Add(New claCategOutlookLocal(strPrefixCategMail & Loc.GetText(Asy.IdRes, "synch_catg_violet", "Violet", New String() {}), Microsoft.Office.Interop.Outlook.OlCategoryColor.olCategoryColorPurple, eTypeEvt.Rdv_Recur))

                        listCategMail.Add(New claCategOutlookLocal(strPrefixCategMail & Loc.GetText(Asy.IdRes, "synch_catg_vert", "Vert", New String() {}), Microsoft.Office.Interop.Outlook.OlCategoryColor.olCategoryColorGreen, eTypeEvt.Tache))

                        listCategMail.Add(New claCategOutlookLocal(strPrefixCategMail & Loc.GetText(Asy.IdRes, "synch_catg_orange", "Orange", New String() {}), Microsoft.Office.Interop.Outlook.OlCategoryColor.olCategoryColorRed, eTypeEvt.Absence))

                        listCategMail.Add(New claCategOutlookLocal(strPrefixCategMail & Loc.GetText(Asy.IdRes, "synch_catg_jaune", "Jaune", New String() {}), Microsoft.Office.Interop.Outlook.OlCategoryColor.olCategoryColorYellow, eTypeEvt.Annonce))

                        sourceOutlookLocal.ListeCateg = listCategMail

                    Else

                        'Outlook local - Pas de source mail associée définie - Utilisation du compte principal

                        sourceOutlookLocal = New claSourceOutlookLocal

                    End If

                    ' The same rule as for Google applies: all four horizon dates must be present
                    ' for any of them to be applied.
                    If Not p_dateDebutHorizon Is Nothing AndAlso Not p_dateFinHorizon Is Nothing AndAlso Not p_dateDebutHorizonRec Is Nothing AndAlso Not p_dateFinHorizonRec Is Nothing Then

                        sourceOutlookLocal.SetDatesHorizon(CDate(p_dateDebutHorizon), CDate(p_dateFinHorizon), CDate(p_dateDebutHorizonRec), CDate(p_dateFinHorizonRec))

                    End If

                    p_ret_sourceSync = sourceOutlookLocal

                ' An unsupported source type returns False with an empty error message.
                Case Else

                    p_ret_sourceSync = Nothing

                    Return False

            End Select

            ' Reached only after one of the two supported branches has stored its source.
            Return True


        Catch ex As Exception

            ' After the message is set, execution leaves the function with no Return, so the
            ' result is the Boolean default, False. p_ret_sourceSync is still Nothing unless the
            ' exception came after it was assigned.
            p_ret_msgErr = String.Format("Erreur de paramétrage de la synchronisation : {0}", ex.Message)

        End Try
    End Function

#End Region


End Class
