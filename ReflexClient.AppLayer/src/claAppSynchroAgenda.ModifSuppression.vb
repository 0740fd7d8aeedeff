Imports ReflexClient.Common
Imports CalreVo.Kernel
Imports CalreVo.Sync

Partial Public Class claAppSynchroAgenda
  Inherits claAppRoot


  ''' <summary>
  ''' Sends the row's place to the remote event identified by agenda_uid and datefinmaj. A False
  ''' result or an exception journals the row id and returns False. Otherwise it journals a warning
  ''' naming the place, then any non-empty MsgLog, and returns True.
  ''' </summary>
  Private Function _ModifierEvt(dr As dsAgendaEvt2.dtEvenementRow, datefinmaj As Date) As Boolean
    Try
      ' The last argument is True only when date_debut falls on or after today's UTC date, the
      ' same rule _ModifierTitreEvtDansOutlook uses.
      If Not m_synchroAgenda.ModifierLieuEvt(dr.agenda_uid, datefinmaj, dr.lieu, dr.date_debut >= Date.UtcNow.Date) Then
        m_Journal.AjouterInfo("Attention : ModifierEvt : " & _
                             String.Format("Impossible de mettre à jour l'événement ""{1}"" dans l'agenda ""{0}"". ", m_libelle_source, dr.id_enreg))
        m_Journal.AjouterInfo(m_synchroAgenda.MsgLog)
        Return False
      Else
        m_Journal.AjouterInfo("Attention : ModifierEvt : Impossible de mettre à jour le lieu de l'événement """ & _
                             ObjetEtatennuiAffichageCourt(dr) & _
                             String.Format(""" de l'agenda ""{0}"". Le nouveau groupe «{1}» n'est pas reconnu par l'agenda externe ; veuillez à le créer avant.", m_libelle_source, dr.lieu))
      End If
    Catch ex As Exception
      m_Journal.AjouterInfo("Attention : ModifierEvt : " & _
                           String.Format("Impossible de mettre à jour l'événement ""{1}"" dans l'agenda ""{0}"". ", m_libelle_source, dr.id_enreg))
      m_Journal.AjouterInfo(ex.Message)
      Return False
    End Try
    ' Any message the source left after the call is journaled with the method's prefix, on the
    ' success path only.
    If Not String.IsNullOrWhiteSpace(m_synchroAgenda.MsgLog) Then
      m_Journal.AjouterInfo("Attention : ModifierEvt : " & m_synchroAgenda.MsgLog)
    End If
    Return True
  End Function

  ''' <summary>
  ''' Changes the remote event's type, keyed by its iCal UID and UTC start. The target type is shown
  ''' in messages through its enum name from ToString, and the result follows the same
  ''' False-on-failure, True-otherwise pattern.
  ''' </summary>
  Private Function _ModifierTypeEvt(evtsrc As CalendarEvent, typeevtdest As eTypeEvt) As Boolean
    Try
      If Not m_synchroAgenda.ModifierTypeEvt(evtsrc.ICalUid, evtsrc.DateDebUtc, typeevtdest) Then
        m_Journal.AjouterInfo("Attention : ModifierTypeEvt : " & _
                             String.Format("Impossible de modifier le type de l'événement ""{0}"". ", evtsrc.Titre))
        m_Journal.AjouterInfo(m_synchroAgenda.MsgLog)
        Return False
      Else
        m_Journal.AjouterInfo("Attention : ModifierTypeEvt : Impossible de modifier le type de l'événement " & _
                             ObjetEtatennuiAffichageCourt(evtsrc) & _
                             String.Format(" dans l'agenda ""{0}"" puisque ce type «{1}» n'est pas reconnu dans l'agenda distant. ", _
                                           m_libelle_source, _
                                           typeevtdest.ToString))
      End If
    Catch ex As Exception
      m_Journal.AjouterInfo("Attention : ModifierTypeEvt : " & _
                           String.Format("Impossible de modifier le type de l'événement ""{0}"". ", evtsrc.Titre))
      m_Journal.AjouterInfo(ex.Message)
      Return False
    End Try
    If Not String.IsNullOrWhiteSpace(m_synchroAgenda.MsgLog) Then
      m_Journal.AjouterInfo("Attention : ModifierTypeEvt : " & m_synchroAgenda.MsgLog)
    End If
    Return True
  End Function

  ''' <summary>
  ''' Deletes the remote event by icaluid and forwards the flag os unchanged. The schema number is
  ''' turned into its eSchemaTable name for two of the messages, and the line number and end date
  ''' only feed the text.
  ''' </summary>
  Private Function _SupprimerEvt(schema As Short, ligne As Integer, date_fin As String, icaluid As String, os As Boolean) As Boolean
    ' Enum.GetName returns Nothing when schema is not a defined eSchemaTable value, which leaves
    ' that slot empty in the message.
    Dim nomSchema As String = [Enum].GetName(GetType(eSchemaTable), schema)
    Try
      If Not m_synchroAgenda.SupprimerEvt(icaluid, os) Then
        m_Journal.AjouterInfo("Attention : SupprimerEvt : " & _
                             String.Format("Impossible de supprimer l'événement modifié à la ligne {2} de la table des dates de fin des événements supprimés (date de fin {0}) du schéma {1}. " & _
                                           "Erreur signalée par la comm. avec l'agenda distant. ", date_fin, schema, ligne))
        m_Journal.AjouterInfo(m_synchroAgenda.MsgLog)
        Return False
      Else
        m_Journal.AjouterInfo("SupprimerEvt : " & _
                             String.Format("Impossible de supprimer l'événement modifié en ligne {2} de la table des dates de fin des événements supprimés (date de fin {0}) du schéma {1} dans l'agenda ""{3}"". ", _
                                           date_fin, _
                                           nomSchema, _
                                           ligne, _
                                           m_libelle_source))
      End If
    Catch ex As Exception
      m_Journal.AjouterInfo("Attention : SupprimerEvt : " & _
                           String.Format("Impossible de supprimer l'événement modifié en ligne {2} de la table des dates de fin des événements supprimés (date de fin {0}) du schéma {1}. ", date_fin, nomSchema, ligne))
      m_Journal.AjouterInfo(ex.Message)
      Return False
    End Try
    If Not String.IsNullOrWhiteSpace(m_synchroAgenda.MsgLog) Then
      m_Journal.AjouterInfo("Attention : SupprimerEvt : " & m_synchroAgenda.MsgLog)
    End If
    ' Only deletions that neither failed nor threw reach this line, so _list_Uid records
    ' successfully deleted uids only.
    _list_Uid.Add(icaluid)
    Return True
  End Function

  ''' <summary>
  ''' Handles removal of one participant row from its parent event in the remote agenda. It calls
  ''' AjouterParticEvt with the parent's agenda_uid, the email and True, and returns False when that
  ''' call fails or throws.
  ''' </summary>
  Private Function _SupprimerParticipepEvt(particip As Common.dsAgendaEvt2.dtEvenement_participRow) As Boolean
    If String.IsNullOrWhiteSpace(particip.email) Then
      m_Journal.AjouterInfo("Attention : SupprimerParticipEvt : Impossible de supprimer le participant à l'événement " & ObjetEtatennuiAffichageCourt(particip.dtEvenementRowParent) & _
                           String.Format(" (il n'y a pas d'adresse de courriel de participant renseignée pour l'enregistrement «{0}» " & _
                                         "dans la table des participants de cet événement). ", _
                                         particip.id_rdv_particip))
      ' A row without an email is journaled and counted as done (True), so it never shows up as a
      ' failure to the caller.
      Return True
    End If
    Try
      If Not m_synchroAgenda.AjouterParticEvt(particip.dtEvenementRowParent.agenda_uid, particip.email, True) Then
        m_Journal.AjouterInfo("Attention : SupprimerParticipEvt : " & _
                             String.Format("Participant à l'événement portant l'adresse de courriel «{0}» et le titre «{1}» supprimé in situ " & _
                                           "sur l'enregistrement ""{2}"" de la table des participants de l'événement en question ; " & _
                                           "pas le copie de la table des participants dans l'agenda dest. ", _
                                           particip.email, particip.dtEvenementRowParent.titre, particip.id_rdv_particip))
        m_Journal.AjouterInfo(m_synchroAgenda.MsgLog)
        Return False
      End If
      m_Journal.AjouterInfo("Impossible de supprimer le participant de l'événement " & ObjetEtatennuiAffichageCourt(particip.dtEvenementRowParent) & _
                           String.Format(" «{0}» dans l'agenda ""{1}"". ", particip.email, m_libelle_source))
    Catch ex As Exception
      ' The exception path journals the participant email, the record id and the source's MsgLog
      ' instead of the exception text.
      m_Journal.AjouterInfo("Attention : SupprimerParticipEvt : " & ObjetEtatennuiAffichageCourt(particip.dtEvenementRowParent) & _
                           String.Format(" : impossible de supprimer le participant «{0}» (enregistrement «{1}»). ", particip.email, particip.id_rdv_particip))
      m_Journal.AjouterInfo(m_synchroAgenda.MsgLog)
      Return False
    End Try
    If Not String.IsNullOrWhiteSpace(m_synchroAgenda.MsgLog) Then
      m_Journal.AjouterInfo("Attention : SupprimerParticipEvt : " & m_synchroAgenda.MsgLog)
    End If
    Return True
  End Function

End Class
