Imports ReflexClient.Common
Imports ReflexClient.DataLayer
Imports CalreVo.Sync
Imports CalreVo.Kernel
Imports ReflexClient.Common.dsAgendaEvt2
Partial Public Class claAppSynchroAgenda
	Inherits claAppRoot


#Region "Private"
	''' <summary>
	''' Applies only to agenda rdv, task and reminder rows, and every other type counts as
	''' identical. It compares the cleaned calendar title with the stored title and returns False on
	''' any difference.
	''' </summary>
	Private Function ComparerTitre(ByVal x As dtEvenementRow, ByVal evt As CalendarEvent) As Boolean

		Dim sujetOutlook As String
		Dim typeTable As eSchemaTable = CType(x.id_table, eSchemaTable)

		If typeTable = eSchemaTable.AgendaRdv OrElse typeTable = eSchemaTable.AgendaTache OrElse typeTable = eSchemaTable.AgendaRappel Then

			sujetOutlook = NettoyerTitreEvt(evt)

			If sujetOutlook <> x.titre Then

				' Cleaning changed the raw calendar title. For non-invitations, the calendar event
				' is rewritten with the cleaned text so the next comparison sees it directly.
				If sujetOutlook <> evt.Titre Then
					If Not x.invitation Then
						m_Journal.AjouterInfo("" & ObjetEtatennuiAffichageCourt(x) & String.Format("", m_libelle_source))
						ModifierTitreEvt(evt, sujetOutlook)
					End If
				End If

				Return False

			End If

		End If

		Return True

	End Function

	''' <summary>
	''' For agenda rdv rows, a null sync_lieu counts as identical only when lieu is empty or
	''' whitespace. For example, a null sync_lieu with lieu "  " gives True, while "Salle A" gives
	''' False.
	''' </summary>
	Private Function ComparerLieuSync(ByVal x As dtEvenementRow) As Boolean

		Dim identique As Boolean

		If CType(x.id_table, eSchemaTable) = eSchemaTable.AgendaRdv Then

			If x.Issync_lieuNull Then
				identique = String.IsNullOrWhiteSpace(x.lieu)
			ElseIf x.lieu = x.sync_lieu Then
				identique = True
			Else
				identique = False
			End If

		Else

			identique = True

		End If

		Return identique

	End Function

	''' <summary>
	''' Same pattern as the title check, for agenda rdv rows only. The calendar location is
	''' rewritten only when cleaning altered it and the row is not an invitation.
	''' </summary>
	Private Function ComparerLieu(ByVal x As dtEvenementRow, ByVal evt As CalendarEvent) As Boolean

		Dim lieuOutlook As String

		If CType(x.id_table, eSchemaTable) = eSchemaTable.AgendaRdv Then

			lieuOutlook = NettoyerLieuEvt(evt)

			If lieuOutlook <> x.lieu Then

				If lieuOutlook <> evt.Lieu Then
					If Not x.invitation Then
						m_Journal.AjouterInfo("" & ObjetEtatennuiAffichageCourt(x) & String.Format("", m_libelle_source))
						ModifierLieuEvt(evt, lieuOutlook)
					End If
				End If

				Return False

			End If

		End If

		Return True

	End Function

	Private Function ComparerDescription(ByVal x As dtEvenementRow, ByVal evt As CalendarEvent) As Boolean

		Dim typeTable As eSchemaTable = CType(x.id_table, eSchemaTable)

		If typeTable = eSchemaTable.AgendaRdv OrElse typeTable = eSchemaTable.AgendaRappel Then

			' Line feeds are trimmed first and then whitespace, on both sides, so "abc" followed
			' by a newline compares equal to "abc".
			If NettoyerDescriptionEvt(evt).Trim(ControlChars.Lf).Trim() <> x.description.Trim(ControlChars.Lf).Trim() Then
				Return False
			End If

		End If

		Return True

	End Function

	Private Function ComparerHrsDateDebut(ByVal x As dtEvenementRow) As Boolean

		Dim identique As Boolean = True

		' Any null sync date, or any difference in start, end or the all-day flag against the sync
		' columns, makes the row differ.
		If x.Issync_date_debutNull OrElse
			x.Issync_date_finNull OrElse
			x.date_debut <> x.sync_date_debut OrElse
		   x.date_fin <> x.sync_date_fin OrElse
		   x.journee_entiere <> x.sync_journee_entiere Then

			identique = False

			'remarque : il n'y a pas d'action

		End If

		Return identique

	End Function
