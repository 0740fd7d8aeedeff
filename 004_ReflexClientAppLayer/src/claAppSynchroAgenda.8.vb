Imports ReflexClient.Common
Imports ReflexClient.Common.dsAgendaEvt2

Imports CalreVo.Kernel
Imports CalreVo.Sync
Imports CalreVo.Sync.Outlook_Local

Partial Public Class claAppSynchroAgenda
    Inherits claAppRoot

#Region "Private declarations"

    Private oclaAppLayer As ClaAppLayer

    Private oclaAppConfigSynchroAgenda As claAppConfigSynchroAgenda

    Private oISourceSyncAgenda As ISourceSyncAgenda

    Private oclaAppRdv As claAppRdv

    Private oLst_Evt_source As List(Of CalendarEvent)

    Private dic_Lier_Entite As Dictionary(Of eSchemaTable, claMessengerSelection)

    Private dt_lastsync_agenda0 As Date

    Private dt_sync_agenda_source As Date

    Private dt_sync_agenda_reflex As Date

    Private dt_sync_agenda_desact As Date

    Private NomCompletUser As String

    Private oJournalSynchro As claJournal

#End Region

#Region "Private Methods"

    Private Function Creation_crmd_rdv(xdrEvt As dtEvenementRow, pEvtSource1 As CalendarEvent) As Boolean

        If pEvtSource1.ListeParticipant.Count = 0 Then
            Return True
        End If

        Dim ds_rdv_create As dsRdv0 = Nothing

        Dim dr_rdv_ajout As dsRdv0.crmd_rdvRow = Nothing

        Dim IndexParticipantAjoute As Integer = 0

        Dim dr_Participants As dtEvenement_participRow()

        ' Ajouter les participants supplémentaire de Reflex 
        dr_Participants = xdrEvt.GetChildRows("FK_tevent_partic_to_tevent")

        For Each evtPart1 As claParticipant In pEvtSource1.ListeParticipant

            If Not estParticipantPresent(dr_Participants, evtPart1.AdresseEmail) Then

                If dr_rdv_ajout Is Nothing Then

                    ' Creation de rendezvous
                    oJournalSynchro.AjouterInfo("Création de rendez-vous pour l'évènement " & StringAppContact(xdrEvt) &
                                         String.Format(" Agenda '{0}'", NomCompletUser))

                    ds_rdv_create = New dsRdv0
                    ds_rdv_create.crmd_rdv.IdentifyColumns()
                    ds_rdv_create.crmd_rdv_particip.IdentifyColumns()

                    If oclaAppRdv.Fill_Detail_Rendezvous(ds_rdv_create, xdrEvt.id_enreg) Then

                        dr_rdv_ajout = ds_rdv_create.crmd_rdv(0)

                    Else

                        oJournalSynchro.AjouterInfo("Erreur Creation de rendez-vous : " & oclaAppRdv.ErrorMsg)
                        Exit For

                    End If

                End If

                If Existe_Participant(evtPart1, ds_rdv_create, dr_rdv_ajout) Then

                    IndexParticipantAjoute += 1

                End If

            End If
        Next

        If IndexParticipantAjoute > 0 Then

            If oclaAppRdv.Update_Detail_Rendezvous(ds_rdv_create) Then

                oJournalSynchro.AjouterInfo("Création de rendez-vous pour l'évènement " & StringAppContact(xdrEvt) &
                                                           String.Format(" : [{0}] participants", IndexParticipantAjoute))


                dic_Lier_Entite(eSchemaTable.CRMD_RDV).ItemList.Add(dr_rdv_ajout.id_rdv, "", False)

            Else

                oJournalSynchro.AjouterInfo("Erreur Creation de rendez-vous : " & String.Format("Agenda '{0}'", pEvtSource1.Titre))
                oJournalSynchro.AjouterInfo(oclaAppRdv.ErrorMsg)

            End If

        End If

        Return True

    End Function

    Private Function Syncronisation_Evenement_par_categorie(pEvtSource1 As CalendarEvent) As Boolean

        Dim OK As Boolean

        If oclaAppConfigSynchroAgenda.TypeEvt.HasFlag(eTypeEvt.eTypeEvtPrincipal) AndAlso
            pEvtSource1.UserSyncEstOrganisateur Then
        Else

            OK = False
            If Not OK Then
                Return OK
            End If

        End If

        If pEvtSource1.ListeParticipant.Count > 0 Then

            If oclaAppLayer.Pref_Serveur.Agenda_MotCle_Organisateur Then

                AjouterTrace("" & StringEvt(pEvtSource1) & "")

                OK = False
                If Not OK Then
                    Return OK
                End If

            End If

            If Not Verifier_Lien_Entite(eSchemaTable.CRMD_RDV, pEvtSource1) Then

                oJournalSynchro.AjouterInfo("" & StringEvt(pEvtSource1) & "")

                OK = True
                If OK Then
                    Return OK
                End If

            End If

            oJournalSynchro.AjouterInfo("" & StringEvt(pEvtSource1) & "")

        End If

        Return False

    End Function

    Private Function Synchronisation_Participant(pEvttSource1 As CalendarEvent, pMotifSynchro As eTypeEvt, lstparticipantEx As List(Of Tuple(Of Int32, String, Byte))) As Integer

        Dim Retour As Integer

        '================================================

        ' Verifier si le type d'evènement doit etre synchrinisé : Evt principal ou creer par le user syncho

        If oclaAppConfigSynchroAgenda.TypeEvt.HasFlag(pMotifSynchro) Then
        Else
            Return -1

        End If

        If pEvttSource1.UserSyncEstOrganisateur Then
        Else
            Return -1

        End If

        Retour = Traitement_Participant(pEvttSource1, pMotifSynchro, lstparticipantEx)

        Return Retour


    End Function

    Private Function Initialiser_Source_Synchro() As Boolean


        Dim OK As Boolean

        Dim oSourceSynchro As ISourceSyncAgenda = Nothing

        Dim MsgLog As String = ""

        If oclaAppLayer.Config_Synchro_Agenda.Source = eAgendaSource.eAgendaSource_Aucune Then

            AjouterJournalTrace("")

            OK = False
            If Not OK Then

                Return False

            End If

        End If

        If oclaAppLayer.Config_Synchro_Agenda.Id_User <> _Id_user Then

            AjouterJournalTrace("")

            OK = False
            If Not OK Then

                Return False

            End If

        End If

        If Not String.IsNullOrWhiteSpace(oclaAppConfigSynchroAgenda.Id_Mailbox) Then

            Dim oCompteMail As New claCompteMailOutlook(oclaAppConfigSynchroAgenda.Email, oclaAppConfigSynchroAgenda.Id_Mailbox)

        End If

        If Not String.IsNullOrWhiteSpace(oclaAppConfigSynchroAgenda.Id_Calend) Then

            Dim oCalend As New claCalend(oclaAppConfigSynchroAgenda.Id_Calend, oclaAppConfigSynchroAgenda.Nom_Calend, oclaAppConfigSynchroAgenda.est_Principal)

        End If

        If Initialiser_Source_Syncronisation_Agenda(oclaAppConfigSynchroAgenda.Source, oclaAppConfigSynchroAgenda,
                                                       oSourceSynchro, MsgLog, dt_lastsync_agenda0, dt_sync_agenda_source, dt_sync_agenda_reflex, dt_sync_agenda_desact) Then


            oISourceSyncAgenda = oSourceSynchro

        Else
            AjouterJournalTrace(MsgLog)
            OK = False
            If Not OK Then
                Return False

            End If


        End If

        oISourceSyncAgenda.EnableTraceMode = _oBag.GlobalInfo.ModeTrace_Agenda

        'connecter a la source cible
        ' ================================================================================

        If oISourceSyncAgenda.LiaisonEstDistante Then

            If Not SystemTools.IsNetworkAvailable() Then

                AjouterJournalTrace("")

                OK = False
                If Not OK Then

                    Return False

                End If

            End If
        End If


        Try

            If Not oISourceSyncAgenda.SeConnecter(False) Then

                AjouterJournalTrace(oISourceSyncAgenda.MsgLog)
                OK = False
                Return False

            End If

        Catch ex As Exception

            If String.IsNullOrEmpty(oISourceSyncAgenda.MsgLog) = False Then

                AjouterJournalTrace(ex.Message & System.Environment.NewLine & oISourceSyncAgenda.MsgLog)
            Else
                AjouterJournalTrace(ex.Message)
            End If

            OK = Nothing
            Return False
        End Try

        oJournalSynchro.AjouterInfo(String.Format("Connexion réussie pour la synchronisation de l'agenda pour l'utilsateur '{0}' " _
                                               , NomCompletUser, oclaAppConfigSynchroAgenda.Email, oclaAppConfigSynchroAgenda.Nom_Calend))

        If Not String.IsNullOrWhiteSpace(oISourceSyncAgenda.MsgLog) Then
            oJournalSynchro.AjouterInfo(oISourceSyncAgenda.MsgLog)
        End If

        Return True

    End Function

    Private Function Rechercher_Evt_Source(xdrEvt As dtEvenementRow) As CalendarEvent

        Dim oEvtSource As CalendarEvent = oLst_Evt_source.Find(Function(evt) evt.agenda_uid = xdrEvt.agenda_uid)

        If oEvtSource Is Nothing Then

            If _oBag.GlobalInfo.ModeTrace_Agenda Then

                oJournalSynchro.AjouterInfo("" & StringAppContact(xdrEvt) & String.Format("", NomCompletUser, xdrEvt.agenda_uid))
                Return oEvtSource

            End If

            oJournalSynchro.AjouterInfo("" & StringAppContact(xdrEvt) & String.Format("", NomCompletUser))

        End If

        Return oEvtSource

    End Function

#End Region

End Class
