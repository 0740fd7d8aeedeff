Imports ReflexClient
Imports ReflexClient.Common
Imports CalreVo.Kernel

Partial Public Class claAppSynchroAgenda : Inherits claAppRoot


    ''' <summary>
    ''' Sends the record's description to the CRM: only crmd_rdv and crmd_tache are handled, and any
    ''' other table fails with a not-handled message. On success the first line is journaled and the
    ''' record id is queued in that table's messenger.
    ''' </summary>
    Private Function DoSynchroToRefl_Modif_Description(ByVal x As dsAgendaEvt2.dtEvenementRow) As Boolean

        Dim blnOk As Boolean = False
        Dim strErr As String
        Dim sLigne1 As String = ""

        strErr = ""
        Select Case CType(x.id_table, eSchemaTable)

            Case eSchemaTable.crmd_rdv
                blnOk = m_appRdv.Update_Description_Rendezvous(x.id_enreg, x.description)
                strErr = m_appRdv.ErrorMsg

            Case eSchemaTable.crmd_tache
                blnOk = m_claApptache.Update_Description_Tache(x.id_enreg, x.description)
                strErr = m_claApptache.ErrorMsg

            Case Else
                blnOk = False
                strErr = t.Swr("Operation_non_encore_geree")

        End Select

' When blnOk is True, control falls through into Suite_OK; Suite_NOK is reached only by the jump.
Suite_TEST:
        If Not blnOk Then GoTo Suite_NOK

Suite_OK:
        sLigne1 = StringTools.Get_1stLine(x.description, True)
        m_Journal.AjouterInfo(t.Swr("Synchro_de") & ObjetEtatennuiAffichageCourt(x) & String.Format(t.Swr("Description_modifiee_Reflex"), sLigne1))
        ' The dictionary indexer throws if no messenger is registered for the table, so every
        ' handled table needs an entry.
        m_list_Messenger(CType(x.id_table, eSchemaTable)).ItemList.Add(x.id_enreg, "", False)
        Return True

Suite_NOK:
        m_Journal.AjouterInfo(t.Swr("err_synchro") & String.Format(t.Swr("1_nouvelle_description"), x.id_enreg))
        m_Journal.AjouterInfo(strErr)
        Return False

    End Function

    ''' <summary>
    ''' Pushes the record's dates to the CRM. Tasks go through Planifier_Tache, and announcements
    ''' ignore the whole-day flag. The book, file and unlisted tables fail. On success, the journal
    ''' line compares the row's original dates with its current ones.
    ''' </summary>
    Private Function DoSynchroToRefl_Modif_Dates(ByVal x As dsAgendaEvt2.dtEvenementRow) As Boolean

        Dim blnOk As Boolean = False
        Dim strErr As String = ""
        Dim sTmp As String = ""
        Dim journey As Boolean = x.journee_entiere
        Dim DateDeb_Reflex As Date
        Dim DateFin_Reflex As Date

Suite_Update:
        Select Case CType(x.id_table, eSchemaTable)

            Case eSchemaTable.crmd_rdv
                blnOk = m_appRdv.Update_Dates_Rendezvous(x.id_enreg, x.date_debut, x.date_fin, x.journee_entiere)
                strErr = m_appRdv.ErrorMsg

            Case eSchemaTable.crmd_tache
                blnOk = m_claApptache.Planifier_Tache(x.id_enreg, x.date_debut, x.date_fin, x.journee_entiere)
                strErr = m_claApptache.ErrorMsg

            Case eSchemaTable.crmd_absence
                blnOk = m_appAbsence.Update_Dates_Absence(x.id_enreg, x.date_debut, x.date_fin, x.journee_entiere)
                strErr = m_appAbsence.ErrorMsg

            Case eSchemaTable.crmd_annonce
                blnOk = m_appAnnonce.Update_Dates_Annonce(x.id_enreg, x.date_debut, x.date_fin)
                strErr = m_appAnnonce.ErrorMsg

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
        ' An Original version exists only for a row that was changed after being loaded or
        ' accepted; a newly added row goes to the else branch.
        If x.HasVersion(DataRowVersion.Original) Then
            DateDeb_Reflex = CDate(x.Item(m_synchroEvtArray.dtEvenement.date_debutColumn.ColumnName, DataRowVersion.Original))
            DateFin_Reflex = CDate(x.Item(m_synchroEvtArray.dtEvenement.date_finColumn.ColumnName, DataRowVersion.Original))

            ' Both DateDiff calls give start minus end, so equality means the duration is
            ' unchanged. Example: 09:00 to 10:00 moved to 14:00 to 15:00 gives -60 both times, so
            ' only the start shift is journaled.
            If DateDiff(DateInterval.Minute, DateFin_Reflex, DateDeb_Reflex) = DateDiff(DateInterval.Minute, x.date_fin, x.date_debut) Then

                '# Cas 1 : même jour
                If Not journey AndAlso DateDeb_Reflex.Date = x.date_debut.Date Then
                    sTmp = String.Format(t.Swr("1_passe_de_x_a_y"), DateOccurLocIf(DateDeb_Reflex), DateOccurLocIf(x.date_debut))
                Else
                    sTmp = String.Format(t.Swr("1_passe_de_x_a_y"), TheDateGmt(DateDeb_Reflex, journey, False), TheDateGmt(x.date_debut, journey, False))
                End If
            Else
                '# Cas 2 = durée différente
                sTmp = String.Format(t.Swr("1_passe_de_x1_a_y1"), TheDateGmt(DateDeb_Reflex, journey, False), TheDateGmt(DateFin_Reflex, journey, False))
                ' When the duration changed, the old range is written first and the new range is
                ' appended.
                sTmp &= String.Format(t.Swr("2_a_la_place_de_x2_a_y2"), TheDateGmt(x.date_debut, journey, False), TheDateGmt(x.date_fin, journey, False))

            End If
        Else
            ' Without an original version, only the new range is journaled, using the same format
            ' string.
            sTmp = String.Format(t.Swr("1_passe_de_x1_a_y1"), TheDateGmt(x.date_debut, journey, False), TheDateGmt(x.date_fin, journey, False))
        End If

