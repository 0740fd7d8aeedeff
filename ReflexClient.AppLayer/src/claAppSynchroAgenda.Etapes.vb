Imports CalreVo.Kernel
Imports CalreVo.Sync
Imports ReflexClient.Common
Imports ReflexClient.DataLayer

' Les étapes de la synchronisation de l'agenda que lancent Debuter/Effectuer/Terminer_Synchro_Agenda.
' Règle : un événement modifié dans Reflex depuis la dernière synchro (colonnes sync_*) part vers la
' source ; sinon la source fait foi. Un événement organisé par l'utilisateur est primaire, une
' invitation reçue est secondaire.
Partial Public Class claAppSynchroAgenda
    Inherits claAppRoot

#Region "Etapes de la synchronisation"

    ''' <summary>
    ''' Resets the per-run report and failure flag and opens a journal prefixed with the client base
    ''' name. The journal is purged with a limit of 5000, then a header naming the source, mode and
    ''' user is written.
    ''' </summary>
    Private Sub Init_Debut_Synchro_Agenda(ByVal p_ModeSynchro As eModeSynchro)

        m_retour_echec_connexion = False
        m_compte_rendu = ""
        m_Journal = New claJournal("Base " & m_bd.Nom_BaseClient & " - ", True)
        m_Journal.PurgerJournal(5000)
        m_Journal.AjouterInfo(New String("-"c, 80))
        m_Journal.AjouterInfo(String.Format("Synchronisation de l'agenda avec {0} - {1}", m_libelle_source, CalreVo.Wpf.EnumHelper.GetDescription(p_ModeSynchro)))
        m_Journal.AjouterInfo("Utilisateur : " & _oBag.UserInfo.Nom_Prenom & " / " & _Id_user)

        ' One messenger selection per table a run can modify; creation and update methods add
        ' record ids to the matching ItemList, and Export_Messengers marks the non-empty ones.
        m_list_Messenger = New Dictionary(Of eSchemaTable, claMessengerSelection)
        For Each l_Table As eSchemaTable In {eSchemaTable.crmd_rdv, eSchemaTable.crmd_tache, eSchemaTable.crmd_absence, eSchemaTable.crmd_annonce}
            m_list_Messenger.Add(l_Table, New claMessengerSelection(l_Table))
        Next

    End Sub

    Private Sub Demarrer_Session()

        ' Marks the session start time; the period logged comes from m_dtDebut_Synchro and
        ' m_dtFin_Synchro, which must already be set.
        m_dtDebut_session = Now
        m_Journal.AjouterInfo(String.Format("Période synchronisée : du {0:d} au {1:d}.", m_dtDebut_Synchro, m_dtFin_Synchro))

    End Sub

    Private Sub Init_Listes_Synchro()

        ' Every run starts with empty lists. This must run before Init_Snapshot and before any
        ' creation, since CreationRdvTranche and CreationTache add to _list_Uid and lVUid.
        m_synchroEvtSourceList = New List(Of CalendarEvent)
        m_listAllReflex = New List(Of String)
        m_listAgendaToCreate = New List(Of String)
        m_listAgendaToUpdate = New List(Of String)
        m_listAgendaToDelete = New List(Of String)
        _list_Uid = New List(Of String)
        lVUid = New List(Of String)
        _lstEvtMAJ = New List(Of CalendarEvent)

    End Sub

    ''' <summary>Lit les événements des deux côtés et les classe.</summary>
    Private Function Init_Snapshot() As Boolean

        Dim l_NbErreurs As Integer

        ' Reflex rows are loaded first so Comparer_Evenements can match them against the source
        ' list.
        Liste_Synchro_Agenda_Lire()

        ' A failed read of the source aborts the snapshot and puts the source's message into the
        ' report. Unreadable events on their own only add to l_NbErreurs and are logged.
        If Not m_synchroAgenda.RecupererListEvt(m_config_synchro.Synchroniser_Rdv_Rec, m_synchroEvtSourceList, l_NbErreurs) Then
            AjouterInfo_Journal(m_synchroAgenda.MsgLog)
            Return False
        End If
        If l_NbErreurs > 0 Then m_Journal.AjouterInfo(String.Format("{0} événement(s) de {1} illisible(s).", l_NbErreurs, m_libelle_source))

        Comparer_Evenements(m_synchroEvtArray.dtEvenement, m_synchroEvtSourceList, m_listAllReflex, m_listAgendaToCreate, m_listAgendaToUpdate, m_listAgendaToDelete)
        Return True

    End Function

    ''' <summary>Classe les événements de la source face à ceux de Reflex : à créer dans Reflex (inconnus de Reflex),
    ''' à comparer (connus des deux côtés), supprimés dans la source (connus de Reflex seulement).</summary>
    Public Shared Sub Comparer_Evenements(ByVal p_Reflex As dsAgendaEvt2.dtEvenementDataTable, ByVal p_Source As List(Of CalendarEvent), ByVal p_Uid_Reflex As List(Of String),
                                          ByVal p_A_Creer As List(Of String), ByVal p_A_Comparer As List(Of String), ByVal p_Supprimes As List(Of String))

        ' Reflex rows with a blank uid have never reached the source and are left out of all three
        ' lists.
        For Each x As dsAgendaEvt2.dtEvenementRow In p_Reflex
            If Not String.IsNullOrWhiteSpace(x.agenda_uid) Then p_Uid_Reflex.Add(x.agenda_uid)
        Next

        For Each evt As CalendarEvent In p_Source
            ' A uid known to Reflex goes to comparison even if the source event is cancelled,
            ' while an unknown cancelled event is dropped. Example: Reflex holds A and B and the
            ' source sends A, C and a cancelled D; A is compared, C created, D ignored, and B
            ' treated as deleted in the source.
            If p_Uid_Reflex.Contains(evt.ICalUid) Then
                p_A_Comparer.Add(evt.ICalUid)
            ElseIf Not evt.EvtEstAnnule Then
                p_A_Creer.Add(evt.ICalUid)
            End If
        Next
        ' Except returns distinct values, so a uid shared by two Reflex rows is listed once.
        p_Supprimes.AddRange(p_Uid_Reflex.Except(p_Source.Select(Function(e) e.ICalUid)))

    End Sub

    ''' <summary>Reflex vers la source : les événements que l'utilisateur organise dans Reflex.</summary>
    Private Function Traitement_Synchro_Rdv_Primaire_Reflex() As Boolean

        Dim l_Ok As Boolean = True

        ' Every organised row is processed even after a failure, and any failure makes the step
        ' return False.
        For Each x As dsAgendaEvt2.dtEvenementRow In m_synchroEvtArray.dtEvenement
            If Not x.invitation AndAlso Not f_IsSynchronize(x) Then l_Ok = False
        Next
        Return l_Ok

    End Function

    ''' <summary>La source vers Reflex : les événements que l'utilisateur organise dans la source.</summary>
    Private Function Traitement_Synchro_Rdv_Primaire_Source() As Boolean

        Dim x As dsAgendaEvt2.dtEvenementRow
        Dim l_Recurrence As Boolean

        For Each evt As CalendarEvent In m_synchroEvtSourceList
            ' Invitations and cancelled events are left to the secondary step.
            If Not evt.UserSyncEstOrganisateur OrElse evt.EvtEstAnnule Then Continue For
            If m_listAgendaToCreate.Contains(evt.ICalUid) Then
                ' The -1 type makes the creation use the first family or type in the cache; types
                ' that map to neither tasks nor absences become rendezvous.
                Select Case CType(ObtbTypeFonction(evt.TypeEvt, l_Recurrence), eSchemaTable)
                    Case eSchemaTable.crmd_tache
                        CreationTache(evt, eOrigineCreationEvt.TacheDesignee, -1)
                    Case eSchemaTable.crmd_absence
                        Creer_Abs_De_Evt(evt, eOrigineCreationEvt.AbsenceDesignee, -1)
                    Case Else
                        CreationRdvTranche(evt, eOrigineCreationEvt.RdvOrganisateur, -1, False, "", Nothing, eReponseRdv.Aucune)
                End Select
            Else
                x = evt_Find(evt.ICalUid)
                ' Rows already cancelled, or held as invitations in Reflex, are not updated from
                ' the source here.
                If x IsNot Nothing AndAlso Not x.annule AndAlso Not x.invitation Then Mettre_A_Jour_Reflex(x, evt)
            End If
        Next

        ' Deletions are handled after the loop, for organised events only.
        Return Annuler_Evt_Supprimes(False)

    End Function

    ''' <summary>Les participants des rendez-vous que l'utilisateur organise : réponses, ajouts et retraits.</summary>
    Private Function Traitement_Synchro_Rdv_Secondaire_Reflex() As Boolean

        Dim evt As CalendarEvent

        For Each x As dsAgendaEvt2.dtEvenementRow In m_synchroEvtArray.dtEvenement
            ' Only organised, non-cancelled rendezvous have participants to reconcile. The first
            ' failure stops the step, unlike the primary Reflex step, which carries on.
            If x.invitation OrElse x.annule OrElse x.id_table <> eSchemaTable.crmd_rdv Then Continue For
            evt = Rechercher_Evt_Source(x)
            If evt Is Nothing Then Continue For
            m_dataAgenda = Donnees_Agenda(x)
            If Not Creation_crmd_rdv(x, evt) OrElse Not ComparerTypePartic(x, evt) Then Return False
        Next
        Return True

    End Function

    ''' <summary>Les invitations reçues dans la source : créées, mises à jour ou annulées dans Reflex.</summary>
    Private Function Traitement_Synchro_Rdv_Secondaire_Source() As Boolean

        Dim x As dsAgendaEvt2.dtEvenementRow
        Dim l_Moi As claParticipant

        For Each evt As CalendarEvent In m_synchroEvtSourceList
            If evt.UserSyncEstOrganisateur OrElse evt.EvtEstAnnule Then Continue For
            ' The user's own participant entry, found by the synchronised calendar's address,
            ' supplies the response to store.
            l_Moi = ReccupererParticipant(evt, m_synchroAgenda.AdrEmailCalend)
            x = evt_Find(evt.ICalUid)
            ' Any uid not in Reflex is created as an invitation. The organiser's person row is
            ' looked up by address, and the response defaults to Aucune when the user is not among
            ' the participants.
            If x Is Nothing Then
                CreationRdvTranche(evt, eOrigineCreationEvt.RdvInvite, -1, True, evt.AdrEmailOrganisateur, m_bd.Cache.Get_Personne_par_email(evt.AdrEmailOrganisateur),
                                   If(l_Moi Is Nothing, eReponseRdv.Aucune, CType(l_Moi.Reponse, eReponseRdv)))
            ElseIf x.invitation AndAlso Not x.annule Then
                ' Only a live invitation takes the source's values; an organised or cancelled
                ' Reflex row with this uid is left untouched. The stored response is replaced when
                ' the user's answer in the source differs.
                Mettre_A_Jour_Reflex(x, evt)
                If l_Moi IsNot Nothing AndAlso x.reponse <> l_Moi.Reponse Then DoSynchroToRefl_ConfirmReponse_Invitation(x, CType(l_Moi.Reponse, eReponseRdv))
            End If
        Next

        ' Then cancels invitations whose uid has disappeared from the source.
        Return Annuler_Evt_Supprimes(True)

    End Function

    Private Sub Export_Messengers()

        For Each l_Selection As claMessengerSelection In m_list_Messenger.Values
            ' Checked marks only the tables that received at least one id in this run.
            l_Selection.Checked = l_Selection.ItemList.Count > 0
            If l_Selection.Checked Then m_Journal.AjouterInfo(String.Format("{0} : {1} élément(s) modifié(s).", l_Selection.Id_Table, l_Selection.ItemList.Count))
        Next

    End Sub

    ''' <summary>Le nom de l'agenda suit celui de la source s'il y a été changé.</summary>
    Private Sub Mettre_A_Jour_Config_Synchro()

        ' The configured calendar is looked up by id; when it is not found, nothing is saved.
        Dim l_Calend As claCalend = m_synchroAgenda.RecupererListCalend().Find(Function(c) c.IdCalend = m_config_synchro.Id_Calend)

        If l_Calend IsNot Nothing AndAlso l_Calend.Nom <> m_config_synchro.Nom_Calend Then
            m_config_synchro.Nom_Calend = l_Calend.Nom
            m_config_synchro.Sauvegarder_Preferences_Synchro_Agenda()
        End If

    End Sub

    ''' <summary>Message remis à l'utilisateur en fin de session (compte rendu) et journalisé.</summary>
    Private Sub AjouterInfo_Journal(ByVal x As String)

        m_compte_rendu &= x & Environment.NewLine
        ' Before Init_Debut_Synchro_Agenda creates the journal, messages go to the database
        ' journal instead; the report text grows in both cases.
        If m_Journal Is Nothing Then
            m_bd.Ajouter_Info_Journal(x)
        Else
            m_Journal.AjouterInfo(x)
        End If

    End Sub

    ''' <summary>Vrai si aucune autre base client n'est synchronisée avec cet agenda ; sinon rend le nom de cette base.</summary>
    Public Function Controler_Unicite_Config_Agenda(ByVal p_Id_Calend As String, ByRef p_Config_Existante As String) As Boolean

        p_Config_Existante = ""
        ' An empty calendar id cannot clash and passes at once.
        If String.IsNullOrEmpty(p_Id_Calend) Then Return True
        m_bd.Fill_Liste_SQLServer_Bases()
        ' Each other client base is read for its stored calendar id, skipping the current base.
        ' The first match returns False and names that base.
        For Each l_Base As String In m_bd.ListeBasesClient
            If l_Base <> m_bd.Nom_BaseClient AndAlso oDataBase.Registre.ReadKey_FromBase(l_Base, t.bdy("", 63255), "") = p_Id_Calend Then
                p_Config_Existante = l_Base
                Return False
            End If
        Next
        Return True

    End Function

#End Region

#Region "Outils des étapes"

    ''' <summary>Un événement organisé dans Reflex : créé, supprimé ou modifié dans la source.</summary>
    Private Function f_IsSynchronize(ByVal x As dsAgendaEvt2.dtEvenementRow) As Boolean

        Dim evt As CalendarEvent

        ' Types not selected in the configuration, and recurring rows when recurring rendezvous
        ' are not synchronised, count as success without touching the source.
        If Not m_config_synchro.TypeEvt.HasFlag(ObtListTypeEvt(x.id_table, False)) Then Return True
        If x.occurrence AndAlso Not m_config_synchro.Synchroniser_Rdv_Rec Then Return True
        m_dataAgenda = Donnees_Agenda(x)

        ' A row without a uid has never been sent: a cancelled one needs nothing, and any other is
        ' created in the source.
        If String.IsNullOrWhiteSpace(x.agenda_uid) Then
            Return x.annule OrElse AjouterRdvOutlook(x, m_synchroAgenda.AdrEmailCalend)
        End If

        evt = Rechercher_Evt_Source(x)
        ' A uid absent from the source is left to the deletion handling and counts as success.
        If evt Is Nothing Then Return True

        ' A cancelled row removes the event from the source and then flags sync_annule, so it is
        ' not removed again.
        If x.annule Then
            If Not _SupprimerEvt(x.id_table, x.id_enreg, x.date_fin.ToString, x.agenda_uid, True) Then Return False
            BasculerColonneSync_Annule(x)
            Return True
        End If

        ' Each field is pushed only when Reflex differs from its sync_ copy, and that copy is
        ' refreshed only after the push succeeds. Any failed push returns False at once, so later
        ' fields wait for the next run. A moved start recreates the event rather than editing it.
        If Not ComparerHrsDateDebut(x) Then
            If Not CreerEvtOutlook(x) Then Return False
            RaffraichirColonnesSync_DateDebFin(x)
        End If
        If x.Issync_titreNull OrElse x.titre <> x.sync_titre Then
            If Not _ModifierTitreEvtDansOutlook(x, evt.DateDebUtc, evt_txtSujet(x)) Then Return False
            RaffraichirColonnesSync_Titre(x, x.titre)
        End If
        If Not ComparerLieuSync(x) Then
            If Not _ModifierEvt(x, evt.DateDebUtc) Then Return False
            RaffraichirColonnesSync_Lieu(x)
        End If
        Return True

    End Function

    ''' <summary>Un événement que Reflex n'a pas changé depuis la dernière synchro prend les valeurs de la source.</summary>
    Private Sub Mettre_A_Jour_Reflex(ByVal x As dsAgendaEvt2.dtEvenementRow, ByVal evt As CalendarEvent)

        ' Refreshed for this row's table before the update helpers run.
        m_dataAgenda = Donnees_Agenda(x)

        ' A field is pulled from the source only when Reflex still matches its sync_ copy and the
        ' source value differs. The sync_ copy is refreshed only if the write succeeds, so a
        ' failed write is retried next run. Title changes also need a non-null sync_titre.
        If ComparerHrsDateDebut(x) AndAlso Not ComparerPlageRdv(x, evt) Then
            x.date_debut = evt.DateDebUtc
            x.date_fin = evt.DateFinUtc
            x.journee_entiere = evt.TouteJournee
            If DoSynchroToRefl_Modif_Dates(x) Then RaffraichirColonnesSync_DateDebFin(x)
        End If
        If Not x.Issync_titreNull AndAlso x.titre = x.sync_titre AndAlso Not ComparerTitre(x, evt) Then
            x.titre = NettoyerTitreEvt(evt)
            If DoSynchroToRefl_Modif_Titre(x) Then RaffraichirColonnesSync_Titre(x, x.titre)
        End If
        If ComparerLieuSync(x) AndAlso Not ComparerLieu(x, evt) Then
            x.lieu = NettoyerLieuEvt(evt)
            If Modifier_Un_Rdv_Lieu(x) Then RaffraichirColonnesSync_Lieu(x)
        End If
        ' The description has no sync_ copy, so any difference takes the source value and nothing
        ' is refreshed.
        If Not ComparerDescription(x, evt) Then
            x.description = NettoyerDescriptionEvt(evt)
            DoSynchroToRefl_Modif_Description(x)
        End If

    End Sub

    Private Function DoSynchroToRefl_Modif_Titre(ByVal x As dsAgendaEvt2.dtEvenementRow) As Boolean

        Dim blnOk As Boolean

        ' Only rendezvous, tasks and announcements have a title update. Other tables leave blnOk
        ' False, so nothing is logged and the caller does not refresh sync_titre.
        Select Case CType(x.id_table, eSchemaTable)
            Case eSchemaTable.crmd_rdv
                blnOk = m_appRdv.Update_Titre_Rendezvous(x.id_enreg, x.titre)
            Case eSchemaTable.crmd_tache
                blnOk = m_claApptache.Update_Titre_Tache(x.id_enreg, x.titre)
            Case eSchemaTable.crmd_annonce
                blnOk = m_appAnnonce.Update_Titre_Annonce(x.id_enreg, x.titre)
        End Select
        If blnOk Then
            m_Journal.AjouterInfo(ObjetEtatennuiAffichageCourt(x) & " : titre repris de " & m_libelle_source)
            m_list_Messenger(CType(x.id_table, eSchemaTable)).ItemList.Add(x.id_enreg, "", False)
        End If
        Return blnOk

    End Function

    ''' <summary>Les événements supprimés dans la source sont annulés dans Reflex (invitations reçues ou non).</summary>
    Private Function Annuler_Evt_Supprimes(ByVal p_Invitations As Boolean) As Boolean

        Dim x As dsAgendaEvt2.dtEvenementRow

        ' Called once for organised events and once for invitations, so each deleted uid is
        ' handled by the step that owns it. Rows already cancelled are skipped, and the step
        ' always returns True.
        For Each l_Uid As String In m_listAgendaToDelete
            x = evt_Find(l_Uid)
            If x Is Nothing OrElse x.annule OrElse x.invitation <> p_Invitations Then Continue For
            If x.occurrence AndAlso Not m_config_synchro.Synchroniser_Rdv_Rec Then Continue For
            m_dataAgenda = Donnees_Agenda(x)
            Annuler_Une_Abs_Presente(x)
        Next
        Return True

    End Function

    Private Function Donnees_Agenda(ByVal x As dsAgendaEvt2.dtEvenementRow) As claDataAgenda
        ' _Id_env is narrowed with CByte, so it must lie between 0 and 255.
        Return New claDataAgenda(CByte(_Id_env), _oBag.UserInfo, oDataBase, CType(x.id_table, eSchemaTable))
    End Function

    ''' <summary>L'identifiant que la source a donné à un événement créé depuis Reflex est enregistré dans Reflex.</summary>
    Private Sub MAJAgendaRDV(ByVal x As dsAgendaEvt2.dtEvenementRow, ByVal evt As CalendarEvent)

        ' The uid is saved in Reflex with the title and location, then all sync_ copies are
        ' snapshotted so the next run sees no difference. The uid is also recorded so
        ' Evt_SansImportSansExport does not pair it again.
        MAJIdEnregSurEvt(x, evt)
        m_dataAgenda.Update_Agenda_Uid(x.id_enreg, x.agenda_uid, x.titre, x.lieu)
        RaffraichirColonnesSync_DateDebFin(x)
        RaffraichirColonnesSync_Titre(x, x.titre)
        RaffraichirColonnesSync_Lieu(x)
        _list_Uid.Add(x.agenda_uid)

    End Sub

    Private Sub VerifierDoublonsIUid(ByVal p_Uid As String)

        ' Only logs; callers go on to store the record even when the uid is already attached to a
        ' Reflex row.
        If Not String.IsNullOrEmpty(p_Uid) AndAlso evt_Find(p_Uid) IsNot Nothing Then
            m_Journal.AjouterInfo(C_Tabulation_Error & String.Format("L'identifiant {0} est déjà rattaché à un événement de Reflex.", p_Uid))
        End If

    End Sub

#End Region

End Class

Namespace My.Resources

    ''' <summary>Textes du journal de la synchronisation de l'agenda.</summary>
    Friend Module SynchroAgenda_Textes
        ''' <summary>
        ''' The pattern uses placeholders {0} to {3}, so String.Format needs at least four
        ''' arguments.
        ''' </summary>
        Friend ReadOnly Property SynchroAgenda_ObjetContient_ObjetNonTrouveOutlook2016 As String = "« {1} » ({2}) du {0}{3}"
        Friend ReadOnly Property SynchroAgenda_ObjetRappel_DateRappelSupplementaire As String = " - occurrence prévue le "
        ''' <summary>
        ''' Day and month are two digits and the hour uses the 24-hour clock, so a time reads 14:07
        ''' rather than 2:07 PM.
        ''' </summary>
        Friend ReadOnly Property SynchroAgenda_CommentaireEvt_FormatDateUtc As String = "dd/MM/yyyy HH:mm"
        Friend ReadOnly Property SynchroAgenda_CommentaireEvt_FormatDateOccurrence As String = "dd/MM/yyyy HH:mm"
    End Module

End Namespace
