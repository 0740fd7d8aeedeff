Imports CalreVo.Sync

Partial Public Class claAppSynchroAgenda
    Inherits claAppRoot

    ''' <summary>
    ''' Its AdrEmailCalend is the address searched for among an event's participants.
    ''' </summary>
    Private sourceAgenda As ISourceSyncAgenda
    ''' <summary>
    ''' Receives the agenda_uid of each occurrence row that ApparierUtilisateur matched and whose
    ''' participant acceptance succeeded.
    ''' </summary>
    Private participantAuid As List(Of String)
    ''' <summary>
    ''' Calendar name inserted into the formatted log messages.
    ''' </summary>
    Private nomAgenda As String
    Private journal As CalreVo.Kernel.claJournal

#Region "evt ou acts Reflex en agenda locale"

    ''' <summary>
    ''' The checks run in a fixed order, and the first one that applies returns True. Table 193 with
    ''' statut 3 is only logged, and an occurrence row goes to supprObjDansADM. An event starting
    ''' before today's UTC midnight is only logged, and a table 188 invitation goes to
    ''' supprObjDansADM. Otherwise the event is modified and the participant's acceptance recorded,
    ''' returning False if either fails. Table 188 rows then have majContactsEvt run.
    ''' </summary>
    Private Function modifierEvt(x As ReflexClient.Common.dsAgendaEvt2.dtEvenementRow, auid As String) As Boolean

        Dim trouveEvt As Boolean = False

        If x.id_table = 193 AndAlso x.statut = 3 Then
            ajouterInfoSynchro(Traducteur.Chaine("", 60720) + eRecup(x) + String.Format(Traducteur.Chaine("", 63229), nomAgenda))
            trouveEvt = True
            Return trouveEvt
        End If

        If x.occurrence Then
            journal.AjouterInfo(Traducteur.Chaine("", 60720) + eRecup(x) + String.Format(Traducteur.Chaine("", 59274), nomAgenda))
            supprObjDansADM(x)
            trouveEvt = True
            Return trouveEvt
        End If

        ' UtcNow.Date is midnight UTC, so an event starting earlier today does not count as past
        ' here.
        If x.date_debut < DateTime.UtcNow.Date Then
            ajouterInfoSynchro(Traducteur.Chaine("", 60720) + eRecup(x) + String.Format(Traducteur.Chaine("", 58433), nomAgenda))
            trouveEvt = True
            Return trouveEvt
        End If

        If x.id_table = 188 AndAlso x.invitation Then
            supprObjDansADM(x)
            trouveEvt = True
            Return trouveEvt
        End If

        If Not modifierEvtDansADM(x, auid) Then
            Return False
        End If

        If Not participantAccepte(x, auid) Then
            Return False
        End If

        If x.id_table = 188 Then
            majContactsEvt(x)
        End If

        trouveEvt = True
        Return trouveEvt
    End Function

    ''' <summary>
    ''' When rechercheEvtDansADM finds nothing, occurrence rows and rows ending after today's UTC
    ''' midnight go to supprObjDansADM. Other rows go to supprEvenement(x, True), and in every case
    ''' True is returned. A found event whose row has sync_uid_non_trouve set first goes through
    ''' supprEvenement(x, False). UpdaterEvenement then decides the result.
    ''' </summary>
    Private Function synchroAgenda(x As ReflexClient.Common.dsAgendaEvt2.dtEvenementRow) As Boolean
        Dim result = False
        ' Le voit-on dans l'agenda ?

        Dim evt As CalendarEvent = rechercheEvtDansADM(x)

        Select Case evt Is Nothing
            Case True  ' Non trouvé

                Select Case x.occurrence
                    Case True
                        supprObjDansADM(x)
                    Case Else
                        ' A row ending exactly at today's 00:00 UTC is not greater than that
                        ' value, so it goes to supprEvenement.
                        If x.date_fin > DateTime.UtcNow.Date Then
                            supprObjDansADM(x)
                        Else
                            supprEvenement(x, True)
                        End If
                End Select

                result = True
                Return result
        End Select

        If x.sync_uid_non_trouve Then
            journal.AjouterInfo(Traducteur.Chaine("", 62779) + eRecup(x) + String.Format(Traducteur.Chaine("", 62817), nomAgenda))
            supprEvenement(x, False)
        End If

        result = UpdaterEvenement(x, evt)

        Return result
    End Function

    ''' <summary>
    ''' Dates: when datesPrisesDansADM holds and the dates differ, the calendar values are copied
    ''' in, and modifDateADM runs only if enregistrerDates succeeds. Otherwise, dates changed in
    ''' Reflex are pushed with modifDateADM. Title and place: a value changed in Reflex is pushed
    ''' when it was changed since the event start, and an unchanged one is overwritten from the
    ''' calendar when they differ. The description always follows the calendar.
    ''' </summary>
    Private Function UpdaterEvenement(x As ReflexClient.Common.dsAgendaEvt2.dtEvenementRow, evt As CalendarEvent) As Boolean

        Select Case datesPrisesDansADM(x)
            Case True
                Select Case datesEvtIdentiquesADM(x, evt)
                    Case False
                        x.date_debut = evt.DateDebUtc
                        x.date_fin = evt.DateFinUtc
                        x.journee_entiere = evt.TouteJournee
                        If enregistrerDates(x) Then
                            modifDateADM(x)
                        End If
                    Case True
                End Select

            Case False
                If datesModifieesDansReflex(x) Then
                    modifDateADM(x)
                End If
        End Select

        If Not titreInchangeDansReflex(x, x.titre) Then
            If titreModifieDepuis(x, evt.DateDebUtc, x.titre) Then
                modifTitreSujet(x, x.titre)
            End If
        ElseIf Not titreEvtIdentiqueADM(x, evt) Then
            x.titre = titreEvtADM(evt)
            If enregistrerTitre(x) Then
                modifTitreSujet(x, x.titre)
            End If
        End If

        If Not lieuInchangeDansReflex(x) Then
            If lieuModifieDepuis(x, evt.DateDebUtc) Then
                modifLieu(x)
            End If
        ElseIf Not lieuEvtIdentiqueADM(x, evt) Then
            x.lieu = lieuEvtADM(evt)
            If enregistrerLieu(x) Then
                modifLieu(x)
            End If
        End If

        If Not descriptionEvtIdentiqueADM(x, evt) Then
            x.description = descriptionEvtADM(evt)
            modifDescription(x)
        End If

        ' Rows with id_origine_creation 2 stop after the field updates, skipping the participant
        ' steps and returning True.
        If x.id_origine_creation = 2 Then
            Return True
        End If

        ' The result is True only when the participants verify and modifierRdvInvitationEvt also
        ' succeeds.
        If Not verifierParticipantsEvt(x, evt) Then
            Return False
        End If

        If modifierRdvInvitationEvt(x, evt) Then
            Return True
        End If

        Return False
    End Function

    Private Function modifierTache(x As ReflexClient.Common.dsAgendaEvt2.dtEvenementRow) As Boolean
        Dim trouve As Boolean = False
        Dim ancienUidOrga As String = Nothing
        Dim evt As CalendarEvent = rechercheEvtDansADM(x)

        Select Case evt Is Nothing
            Case True

                ' Only occurrence rows get the second match through ApparierUtilisateur. A hit
                ' sets agenda_uid and requires participantAccepte for the user's address,
                ' returning False if it fails, before the uid is added to participantAuid.
                Select Case x.occurrence
                    Case True

                        evt = ApparierUtilisateur(x)

                        Select Case evt Is Nothing
                            Case False
                                x.agenda_uid = evt.ICalUid
                                Dim adrMailParticipant As String = AdrEmailUser(x)
                                If Not participantAccepte(x, adrMailParticipant) Then
                                    trouve = False
                                    Return trouve
                                End If
                                participantAuid.Add(x.agenda_uid)
                        End Select
                End Select
        End Select

        ' With still no event, the same end-date split as in synchroAgenda applies, and True is
        ' returned.
        Select Case evt Is Nothing
            Case True

                If x.date_fin > DateTime.UtcNow.Date Then
                    supprObjDansADM(x)
                Else
                    supprEvenement(x, True)
                End If
                trouve = True
                Return trouve

        End Select

        Select Case x.sync_uid_non_trouve
            Case False
            Case True
                journal.AjouterInfo(Traducteur.Chaine("", 62118) + eRecup(x) + String.Format(Traducteur.Chaine("", 59928), nomAgenda))
                supprEvenement(x, False)
        End Select

        Dim participant As claParticipant = rechercheParticipant(evt, sourceAgenda.AdrEmailCalend)

        ' When the calendar address is not among the event's participants, the row is only logged
        ' and True is returned.
        Select Case participant Is Nothing
            Case True

                journal.AjouterInfo(Traducteur.Chaine("", 59165) + eRecup(x) + String.Format(Traducteur.Chaine("", 60398), nomAgenda))
                trouve = True
                Return trouve

        End Select

        ' Cancellation and a NON reply lead to supprObjDansADM only while the row ends after
        ' today's UTC midnight. Past rows fall through to the updates below.
        If x.date_fin > DateTime.UtcNow.Date Then

            If evt.EvtEstAnnule Then
                journal.AjouterInfo(Traducteur.Chaine("", 62118) + eRecup(x) + String.Format(Traducteur.Chaine("", 57801), nomAgenda))
                supprObjDansADM(x)
                trouve = True
                Return trouve
            End If

            If participant.Reponse = eAgendaReponse.NON Then
                journal.AjouterInfo(Traducteur.Chaine("", 62118) + eRecup(x) + String.Format(Traducteur.Chaine("", 61477), nomAgenda))
                supprObjDansADM(x)
                trouve = True
                Return trouve
            End If

        End If

        ' An organiser change is handled only when the event has an organiser uid and the row's
        ' agenda_uid is this event's ICalUid. The previous organiser uid is kept for
        ' transfererOrganisateur, and False is returned if that call fails.
        If Not String.IsNullOrWhiteSpace(evt.IcalUidOrganisateur) AndAlso x.agenda_uid = evt.ICalUid Then

            If x.agenda_uid_orga <> evt.IcalUidOrganisateur Then

                journal.AjouterInfo(Traducteur.Chaine("", 62118) + eRecup(x) + String.Format(Traducteur.Chaine("", 58890), nomAgenda))
                ancienUidOrga = x.agenda_uid_orga
                modifierOrganisateur(x, evt)
                If Not transfererOrganisateur(x, ancienUidOrga) Then
                    trouve = False
                    Return trouve
                End If

            End If

        End If

        trouve = UpdaterEvenementInvitation(x, evt)
        Return trouve
    End Function

    ''' <summary>
    ''' The calendar always wins for dates, title, place and description, and the enregistrer*
    ''' results gate nothing here. The participant's reply is saved only when it differs from
    ''' x.reponse, and notifierReponse runs only after a successful save. The function always
    ''' returns True.
    ''' </summary>
    Private Function UpdaterEvenementInvitation(x As ReflexClient.Common.dsAgendaEvt2.dtEvenementRow, evt As CalendarEvent) As Boolean

        If Not datesEvtIdentiquesADM(x, evt) Then
            x.date_debut = evt.DateDebUtc
            x.date_fin = evt.DateFinUtc
            x.journee_entiere = evt.TouteJournee
            enregistrerDates(x)
        End If

        If Not titreEvtIdentiqueADM(x, evt) Then
            x.titre = titreEvtADM(evt)
            enregistrerTitre(x)
        End If

        If Not lieuEvtIdentiqueADM(x, evt) Then
            x.lieu = lieuEvtADM(evt)
            enregistrerLieu(x)
        End If

        If Not descriptionEvtIdentiqueADM(x, evt) Then
            x.description = descriptionEvtADM(evt)
            modifDescription(x)
        End If

        Dim participant As claParticipant = rechercheParticipant(evt, sourceAgenda.AdrEmailCalend)

        If participant Is Nothing Then
            Return True
        End If

        Dim reponse As eReponseRdv = participant.Reponse

        If x.reponse <> reponse Then
            If enregistrerReponse(x, reponse) Then
                notifierReponse(x.id_enreg)
            End If
        End If

        Return True
    End Function

#End Region

End Class
