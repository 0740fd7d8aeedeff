Option Strict Off
Option Explicit On
Imports ReflexClient.Common
Imports ReflexClient.DataLayer
Imports CalreVo.Kernel

Partial Public Class claAppSynchroAgenda
    Inherits claAppRoot
    ''' <summary>
    ''' Reference id passed as the second argument of every m_appModif.Trace_Update call in this
    ''' file.
    ''' </summary>
    Private m_lId_Ref As Integer

    ''' <summary>
    ''' Only rows whose id_table equals m_dataAgenda.Id_SchemaTable are processed; any other table
    ''' is logged and returns False. The uid length check runs before any write, so an over-long uid
    ''' leaves the database untouched by this method. On the full path the uid is first looked up
    ''' across the agenda tables by Rattacher_ElementMail, then saved with sTitre and the place, and
    ''' True is returned.
    ''' </summary>
    Private Function X_Modif_Evenement_Organisateur(x As dsAgendaEvt2.dtEvenementRow, sTitre As String) As Boolean
        If x.id_table = m_dataAgenda.Id_SchemaTable Then
            If x.agenda_uid.Length > 2000 Then
                m_journal.AjouterInfo("AppSynchroAgenda Evt " & String.Format("(Id {0}) : ", x.id_enreg))
                m_journal.AjouterInfo(String.Format("Agenda_Uid ({0} carac max), actuellement {1} caractères.", 2000, x.agenda_uid.Length))
                Return False
            End If
            Rattacher_ElementMail(x.agenda_uid)
            m_dataAgenda.Update_Agenda_Uid(x.id_enreg, x.agenda_uid, sTitre, x.lieu)
            ' RaffraichirColonnesSync_DateDebFin runs before the sync_* assignments below. Those
            ' assignments mirror the row's current dates, all-day flag and place, so the next
            ' comparison finds the row unchanged. The stored sync_titre is sTitre, not x.titre.
            RaffraichirColonnesSync_DateDebFin(x)
            'Renseigner les champs de synchro
            x.sync_date_debut = x.date_debut
            x.sync_date_fin = x.date_fin
            x.sync_journee_entiere = x.journee_entiere
            x.sync_titre = sTitre
            x.sync_lieu = x.lieu
            m_journal.AjouterInfo("Evénement " & ObjetEtatennuiAffichageCourt(x) & " modifié par l'organisateur.")
            Return True
        Else
            m_journal.AjouterInfo("AppSynchroAgenda Evénement non traité : table différente de celle de la synchro.")
            Return False
        End If
    End Function

    ''' <summary>
    ''' Only tGEN_Agenda rows are accepted, and agenda_uid_orga is capped at 2000 characters before
    ''' anything is written. The current user's row carrying that organiser uid is looked up first.
    ''' Trace_Update then records the change under m_lId_Ref. Only when it succeeds is
    ''' agenda_uid_orga written on this row; otherwise its ErrorMsg is logged and False returned.
    ''' </summary>
    Private Function X_Modif_Evenement_Participant(x As dsAgendaEvt2.dtEvenementRow, sTitre As String) As Boolean
        If x.id_table = eSchemaTable.tGEN_Agenda Then
            If x.agenda_uid_orga.Length > 2000 Then
                'Trace de l'erreur dans le journal d'erreur
                m_journal.AjouterInfo("AppSynchroAgenda Email participant " & String.Format("(Id {0}) : ", x.id_enreg))
                m_journal.AjouterInfo(String.Format("Agenda_Uid_Orga ({0} carac max), actuellement {1} caractères.", 2000, x.agenda_uid_orga.Length))
                Return False
            End If
            Rattacher_ElementMail_from_User_Agenda(x.agenda_uid_orga)
            If m_appModif.Trace_Update(CType(x.id_table, eSchemaTable), m_lId_Ref, x.id_enreg, sTitre) Then
                'Mise à jour du Agenda_Uid_Orga dans la ligne
                m_dataAgenda.Update_Agenda_Uid_Orga(x.id_enreg, x.agenda_uid_orga)
                Return True
            Else
                m_journal.AjouterInfo("AppSynchroAgenda Email participant " & String.Format("(Id {0}) : ", x.id_enreg))
                m_journal.AjouterInfo(m_appModif.ErrorMsg)
                Return False
            End If
        Else
            m_journal.AjouterInfo("AppSynchroAgenda Email participant : table non gérée.")
            Return False
        End If
    End Function

    'Recherche de l'événement par l'Agenda_Uid de tGEN_Agenda
    Private Sub Rattacher_ElementMail(ByVal x As String)
        ' Tables are searched in the fixed order tGEN_Agenda, tGRC_Rendezvous, tGRC_Tache,
        ' tGRC_Avancement. Each step runs only if the previous lookup returned True. A lookup that
        ' finds nothing still returns True, so only a database error stops the chain.
        Dim bOk As Boolean
        bOk = Rattacher_ElementMail_from_TableAgenda(x, eSchemaTable.tGEN_Agenda)
        If bOk Then
            If Rattacher_ElementMail_from_TableAgenda(x, eSchemaTable.tGRC_Rendezvous) Then
                If Rattacher_ElementMail_from_TableAgenda(x, eSchemaTable.tGRC_Tache) Then
                    Rattacher_ElementMail_from_TableAgenda(x, eSchemaTable.tGRC_Avancement)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Builds a claDataAgenda bound to the given table and searches it by uid. Returns False only
    ''' when the query itself fails, with its ErrorMsg logged. A query that finds no row (Result_Id
    ''' 0) still returns True. A found row is logged and handed to x_MajSchemaTable with the same
    ''' table id.
    ''' </summary>
    Private Function Rattacher_ElementMail_from_TableAgenda(ByVal x As String, ByVal eTableAgenda As eSchemaTable) As Boolean
        Dim bOk As Boolean
        Dim iId As Integer
        Dim oData As New claDataAgenda(_Id_env, _oBag.UserInfo, oDataBase, eTableAgenda)
        bOk = oData.Get_Evt_By_AgendaUid(x)
        If bOk Then
            If oData.Result_Id > 0 Then
                'Trouvé
                m_journal.AjouterInfo("AppSynchroAgenda Elément rattaché : " & String.Format("Id {0} ({1})", oData.Result_Id, eTableAgenda.ToString()))
                iId = oData.Result_Id
                x_MajSchemaTable(oData, CShort(eTableAgenda), iId)
            End If
        Else
            m_journal.AjouterInfo("AppSynchroAgenda.bdy " & oData.ErrorMsg)
            Return False
        End If
        Return True
    End Function


    ''' <summary>
    ''' Same pattern as the table lookup, but limited to tGEN_Agenda and matched on organiser uid
    ''' plus _Id_user. A match gets RAZ_Agenda_Uid through x_MajSchemaTable, then
    ''' x_MajAgendaUidOrga.
    ''' </summary>
    Private Function Rattacher_ElementMail_from_User_Agenda(ByVal x As String) As Boolean
        Dim bOk As Boolean
        Dim iId As Integer
        Dim eTable As eSchemaTable
        Dim oData As New claDataAgenda(_Id_env, _oBag.UserInfo, oDataBase, eSchemaTable.tGEN_Agenda)
        bOk = oData.Get_Evt_By_AgendaUidOrga_And_UserAgenda(x, _Id_user)
        If bOk Then
            If oData.Result_Id > 0 Then
                'Trouvé
                eTable = eSchemaTable.tGEN_Agenda
                m_journal.AjouterInfo("AppSynchroAgenda Email participant rattaché : " & String.Format("Id {0} ({1})", oData.Result_Id, eTable.ToString()))
                iId = oData.Result_Id
                x_MajSchemaTable(oData, CShort(eSchemaTable.tGEN_Agenda), iId)
                x_MajAgendaUidOrga(oData, iId, x)
            End If
        Else
            m_journal.AjouterInfo("AppSynchroAgenda.bdy " & oData.ErrorMsg)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' RAZ_Agenda_Uid runs only when the requested table equals the data object's own
    ''' Id_SchemaTable; otherwise the call is just logged. Each caller in this file passes the table
    ''' it built oData with.
    ''' </summary>
    Private Sub x_MajSchemaTable(ByVal oData As claDataAgenda, ByVal iSchemaTableAgenda As Short, ByVal lId As Integer)
        If iSchemaTableAgenda = oData.Id_SchemaTable Then
            'Initialiser les champs de synchro
            oData.RAZ_Agenda_Uid(lId)
        Else
            m_journal.AjouterInfo("AppSynchroAgenda.bdy Non utilisé. Uniquement synchro depuis l'agenda.")
            Return
        End If
    End Sub

    ''' <summary>
    ''' Acts only on tGEN_Agenda data objects. Trace_Update is tried first with the uid as its text.
    ''' If it returns False, the row's agenda_uid_orga is cleared to String.Empty directly.
    ''' </summary>
    Private Sub x_MajAgendaUidOrga(ByVal oData As claDataAgenda, ByVal lId As Integer, ByVal sUid As String)
        If oData.Id_SchemaTable = eSchemaTable.tGEN_Agenda Then
            If m_appModif.Trace_Update(eSchemaTable.tGEN_Agenda, m_lId_Ref, lId, sUid) Then
                'OK. Travail effectué dans la procédure appelante
            Else
                'Pas de modif, on lance la maj manuelle
                oData.Update_Agenda_Uid_Orga(lId, String.Empty)
            End If
        Else
            m_journal.AjouterInfo("AppSynchroAgenda.bdy Non utilisé. Cas où l'administrateur a modifié l'événement (AgendaUid) depuis les données de l'élément (sur mail et en ligne).")
            Return
        End If
    End Sub

End Class
