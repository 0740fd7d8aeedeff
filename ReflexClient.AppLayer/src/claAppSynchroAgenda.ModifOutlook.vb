Imports ReflexClient.AppLayer.dicTypeExportFichier
Imports ReflexClient.Common
Imports Evmebex.Kernel.CurrentContext

Imports CalreVo.Sync
Imports CalreVo.Kernel
Imports dal = Evmebex.DAL
Imports ReflexClient.CommonApp
Imports Evmebex.DAL

Partial Public Class claAppSynchroAgenda

  Inherits claAppRoot


  ''' <summary>
  ''' Builds a CalendarEvent from the Reflex row and pushes its dates to the remote agenda through
  ''' _ModifierEvenementDansOutlook. SpecifyKind only relabels date_debut and date_fin as UTC and
  ''' does not shift their clock values.
  ''' </summary>
  Private Function CreerEvtOutlook(x As ReflexClient.Common.dsAgendaEvt2.dtEvenementRow) As Boolean

    Dim detailLog As String = ""

    'DetailLog est passé par référence et contient les messages à ajouter au cas par cas par SourceSyncAgenda
    Dim _evt = New CalreVo.Sync.CalendarEvent()

    ' When Initialiser fails, the row's id, the source label and the collected detailLog are
    ' journaled, and nothing is sent.
    If Not _evt.Initialiser(x.agenda_uid, x.titre, Nothing, DateTime.SpecifyKind(x.date_debut, DateTimeKind.Utc), DateTime.SpecifyKind(x.date_fin, DateTimeKind.Utc), x.lieu, x.journee_entiere, ObtListTypeEvt(x.id_table, x.occurrence),
                            True, detailLog, Nothing, Nothing, Nothing, False) _
                       Then

      m_Journal.AjouterInfo(t.bdy("16/01/2009 09:48:09 (ab-pu)", 60684) &
                   String.Format(t.bdy("02/04/2010 17:19:02 (cd-pu)", 58709), x.id_enreg, m_libelle_source))
      m_Journal.AjouterInfo(detailLog)
      Return False

    End If

    ' Messages gathered by Initialiser are still journaled on success, before the dates are sent.
    If Not String.IsNullOrWhiteSpace(detailLog) Then m_Journal.AjouterInfo(detailLog)

    ' An empty prefix is passed, so the success message starts directly with the fixed text.
    Return _ModifierEvenementDansOutlook(x, _evt, "")

  End Function

  ''' <summary>
  ''' Sends the event's start and end through ModifierDatesDebFinEvt. A False result or an exception
  ''' journals the title and the cause, then returns False. On success it journals detailLog as a
  ''' prefix, the short description and both dates, and afterwards any non-empty MsgLog.
  ''' </summary>
  Private Function _ModifierEvenementDansOutlook(
                                                  x As ReflexClient.Common.dsAgendaEvt2.dtEvenementRow,
                                                  _evt As CalendarEvent,
                                                  Optional detailLog As String = ""
                                                ) As Boolean

    Try

      If Not m_synchroAgenda.ModifierDatesDebFinEvt(_evt, True) Then

        m_Journal.AjouterInfo(t.bdy("21/09/2010 17:23:47 (Martin)", 60460) &
                                    String.Format(t.bdy("21/09/2010 17:23:47 (Martin)", 57394), _evt.Titre))
        m_Journal.AjouterInfo(m_synchroAgenda.MsgLog)
        Return False

      End If

      ' Both dates are formatted by TheDateGmt using the event's all-day flag, so an all-day event
      ' is shown accordingly.
      Dim msgLog As String = String.Format(t.bdy(" Réflex:{0} -> Outlook:{1}", 63487),
                                           TheDateGmt(_evt.DateDebUtc, _evt.TouteJournee, False),
                                           TheDateGmt(_evt.DateFinUtc, _evt.TouteJournee, False))

      m_Journal.AjouterInfo(detailLog & t.bdy("06/11/2009 12:52:01 (?-?)", 63553) &
                                   ObjetEtatennuiAffichageCourt(x) &
                                   String.Format(t.bdy("q", 63267), m_libelle_source) & msgLog)

    Catch ex As Exception

      m_Journal.AjouterInfo(t.bdy("21/09/2010 17:23:47 (Martin)", 60460) &
                                  String.Format(t.bdy("21/09/2010 17:23:47 (Martin)", 57394), _evt.Titre))
      m_Journal.AjouterInfo(ex.Message)

      Return False

    End Try

    If Not String.IsNullOrWhiteSpace(m_synchroAgenda.MsgLog) Then Me.m_Journal.AjouterInfo(m_synchroAgenda.MsgLog)

    Return True

  End Function

  ''' <summary>
  ''' A null or empty title becomes a localised placeholder wrapped in fixed text. A longer title is
  ''' cut to its first 200 characters; for example, a 250-character title keeps characters 0 to 199.
  ''' </summary>
  Private Function NettoyerTitreEvt(x As CalreVo.Sync.CalendarEvent) As String

    If String.IsNullOrEmpty(x.Titre) Then

      Return _
      t.bdy("26/04/2010 10:26:04 (vb-agenda)", 58922) &
      Loc.GetText(Asy.IdRes, t.bdy("06/09/2010 14:18:59 (Martin)", 61739), t.bdy("01/09/2010 14:48:30 (Martin)", 60610), New String() {}) &
      t.bdy("26/04/2010 10:28:50 (vb-agenda)", 62464)

    End If

    If x.Titre.Length > 200 Then Return x.Titre.Substring(0, 200)

    Return x.Titre

  End Function

  ''' <summary>
  ''' A null place becomes an empty string; any other place is cut to 200 characters.
  ''' </summary>
  Private Function NettoyerLieuEvt(x As CalreVo.Sync.CalendarEvent) As String

    If x.Lieu Is Nothing Then Return ""

    If x.Lieu.Length > 200 Then Return x.Lieu.Substring(0, 200)

    Return x.Lieu

  End Function

  ''' <summary>
  ''' Only null is replaced here; the description is returned with no length limit.
  ''' </summary>
  Private Function NettoyerDescriptionEvt(x As CalreVo.Sync.CalendarEvent) As String

    If x.Description Is Nothing Then Return ""

    Return x.Description

  End Function

  ''' <summary>
  ''' Renames the remote event found by its iCal UID and start date, always passing False as the
  ''' last argument. Failures and exceptions return False after journaling, and a non-empty MsgLog
  ''' is journaled after a success.
  ''' </summary>
  Private Function ModifierTitreEvt(x As CalreVo.Sync.CalendarEvent, titre As String) As Boolean

    Try
      If Not m_synchroAgenda.ModifierTitreEvt(x.ICalUid, x.DateDebUtc, titre, False) Then

        m_Journal.AjouterInfo(t.bdy("17/01/2009 16:19:32 (ab-pu)", 57853))
        m_Journal.AjouterInfo(m_synchroAgenda.MsgLog)
        Return False

      End If

      m_Journal.AjouterInfo(t.bdy("", 59928) &
                                   String.Format(t.bdy("", 63110), m_libelle_source, titre))

    Catch ex As Exception

      m_Journal.AjouterInfo(t.bdy("17/01/2009 16:19:32 (ab-pu)", 57853))
      m_Journal.AjouterInfo(ex.Message)
      Return False

    End Try

    If Not String.IsNullOrWhiteSpace(m_synchroAgenda.MsgLog) Then _
      Me.m_Journal.AjouterInfo(
                      t.bdy("10/02/2011 13:20:26 Durand",
                            63609) &
                      m_synchroAgenda.MsgLog)

    Return True

  End Function

  ''' <summary>
  ''' Renames the remote event for a Reflex row and passes the title without shortening it. The last
  ''' flag is True only for events that start on or after today's UTC date.
  ''' </summary>
  Private Function _ModifierTitreEvtDansOutlook(x As ReflexClient.Common.dsAgendaEvt2.dtEvenementRow,
                                     dateUTC As Date,
                                     titreNonTronqué As String) As Boolean

    Try

      ' The flag compares with midnight of the current UTC day. An event starting at any hour
      ' today gives True, and one that started yesterday gives False.
      Dim modifierPlageHoraire As Boolean = (x.date_debut >= Date.UtcNow.Date)
      Dim ok As Boolean = m_synchroAgenda.ModifierTitreEvt(x.agenda_uid, dateUTC, titreNonTronqué, modifierPlageHoraire)

      If Not ok Then

        m_Journal.AjouterInfo(t.bdy("21/09/2010 17:16:43 (Martin)", 63553) &
                                    String.Format(t.bdy("21/09/2010 17:16:43 (Martin)", 62772), x.id_enreg))
        m_Journal.AjouterInfo(m_synchroAgenda.MsgLog)

        Return False

      End If

      m_Journal.AjouterInfo(t.bdy("", 58464) &
                                   ObjetEtatennuiAffichageCourt(x) &
                                   String.Format(t.bdy("26/03/2010 16:00:00 (ab-pu)", 62940), m_libelle_source, titreNonTronqué))

    Catch ex As Exception

      m_Journal.AjouterInfo(t.bdy("06/11/2009 12:52:01 (?-?)", 63553) &
                                   String.Format(t.bdy("", 63541), m_libelle_source, x.id_enreg))
      m_Journal.AjouterInfo(ex.Message)

      Return False

    End Try

    If Not String.IsNullOrWhiteSpace(m_synchroAgenda.MsgLog) Then _
      Me.m_Journal.AjouterInfo(
                                       t.bdy("06/11/2009 12:52:01 (?-?)", 63553) &
                                       m_synchroAgenda.MsgLog)

    Return True

  End Function

  ''' <summary>
  ''' Changes the remote event's place, keyed by iCal UID and start date, with False as the last
  ''' argument. It follows the same journal-and-return pattern as ModifierTitreEvt.
  ''' </summary>
  Private Function ModifierLieuEvt(x As CalreVo.Sync.CalendarEvent, lieu As String) As Boolean

    Try
      If Not m_synchroAgenda.ModifierLieuEvt(x.ICalUid, x.DateDebUtc, lieu, False) Then

        m_Journal.AjouterInfo(t.bdy("06/02/2009 17:29:23 (ab-pu)", 58999) &
                                     String.Format(t.bdy("", 60616), m_libelle_source))
        m_Journal.AjouterInfo(m_synchroAgenda.MsgLog)
        Return False

      End If

      m_Journal.AjouterInfo(t.bdy("", 62685) &
                                   String.Format(t.bdy("", 60749), m_libelle_source, lieu))

    Catch ex As Exception

      m_Journal.AjouterInfo(t.bdy("06/02/2009 17:29:23 (ab-pu)", 58999) &
                                   String.Format(t.bdy("", 60616), m_libelle_source))
      m_Journal.AjouterInfo(ex.Message)
      Return False

    End Try

    If Not String.IsNullOrWhiteSpace(m_synchroAgenda.MsgLog) Then _
      Me.m_Journal.AjouterInfo(
                                        t.bdy("06/02/2009 17:29:23 (ab-pu)", 58999) &
                                        m_synchroAgenda.MsgLog)

    Return True

  End Function

End Class
