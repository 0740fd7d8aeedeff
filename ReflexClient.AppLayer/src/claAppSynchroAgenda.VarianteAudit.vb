Imports ReflexClient.Common
Imports ReflexClient.DataLayer
Imports CalreVo.Kernel
Imports CalreVo.Sync

Partial Public Class claAppSynchroAgenda
    Inherits claAppRoot

    ''' <summary>
    ''' Configuration de la synchronisation de l'agenda
    ''' </summary>
    Private _oConfig As claAppConfigSynchroAgenda

    ''' <summary>
    ''' Lien d'accès à la source de synchronisation
    ''' </summary>
    Private _oSource As ISourceSyncAgenda

    ''' <summary>
    ''' Objet DataLayer permettant d'accéder aux données
    ''' </summary>
    Private _oDAO As claDataAgenda

    ''' <summary>
    ''' Structure de données locales
    ''' </summary>
    Private _dsReflex As dsAgendaEvt2

    ''' <summary>
    ''' Liste d'événements issus du client de calendrier
    ''' </summary>
    Private _oLstEvtsClient As List(Of CalendarEvent)

    ''' <summary>
    ''' Liste d'Uid de courriel CRM à annuler
    ''' </summary>
    Private _oLstQuestionsMailCRMAAnnuler As List(Of String)

    ''' <summary>
    ''' Liste d'Uid de courriel CRM à mettre à jour
    ''' </summary>
    Private _oLstQuestionsMailCRMAMAJ As List(Of String)

    ''' <summary>
    ''' Adresse courriel de l'usager connecté
    ''' </summary>
    Private _sAdrEmailUser As String

    ''' <summary>
    ''' Test si on peut affecter le propriétaire d'un événement
    ''' </summary>
    ''' <returns>Vrai si l'affectation est permise</returns>
    ''' <remarks></remarks>
    Private Function _bCanAffecterUserProprioEvtCRM() As Boolean

        Dim oIndexToUpdate As DataView

        If CType(_oConfig.TypeEvt, eTypeEvt).HasFlag(eTypeEvt.EvtTache) = False Then

            _oJournal.AjouterInfo("Vous devez activer l’option ""Envoi courriel Audit"" de l’onglet Réflexion pour affecter automatiquement l'usager.")
            Return True

        End If

        Dim bRet As Boolean = True

        _oDAO = New claDataAgenda(CByte(_Id_env), _oBag.UserInfo, CType(modGlobal.oFactoryDAO, claDataBaseReflex), eSchemaTable.tRepertoireTache)
        _oJournal.AjouterInfo("CRM : Vérification des tâches synchronisées")

        oIndexToUpdate = New DataView(_dsReflex.dtEvenement)
        oIndexToUpdate.RowFilter = String.Format("{0}={1}", _dsReflex.dtEvenement.id_tableColumn.ColumnName, CShort(eSchemaTable.tRepertoireTache))
        oIndexToUpdate.Sort = "id_enreg"

        ' Regarder si on est d'accord avec les répertoires. 
        For Each dr As DataRowView In oIndexToUpdate
            If _bEvtCRMOK(CType(dr.Row, dsAgendaEvt2.dtEvenementRow)) = False Then bRet = False
        Next

        _oDAO = Nothing

        Return bRet

    End Function

    ''' <summary>
    ''' Test si on peut enlever la participation de l'usager à un événement
    ''' </summary>
    ''' <returns>Vrai si l'enlèvement est permis</returns>
    ''' <remarks></remarks>
    Private Function _bCanEnleverUserPartEvtCRM() As Boolean

        Dim oIndexToDel As DataView

        If CType(_oConfig.TypeEvt, eTypeEvt).HasFlag(eTypeEvt.EvtRdv) = False Then

            _oJournal.AjouterInfo("Vous devez activer l’option ""Envoi courriel Audit"" de l’onglet Réflexion pour enlever automatiquement l'usager.")
            Return True

        End If

        Dim bRet As Boolean = True

        _oDAO = New claDataAgenda(CByte(_Id_env), _oBag.UserInfo, CType(modGlobal.oFactoryDAO, claDataBaseReflex), eSchemaTable.tRepertoireRdv)
        _oJournal.AjouterInfo("CRM : Vérification des rendez-vous synchronisés")

        oIndexToDel = New DataView(_dsReflex.dtEvenement)
        oIndexToDel.RowFilter = String.Format("{0}={1}", _dsReflex.dtEvenement.id_tableColumn.ColumnName, CShort(eSchemaTable.tRepertoireRdv))
        oIndexToDel.Sort = "id_enreg"

        ' Regarder si on est d'accord avec les répertoires. 
        For Each dr As DataRowView In oIndexToDel
            If _bEvtCRMOK(CType(dr.Row, dsAgendaEvt2.dtEvenementRow)) = False Then bRet = False
        Next

        _oDAO = Nothing

        Return bRet

    End Function

    ''' <summary>
    '''	Appliquer les questions "Mise à jour de ces événements" et "Annulation de événements" sur les 
    ''' événements du CRM 
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private Sub _InitQuestionsMailCRM()

        _oJournal.AjouterInfo("CRM : Vérification des événements supprimés, modifiés en récurrence et courriels à annuler ou à traiter")

        For Each oEvt As CalendarEvent In _oLstEvtsClient

            If oEvt.EvtEstAnnule Then Continue For
            If _oLstQuestionsMailCRMAAnnuler.Contains(oEvt.ICalUid) = True Then Continue For
            If _oLstQuestionsMailCRMAMAJ.Contains(oEvt.ICalUid) Then Continue For

            ' Test si l'événement a déjà été synchronisé
            Dim dr As dsAgendaEvt2.dtEvenementRow = _drEvt(oEvt.ICalUid)
            If dr Is Nothing Then

                _SynchroniserNouvelEvt(oEvt)

            Else

                _DoMAJEvtSynchro(oEvt, dr)
            End If
        Next
    End Sub


    ''' <summary>
    ''' Appliquer l'annulation d'un événement déjà synchronisé
    ''' </summary>
    ''' <param name="oEvt1">Événement à synchroniser</param>
    ''' <param name="drEvenement">Événement de l'agenda Réflexion</param>
    ''' <remarks>
    ''' </remarks>
    Private Sub _DoMAJEvtSynchro(oEvt1 As CalendarEvent, drEvenement As dsAgendaEvt2.dtEvenementRow)

        Dim oPart As claParticipant = Nothing

        If drEvenement.sync_annule = False Then Exit Sub

        If drEvenement.id_table = eSchemaTable.tRepertoireReunion Then

            oPart = _oGetParticipant(oEvt1, _oSource.AdrEmailCalend)
            If oPart Is Nothing OrElse oPart.Reponse = eAgendaReponse.NON Then Exit Sub

        End If

        If drEvenement.agenda_annule Then
            _oJournal.AjouterInfo("Calendrier Outlook :" & Me._sLstEvtsToString(oEvt1, drEvenement) & String.Format(",{0}, CRM ({1})", _sAdrEmailUser, _sAdrEmailUser))
            _MAJEvtCRM(drEvenement)

        Else
            _oJournal.AjouterInfo("Calendrier Outlook :" & Me._sLstEvtsToString(oEvt1, drEvenement) & String.Format(",{0}, Outlook", _sAdrEmailUser))
            _MiseAJourSyncReflex(drEvenement.id_table, drEvenement.id_enreg, drEvenement.titre, drEvenement.agenda_uid, False)
        End If
    End Sub

    ''' <summary>
    ''' Synchroniser un nouvel événement
    ''' </summary>
    ''' <param name="oEvt1">Nouvel événement à synchroniser</param>
    ''' <remarks>
    ''' </remarks>
    Private Sub _SynchroniserNouvelEvt(oEvt1 As CalendarEvent)

        Dim bDelRefIndex As Boolean = False
        Dim dr As dsAgendaEvt2.dtEvtSynchroniseRow = _drEventIndex(oEvt1.ICalUid)

        If dr Is Nothing Then Exit Sub

        _oJournal.AjouterInfo(String.Concat("Calendrier Outlook :", Me._sLstEvtToString(oEvt1), " n'a pas été créé en audit !"))

        _oDAO = New claDataAgenda(CByte(_Id_env), _oBag.UserInfo, CType(modGlobal.oFactoryDAO, claDataBaseReflex), CType(dr.id_table, eSchemaTable))

        If dr.id_table = eSchemaTable.tRepertoireTache Then

            If dr.id_user_agenda = _Id_user Then

                If dr.planifie = False Then
                    bDelRefIndex = True
                    _oJournal.AjouterInfo("CRM : Il n’y a pas de participant associé à cet événement. L’événement n’a jamais été planifié.")
                End If

            Else

                bDelRefIndex = True
                _oJournal.AjouterInfo(String.Concat("CRM : Agenda Outlook de l'usager électronique archivé :", String.Format(",{0}", dr.id_user_agenda)))

            End If

        ElseIf dr.id_table = eSchemaTable.tRepertoireRdv Then

            If _oDAO.Existe_Groupe_User_Annonce(dr.id_enreg) = False Then
                bDelRefIndex = True
                _oJournal.AjouterInfo("CRM : L’organisateur n’appartient à aucun groupe d’annonces. L’événement ne sera pas créé en audit !")
            ElseIf dr.planifie = False Then
                bDelRefIndex = True
                _oJournal.AjouterInfo("CRM : L’événement n’a jamais été planifié. L’événement ne sera pas créé en audit !")
            End If

        End If

        If bDelRefIndex Then

            _MiseAJourSyncReflex(dr.id_table, dr.id_enreg, dr.titre, dr.agenda_uid, False)
            _SupprimerEvt(_oDAO, dr.id_table, dr.id_enreg)

        End If

        _oDAO = Nothing

    End Sub

End Class
