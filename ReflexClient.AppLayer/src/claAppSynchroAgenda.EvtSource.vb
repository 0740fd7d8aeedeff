Imports ReflexClient.Common
Imports ReflexClient.Common.dsAgendaEvt2

Imports CalreVo.Kernel
Imports CalreVo.Sync
Imports CalreVo.Sync.Outlook_Local

Partial Public Class claAppSynchroAgenda
    Inherits claAppRoot

#Region "Private declarations"

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Creates at most one appointment for the Reflex event and attaches to it each source
    ''' participant whose email is not already among the event's participant child rows. Every path
    ''' returns True, so a failure to load or save the appointment appears only in the journal.
    ''' </summary>
    Private Function Creation_crmd_rdv(xdrEvt As dtEvenementRow, pEvtSource1 As CalendarEvent) As Boolean

        ' An event with no participants needs no appointment, so nothing is loaded or saved.
        If pEvtSource1.ListeParticipant.Count = 0 Then
            Return True
        End If

        Dim ds_rdv_create As dsRdv0 = Nothing

        Dim dr_rdv_ajout As dsRdv0.crmd_rdvRow = Nothing

        Dim IndexParticipantAjoute As Integer = 0

        Dim dr_Participants As dtEvenement_participRow()

        ' Ajouter les participants supplémentaire de Reflex 
        dr_Participants = xdrEvt.GetChildRows(C_Relation_Participant)

        ' A participant whose email matches one of dr_Participants is skipped. Only unmatched
        ' participants go to the appointment.
        For Each evtPart1 As claParticipant In pEvtSource1.ListeParticipant

            If Not RDVMoinsParticipant_Matcher(dr_Participants, evtPart1.AdresseEmail) Then

                ' The appointment is loaded on the first unmatched participant only, and later
                ' participants reuse the same row. If every participant already matches, m_appRdv
                ' is never called.
                If dr_rdv_ajout Is Nothing Then

                    ' Creation de rendezvous
                    m_Journal.AjouterInfo("Création de rendez-vous pour l'évènement " & ObjetEtatennuiAffichageCourt(xdrEvt) &
                                         String.Format(" Agenda '{0}'", m_libelle_source))

                    ' Both tables are prepared before Fill_Detail_Rendezvous loads the event's
                    ' details by its id_enreg.
                    ds_rdv_create = New dsRdv0
                    ds_rdv_create.crmd_rdv.IdentifyColumns()
                    ds_rdv_create.crmd_rdv_particip.IdentifyColumns()

                    If m_appRdv.Fill_Detail_Rendezvous(ds_rdv_create, xdrEvt.id_enreg) Then

                        ' The first crmd_rdv row is used as the appointment that participants are
                        ' attached to and whose id is queued after the save.
                        dr_rdv_ajout = ds_rdv_create.crmd_rdv(0)

                    Else

                        m_Journal.AjouterInfo("Erreur Creation de rendez-vous : " & m_appRdv.ErrorMsg)
                        ' A failed load can only happen on the first unmatched participant, before
                        ' anything is added. The counter therefore stays 0 and the save below is
                        ' skipped.
                        Exit For

                    End If

                End If

                ' The counter grows only when AjoutderUnParticpant reports success. For example,
                ' with three participants, one already matched and two added, it ends at 2 and the
                ' journal shows "[2] participants".
                If AjoutderUnParticpant(evtPart1, ds_rdv_create, dr_rdv_ajout) Then

                    IndexParticipantAjoute += 1

                End If

            End If
        Next

        If IndexParticipantAjoute > 0 Then

            If m_appRdv.Update_Detail_Rendezvous(ds_rdv_create) Then

                m_Journal.AjouterInfo("Création de rendez-vous pour l'évènement " & ObjetEtatennuiAffichageCourt(xdrEvt) &
                                                           String.Format(" : [{0}] participants", IndexParticipantAjoute))


                ' Once the save succeeds, the new id_rdv is queued in the CRMD_RDV messenger list.
                m_list_Messenger(eSchemaTable.CRMD_RDV).ItemList.Add(dr_rdv_ajout.id_rdv, "", False)

            Else

                ' A failed save journals the source event's title, followed by the error text from
                ' m_appRdv.
                m_Journal.AjouterInfo("Erreur Creation de rendez-vous : " & String.Format("Agenda '{0}'", pEvtSource1.Titre))
                m_Journal.AjouterInfo(m_appRdv.ErrorMsg)

            End If

        End If

        Return True

    End Function

    ''' <summary>
    ''' Returns True only in one case. The Rdv flag must be configured, the sync user must be the
    ''' organiser, the event must have at least one participant, the Agenda_MotCle_Organisateur
    ''' preference must be off, and Evt_SansImportSansExport must be False for CRMD_RDV. Every other
    ''' path returns False.
    ''' </summary>
    Private Function Syncronisation_Evenement_par_categorie(pEvtSource1 As CalendarEvent) As Boolean

        Dim OK As Boolean

        ' The empty Then branch lets the method continue only when both conditions hold; otherwise
        ' it returns False at once.
        If m_config_synchro.TypeEvt.HasFlag(eTypeEvt.Rdv) AndAlso
            pEvtSource1.UserSyncEstOrganisateur Then
        Else

            OK = False
            If Not OK Then
                Return OK
            End If

        End If

        ' Events with no participants fall straight through to the final False.
        If pEvtSource1.ListeParticipant.Count > 0 Then

            ' When this server preference is on, the event is traced and rejected before the
            ' import/export check is made.
            If m_bd.Pref_Serveur.Agenda_MotCle_Organisateur Then

                AjouterInfo_Trace("" & ObjetEtatennuiAffichageCourt(pEvtSource1) & "")

                OK = False
                If Not OK Then
                    Return OK
                End If

            End If

            ' An event that is not flagged as excluded from both import and export is accepted
            ' here.
            If Not Evt_SansImportSansExport(eSchemaTable.CRMD_RDV, pEvtSource1) Then

                m_Journal.AjouterInfo("" & ObjetEtatennuiAffichageCourt(pEvtSource1) & "")

                OK = True
                If OK Then
                    Return OK
                End If

            End If

            ' Reached when the event is flagged as excluded; it is journaled and rejected.
            m_Journal.AjouterInfo("" & ObjetEtatennuiAffichageCourt(pEvtSource1) & "")

        End If

        Return False

    End Function

    ''' <summary>
    ''' Returns -1 when pMotifSynchro is not among the configured event types or when the sync user
    ''' is not the organiser. Otherwise it returns whatever ReccupererPerimetreEvt computes from the
    ''' event, the reason and the exclusion list.
    ''' </summary>
    Private Function Synchronisation_Participant(pEvttSource1 As CalendarEvent, pMotifSynchro As eTypeEvt, lstparticipantEx As List(Of Tuple(Of Int32, String, Byte))) As Integer

        '================================================

        ' Verifier si le type d'evènement doit etre synchrinisé : Evt principal ou creer par le user syncho

        If m_config_synchro.TypeEvt.HasFlag(pMotifSynchro) Then
        Else
            Return -1

        End If

        If pEvttSource1.UserSyncEstOrganisateur Then
        Else
            Return -1

        End If

        Return ReccupererPerimetreEvt(pEvttSource1, pMotifSynchro, lstparticipantEx)


    End Function

    ''' <summary>
    ''' Prepares m_synchroAgenda in a fixed order. It rejects a missing source and a configuration
    ''' owned by another user, builds the source object, copies the trace mode, checks the network
    ''' for remote links, then connects. Every failure journals a message and returns False.
    ''' </summary>
    Private Function Initialiser_Source_Synchro() As Boolean


        Dim OK As Boolean

        Dim oSourceSynchro As ISourceSyncAgenda = Nothing

        Dim MsgLog As String = ""

        If m_bd.Config_Synchro_Agenda.Source = eAgendaSource.eAgendaSource_Aucune Then

            AjouterInfo_Journal("")

            OK = False
            If Not OK Then

                Return False

            End If

        End If

        ' The configuration must belong to the current user id; any other owner stops the
        ' initialisation.
        If m_bd.Config_Synchro_Agenda.Id_User <> _Id_user Then

            AjouterInfo_Journal("")

            OK = False
            If Not OK Then

                Return False

            End If

        End If

        If Not String.IsNullOrWhiteSpace(m_config_synchro.Id_Mailbox) Then

            Dim oCompteMail As New claCompteMailOutlook(m_config_synchro.Email, m_config_synchro.Id_Mailbox)

        End If

        If Not String.IsNullOrWhiteSpace(m_config_synchro.Id_Calend) Then

            Dim oCalend As New claCalend(m_config_synchro.Id_Calend, m_config_synchro.Nom_Calend, m_config_synchro.est_Principal)

        End If

        ' The call gets the source type, the configuration and the four date-range fields. On
        ' failure MsgLog carries the reason that is journaled below.
        If Initialiser_Source_Syncronisation_Agenda(m_config_synchro.Source, m_config_synchro,
                                                       oSourceSynchro, MsgLog, m_dtDebut_Synchro, m_dtFin_Synchro, m_dtDebut_Synchro_Retro_Active, m_dtFin_Synchro_Retro_Active) Then


            ' m_synchroAgenda is assigned only here, and every later step uses it, so the earlier
            ' failure paths must return before reaching them.
            m_synchroAgenda = oSourceSynchro

        Else
            AjouterInfo_Journal(MsgLog)
            OK = False
            If Not OK Then
                Return False

            End If


        End If

        m_synchroAgenda.EnableTraceMode = _oBag.GlobalInfo.ModeTrace_Agenda

        'connecter a la source cible
        ' ================================================================================

        If m_synchroAgenda.LiaisonEstDistante Then

            ' The network check applies only to remote links; local sources go straight to the
            ' connection.
            If Not SystemTools.IsNetworkAvailable() Then

                AjouterInfo_Journal("")

                OK = False
                If Not OK Then

                    Return False

                End If

            End If
        End If


        Try

            ' A False from SeConnecter journals the source's own log. The Catch journals the
            ' exception message, plus MsgLog when MsgLog is not empty.
            If Not m_synchroAgenda.SeConnecter(False) Then

                AjouterInfo_Journal(m_synchroAgenda.MsgLog)
                OK = False
                Return False

            End If

        Catch ex As Exception

            If String.IsNullOrEmpty(m_synchroAgenda.MsgLog) = False Then

                AjouterInfo_Journal(ex.Message & System.Environment.NewLine & m_synchroAgenda.MsgLog)
            Else
                AjouterInfo_Journal(ex.Message)
            End If

            OK = Nothing
            Return False
        End Try

        m_Journal.AjouterInfo(String.Format("Connexion réussie pour la synchronisation de l'agenda pour l'utilsateur '{0}' " _
                                               , m_libelle_source, m_config_synchro.Email, m_config_synchro.Nom_Calend))

        ' Messages the source collected while connecting are journaled even when the connection
        ' succeeds.
        If Not String.IsNullOrWhiteSpace(m_synchroAgenda.MsgLog) Then
            m_Journal.AjouterInfo(m_synchroAgenda.MsgLog)
        End If

        Return True

    End Function

    ''' <summary>
    ''' Finds the first loaded source event whose iCal UID equals the row's agenda_uid, and returns
    ''' Nothing when none matches. With trace mode on, the miss is journaled with the uid and the
    ''' method returns at once; otherwise a shorter message is journaled.
    ''' </summary>
    Private Function Rechercher_Evt_Source(xdrEvt As dtEvenementRow) As CalendarEvent

        Dim oEvtSource As CalendarEvent = m_synchroEvtSourceList.Find(Function(evt) evt.ICalUid = xdrEvt.agenda_uid)

        If oEvtSource Is Nothing Then

            If _oBag.GlobalInfo.ModeTrace_Agenda Then

                m_Journal.AjouterInfo("" & ObjetEtatennuiAffichageCourt(xdrEvt) & String.Format("", m_libelle_source, xdrEvt.agenda_uid))
                Return oEvtSource

            End If

            m_Journal.AjouterInfo("" & ObjetEtatennuiAffichageCourt(xdrEvt) & String.Format("", m_libelle_source))

        End If

        Return oEvtSource

    End Function

#End Region

End Class
