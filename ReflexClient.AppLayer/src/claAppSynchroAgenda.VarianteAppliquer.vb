Imports CalreVo.Sync
Imports CalreVo.Kernel
Imports ReflexClient.Common
Imports ReflexClient.DataLayer

Partial Public Class claAppSynchroAgenda
    Inherits claAppRoot

    ''' <summary>
    ''' Passed to anr together with the row's table and id on both early exits of appliquer.
    ''' </summary>
    Private ajj As claDataAgenda
    ''' <summary>
    ''' Inserted into the formatted log messages.
    ''' </summary>
    Private aka As String
    ''' <summary>
    ''' Journal that every message in this file is written to.
    ''' </summary>
    Private akc As claJournal

    ''' <summary>
    ''' When amh finds no event, a row not yet at chOK is passed to aod with chOK, and one already
    ''' at chOK is only logged. anr runs in both cases and True is returned. A found event on a chOK
    ''' row is logged and passed to amy and anr. Otherwise a row with sync_uid_non_trouve goes
    ''' through aok(x, False) before appliquerModifs.
    ''' </summary>
    Private Function appliquer(x As dsAgendaEvt2.dtEvenementRow) As Boolean
        Dim statut = CType(x.statut, eStatutTache)
        Dim evt As CalendarEvent = amh(x)
        If evt Is Nothing Then
            If statut <> eStatutTache.chOK Then
                aod(x, eStatutTache.chOK)
            Else
                akc.AjouterInfo("Agenda '" & aoo(x) & "' : Aucune nouvelle information.")
            End If
            anr(ajj, x.id_table, x.id_enreg)
            Return True
        End If
        If statut = eStatutTache.chOK Then
            akc.AjouterInfo("Agenda '" & aoo(x) & "' : Aucune nouvelle information.")
            amy(x.id_table, x.id_enreg, x.titre, x.agenda_uid, False)
            anr(ajj, x.id_table, x.id_enreg)
            Return True
        End If
        If x.sync_uid_non_trouve Then
            akc.AjouterInfo("Agenda '" & aoo(x) & String.Format(Global.t.bdy("", 57672), aka))
            aok(x, False)
        End If
        Return appliquerModifs(x, evt)
    End Function

    Private Function appliquerModifs(x As dsAgendaEvt2.dtEvenementRow, e As CalendarEvent) As Boolean
        ' When alw holds and alx(x, e) is False, the event's dates are copied in and aoh runs only
        ' if aoc succeeds. When alw does not hold, aoh follows a successful amo.
        If alw(x) Then
            If Not alx(x, e) Then
                x.date_debut = e.DateDebUtc
                x.date_fin = e.DateFinUtc
                x.journee_entiere = e.TouteJournee
                If aoc(x) Then aoh(x)
            End If
        Else
            If amo(x) Then aoh(x)
        End If
        ' A title changed in Reflex is sent with aoi when amu allows it. An unchanged one is
        ' replaced by amq(e) when als(x, e) is False, and then sent if anz succeeds. The
        ' description is replaced from ams(e) when alv is False. The function always returns True.
        If Not sujetInchange(x, x.titre) Then
            If amu(x, e.DateDebUtc, x.titre) Then aoi(x, x.titre)
        ElseIf Not als(x, e) Then
            x.titre = amq(e)
            If anz(x) Then aoi(x, x.titre)
        End If
        If Not alv(x, e) Then
            x.description = ams(e)
            aob(x)
        End If
        Return True
    End Function

    Private Function appliquerTitre(x As dsAgendaEvt2.dtEvenementRow, titre As String) As Boolean
        Dim evt As CalendarEvent = amh(x)
        ' With no event, a row ending at or before today's 00:00 UTC goes to aok(x, True) and a
        ' later one to anx. For example, date_fin equal to today's midnight goes to aok.
        If evt Is Nothing Then
            If x.date_fin <= DateTime.UtcNow.Date Then
                aok(x, True)
            Else
                anx(x)
            End If
            Return True
        End If
        If x.sync_uid_non_trouve Then
            akc.AjouterInfo(Global.t.bdy("", 59301) & aoo(x) & String.Format(Global.t.bdy("", 61127), aka))
            aok(x, False)
        End If
        Return appliquerModifsTitre(x, titre, evt)
    End Function

    Private Function appliquerModifsTitre(x As dsAgendaEvt2.dtEvenementRow, titre As String, e As CalendarEvent) As Boolean
        If alw(x) Then
            If Not alx(x, e) Then
                x.date_debut = e.DateDebUtc
                x.date_fin = e.DateFinUtc
                x.journee_entiere = e.TouteJournee
                If aoc(x) Then aoh(x)
            End If
        Else
            If amo(x) Then aoh(x)
        End If
        ' Only the caller's titre is compared and pushed. Unlike appliquerModifs, a title
        ' unchanged in Reflex is never overwritten from the event, and the description is left
        ' alone.
        If Not sujetInchange(x, titre) Then
            If amu(x, e.DateDebUtc, titre) Then aoi(x, titre)
        End If
        Return True
    End Function

    Private Function appliquerCreation(x As dsAgendaEvt2.dtEvenementRow) As Boolean
        Dim evt As CalendarEvent = amh(x)
        ' With no event, a row created by another user for which alw does not hold goes through
        ' amn with its title. It then gets a uid from ane that anm stores, and False is returned
        ' if either amn or anm fails. Every other event-less row goes to aok(x, True).
        If evt Is Nothing Then
            If x.id_user_creation <> _Id_user Then
                If Not alw(x) Then
                    akc.AjouterInfo(Global.t.bdy("", 58692))
                    If Not amn(x, x.titre) Then
                        Return False
                    End If
                    Dim uid As String = ane(x)
                    If Not anm(x, uid) Then
                        Return False
                    End If
                    Return True
                End If
            End If
            aok(x, True)
            Return True
        End If
        If x.sync_uid_non_trouve Then
            akc.AjouterInfo(Global.t.bdy("", 60268) & aoo(x) & String.Format(Global.t.bdy("", 62121), aka))
            aok(x, False)
        End If
        Return appliquerModifsCreation(x, evt)
    End Function

    Private Function appliquerModifsCreation(x As dsAgendaEvt2.dtEvenementRow, e As CalendarEvent) As Boolean
        If alw(x) Then
            ' When alx is False, the creator decides. If the current user created the row, the
            ' event's dates are copied in; otherwise the row's dates are written into the event
            ' and amp is called with an empty string.
            If Not alx(x, e) Then
                akc.AjouterInfo(Global.t.bdy("", 60547) & aoo(x) & String.Format(Global.t.bdy("", 61415), aka))
                If x.id_user_creation = _Id_user Then
                    akc.AjouterInfo(Global.t.bdy("", 61121))
                    x.date_debut = e.DateDebUtc
                    x.date_fin = e.DateFinUtc
                    x.journee_entiere = e.TouteJournee
                    If aoc(x) Then aoh(x)
                Else
                    akc.AjouterInfo(Global.t.bdy("", 59948))
                    e.ModifierDatesDebFin(x.date_debut, x.date_fin, x.journee_entiere)
                    amp(x, e, "")
                End If
            End If
        Else
            If amo(x) Then aoh(x)
        End If
        If Not sujetInchange(x, x.titre) Then
            If amu(x, e.DateDebUtc, x.titre) Then aoi(x, x.titre)
        ElseIf Not als(x, e) Then
            x.titre = amq(e)
            If anz(x) Then aoi(x, x.titre)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns True only when sync_titre is not null and equals titre. A null sync_titre counts as
    ''' changed, so a title never synchronised is always treated as modified in Reflex.
    ''' </summary>
    Private Function sujetInchange(x As dsAgendaEvt2.dtEvenementRow, titre As String) As Boolean
        If x.Issync_titreNull() Then
            Return False
        End If
        If titre = x.sync_titre Then
            Return True
        End If
        Return False
    End Function

End Class
