Imports ReflexClient.AppLayer.claAppRoot
Imports ReflexClient.Common.claFindBusinessActionInvoker
Imports ReflexClient.Common.blnComRecherche
Imports CalreVo.Sync
Imports CalreVo.Wpf
Imports ClosedXML.Excel
Imports ReflexClient.Common
Imports ReflexClient.Common.dsAgendaEvt2
Imports ReflexClient.Common.dsAgendaEvt2.dtEvenement_participRow
Imports ReflexClient.Common.claMessengerSelection

Partial Public Class claAppSynchroAgenda
    Inherits claAppRoot

#Region "Partial 18"



#Region "Méthodes Privées"

    ' Permet de mettre a jour les rdv consulté
    Private Sub MettreAJour_Rdv_Consulte(ByVal x As Integer)

        ' The consultation date is stored first, so the refresh message sent below reflects it.
        m_appRdv.Update_Date_consultation(x)

        ' The message is built with no sender and -1, then limited to the rdv table and this
        ' single id.
        Dim oMsg As New ReflexClient.Common.claMessengerSelection(Nothing, -1)

        oMsg.Id_Table = eSchemaTable.rdv
        oMsg.Checked = True
        oMsg.ItemList.Add(x, "", False)

        'ajout d'un message Messenger à ce niveau là pour que la home page de contact se rafraichisse 
        Messenger.Default.Send(Of ReflexClient.Common.claMessengerSelection)(oMsg, ReflexClient.Common.eMessengerContext.application_refresh)


    End Sub


    ''' <summary>
    ''' Passes the row's current start, end and all-day flag to the sync columns, so a later date
    ''' comparison on the reloaded row finds them equal.
    ''' </summary>
    Private Sub RaffraichirColonnesSync_DateDebFin(ByVal x As dsAgendaEvt2.dtEvenementRow)

        m_dataAgenda.Colonnes_Sync_Raffraichir_Dates(x.id_enreg, x.date_debut, x.date_fin, x.journee_entiere)

    End Sub


    ''' <summary>
    ''' The title is passed separately rather than read from the row, so callers choose which text
    ''' becomes the stored sync title.
    ''' </summary>
    Private Sub RaffraichirColonnesSync_Titre(ByVal x As dsAgendaEvt2.dtEvenementRow, ByVal sTitre As String)

        m_dataAgenda.Colonnes_Sync_Raffraichir_Titre(x.id_enreg, sTitre)

    End Sub


    Private Sub RaffraichirColonnesSync_Lieu(ByVal x As dsAgendaEvt2.dtEvenementRow)

        m_dataAgenda.Colonnes_Sync_Raffraichir_Lieu(x.id_enreg, x.lieu)

    End Sub


    ''' <summary>
    ''' Xor is true only when the current flag differs from bTrouve, and the flag is then set to
    ''' bTrouve. For example, flag False and bTrouve True logs and writes True, while True and True
    ''' does nothing.
    ''' </summary>
    Private Sub BasculerColonneSync_ObjetNonTrouve(ByVal x As dsAgendaEvt2.dtEvenementRow, ByVal bTrouve As Boolean)

        If x.sync_uid_non_trouve Xor bTrouve Then

            m_Journal.AjouterInfo("Basculement de la colonne ""Non trouvé synchro outlook"", actuellement """ _
                              & ObjetEtatennuiAffichageCourt(x) _
                              & String.Format(""", vers la valeur ""{0}"".", bTrouve))

            m_dataAgenda.Colonnes_Sync_Basculer_Uid_non_trouve(x.id_enreg, bTrouve)

        End If

    End Sub


    ''' <summary>
    ''' This only ever sets the cancelled flag to True and has no path back to False.
    ''' </summary>
    Private Sub BasculerColonneSync_Annule(ByVal x As dsAgendaEvt2.dtEvenementRow)

        m_dataAgenda.Colonnes_Sync_Basculer_Annule(x.id_enreg, True)

    End Sub


    ''' <summary>
    ''' The participant overload marks the cancelled state by participant row id rather than by
    ''' record id.
    ''' </summary>
    Private Sub BasculerColonneSync_Annule(ByVal x As dsAgendaEvt2.dtEvenement_participRow)

        m_dataAgenda.Colonnes_Sync_Positionner_Particip_Annule(x.id_rdv_particip)

    End Sub


    ''' <summary>
    ''' A temporary data access object is built for the given table only to reset its configuration.
    ''' m_dataAgenda is then left as Nothing, so later code must reassign it before use.
    ''' </summary>
    Private Sub RAZ_Config_Table(ByVal x As eSchemaTable)

        'Initialiser la data access class 
        m_dataAgenda = New ReflexClient.DataLayer.claDataAgenda _
                        (CByte(_Id_env),
                         _oBag.UserInfo,
                         oDataBase,
                         x)

        m_dataAgenda.RAZ_Config_Table()

        m_dataAgenda = Nothing

    End Sub


    ''' <summary>
    ''' Builds the short journal label from the display date, title, table enum name, occurrence
    ''' marker, record id and extra reminder date. For a value not defined in the enum, Enum.GetName
    ''' returns Nothing.
    ''' </summary>
    Private Function ObjetEtatennuiAffichageCourt(ByVal x As dsAgendaEvt2.dtEvenementRow) As String

        'Contexte : dans le journal après synchro.

        Dim sType As String = System.Enum.GetName(GetType(eSchemaTable), x.id_table)

        Dim sTheDateLimiteCastor As String = ""

        Dim sDateEchUser As String = ""

        ' Only occurrences of recurring objects get the marker and the extra date. Other rows
        ' leave both empty.
        If x.occurrence Then

            'objets récurrents
            sTheDateLimiteCastor = " <occurrence> "

            sDateEchUser = ObjetEtatDateEchUser(x.date_debut, x.date_prevue_occurrence, x.journee_entiere)

        End If

        Return _
                String.Format(My.Resources.SynchroAgenda_ObjetContient_ObjetNonTrouveOutlook2016,
                            TheDateGmt(x.date_debut, x.journee_entiere, True),
                            x.titre,
                            sType,
                            sTheDateLimiteCastor,
                            x.id_enreg,
                            sDateEchUser)

    End Function


    ''' <summary>
    ''' For recurrences, DateDebTheoriqueUtc must have a value, or .Value throws. Only four
    ''' arguments are supplied to the shared format resource.
    ''' </summary>
    Private Function ObjetEtatennuiAffichageCourt(ByVal x As CalreVo.Sync.CalendarEvent) As String

        Dim sTypeEnreg As String = ""

        Dim sDateListeOccurrences As String = ""

        If x.EstRecurrence Then

            sTypeEnreg = "Rdv"

            sDateListeOccurrences = ObjetEtatDateEchUser(x.DateDebUtc, x.DateDebTheoriqueUtc.Value, x.TouteJournee)

        End If

        Return _
            String.Format(My.Resources.SynchroAgenda_ObjetContient_ObjetNonTrouveOutlook2016,
                        TheDateGmt(x.DateDebUtc, x.TouteJournee, True),
                        x.Titre,
                        sTypeEnreg,
                        sDateListeOccurrences)

    End Function


    'sTheDateLimiteCastor
    Private Function ObjetEtatDateEchUser(ByVal dteDtDebTheoAvtDecal As DateTime, ByVal dtePrevueOccurrAvtDecal As DateTime, ByVal bTouteJournee As Boolean) As String

        Dim sTheDateLimiteCastor As String = ""

        ' Returns an empty string when the planned occurrence date equals the start. Otherwise it
        ' returns the reminder prefix followed by the formatted planned date.
        If DateTime.Compare(dtePrevueOccurrAvtDecal, dteDtDebTheoAvtDecal) <> 0 Then
            sTheDateLimiteCastor = My.Resources.SynchroAgenda_ObjetRappel_DateRappelSupplementaire & TheDateGmt(dtePrevueOccurrAvtDecal, bTouteJournee)
            '  Ex : " <op ¨Date rappel supplémentaire¨ vendredi 29 juin 2018 à 10:00> "
        End If

        Return sTheDateLimiteCastor

    End Function


    Private Function TheDateGmt(ByVal dteDtUtc As DateTime, ByVal bTouteJournee As Boolean, Optional bAvecMotPrepAu As Boolean = False) As String

        ' All-day dates are formatted without conversion, so a midnight UTC date is not shifted
        ' into the previous or next day by the local offset. Timed dates are converted to local
        ' time first.
        If bTouteJournee Then
            Return dteDtUtc.ToString(My.Resources.SynchroAgenda_CommentaireEvt_FormatDateUtc)
        Else
            Return dteDtUtc.ToLocalTime().ToString(My.Resources.SynchroAgenda_CommentaireEvt_FormatDateUtc)
        End If

    End Function


    Private Function DateOccurLocIf(ByVal dteDate As DateTime) As String

        ' Unlike TheDateGmt, this always converts to local time, whatever the all-day flag.
        Return dteDate.ToLocalTime().ToString(My.Resources.SynchroAgenda_CommentaireEvt_FormatDateOccurrence)

    End Function


    ''' <summary>
    ''' Copies the calendar UID onto the row. The organizer UID is kept only for rdv rows and is
    ''' cleared to an empty string for every other table.
    ''' </summary>
    Private Sub MAJIdEnregSurEvt(ByVal x As dsAgendaEvt2.dtEvenementRow, ByVal evt As CalreVo.Sync.CalendarEvent)

        x.agenda_uid = evt.ICalUid

        If x.id_table = eSchemaTable.rdv Then

            x.agenda_uid_orga = evt.IcalUidOrganisateur

        Else

            x.agenda_uid_orga = ""

        End If

    End Sub

#End Region


#End Region


End Class
