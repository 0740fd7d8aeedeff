Partial Public Class claAppSynchroCRM
    Inherits claAppRoot

    Private asm As Boolean
    Private ast As Boolean
    Private asu As Boolean
    Private asv As Boolean
    Private asw As Boolean

    Public Function Effectue_Session_Synchro_Client_Serveur() As Boolean
        ast = False
        asu = False
        asv = False
        asw = False
        _oBag.AddTraceIn("Effectue_Session_Synchro_Client_Serveur")
        If Not ayf() Then
            atf += 1
            atl = _ErrorMsg
            _oBag.AddTraceOut("Effectue_Session_Synchro_Client_Serveur")
            Return False
        End If
        If Not bar() Then
            atf += 1
            atl = _ErrorMsg
            _oBag.AddTraceOut("Effectue_Session_Synchro_Client_Serveur")
            Return False
        End If

        bcc(5, Loc.GetText(Asy.IdRes, "Synchro session started", "Session Synchro démarrée", New String() {}))
        bby("1ere Passe - Serveur --> Client")

        If Not ayg() Then
            atf += 1
            atl = Loc.GetText(Asy.IdRes, "Synchro session ended with technical error", "Session Synchro terminée avec erreur technique", New String() {}) & System.Environment.NewLine & _ErrorMsg
            _oBag.AddTraceOut("Effectue_Session_Synchro_Client_Serveur")
            Return False
        End If

        If Not ayj(1) Then
            atf += 1
            atl = Loc.GetText(Asy.IdRes, "Synchro session ended with technical error", "Session Synchro terminée avec erreur technique", New String() {}) & System.Environment.NewLine & _ErrorMsg
            bby("Effectue_Session_Synchro_Client_Serveur - KO BREAK 0")
            _oBag.AddTraceOut("Effectue_Session_Synchro_Client_Serveur")
            ayh()
            Return False
        End If

        bcc(48, Loc.GetText(Asy.IdRes, "Processing skipped as no new data since last synchro", "Traitement ignoré car pas de nouvelles données depuis dernière synchro", New String() {}))
        ayp()
        ayq()

        If Not baw() Then
            atf += 1
            atl = Loc.GetText(Asy.IdRes, "Synchro session ended with technical error", "Session Synchro terminée avec erreur technique", New String() {}) & System.Environment.NewLine & _ErrorMsg
            bby("Effectue_Session_Synchro_Client_Serveur - KO BREAK A")
            _oBag.AddTraceOut("Effectue_Session_Synchro_Client_Serveur")
            ayh()
            Return False
        End If

        If Not ayn() Then
            atf += 1
            atl = Loc.GetText(Asy.IdRes, "Synchro session ended with technical error", "Session Synchro terminée avec erreur technique", New String() {}) & System.Environment.NewLine & _ErrorMsg
            bby("Effectue_Session_Synchro_Client_Serveur - KO BREAK B")
            _oBag.AddTraceOut("Effectue_Session_Synchro_Client_Serveur")
            ayh()
            Return False
        End If

        If Not aym() Then
            atf += 1
            atl = Loc.GetText(Asy.IdRes, "Synchro session ended with technical error", "Session Synchro terminée avec erreur technique", New String() {}) & System.Environment.NewLine & _ErrorMsg
            bby("Effectue_Session_Synchro_Client_Serveur - KO BREAK C")
            _oBag.AddTraceOut("Effectue_Session_Synchro_Client_Serveur")
            ayh()
            Return False
        End If

        bby("Fin de session synchro")
        ayh()
        Return True

    End Function

    Public Sub Termine_Synchro_Client_Serveur(ByVal p_avec_message As Boolean)
        Supprimer_Lock_Synchronisation()

        If p_avec_message Then
            axq(Loc.GetText(Asy.IdRes, "End of Synchro session Client/Server", "Fin Synchro session Client/Serveur", New String() {}))
        Else
            axq("")
        End If
    End Sub

    Public Function Debute_Synchro_Documents_Ponctuelle() As Boolean
        _oBag.AddTraceIn("Debute_Synchro_Documents_Ponctuelle")

        axn("Démarrage Session Synchro des Documents Ponctuels")
        arm = Loc.GetText(Asy.IdRes, "Error receiving data from server.", "Erreur à la réception des données du serveur.", New String() {})

        If Not axp("") Then
            _oBag.AddTraceOut("Debute_Synchro_Documents_Ponctuelle")
            Return False
        End If

        If Not axt() Then
            _oBag.AddTraceOut("Debute_Synchro_Documents_Ponctuelle")
            Return False
        Else
            _oBag.AddTraceOut("Debute_Synchro_Documents_Ponctuelle")
            Return True
        End If

    End Function

    Public Sub Termine_Synchro_Documents_Ponctuelle()
        axq(Loc.GetText(Asy.IdRes, "End of Synchro of Punctual Documents", "Fin Synchro des Documents Ponctuels", New String() {}))
        axq("")
    End Sub

    Public Function Reconstruction_Complete_du_Serveur(ByVal p_Flag_Ignorer_commune_fr As Boolean) As Boolean
        Dim lMessageAffiche As String

        lMessageAffiche = "Reconstruction_Complete_du_Serveur"
        axn(lMessageAffiche)

        If Not axp("") Then
            Return False
        End If

        asm = p_Flag_Ignorer_commune_fr

        If Poser_Lock_Synchronisation() Then
            bbn()
            Supprimer_Lock_Synchronisation()
        End If

        axq(Loc.GetText(Asy.IdRes, "End of Complete Rebuild of Server", "Fin de Reconstruction Complete du Serveur", New String() {}))
        Return (atf = 0)
    End Function

End Class
