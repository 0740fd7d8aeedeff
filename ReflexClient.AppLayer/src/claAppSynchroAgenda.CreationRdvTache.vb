Imports ReflexClient.Common
Imports CalreVo.Common
Imports CalreVo.Kernel
Imports CalreVo.Sync
Imports CalreVo.Outils
Imports CalreVo.Framework
Imports CalreVo.Serveur.Common

Partial Public Class claAppSynchroAgenda
    Inherits claAppRoot

    ''' <summary>
    ''' Raw iCal uids of recurring series whose source event has already been retagged as a
    ''' recurring rendezvous in this run, so each series is retagged once; Init_Listes_Synchro gives
    ''' it a fresh list.
    ''' </summary>
    Private lVUid As List(Of String)

    ''' <summary>
    ''' Creates one Reflex rendezvous from a source event, either as a received invitation
    ''' (organiser and company come from the user row) or as one the user organises (source
    ''' participants are copied). It is skipped with a journal entry when the uid is too long or
    ''' Can_Add_Rendezvous refuses it. Otherwise the sync_* columns are set equal to the stored
    ''' values, so the next run sees no change on either side.
    ''' </summary>
    Private Sub CreationRdvTranche(ByVal x As CalendarEvent, ByVal Origine As eOrigineCreationEvt, ByVal idtypeRdv As Integer, ByVal invitation As Boolean, ByVal EmailInvitation As String, ByVal user As dsPersonne.dtPersonneRow, ByVal rep As eReponseRdv)
        Dim ds As New dsRdv0
        Dim NbCarAvant As Integer
        Dim NbCarMax As Integer
        NbCarAvant = x.ICalUid.Length
        NbCarMax = 2000
        ' Uids over 2000 characters are rejected before any dataset work; a 2,500-character uid
        ' logs both 2000 and 2500 and creates nothing.
        If NbCarAvant > NbCarMax Then
            m_Journal.AjouterInfo(Utf8ToStr(57179) + String.Format(Utf8ToStr(57180), x.Titre))
            m_Journal.AjouterInfo(String.Format(Utf8ToStr(57181), NbCarMax, x.ICalUid.Length))
            Exit Sub
        End If
        Dim titre As String = NettoyerTitreEvt(x)
        If m_appRdv.Can_Add_Rendezvous(titre, x.DateDebUtc) = False Then
            m_Journal.AjouterInfo(Utf8ToStr(57182) + m_appRdv.ErrorMsg)
            Exit Sub
        End If
        ' New_Detail_Rendezvous is expected to leave a row at index 0 of crmd_rdv, which the With
        ' block fills in.
        m_appRdv.New_Detail_Rendezvous(ds)
        With ds.crmd_rdv(0)
            .id_user_agenda = _Id_user
            ' A type of zero or less, such as the -1 passed by the step methods, falls back to the
            ' first rendezvous family in the cache.
            If idtypeRdv > 0 Then
                .id_fam_rdv = idtypeRdv
            Else
                .id_fam_rdv = m_bd.Cache.ds_FamRdv.crmp_fam_rdv(0).id_fam_rdv
            End If
            .date_debut = x.DateDebUtc
            .date_fin = x.DateFinUtc
            .journee_entiere = x.TouteJournee
            .occurrence = x.EstRecurrence
            ' The planned occurrence date is stored only for recurring events.
            If x.EstRecurrence Then .date_prevue_occurrence = x.DateDebTheoriqueUtc
            .agenda_uid = x.ICalUid
            .agenda_uid_orga = x.IcalUidOrganisateur
            .id_opport = 0
            .confirme = True
            .titre = titre
            .lieu = NettoyerLieuEvt(x)
            .description = NettoyerDescriptionEvt(x)
            .id_origine_creation = Origine
            .invitation = invitation
            If invitation = True Then
                .email_invitation = EmailInvitation
                .reponse = rep
                ' contact
                If Not user Is Nothing Then
                    ' The organiser is linked to a Reflex user only when the person found comes
                    ' from the crmp_user table; a contact or an unknown address leaves 0.
                    If user.id_table = eSchemaTable.crmp_user Then
                        .id_user_organisateur = user.id_enreg
                    Else : .id_user_organisateur = 0
                    End If
                Else : .id_user_organisateur = 0
                End If
                If Not user Is Nothing AndAlso user.id_societe > 0 Then
                    m_Journal.AjouterInfo(Utf8ToStr(57183) + String.Format(Utf8ToStr(57184), user.lib_societe, user.id_societe))
                    .id_societe = user.id_societe
                Else : .id_societe = 0
                End If
            Else
                .email_invitation = ""
                .reponse = eReponseRdv.None
                .id_user_organisateur = _Id_user
                .id_societe = 0
                ' Each source participant adds a participant row. The first contact with a company
                ' gives the rendezvous its id_societe, because AjoutderUnParticpant sets it only
                ' while it is still 0.
                For Each p As claParticipant In x.ListeParticipant
                    AjoutderUnParticpant(p, ds, ds.crmd_rdv(0))
                Next
            End If
            ' The sync_* columns record the values just written; later runs treat a difference
            ' between a column and its sync_ copy as a change made in Reflex.
            .sync_titre = .titre
            .sync_date_debut = .date_debut
            .sync_date_fin = .date_fin
            .sync_journee_entiere = .journee_entiere
            .sync_lieu = .lieu
            .sync_uid_non_trouve = False
            .sync_annule = False
            ' When cleaning changed the title or location, the cleaned text is written back to the
            ' source event so both sides hold the same value.
            If .sync_titre <> x.Titre Then ModifierTitreEvt(x, .sync_titre)
            If .sync_lieu <> x.Lieu Then ModifierLieuEvt(x, .sync_lieu)
            If x.EstRecurrence Then
                ' Compares the theoretical start with the actual start; the result is Nothing when
                ' either side is Nothing.
                Dim b As Boolean? = x.DateDebTheoriqueUtc = x.DateDebUtc
                ' The source event gets the recurring type only when both starts are known and
                ' equal and the series uid is new. A Nothing result passes this outer test but not
                ' the inner one.
                If b Is Nothing OrElse b.Value Then
                    If lVUid.Contains(x.IcalUidBrut) = False Then
                        If b IsNot Nothing Then
                            _ModifierTypeEvt(x, eTypeEvt.Rdv_Recur)
                            lVUid.Add(x.IcalUidBrut)
                        End If
                    End If
                End If
            Else
                _ModifierTypeEvt(x, eTypeEvt.Rdv)
            End If
            ' Duplicate uids are only logged; the rendezvous is still added.
            Me.VerifierDoublonsIUid(.agenda_uid)
            VerifierDoublonsIUid(.agenda_uid_orga)
            ' On success the new id is queued in the messenger selection, and the uid is recorded
            ' in _list_Uid so Evt_SansImportSansExport will not match it again in this run. A
            ' failure falls through to the error log below.
            If m_appRdv.Add_Detail_Rendezvous(ds) Then
                m_Journal.AjouterInfo(Utf8ToStr(57374) + String.Format(Utf8ToStr(57375), .titre, .id_rdv))
                m_list_Messenger(eSchemaTable.Rendezvous).ItemList.Add(.id_rdv, "", False)
                _list_Uid.Add(x.ICalUid)
                Exit Sub
            End If
        End With
        m_Journal.AjouterInfo(Utf8ToStr(57179) + String.Format(Utf8ToStr(57180), x.Titre))
        m_Journal.AjouterInfo(m_appRdv.ErrorMsg)
    End Sub

    ''' <summary>
    ''' Adds one participant row for a source participant by resolving the address to a Reflex
    ''' person. A crmp_user gives its id as id_user; a contact gives 0 but may supply the rendezvous
    ''' company; anything else gives 0. Returns True in every path.
    ''' </summary>
    Private Function AjoutderUnParticpant(ByVal x As claParticipant, ByVal ds As dsRdv0, ByVal dr As dsRdv0.crmd_rdvRow) As Boolean
        Dim user As dsPersonne.dtPersonneRow
        Dim Id_user1 As Short = 0
        user = m_bd.Cache.Get_Personne_par_email(x.AdresseEmail)
        Dim typeTable As eSchemaTable
        If Not user Is Nothing Then
            typeTable = user.id_table
            Select Case typeTable
                Case eSchemaTable.Contact
                    Id_user1 = 0
                    m_Journal.AjouterInfo(Utf8ToStr(57153) + String.Format(Utf8ToStr(61149), x.AdresseEmail, user.id_enreg))
                    If dr.id_societe = 0 AndAlso user.id_societe > 0 Then
                        m_Journal.AjouterInfo(Utf8ToStr(61447) + String.Format(Utf8ToStr(58306), user.lib_societe, user.id_societe))
                        dr.id_societe = user.id_societe
                    End If
                Case eSchemaTable.crmp_user
                    Id_user1 = user.id_enreg
                    m_Journal.AjouterInfo(Utf8ToStr(57153) + String.Format(Utf8ToStr(62412), x.AdresseEmail, user.id_enreg))
                Case Else
                    Id_user1 = 0
            End Select
        Else
            Id_user1 = 0
            m_Journal.AjouterInfo(Utf8ToStr(57153) + String.Format(Utf8ToStr(57120), x.AdresseEmail))
        End If
        ' The email is stored trimmed and lower-cased, the same form RDVMoinsParticipant_Matcher
        ' compares against.
        With ds.crmd_rdv_particip.AddNewRow(dr.id_env)
            .id_rdv = dr.id_rdv
            .id_user = Id_user1
            .email = x.AdresseEmail.Trim.ToLower
            .reponse = x.Reponse
        End With
        Return True
    End Function

    ''' <summary>
    ''' Creates a Reflex task from a source event with the same length and Can_Add checks as
    ''' CreationRdvTranche. Unlike a rendezvous, it has no location and no participants, a fixed
    ''' priority of 3, the minimum date as due date, and the description copied without cleaning.
    ''' </summary>
    Private Sub CreationTache(ByVal x As CalendarEvent, ByVal Origine As eOrigineCreationEvt, ByVal LibTypeTache As Integer)
        Dim ds As New dsTache0
        Dim Titre As String
        Dim NbCarAvant As Integer
        Dim NbCarMax As Integer
        NbCarAvant = x.ICalUid.Length
        NbCarMax = 2000
        If NbCarAvant > NbCarMax Then
            m_Journal.AjouterInfo(Utf8ToStr(57186) + String.Format(Utf8ToStr(57187), x.Titre))
            m_Journal.AjouterInfo(String.Format(Utf8ToStr(57188), NbCarMax, x.ICalUid.Length))
            Exit Sub
        End If
        Titre = NettoyerTitreEvt(x)
        If m_claApptache.Can_Add_Tache(Titre, x.DateDebUtc) = False Then
            m_Journal.AjouterInfo(Utf8ToStr(57189) + m_claApptache.ErrorMsg)
            Exit Sub
        End If
        m_claApptache.New_Detail_Tache(ds)
        With ds.crmd_tache(0)
            ' A type id of zero or less uses the first task type in the cache.
            If LibTypeTache > 0 Then
                .id_type_tache = LibTypeTache
            Else
                .id_type_tache = m_bd.Cache.ds_TypeTache.crmp_type_tache(0).id_type_tache
            End If
            .id_priorite = 3
            .id_user_agenda = _Id_user
            .titre = Titre
            .date_planif = x.DateDebUtc
            .date_fin_planif = x.DateFinUtc
            .journee_entiere = x.TouteJournee
            .planifie = True
            .date_echeance = Constantes.ctDATE_MIN
            .id_opport = 0
            .description = x.Description
            .id_societe = 0
            .agenda_uid = x.ICalUid
            .id_origine_creation = Origine
            ' Only title and dates get sync_ copies, so these are the task fields later runs can
            ' detect as changed in Reflex.
            .sync_titre = .titre
            .sync_date_debut = .date_planif
            .sync_date_fin = .date_fin_planif
            .sync_journee_entiere = .journee_entiere
            .sync_uid_non_trouve = False
            .sync_annule = False
            If .sync_titre <> x.Titre Then ModifierTitreEvt(x, .sync_titre)
            ' The source event is always retagged as a task, whatever type it had.
            _ModifierTypeEvt(x, eTypeEvt.Tache)
            Me.VerifierDoublonsIUid(.agenda_uid)
            ' Success queues the task id for the messenger and records the uid; failure logs the
            ' error after the block.
            If m_claApptache.Add_Detail_Tache(ds) Then
                m_Journal.AjouterInfo(Utf8ToStr(59258) + String.Format(Utf8ToStr(59308), .titre, .id_tache))
                m_list_Messenger(eSchemaTable.Tache).ItemList.Add(.id_tache, "", False)
                _list_Uid.Add(x.ICalUid)
                Exit Sub
            End If
        End With
        m_Journal.AjouterInfo(Utf8ToStr(57186) + String.Format(Utf8ToStr(57187), x.Titre))
        m_Journal.AjouterInfo(Utf8ToStr(59305) + m_claApptache.ErrorMsg)
    End Sub
End Class
