Imports CalreVo.Sync
Imports CalreVo.Kernel
Imports ReflexClient.Common
Imports ReflexClient.DataLayer

Partial Public Class claAppSynchroAgenda
    Inherits claAppRoot

    ''' <summary>
    ''' Uids used in the current run, reset by Init_Listes_Synchro and filled by each creation and
    ''' by MAJAgendaRDV; Evt_SansImportSansExport skips rows whose uid is listed.
    ''' </summary>
    Private _list_Uid As List(Of String)


#Region "Evénement"
    ''' <summary>
    ''' Absences get a subject built from their annex label, title and private title; every other
    ''' table uses the title as it is.
    ''' </summary>
    Private Function evt_txtSujet(ByVal x As dsAgendaEvt2.dtEvenementRow) As String
        Dim r As String
        Select Case CType(x.id_table, eSchemaTable)
            Case eSchemaTable.ABSENCE
                r = claAppAbsence.Construire_Texte_Evenement(True, x.lib_annexe, x.titre, x.titre_prive)
            Case Else
                r = x.titre
        End Select
        Return r
    End Function

    ''' <summary>
    ''' Rebuilds the list from the row's participant children, skipping cancelled ones and logging
    ''' and skipping blank addresses. The first participant that cannot be built stops the copy and
    ''' empties the list before returning False.
    ''' </summary>
    Private Function evt_Copier_Participants(ByVal x As dsAgendaEvt2.dtEvenementRow, ByRef participants As List(Of claParticipant)) As Boolean
        Dim xPart As dsAgendaEvt2.dtEvenement_participRow()
        Dim rPart As dsAgendaEvt2.dtEvenement_participRow
        Dim r As Boolean
        Dim i As Integer
        Dim participant As claParticipant = Nothing

        'exportation des participants
        participants.Clear()
        xPart = CType(x.GetChildRows(C_Relation_Participant), dsAgendaEvt2.dtEvenement_participRow())
        i = 0
        r = True
        Do While i < xPart.Length

            rPart = xPart(i)
            If Not rPart.annule Then
                If Not String.IsNullOrWhiteSpace(rPart.email) Then
                    If Not Me.participant_Creer(rPart, eAgendaReponse.Aucun, participant) Then
                        r = False
                        Exit Do
                    Else
                        participants.Add(participant)
                    End If
                Else
                    m_Journal.AjouterInfo(t.t("", 4671) & ObjetEtatennuiAffichageCourt(rPart.dtEvenementRowParent) & String.Format(t.t("", 4670), rPart.id_rdv_particip))
                End If
            End If
            i += 1
        Loop
        If r Then
            r = True
        Else
            participants.Clear()
        End If
        Return r
    End Function

    Private Function participant_Creer(ByVal x As dsAgendaEvt2.dtEvenement_participRow, ByVal e As eAgendaReponse,
                                       ByRef p As claParticipant) As Boolean
        Dim b As Boolean
        Dim err As Exception
        b = False
        ' Any exception from the claParticipant constructor is logged with the participant id and
        ' address; p keeps its earlier value and False is returned.
        Try

            p = New claParticipant(x.email, e)
            b = True
        Catch err
            m_Journal.AjouterInfo(t.t("", 4662) & ObjetEtatennuiAffichageCourt(x.dtEvenementRowParent) & String.Format(t.t("", 4661), x.id_rdv_particip, x.email, err.Message))
        End Try

        Return b
    End Function

#End Region
    Private Sub Liste_Synchro_Agenda_Lire()
        m_Journal.AjouterInfo(t.t("", 3784))

        ' A new dataset replaces the previous snapshot, so evt_Find and the steps see only rows
        ' loaded here.
        m_synchroEvtArray = New dsAgendaEvt2
        Dim blRdv As New claDataRdv(_Id_env, _oBag.UserInfo, oDataBase)
        blRdv.Fill_Liste_Synchro_Agenda(m_synchroEvtArray, m_dtDebut_Synchro, m_dtFin_Synchro, False)
        ' Rendezvous are read twice: for the normal period, then for the retroactive period with
        ' the last argument True. Absences, tasks and announcements use only the normal period.
        blRdv.Fill_Liste_Synchro_Agenda(m_synchroEvtArray, m_dtDebut_Synchro_Retro_Active, m_dtFin_Synchro_Retro_Active, True)
        Dim blAbsence As New claDataAbsence(_Id_env, _oBag.UserInfo, oDataBase)
        blAbsence.Fill_Liste_Synchro_Agenda(m_synchroEvtArray, m_dtDebut_Synchro, m_dtFin_Synchro)
        Dim blTache As New claDataTache(_Id_env, _oBag.UserInfo, oDataBase)
        blTache.Fill_Liste_Synchro_Agenda(m_synchroEvtArray, m_dtDebut_Synchro, m_dtFin_Synchro)
        Dim blAnnonce As New claDataAnnonce(_Id_env, _oBag.UserInfo, oDataBase)
        blAnnonce.Fill_Liste_Synchro_Agenda(m_synchroEvtArray, m_dtDebut_Synchro, m_dtFin_Synchro)

    End Sub

    Private Function RDVMoinsParticipant_Matcher(ByVal partParticipant() As dsAgendaEvt2.dtEvenement_participRow, adresseMail As String) As Boolean

        ' Both sides are trimmed and lower-cased, so an address matches whatever its case or
        ' surrounding spaces; an empty array returns False.
        adresseMail = adresseMail.Trim.ToLower
        Dim b As Boolean
        Dim i As Integer = 0
        Do While i < partParticipant.Length
            'C'est lui ?, Boucler sur les participants pour retrouver le contact
            b = partParticipant(i).email.Trim.ToLower = adresseMail
            If b Then Exit Do
            i += 1
        Loop
        Return b
    End Function

    Private Function evt_Find(ByVal x As String) As dsAgendaEvt2.dtEvenementRow
        Dim lignes() As dsAgendaEvt2.dtEvenementRow
        Dim r As dsAgendaEvt2.dtEvenementRow

        ' Returns the first row with this uid, or Nothing; when two rows share a uid, the others
        ' are never returned.
        lignes = CType(m_synchroEvtArray.dtEvenement.Select(String.Format("agenda_uid='{0}'", x)), dsAgendaEvt2.dtEvenementRow())
        If lignes.Length > 0 Then
            r = lignes(0)
        Else
            r = Nothing
        End If
        Return r
    End Function

    Private Function evtSynchro_Find(ByVal x As String) As dsAgendaEvt2.dtEvtSynchroniseRow
        Dim lignes() As dsAgendaEvt2.dtEvtSynchroniseRow
        Dim r As dsAgendaEvt2.dtEvtSynchroniseRow

        ' Same lookup as evt_Find, on the synchronised-events table keyed by id_synchro.
        lignes = CType(m_synchroEvtArray.dtEvtSynchronise.Select(String.Format("id_synchro='{0}'", x)), dsAgendaEvt2.dtEvtSynchroniseRow())
        If lignes.Length > 0 Then
            r = lignes(0)
        Else
            r = Nothing
        End If
        Return r
    End Function
#Region "Evénement"
    ''' <summary>
    ''' True when a Reflex row whose state differs from x starts at the same UTC time, has a subject
    ''' equal to the source title, and has a uid not yet used in this run. Example: a source event
    ''' at 09:00 titled Point matches a 09:00 row titled Point, unless that row's uid is already in
    ''' _list_Uid.
    ''' </summary>
    Private Function Evt_SansImportSansExport(ByVal x As Int16, ByVal reflexEvt As CalendarEvent) As Boolean
        Dim lignes() As dsAgendaEvt2.dtEvenementRow
        Dim i As Integer
        Dim evt As dsAgendaEvt2.dtEvenementRow

        '1) pas de d'import et pas d'export
        'et synchro possible

        lignes = CType(m_synchroEvtArray.dtEvenement.Select(String.Format("id_etat<>{1} and date_debut_utc='{0}'",
            SqlTools.PrepareDateTime(reflexEvt.DateDebUtc), x)), dsAgendaEvt2.dtEvenementRow())
        If lignes.Length > 0 Then
            i = 0
            Do While i < lignes.Length
                evt = lignes(i)
                'Test si le titre est identique
                If Me.evt_txtSujet(evt) = reflexEvt.Titre Then
                    'On regarde s'il contient un Uid dejà utilisé dans la synchro en cours
                    If Not _list_Uid.Contains(evt.agenda_uid) Then
                        'Valide
                        Return True
                    End If
                End If
                i += 1
            Loop
        End If
        Return False
    End Function

#End Region
End Class