#End Region

#Region ""
	Private Function ComparerPlageRdv(ByVal x As dtEvenementRow, ByVal evt As CalendarEvent) As Boolean

		Dim identique As Boolean

		' A timed calendar event for a task is first turned into an all-day event, from its UTC
		' start date to the day after its UTC end date, and pushed back to the calendar.
		If CType(x.id_table, eSchemaTable) = eSchemaTable.AgendaTache Then

			If Not evt.TouteJournee Then
				m_Journal.AjouterInfo("" & ObjetEtatennuiAffichageCourt(x) & String.Format("", m_libelle_source))
				evt.ModifierDatesDebFin(evt.DateDebUtc.Date, evt.DateFinUtc.Date.AddDays(1), True)
				_ModifierEvenementDansOutlook(x, evt, "")
			End If

		End If

		' The comparison uses evt after any task conversion above, so a converted task is compared
		' on its new all-day range.
		If x.date_debut <> evt.DateDebUtc OrElse
		   x.date_fin <> evt.DateFinUtc OrElse
		   x.journee_entiere <> evt.TouteJournee Then
			identique = False
		Else
			identique = True
		End If

		Return identique

	End Function
#End Region

#Region "Comparer"
	''' <summary>
	''' Only participants flagged as cancelled are touched: each has its sync cancelled state set.
	''' With no child rows, nothing happens.
	''' </summary>
	Private Sub CreerLiaisonParticipantAuRDV(ByVal x As dtEvenementRow)

		Dim partic() As dtEvenement_participRow = x.GetChildRows(C_Relation_Participant)

		If partic.Length = 0 Then
			Exit Sub
		End If

		For Each part As dtEvenement_participRow In partic

			If part.annule Then
				BasculerColonneSync_Annule(part)
			End If

		Next

	End Sub

	''' <summary>
	''' There are two passes over the participants. The first syncs replies, and removes active
	''' participants that are missing from the calendar event. The second handles cancelled
	''' participants against the emails seen as active. This function only ever returns True.
	''' </summary>
	Private Function ComparerTypePartic(ByVal x As dtEvenementRow, ByVal evt As CalendarEvent) As Boolean

		Dim participsLaisLocalAnveau As New List(Of String)
		Dim part As dtEvenement_participRow
		Dim evtPart As claParticipant
		Dim reponseEvt As eReponseRdv

		Dim partic() As dtEvenement_participRow = x.GetChildRows(C_Relation_Participant)

		If partic.Length = 0 Then
			Return True
		End If

		For Each part In partic

			If Not part.annule Then

				' Emails are stored in lower case so the second pass matches them regardless of
				' case.
				participsLaisLocalAnveau.Add(part.email.ToLower)

				evtPart = ReccupererParticipant(evt, part.email)

				If evtPart IsNot Nothing Then

					reponseEvt = evtPart.Reponse

					' A changed reply updates the consultation date only when its confirmation
					' succeeds.
					If part.reponse <> reponseEvt Then

						If DoSynchroToRefl_ConfirmReponse_Participant(part, reponseEvt) Then
							MettreAJour_Rdv_Consulte(part.id_enreg)
						End If

					End If

				Else

					If _SupprimerParticipepEvt(part) Then
						Continue For
					End If

				End If

			End If

		Next

		For Each part In partic

			If part.annule Then

				evtPart = ReccupererParticipant(evt, part.email)

				' A cancelled participant still present in the calendar event is re-imported,
				' unless the same email also belongs to an active row. In every case the sync
				' cancelled state is set, after a re-import only when the import succeeds.
				If evtPart IsNot Nothing AndAlso Not participsLaisLocalAnveau.Contains(part.email.ToLower) Then

					If ImporterPartic_Evt(part, evtPart.AdresseEmail) Then
						m_dataAgenda.Colonnes_Sync_Positionner_Particip_Annule(part.id_rdv_particip)
					End If

				Else

					m_dataAgenda.Colonnes_Sync_Positionner_Particip_Annule(part.id_rdv_particip)

				End If

			End If

		Next

		Return True

	End Function

#End Region

End Class
