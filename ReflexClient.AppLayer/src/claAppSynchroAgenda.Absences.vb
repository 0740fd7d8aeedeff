Imports CalreVo.Kernel
Imports CalreVo.Sync

Partial Public Class claAppSynchroAgenda
    Inherits claAppRoot

    '==================================================================================
    'Gestion du journal
    '==================================================================================

    Private Sub Creer_Abs_De_Evt(x As CalendarEvent, ByVal as_origine As eOrigineCreationEvt, ByVal id_motif_abs As Integer)

        Dim ds_cree As New Common.dsAbsence0

        ' A calendar UID longer than 2000 characters is logged with the event title and skipped.
        ' Nothing is created, and the UID is not added to _list_Uid.
        If x.ICalUid.Length > 2000 Then
            m_Journal.AjouterInfo(t.bdy("", 62382) & String.Format(t.bdy("", 63120), x.Titre))
            m_Journal.AjouterInfo(String.Format(t.bdy("", 57421), 2000, x.ICalUid.Length))
            Exit Sub
        End If

        ' The title is cleaned once and used both for the creation check and for the stored
        ' private title, so both see the same text.
        Dim titrePrive As String = NettoyerTitreEvt(x)

        'verif sur la creation
        Dim ok = If(m_appAbsence.Can_Add_Absence(titrePrive, x.DateDebUtc), 1, 0)
        ' ok is 1 when Can_Add_Absence accepts and 0 when it refuses. A refusal logs the app
        ' layer's error message and leaves before any dataset row is prepared.
        If ok = 0 Then
            m_Journal.AjouterInfo(t.bdy("", 61235) & m_appAbsence.ErrorMsg)

            Exit Sub
        End If

        ' New_Detail_Absence prepares ds_cree, and its first crmd_absence row is the only row the
        ' block below fills and inserts.
        m_appAbsence.New_Detail_Absence(ds_cree)

        With ds_cree.crmd_absence(0)
            .id_user_agenda = _Id_user

            ' A motif id of zero or less falls back to the first row of the cached motif table.
            ' With that table empty, the index access throws.
            If id_motif_abs > 0 Then
                .id_motif_absence = id_motif_abs
            Else
                .id_motif_absence = m_bd.Cache.ds_MotifAbsence.crmp_motif_absence(0).id_motif_absence
            End If

            ' The sync_* columns are given the same values as the live columns, so the stored sync
            ' state matches this event right after creation.
            .date_debut = x.DateDebUtc
            .date_fin = x.DateFinUtc
            .journee_entiere = x.TouteJournee
            .agenda_uid = x.ICalUid
            .titre_prive = titrePrive
            .complement_public = ""
            .id_origine_creation = as_origine
            ' The sync title is built from the motif label after the fallback above has been
            ' applied, with an empty public complement and the cleaned private title.
            .sync_titre = claAppAbsence.Construire_Texte_Evenement(True, m_bd.Cache.Get_Lib_Motif_Absence(.id_motif_absence), .complement_public, .titre_prive)
            .sync_uid_non_trouve = False
            .sync_annule = False
            .sync_date_debut = .date_debut
            .sync_date_fin = .date_fin
            .sync_journee_entiere = .journee_entiere

            ' If the built text differs from the calendar title, the calendar event is renamed to
            ' it, so the stored sync title and the calendar title agree.
            If .sync_titre <> x.Titre Then
                ModifierTitreEvt(x, .sync_titre)
            End If
        End With

        ' The event is marked as an absence, and duplicates of its UID are checked before the
        ' insert.
        _ModifierTypeEvt(x, eTypeEvt.Absence)
        VerifierDoublonsIUid(ds_cree.crmd_absence(0).agenda_uid)
        ' A failed insert logs both the event title and the error, then exits. The UID is then
        ' neither recorded in _list_Uid nor queued to the messenger.
        If m_appAbsence.Add_Detail_Absence(ds_cree) = False Then
            m_Journal.AjouterInfo(t.bdy("", 62382) & String.Format(t.bdy("", 63120), x.Titre))
            m_Journal.AjouterInfo(t.bdy("", 61226) & m_appAbsence.ErrorMsg)
            Exit Sub
        End If
        'FIN

        m_Journal.AjouterInfo(t.bdy("", 58003) & String.Format(t.bdy("", 61686), ds_cree.crmd_absence(0).complement_public, ds_cree.crmd_absence(0).id_absence))

        ' id_absence is read only after the insert, and that id is queued in the messenger list
        ' for the absence table.
        m_list_Messenger(eSchemaTable.crmd_absence).ItemList.Add(ds_cree.crmd_absence(0).id_absence, "", False)
        _list_Uid.Add(x.ICalUid) 'Evenement traité
        'apres avoir etudier les evt en conflit on le retire pour ne pas le supprimer ulterieurement

    End Sub

    ''' <summary>
    ''' Dispatches on the row's table to the matching Remove_ call of the rendezvous, task, absence
    ''' or announcement layer. It returns True only when that call succeeds. Any other table fails
    ''' with a localized message.
    ''' </summary>
    Private Function Annuler_Une_Abs_Presente(x As Common.dsAgendaEvt2.dtEvenementRow) As Boolean

        Dim trouve As Boolean = False
        Dim typeTable As eSchemaTable
        Dim msgErreur As String = ""
        Dim d_annule As Boolean = False

        ' id_table is stored as an integer on the row and is read here as the schema enum.
        typeTable = x.id_table

        Select Case typeTable
            Case eSchemaTable.crmd_rendezvous
                d_annule = m_AppRDV.Remove_Rendezvous(x.id_enreg, True)
                msgErreur = m_AppRDV.ErrorMsg
            Case eSchemaTable.crmd_tache
                d_annule = m_claApptache.Remove_Tache(x.id_enreg, True)
                msgErreur = m_claApptache.ErrorMsg
            Case eSchemaTable.crmd_absence
                d_annule = m_appAbsence.Remove_Absence(x.id_enreg, True)
                msgErreur = m_appAbsence.ErrorMsg
            Case eSchemaTable.crmd_annonce
                d_annule = m_AppAnnonce.Remove_Annonce(x.id_enreg, True)
                msgErreur = m_AppAnnonce.ErrorMsg
            Case Else
                d_annule = False
                msgErreur = t.bdy("", 61634)
        End Select

        ' Only after a successful removal are the sync cancelled column set, the UID recorded and
        ' the id queued to the messenger, in that order.
        If d_annule Then
            m_Journal.AjouterInfo(t.bdy("", 60852) & ObjetEtatennuiAffichageCourt(x) & t.bdy("", 58209))
            BasculerColonneSync_Annule(x)
            _list_Uid.Add(x.agenda_uid)
            m_list_Messenger(x.id_table).ItemList.Add(x.id_enreg, "", False)
            trouve = True
        Else
            ' On failure, a summary with the title is logged, followed by the app layer's own
            ' error message.
            m_Journal.AjouterInfo(t.bdy("", 58463) & String.Format(t.bdy("", 63364), x.titre))
            m_Journal.AjouterInfo(msgErreur)
        End If

        Return trouve
    End Function

    ''' <summary>
    ''' This mirrors the cancel path with the Reactivate_ calls. On success it only logs and queues
    ''' the messenger; it neither touches the sync cancelled column nor adds to _list_Uid.
    ''' </summary>
    Private Function Reactiver_Une_Abs_Presente(x As Common.dsAgendaEvt2.dtEvenementRow) As Boolean
        Dim trouve As Boolean = False
        Dim typeTable As eSchemaTable
        Dim msgErreur As String = ""
        ' Despite its name, d_annule holds the reactivation result here.
        Dim d_annule As Boolean = False

        typeTable = x.id_table

        Select Case typeTable
            Case eSchemaTable.crmd_rendezvous
                d_annule = m_AppRDV.Reactivate_Rendezvous(x.id_enreg, True)
                msgErreur = m_AppRDV.ErrorMsg
            Case eSchemaTable.crmd_tache
                d_annule = m_claApptache.Reactivate_Tache(x.id_enreg, True)
                msgErreur = m_claApptache.ErrorMsg
            Case eSchemaTable.crmd_absence
                d_annule = m_appAbsence.Reactivate_Absence(x.id_enreg, True)
                msgErreur = m_appAbsence.ErrorMsg
            Case eSchemaTable.crmd_annonce
                d_annule = m_AppAnnonce.Reactivate_Annonce(x.id_enreg, True)
                msgErreur = m_AppAnnonce.ErrorMsg
            Case Else
                d_annule = False
                msgErreur = t.bdy("", 59497)
        End Select

        If d_annule Then
            m_Journal.AjouterInfo(t.bdy("", 62627) & ObjetEtatennuiAffichageCourt(x) & t.bdy("", 61872))
            m_list_Messenger(x.id_table).ItemList.Add(x.id_enreg, "", False)
            trouve = True
        Else
            m_Journal.AjouterInfo(t.bdy("", 62499) & String.Format(t.bdy("", 62091), x.titre))
            m_Journal.AjouterInfo(msgErreur)
        End If
        Return trouve
    End Function


    ''' <summary>
    ''' Only rendezvous rows are handled. The row's current lieu is written through
    ''' Update_Lieu_Rendezvous, and the result of that call is returned.
    ''' </summary>
    Private Function Modifier_Un_Rdv_Lieu(x As Common.dsAgendaEvt2.dtEvenementRow) As Boolean

        Dim d_fait As Boolean = False
        Dim typeTable As eSchemaTable
        Dim msgErreur As String

        msgErreur = ""
        typeTable = x.id_table

        Select Case typeTable
            Case eSchemaTable.crmd_rendezvous
                d_fait = m_AppRDV.Update_Lieu_Rendezvous(x.id_enreg, x.lieu)
                msgErreur = m_AppRDV.ErrorMsg
            Case Else
                d_fait = False
                msgErreur = t.bdy("", 57425)
        End Select

        ' On success the new lieu is logged and the id is queued to the messenger. On failure the
        ' record id and the app error are logged.
        If d_fait Then
            m_Journal.AjouterInfo(t.bdy("", 57984) & ObjetEtatennuiAffichageCourt(x) & String.Format(t.bdy("", 58518), x.lieu))
            m_list_Messenger(x.id_table).ItemList.Add(x.id_enreg, "", False)
        Else
            m_Journal.AjouterInfo(t.bdy("", 58990) & String.Format(t.bdy("", 63200), x.id_enreg))
            m_Journal.AjouterInfo(msgErreur)
        End If

        Return d_fait
    End Function

End Class
