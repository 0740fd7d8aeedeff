Imports ReflexClient
Imports ReflexClient.Common
Imports CalreVo.Kernel

Partial Public Class claAppSynchroAgenda : Inherits claAppRoot

    Private oAppLayer As ClaAppLayer

    Private oAppRendezvous As claAppRdv
    Private oAppTache As claAppTache
    Private oAppAbsence As claAppAbsence
    Private oAppAnnonce As claAppAnnonce
    Private dsEvt As dsAgendaEvt2
    Private dicNextInvit As Dictionary(Of eSchemaTable, claMessengerSelection)
    Private jnl_synvhro As claJournal

    Private Function DoSynchroToRefl_Modif_Description(ByVal x As dsAgendaEvt2.dtEvenementRow) As Boolean

        Dim blnOk As Boolean = False
        Dim strErr As String
        Dim sLigne1 As String = ""

        strErr = ""
        Select Case CType(x.id_table, eSchemaTable)

            Case eSchemaTable.t188_rendezvous
                blnOk = oAppRendezvous.Update_Description_Rendezvous(x.id_enreg, x.description)
                strErr = oAppRendezvous.ErrorMsg

            Case eSchemaTable.t193_tache
                blnOk = oAppTache.Update_Description_Tache(x.id_enreg, x.description)
                strErr = oAppTache.ErrorMsg

            Case Else
                blnOk = False
                strErr = t.Swr("Operation_non_encore_geree")

        End Select

Suite_TEST:
        If Not blnOk Then GoTo Suite_NOK

Suite_OK:
        sLigne1 = StringTools.Get_1stLine(x.description, True)
        jnl_synvhro.AjouterInfo(t.Swr("Synchro_de") & Get_Label_Evt(x) & String.Format(t.Swr("Description_modifiee_Reflex"), sLigne1))
        dicNextInvit(CType(x.id_table, eSchemaTable)).ItemList.Add(x.id_enreg, "", False)
        Return True

Suite_NOK:
        jnl_synvhro.AjouterInfo(t.Swr("err_synchro") & String.Format(t.Swr("1_nouvelle_description"), x.id_enreg))
        jnl_synvhro.AjouterInfo(strErr)
        Return False

    End Function

    Private Function DoSynchroToRefl_Modif_Dates(ByVal x As dsAgendaEvt2.dtEvenementRow) As Boolean

        Dim blnOk As Boolean = False
        Dim strErr As String = ""
        Dim sTmp As String = ""
        Dim journey As Boolean = x.journee_entiere
        Dim DateDeb_Reflex As Date
        Dim DateFin_Reflex As Date

Suite_Update:
        Select Case CType(x.id_table, eSchemaTable)

            Case eSchemaTable.t188_rendezvous
                blnOk = oAppRendezvous.Update_Dates_Rendezvous(x.id_enreg, x.date_debut, x.date_fin, x.journee_entiere)
                strErr = oAppRendezvous.ErrorMsg

            Case eSchemaTable.t193_tache
                blnOk = oAppTache.Planifier_Tache(x.id_enreg, x.date_debut, x.date_fin, x.journee_entiere)
                strErr = oAppTache.ErrorMsg

            Case eSchemaTable.t190_absence
                blnOk = oAppAbsence.Update_Dates_Absence(x.id_enreg, x.date_debut, x.date_fin, x.journee_entiere)
                strErr = oAppAbsence.ErrorMsg

            Case eSchemaTable.t192_annonce
                blnOk = oAppAnnonce.Update_Dates_Annonce(x.id_enreg, x.date_debut, x.date_fin)
                strErr = oAppAnnonce.ErrorMsg

            Case eSchemaTable.t189_livre, eSchemaTable.t191_fichier
                blnOk = False
                strErr = t.Swr("Operation_non_encore_geree")

            Case Else
                blnOk = False
                strErr = t.Swr("Operation_non_encore_geree")

        End Select

Suite_TEST:
        If Not blnOk Then GoTo Suite_NOK

Suite_2:
        If x.HasVersion(DataRowVersion.Original) Then
            DateDeb_Reflex = CDate(x.Item(dsEvt.dtEvenement.date_debutColumn.ColumnName, DataRowVersion.Original))
            DateFin_Reflex = CDate(x.Item(dsEvt.dtEvenement.date_finColumn.ColumnName, DataRowVersion.Original))

            If DateDiff(DateInterval.Minute, DateFin_Reflex, DateDeb_Reflex) = DateDiff(DateInterval.Minute, x.date_fin, x.date_debut) Then

                '# Cas 1 : même jour
                If Not journey AndAlso DateDeb_Reflex.Date = x.date_debut.Date Then
                    sTmp = String.Format(t.Swr("1_passe_de_x_a_y"), Get_1hh(DateDeb_Reflex), Get_1hh(x.date_debut))
                Else
                    sTmp = String.Format(t.Swr("1_passe_de_x_a_y"), Get_2dd_hh(DateDeb_Reflex, journey, False), Get_2dd_hh(x.date_debut, journey, False))
                End If
            Else
                '# Cas 2 = durée différente
                sTmp = String.Format(t.Swr("1_passe_de_x1_a_y1"), Get_2dd_hh(DateDeb_Reflex, journey, False), Get_2dd_hh(DateFin_Reflex, journey, False))
                sTmp &= String.Format(t.Swr("2_a_la_place_de_x2_a_y2"), Get_2dd_hh(x.date_debut, journey, False), Get_2dd_hh(x.date_fin, journey, False))

            End If
        Else
            sTmp = String.Format(t.Swr("1_passe_de_x1_a_y1"), Get_2dd_hh(x.date_debut, journey, False), Get_2dd_hh(x.date_fin, journey, False))
        End If

