Imports ReflexClient.Common
Imports CalreVo.Common
Imports CalreVo.Kernel
Imports CalreVo.Sync
Imports CalreVo.Outils
Imports CalreVo.Framework
Imports CalreVo.Serveur.Common

Partial Public Class claAppSynchroAgenda
    Inherits claAppRoot

    Private con As ClaAppLayer
    Private cap As claAppRdv
    Private capt As claAppTache
    Private lVUid As List(Of String)
    Private lEvtSup As List(Of String)
    Private dicMess As Dictionary(Of eSchemaTable, claMessengerSelection)

    Private Sub CreationRdvTranche(ByVal x As CalendarEvent, ByVal Origine As eOrigineCreationEvt, ByVal idtypeRdv As Integer, ByVal invitation As Boolean, ByVal EmailInvitation As String, ByVal user As dsPersonne.dtPersonneRow, ByVal rep As eReponseRdv)
        Dim ds As New dsRdv0
        Dim NbCarAvant As Integer
        Dim NbCarMax As Integer
        NbCarAvant = x.ICalUid.Length
        NbCarMax = 2000
        If NbCarAvant > NbCarMax Then
            journal.AjouterInfo(t.tdi(57179) + String.Format(t.tdi(57180), x.Titre))
            journal.AjouterInfo(String.Format(t.tdi(57181), NbCarMax, x.ICalUid.Length))
            Exit Sub
        End If
        Dim titre As String = SupprimerCarSpec(x)
        If cap.Can_Add_Rendezvous(titre, x.DateDebUtc) = False Then
            journal.AjouterInfo(t.tdi(57182) + cap.ErrorMsg)
            Exit Sub
        End If
        cap.New_Detail_Rendezvous(ds)
        With ds.crmd_rdv(0)
            .id_user_agenda = _Id_user
            If idtypeRdv > 0 Then
                .id_fam_rdv = idtypeRdv
            Else
                .id_fam_rdv = con.Cache.ds_FamRdv.crmp_fam_rdv(0).id_fam_rdv
            End If
            .date_debut = x.DateDebUtc
            .date_fin = x.DateFinUtc
            .journee_entiere = x.TouteJournee
            .occurrence = x.EstRecurrence
            If x.EstRecurrence Then .date_prevue_occurrence = x.DateDebTheoriqueUtc
            .agenda_uid = x.ICalUid
            .agenda_uid_orga = x.IcalUidOrganisateur
            .id_opport = 0
            .confirme = True
            .titre = titre
            .lieu = SupprimerCarSpecLieu(x)
            .description = SupprimerCarSpecDescription(x)
            .id_origine_creation = Origine
            .invitation = invitation
            If invitation = True Then
                .email_invitation = EmailInvitation
                .reponse = rep
                ' contact
                If Not user Is Nothing Then
                    If user.id_table = eSchemaTable.Personne Then
                        .id_user_organisateur = user.id_enreg
                    Else : .id_user_organisateur = 0
                    End If
                Else : .id_user_organisateur = 0
                End If
                If Not user Is Nothing AndAlso user.id_societe > 0 Then
                    journal.AjouterInfo(t.tdi(57183) + String.Format(t.tdi(57184), user.lib_societe, user.id_societe))
                    .id_societe = user.id_societe
                Else : .id_societe = 0
                End If
            Else
                .email_invitation = ""
                .reponse = eReponseRdv.None
                .id_user_organisateur = _Id_user
                .id_societe = 0
                For Each p As claParticipant In x.ListeParticipant
                    AjoutderUnParticpant(p, ds, ds.crmd_rdv(0))
                Next
            End If
            .sync_titre = .titre
            .sync_date_debut = .date_debut
            .sync_date_fin = .date_fin
            .sync_journee_entiere = .journee_entiere
            .sync_lieu = .lieu
            .sync_uid_non_trouve = False
            .sync_annule = False
            If .sync_titre <> x.Titre Then TraitementNonPrisEnCompte(x, .sync_titre)
            If .sync_lieu <> x.Lieu Then TraitementNonPrisEnCompteLieu(x, .sync_lieu)
            If x.EstRecurrence Then
                Dim b As Boolean? = x.DateDebTheoriqueUtc = x.DateDebUtc
                If b Is Nothing OrElse b.Value Then
                    If lVUid.Contains(x.IcalUidBrut) = False Then
                        If b IsNot Nothing Then
                            TraitementNonPrisEnCompteDateModifiee(x, eTypeEvt.RDVVUE_MODIFIEE)
                            lVUid.Add(x.IcalUidBrut)
                        End If
                    End If
                End If
            Else
                TraitementNonPrisEnCompteDateModifiee(x, eTypeEvt.RDV_RECURRENT_MODIFIE)
            End If
            Me.VerifierDoublonsIUid(.agenda_uid)
            VerifierListeDiffusion(.agenda_uid_orga)
            If cap.Add_Detail_Rendezvous(ds) Then
                journal.AjouterInfo(t.tdi(57374) + String.Format(t.tdi(57375), .titre, .id_rdv))
                dicMess(eSchemaTable.Rendezvous).ItemList.Add(.id_rdv, "", False)
                lEvtSup.Add(x.ICalUid)
                Exit Sub
            End If
        End With
        journal.AjouterInfo(t.tdi(57179) + String.Format(t.tdi(57180), x.Titre))
        journal.AjouterInfo(cap.ErrorMsg)
    End Sub

    Private Function AjoutderUnParticpant(ByVal x As claParticipant, ByVal ds As dsRdv0, ByVal dr As dsRdv0.crmd_rdvRow) As Boolean
        Dim user As dsPersonne.dtPersonneRow
        Dim Id_user1 As Short = 0
        user = con.Cache.Get_Personne_par_email(x.AdresseEmail)
        Dim eT As eSchemaTable
        If Not user Is Nothing Then
            eT = user.id_table
            Select Case eT
                Case eSchemaTable.Contact
                    Id_user1 = 0
                    journal.AjouterInfo(t.tdi(57153) + String.Format(t.tdi(61149), x.AdresseEmail, user.id_enreg))
                    If dr.id_societe = 0 AndAlso user.id_societe > 0 Then
                        journal.AjouterInfo(t.tdi(61447) + String.Format(t.tdi(58306), user.lib_societe, user.id_societe))
                        dr.id_societe = user.id_societe
                    End If
                Case eSchemaTable.Personne
                    Id_user1 = user.id_enreg
                    journal.AjouterInfo(t.tdi(57153) + String.Format(t.tdi(62412), x.AdresseEmail, user.id_enreg))
                Case Else
                    Id_user1 = 0
            End Select
        Else
            Id_user1 = 0
            journal.AjouterInfo(t.tdi(57153) + String.Format(t.tdi(57120), x.AdresseEmail))
        End If
        With ds.crmd_rdv_particip.AddNewRow(dr.id_env)
            .id_rdv = dr.id_rdv
            .id_user = Id_user1
            .email = x.AdresseEmail.Trim.ToLower
            .reponse = x.Reponse
        End With
        Return True
    End Function

    Private Sub CreationTache(ByVal x As CalendarEvent, ByVal Origine As eOrigineCreationEvt, ByVal LibTypeTache As Integer)
        Dim ds As New dsTache0
        Dim Titre As String
        Dim NbCarAvant As Integer
        Dim NbCarMax As Integer
        NbCarAvant = x.ICalUid.Length
        NbCarMax = 2000
        If NbCarAvant > NbCarMax Then
            journal.AjouterInfo(t.tdi(57186) + String.Format(t.tdi(57187), x.Titre))
            journal.AjouterInfo(String.Format(t.tdi(57188), NbCarMax, x.ICalUid.Length))
            Exit Sub
        End If
        Titre = SupprimerCarSpec(x)
        If capt.Can_Add_Tache(Titre, x.DateDebUtc) = False Then
            journal.AjouterInfo(t.tdi(57189) + cap.ErrorMsg)
            Exit Sub
        End If
        capt.New_Detail_Tache(ds)
        With ds.crmd_tache(0)
            If LibTypeTache > 0 Then
                .id_type_tache = LibTypeTache
            Else
                .id_type_tache = con.Cache.ds_TypeTache.crmp_type_tache(0).id_type_tache
            End If
            .id_priorite = 3
            .id_user_agenda = _Id_user
            .titre = Titre
            .date_planif = x.DateDebUtc
            .date_fin_planif = x.DateFinUtc
            .journee_entiere = x.TouteJournee
            .planifie = True
            .date_echeance = Constantes.ctDATE_MIN
            .id_opport = eIdOpport.Aucune
            .description = x.Description
            .id_societe = 0
            .agenda_uid = x.ICalUid
            .id_origine_creation = Origine
            .sync_titre = .titre
            .sync_date_debut = .date_planif
            .sync_date_fin = .date_fin_planif
            .sync_journee_entiere = .journee_entiere
            .sync_uid_non_trouve = False
            .sync_annule = False
            If .sync_titre <> x.Titre Then TraitementNonPrisEnCompte(x, .sync_titre)
            TraitementNonPrisEnCompteDateModifiee(x, eTypeEvt.TACHE_MODIFIEE)
            Me.VerifierDoublonsIUid(.agenda_uid)
            If capt.Add_Detail_Tache(ds) Then
                journal.AjouterInfo(t.tdi(59258) + String.Format(t.tdi(59308), .titre, .id_tache))
                dicMess(eSchemaTable.Tache).ItemList.Add(.id_tache, "", False)
                lEvtSup.Add(x.ICalUid)
                Exit Sub
            End If
        End With
        journal.AjouterInfo(t.tdi(57186) + String.Format(t.tdi(57187), x.Titre))
        journal.AjouterInfo(t.tdi(59305) + cap.ErrorMsg)
    End Sub
End Class
