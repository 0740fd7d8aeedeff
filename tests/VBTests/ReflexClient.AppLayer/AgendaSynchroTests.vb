Imports System.IO
Imports CalreVo.Sync
Imports Google.Apis.Auth.OAuth2.Responses
Imports Google.Apis.Util.Store
Imports ReflexClient.AppLayer
Imports ReflexClient.Common

' Agenda synchronisation between the Reflex agenda and a Google agenda on 014's stand-ins. The Reflex
' side is read from and written to SQL Server, which does not run here: the Reflex snapshot is given
' as the data layer fills it, and the source is set up, connected and read the way 004 does it.
Public Class AgendaSynchroTests

    <Fact>
    Public Sub SourceEventsAreSortedAgainstTheReflexSnapshot()
        Dim l_Adresse As String = "agenda." & Guid.NewGuid().ToString("N") & "@exemple.fr"
        Dim l_Bag As New claBag(False)
        Dim l_Config As New claAppConfigSynchroAgenda(New ClaAppLayer(l_Bag)) With {
            .Source = eAgendaSource.Google, .Email = l_Adresse, .Id_Calend = l_Adresse, .Nom_Calend = l_Adresse, .est_Principal = True}
        ' The account's authorisation is already stored where 004 tells the source to keep it.
        Dim l_Jeton As New TokenResponse With {.AccessToken = "jeton", .RefreshToken = "renouvellement", .ExpiresInSeconds = 3600, .IssuedUtc = DateTime.UtcNow}
        Call New FileDataStore(Path.Combine(CalreVo.Kernel.claXmlIniManager.Get_UserAppData_Path(), "googleCalToken"), True).StoreAsync(l_Adresse, l_Jeton).Wait()

        Dim l_Debut, l_Fin, l_DebutRec, l_FinRec As Date
        claAppSynchroAgenda.f_CalcDatesHorizon(30, 60, l_Debut, l_Fin, l_DebutRec, l_FinRec)
        Dim l_Source As ISourceSyncAgenda = Nothing
        Dim l_Msg As String = Nothing
        Assert.True(claAppSynchroAgenda.Initialiser_Source_Syncronisation_Agenda(l_Config.Source, l_Config, l_Source, l_Msg, l_Debut, l_Fin, l_DebutRec, l_FinRec), l_Msg)
        Assert.True(l_Source.SeConnecter(False), l_Source.MsgLog)

        Dim l_Point As CalendarEvent = Ajouter(l_Source, "Point", 2)
        Dim l_Revue As CalendarEvent = Ajouter(l_Source, "Revue", 3)
        Ajouter(l_Source, "Hors période", 90)

        ' Reflex: "Point" already synchronised, one event whose copy was deleted in Google, one never sent.
        Dim l_Reflex As New dsAgendaEvt2
        For Each l_Evt In {Tuple.Create(1, "Point", l_Point.ICalUid), Tuple.Create(2, "Ancien", "supprime@google.com"), Tuple.Create(3, "Nouveau", "")}
            Dim l_Row As dsAgendaEvt2.dtEvenementRow = l_Reflex.dtEvenement.NewdtEvenementRow()
            l_Row.id_table = CShort(eSchemaTable.crmd_rdv)
            l_Row.id_enreg = l_Evt.Item1
            l_Row.titre = l_Evt.Item2
            l_Row.agenda_uid = l_Evt.Item3
            l_Reflex.dtEvenement.AdddtEvenementRow(l_Row)
        Next

        Dim l_Lus As List(Of CalendarEvent) = Nothing
        Dim l_Illisibles As Integer
        Assert.True(l_Source.RecupererListEvt(False, l_Lus, l_Illisibles), l_Source.MsgLog)
        Dim l_Uid_Reflex, l_A_Creer, l_A_Comparer, l_Supprimes As New List(Of String)
        claAppSynchroAgenda.Comparer_Evenements(l_Reflex.dtEvenement, l_Lus, l_Uid_Reflex, l_A_Creer, l_A_Comparer, l_Supprimes)

        Assert.Equal({l_Revue.ICalUid}, l_A_Creer)
        Assert.Equal({l_Point.ICalUid}, l_A_Comparer)
        Assert.Equal({"supprime@google.com"}, l_Supprimes)
        Assert.Equal({l_Point.ICalUid, "supprime@google.com"}, l_Uid_Reflex)
    End Sub

    Private Shared Function Ajouter(ByVal p_Source As ISourceSyncAgenda, ByVal p_Titre As String, ByVal p_Jours As Integer) As CalendarEvent
        Dim l_Debut As Date = DateTime.UtcNow.Date.AddDays(p_Jours).AddHours(9)
        Dim l_Evt As New CalendarEvent
        Dim l_Err As String = Nothing
        Assert.True(l_Evt.Initialiser(Nothing, p_Titre, "", l_Debut, l_Debut.AddHours(1), "Salle 1", False, eTypeEvt.Rdv, True, l_Err), l_Err)
        Assert.True(p_Source.AjouterEvt(l_Evt, False), p_Source.MsgLog)
        Return l_Evt
    End Function

End Class