Suite_JournalUpdate_OK:
        jnl_synvhro.AjouterInfo(t.Swr("Synchro_de") & Get_Label_Evt(x) & t.Swr("_OK_s") & sTmp)
        dicNextInvit(CType(x.id_table, eSchemaTable)).ItemList.Add(x.id_enreg, "", False)
        Return True

Suite_NOK:
        jnl_synvhro.AjouterInfo(t.Swr("err_synchro") & String.Format(t.Swr("1_nouveaux_horaires"), x.id_enreg))
        jnl_synvhro.AjouterInfo(strErr)
        Return False

    End Function

    Private Function DoSynchroToRefl_Modif_StatutTache(ByVal x As dsAgendaEvt2.dtEvenementRow, ByVal vStatut As eStatutTache) As Boolean

        Dim blnOk As Boolean = oAppTache.Update_Statut_Tache(x.id_enreg, vStatut)
        Dim sLibStatut As String

Suite_TEST:
        If Not blnOk Then GoTo Suite_NOK

Suite_OK:
        sLibStatut = oAppLayer.Cache.LibFix_StatutTache(vStatut)
        jnl_synvhro.AjouterInfo(t.Swr("Synchro_de") & Get_Label_Evt(x) & String.Format(t.Swr("Statut_modifie_Reflex"), sLibStatut))
        dicNextInvit(CType(x.id_table, eSchemaTable)).ItemList.Add(x.id_enreg, "", False)
        Return True

Suite_NOK:
        jnl_synvhro.AjouterInfo(t.Swr("err_synchro") & String.Format(t.Swr("1_nouveau_statut_de_tache"), x.id_enreg))
        jnl_synvhro.AjouterInfo(oAppTache.ErrorMsg)
        Return False

    End Function

    Private Function DoSynchroToRefl_ConfirmReponse_Invitation(ByVal x As dsAgendaEvt2.dtEvenementRow, ByVal vReponse_RDV As eReponseRdv) As Boolean

        Dim blnOk As Boolean = oAppRendezvous.Update_Reponse_Invitation(x.id_enreg, vReponse_RDV)
        Dim strReponse As String

Suite_TEST:
        If Not blnOk Then GoTo Suite_Instructions_NOK

Suite_Instructions_OK:
        strReponse = oAppLayer.Cache.LibFix_ReponseRdv(vReponse_RDV)
        jnl_synvhro.AjouterInfo(t.Swr("Synchro_de") & Get_Label_Evt(x) & String.Format(t.Swr("Reponse_modifiee_Reflex"), strReponse))
        dicNextInvit(CType(x.id_table, eSchemaTable)).ItemList.Add(x.id_enreg, "", False)
        Return True

Suite_Instructions_NOK:
        jnl_synvhro.AjouterInfo(t.Swr("err_synchro") & String.Format(t.Swr("1_nouveau_statut_de_participation"), x.id_enreg))
        jnl_synvhro.AjouterInfo(oAppRendezvous.ErrorMsg)
        Return False

    End Function

    Private Function DoSynchroToRefl_ConfirmReponse_Participant(ByVal x As dsAgendaEvt2.dtEvenement_participRow, ByVal vReponse_RDV As eReponseRdv) As Boolean

        Dim blnOk As Boolean = oAppRendezvous.Update_Reponse_Participant(x.id_rdv_particip, vReponse_RDV)
        Dim strReponse As String

Suite_TEST:
        If Not blnOk Then GoTo Suite_Instructions_NOK

Suite_Instructions_OK:
        strReponse = oAppLayer.Cache.LibFix_ReponseRdv(vReponse_RDV)
        jnl_synvhro.AjouterInfo(t.Swr("Synchro_de") & Get_Label_Evt(x.dtEvenementRowParent) & String.Format(t.Swr("Reponse_de_x_modifiee_Reflex"), x.email, strReponse))
        'certe pour le req (originatrice)
        dicNextInvit(CType(x.dtEvenementRowParent.id_table, eSchemaTable)).ItemList.Add(x.dtEvenementRowParent.id_enreg, "", False)
        Return True

Suite_Instructions_NOK:
        jnl_synvhro.AjouterInfo(t.Swr("err_synchro") & String.Format(t.Swr("1_nouveau_statut_de_participation"), x.id_rdv_particip))
        jnl_synvhro.AjouterInfo(oAppRendezvous.ErrorMsg)
        Return False

    End Function

End Class
