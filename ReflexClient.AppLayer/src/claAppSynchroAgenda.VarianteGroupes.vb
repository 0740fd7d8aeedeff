Imports ReflexClient.Common
Imports CalreVo.Sync
Imports CalreVo.Kernel

Partial Public Class claAppSynchroAgenda
    Inherits claAppRoot


    Private _AppConfigSynchroAgenda As claAppConfigSynchroAgenda

    ''' <summary>
    ''' Events walked by Synchroniser; only this list drives the loop.
    ''' </summary>
    Private _CubeEvtODM As List(Of CalendarEvent)

    Private _GroupObligatoireOK As List(Of String)
    ''' <summary>
    ''' Uids Synchroniser skips. RechercherEvtCalendrier adds the uid of each record it links to a
    ''' calendar event, so an event matched from the record side is not handled again from the event
    ''' side.
    ''' </summary>
    Private _IdGroupes As List(Of String)

    ''' <summary>
    ''' Searched by ExisteLigneEvt with eRdvReel for organised events; a hit makes CreerRDV reuse
    ''' the row at the returned index.
    ''' </summary>
    Private _CommunsACreerRDV As List(Of Tuple(Of Integer, String, Byte))
    ''' <summary>
    ''' Searched with eCoursReel; a hit leads to CreerCM with the returned index.
    ''' </summary>
    Private _RRDVACreer As List(Of Tuple(Of Integer, String, Byte))
    ''' <summary>
    ''' Searched with eRdvCom; a hit leads to SupprimerRDV instead of a creation.
    ''' </summary>
    Private _RRDVACreer_Supprimer As List(Of Tuple(Of Integer, String, Byte))

    Private _LibellePersonneLocale As String

    Private _Journal As claJournal

    ''' <summary>
    ''' Walks the calendar events by ascending DateDebUtc (events with equal dates keep their list
    ''' order) and decides each one's fate. Skip tests come first: cancelled, uid in
    ''' _GroupObligatoireOK, uid in _IdGroupes, then a group found by TrouverGroupe_IdAgenda. If the
    ''' sync user organises the event, the organiser checks are tried in a fixed order and the first
    ''' match wins. Otherwise RechercherInvitation decides whether the event is recorded as an
    ''' invitation.
    ''' </summary>
    Private Sub Synchroniser()

        Dim drGrp As dsPersonne.dtPersonneRow
        Dim evt As CalendarEvent
        ' Built only in trace mode, so the skip traces below carry the event prefix only when
        ' tracing is on.
        Dim strTitreGrp As String = ""

        _Journal.AjouterInfo(String.Format(Dico_Chaines.Chaine(61923), _LibellePersonneLocale))

        For Each evt In _CubeEvtODM.OrderBy(Function(x) x.DateDebUtc)

            If _oBag.GlobalInfo.ModeTrace_Agenda Then

                Trace(String.Format(Dico_Chaines.Chaine(60111), evt.ICalUid))

                ' The organiser uid is traced only when it differs from the event's own uid.
                If evt.IcalUidOrganisateur <> evt.ICalUid Then Trace(String.Format(Dico_Chaines.Chaine(59325), evt.IcalUidOrganisateur))

                strTitreGrp = Dico_Chaines.Chaine(60514) & EvtInfo(evt) & _
                    String.Format(Dico_Chaines.Chaine(58856), evt.UserSyncEstOrganisateur, evt.AdrEmailOrganisateur)

            End If

            If evt.EvtEstAnnule Then
                Trace(strTitreGrp & Dico_Chaines.Chaine(61256))
                Continue For
            End If
            If _GroupObligatoireOK.Contains(evt.ICalUid) Then
                Trace(strTitreGrp & Dico_Chaines.Chaine(59183))
                Continue For
            End If
            If _IdGroupes.Contains(evt.ICalUid) Then
                Trace(strTitreGrp & Dico_Chaines.Chaine(61064))
                Continue For
            End If
            ' A group match jumps straight to SuivRDV, so the fall-through trace at the end of the
            ' loop is not written for it.
            If Not TrouverGroupe_IdAgenda(evt.ICalUid) Is Nothing Then
                Trace(strTitreGrp & Dico_Chaines.Chaine(58243))
                GoTo SuivRDV
            Else
                Trace(strTitreGrp & Dico_Chaines.Chaine(63208))
            End If


            '----------------------------------
            ' RDV Réel / ODM Réelle
            '----------------------------------
            Dim idxRDVR_RDVCom As Integer
            Dim avalider As eReponseRdv

            If evt.UserSyncEstOrganisateur Then

                ' ExisteLigneEvt returns -1 when no line matches, so any value above -1 is a
                ' usable index.
                idxRDVR_RDVCom = ExisteLigneEvt(evt, eTypeEvt.eRdvReel, _CommunsACreerRDV)

                If idxRDVR_RDVCom > -1 Then ' RDV Réel existe DEJA en Commun

                    _Journal.AjouterInfo(Dico_Chaines.Chaine(59565) & EvtInfo(evt) & Dico_Chaines.Chaine(60607))
                    CreerRDV(evt, eOrigineCreationEvt.RdvReel_ODMReelle, idxRDVR_RDVCom, False, String.Empty, Nothing, eReponseRdv.None)
                    GoTo SuivRDV

                End If

                idxRDVR_RDVCom = ExisteLigneEvt(evt, eTypeEvt.eRdvCom, _RRDVACreer_Supprimer)

                If idxRDVR_RDVCom > -1 Then
                    _Journal.AjouterInfo(Dico_Chaines.Chaine(59565) & EvtInfo(evt) & Dico_Chaines.Chaine(58073))
                    SupprimerRDV(evt, eOrigineCreationEvt.evt_demat_annule_dans_reflex, idxRDVR_RDVCom)
                    GoTo SuivRDV
                End If

                idxRDVR_RDVCom = ExisteLigneEvt(evt, eTypeEvt.eCoursReel, _RRDVACreer)
                If idxRDVR_RDVCom > -1 Then
                    _Journal.AjouterInfo(Dico_Chaines.Chaine(59565) & EvtInfo(evt) & Dico_Chaines.Chaine(60444))
                    CreerCM(evt, eOrigineCreationEvt.cours_reel_annule, idxRDVR_RDVCom)
                    GoTo SuivRDV
                End If

                ' Last resort for organised events: -1 tells CreerRDV there is no existing row to
                ' reuse.
                If Inscrire_dans_Reflex(evt) Then

                    CreerRDV(evt, eOrigineCreationEvt.evt_demat_creee_reflex, -1, False, String.Empty, Nothing, eReponseRdv.None)

                    GoTo SuivRDV

                End If

            Else  ' Evt n'est pas dans l'agenda de l'utilisateur de Reflex et donc vient de l'extérieur

                ' The ByRef outputs are reset on each pass so values from the previous event
                ' cannot leak into this call.
                drGrp = Nothing
                idxRDVR_RDVCom = -1
                avalider = eReponseRdv.None

                If RechercherInvitation(evt, drGrp, idxRDVR_RDVCom, avalider) Then

                    ' Unlike the organiser path, this passes True, the organiser's address, the
                    ' group row and the response found by RechercherInvitation.
                    CreerRDV(evt, eOrigineCreationEvt.evt_demat_modifie_dans_reflex, idxRDVR_RDVCom, True, evt.AdrEmailOrganisateur, drGrp, avalider)

                    GoTo SuivRDV

                End If

            End If

            ' Reached only when no branch above handled the event.
            Trace(Dico_Chaines.Chaine(60771))

' The label sits at the loop end and acts as a continue that also bypasses the trace above.
SuivRDV:

        Next


    End Sub

    ''' <summary>
    ''' Returns False only when a step fails; skipped or already handled records return True. The
    ''' tests run in order: an occurrence while recurring sync is off, a record already cancelled in
    ''' sync, then a cancelled record, whose deletion is scheduled only if it has a calendar uid. A
    ''' record with no uid is searched for, or created if not found; one with a uid is updated by
    ''' the handler for its table.
    ''' </summary>
    Private Function EnregODMValide(x As dsAgendaEvt2.dtEvenementRow) As Boolean

        Dim strLibelle As String = ""
        Dim bTrouve As Boolean = False

        If x.occurrence AndAlso Not _AppConfigSynchroAgenda.Synchroniser_Rdv_Rec Then

            Return True

        ElseIf x.sync_annule Then

            Return True

        ElseIf x.annule Then

            If Not String.IsNullOrWhiteSpace(x.agenda_uid) Then
                Me.DefinirSupprimer(x.id_table, x.id_enreg, x.titre, x.agenda_uid, Not x.invitation)
            End If

            LogODM(x)

            Return True

        End If

        strLibelle = LibelleEvt(x)

        ' No calendar uid means the record was never linked: a failed search returns False, a
        ' found event (already merged) returns True, and only a miss leads to creation.
        If String.IsNullOrWhiteSpace(x.agenda_uid) Then

            If Not RechercherEvtCalendrier(x, strLibelle, bTrouve) Then Return False

            If bTrouve Then Return True

            Return CreerEvtCalendrier(x, strLibelle)

        End If

        ' Any table other than the four listed is journaled and reported as a failure.
        Select Case CType(x.id_table, eSchemaTable)

            Case eSchemaTable.t_evt

                If x.invitation Then
                    Return MajRDVInvite(x)
                Else
                    Return MajRDV(x)
                End If

            Case eSchemaTable.t_evt_note
                Return MajMemo(x, strLibelle)
            Case eSchemaTable.t_evt_doc_lie
                Return MajOL(x)
            Case eSchemaTable.t_contact_rec
                Return MajCR(x)
            Case Else

                _Journal.AjouterInfo(Dico_Chaines.Chaine(57396))

                Return False

        End Select

    End Function

    ''' <summary>
    ''' Tries to match the record to a calendar event, first by uid (t_evt only) and then by
    ''' content. bTrouve may be True while evtCal stays Nothing; that case is only journaled and
    ''' nothing is merged. Returns False only when saving, updating or merging fails; True when
    ''' nothing is found, so the caller goes on to create the event.
    ''' </summary>
    Private Function RechercherEvtCalendrier(x As dsAgendaEvt2.dtEvenementRow, strLibelle As String, ByRef bTrouve As Boolean) As Boolean

        Dim evtCal As CalendarEvent = Nothing
        Dim strUidOrga As String

        bTrouve = False

        If x.id_table = eSchemaTable.t_evt Then

            If RechercherEvtParUid(x, evtCal) Then

                bTrouve = True

                If Not evtCal Is Nothing Then

                    ' The record takes the calendar uid before EnregistrerUid saves it.
                    x.agenda_uid = evtCal.ICalUid

                    If Not EnregistrerUid(x, strLibelle) Then Return False

                    _IdGroupes.Add(x.agenda_uid)
                    _Journal.AjouterInfo(Dico_Chaines.Chaine(59966) & EnregInfo(x) & String.Format(Dico_Chaines.Chaine(62947), _LibellePersonneLocale))

                Else

                    _Journal.AjouterInfo(Dico_Chaines.Chaine(59966) & EnregInfo(x) & String.Format(Dico_Chaines.Chaine(58165), _LibellePersonneLocale))

                End If

            End If

        End If

        If Not bTrouve Then

            If RechercherEvtParContenu(x, strLibelle, evtCal) Then

                bTrouve = True

                If Not evtCal Is Nothing Then

                    ' Taken before CopierInfosEvt runs, so MajUidOrganisateur receives the value
                    ' the record held before the copy.
                    strUidOrga = x.agenda_uid_orga
                    CopierInfosEvt(x, evtCal)

                    If Not EnregistrerUid(x, strLibelle) Then Return False

                    If x.id_table = eSchemaTable.t_evt Then
                        If Not MajUidOrganisateur(x, strUidOrga) Then Return False
                    End If

                    _IdGroupes.Add(x.agenda_uid)
                    _Journal.AjouterInfo(Dico_Chaines.Chaine(59966) & EnregInfo(x) & String.Format(Dico_Chaines.Chaine(61918), _LibellePersonneLocale))

                Else

                    _Journal.AjouterInfo(Dico_Chaines.Chaine(59966) & EnregInfo(x) & String.Format(Dico_Chaines.Chaine(62559), _LibellePersonneLocale))

                End If

            End If

        End If

        ' A merge is done only when an actual event object was obtained.
        If bTrouve And Not evtCal Is Nothing Then

            Select Case CType(x.id_table, eSchemaTable)

                Case eSchemaTable.t_evt

                    If x.invitation Then
                        Return FusionnerRDVInvite(x, evtCal)
                    Else
                        Return FusionnerRDV(x, evtCal)
                    End If

                Case eSchemaTable.t_evt_note
                    Return FusionnerMemo(x, strLibelle, evtCal)
                Case eSchemaTable.t_evt_doc_lie
                    Return FusionnerOL(x, evtCal)
                Case eSchemaTable.t_contact_rec
                    Return FusionnerCR(x, evtCal)
                Case Else

                    _Journal.AjouterInfo(Dico_Chaines.Chaine(62728))

                    Return False

            End Select

        End If

        Return True

    End Function

End Class