Suite_JournalUpdate_OK:
        m_Journal.AjouterInfo(t.Swr("Synchro_de") & ObjetEtatennuiAffichageCourt(x) & t.Swr("_OK_s") & sTmp)
        m_list_Messenger(CType(x.id_table, eSchemaTable)).ItemList.Add(x.id_enreg, "", False)
        Return True

Suite_NOK:
        m_Journal.AjouterInfo(t.Swr("err_synchro") & String.Format(t.Swr("1_nouveaux_horaires"), x.id_enreg))
        m_Journal.AjouterInfo(strErr)
        Return False

    End Function

    ''' <summary>
    ''' Writes a task status to the CRM and journals the status label from the cache; on failure the
    ''' task layer's ErrorMsg is journaled.
    ''' </summary>
    Private Function DoSynchroToRefl_Modif_StatutTache(ByVal x As dsAgendaEvt2.dtEvenementRow, ByVal vStatut As eStatutTache) As Boolean

        Dim blnOk As Boolean = m_claApptache.Update_Statut_Tache(x.id_enreg, vStatut)
        Dim sLibStatut As String

Suite_TEST:
        If Not blnOk Then GoTo Suite_NOK

Suite_OK:
        sLibStatut = m_bd.Cache.LibFix_StatutTache(vStatut)
        m_Journal.AjouterInfo(t.Swr("Synchro_de") & ObjetEtatennuiAffichageCourt(x) & String.Format(t.Swr("Statut_modifie_Reflex"), sLibStatut))
        m_list_Messenger(CType(x.id_table, eSchemaTable)).ItemList.Add(x.id_enreg, "", False)
        Return True

Suite_NOK:
        m_Journal.AjouterInfo(t.Swr("err_synchro") & String.Format(t.Swr("1_nouveau_statut_de_tache"), x.id_enreg))
        m_Journal.AjouterInfo(m_claApptache.ErrorMsg)
        Return False

    End Function

    ''' <summary>
    ''' Records the user's own response to an invitation, keyed by id_enreg, and queues that record
    ''' for reload.
    ''' </summary>
    Private Function DoSynchroToRefl_ConfirmReponse_Invitation(ByVal x As dsAgendaEvt2.dtEvenementRow, ByVal vReponse_RDV As eReponseRdv) As Boolean

        Dim blnOk As Boolean = m_appRdv.Update_Reponse_Invitation(x.id_enreg, vReponse_RDV)
        Dim strReponse As String

Suite_TEST:
        If Not blnOk Then GoTo Suite_Instructions_NOK

Suite_Instructions_OK:
        strReponse = m_bd.Cache.LibFix_ReponseRdv(vReponse_RDV)
        m_Journal.AjouterInfo(t.Swr("Synchro_de") & ObjetEtatennuiAffichageCourt(x) & String.Format(t.Swr("Reponse_modifiee_Reflex"), strReponse))
        m_list_Messenger(CType(x.id_table, eSchemaTable)).ItemList.Add(x.id_enreg, "", False)
        Return True

Suite_Instructions_NOK:
        m_Journal.AjouterInfo(t.Swr("err_synchro") & String.Format(t.Swr("1_nouveau_statut_de_participation"), x.id_enreg))
        m_Journal.AjouterInfo(m_appRdv.ErrorMsg)
        Return False

    End Function

    ''' <summary>
    ''' Works on a participant row: the update is keyed by id_rdv_particip. The journal line and the
    ''' reload queue use the parent event's table and id, because the messenger map is indexed by
    ''' event table.
    ''' </summary>
    Private Function DoSynchroToRefl_ConfirmReponse_Participant(ByVal x As dsAgendaEvt2.dtEvenement_participRow, ByVal vReponse_RDV As eReponseRdv) As Boolean

        Dim blnOk As Boolean = m_appRdv.Update_Reponse_Participant(x.id_rdv_particip, vReponse_RDV)
        Dim strReponse As String

Suite_TEST:
        If Not blnOk Then GoTo Suite_Instructions_NOK

Suite_Instructions_OK:
        strReponse = m_bd.Cache.LibFix_ReponseRdv(vReponse_RDV)
        m_Journal.AjouterInfo(t.Swr("Synchro_de") & ObjetEtatennuiAffichageCourt(x.dtEvenementRowParent) & String.Format(t.Swr("Reponse_de_x_modifiee_Reflex"), x.email, strReponse))
        'certe pour le req (originatrice)
        m_list_Messenger(CType(x.dtEvenementRowParent.id_table, eSchemaTable)).ItemList.Add(x.dtEvenementRowParent.id_enreg, "", False)
        Return True

Suite_Instructions_NOK:
        m_Journal.AjouterInfo(t.Swr("err_synchro") & String.Format(t.Swr("1_nouveau_statut_de_participation"), x.id_rdv_particip))
        m_Journal.AjouterInfo(m_appRdv.ErrorMsg)
        Return False

    End Function

End Class
