Imports ReflexClient.DataLayer
Imports ReflexClient.Common.BagTools
Imports ReflexClient.AppLayer.claAppContact.EN_DIR_SYNCHRO
Imports ReflexClient.AppLayer.claAppContact.EN_TYPE_SYNCHRO
Imports ReflexClient.Common

Partial Public Class claAppSynchroCRM
    Inherits claAppRoot


    Private arh As claDataBaseClient

    Private arm As String
    Private arn As String
    Private arx As Boolean
    Private asg As Boolean
    Private atb As Integer
    Private atc As Integer
    Private atd As Integer
    Private atf As Integer
    Private atg As String
    Private ath As String
    Private ati As String
    Private atj As String
    Private atm As String
    Private atw As dsSession0

    Private Function f_Ouvrir_session() As Boolean
        Dim oSession As dsSession0.crmx_sessionRow

        Select Case atg
            Case "", "", "", "", "", "", "", "", ""
            Case Else
                _ErrorMsg = "" & atg
                Return False
        End Select

        If Not ari.Get_Next_Id_Session() Then
            _ErrorMsg = ari.ErrorMsg
            Return False
        End If

        atw = New dsSession0
        oSession = atw.crmx_session.Newcrmx_sessionRow()
        oSession.id_session = ari.Id_Session
        oSession.id_base = CShort(arh.Id_Base)
        oSession.id_user = _oBag.UserInfo.Id_User
        oSession.type_session = atg
        oSession.session_terminee = False
        oSession.date_debut = ari.Get_Date_Actuelle_Base()
        oSession.user_windows = Environment.UserName
        oSession.nb_modifs_in = 0
        oSession.nb_modifs_out = 0
        oSession.message = ath
        oSession.nb_erreurs = 0
        oSession.message_erreur = ""
        atw.crmx_session.Addcrmx_sessionRow(oSession)

        If Not ari.Update_Detail_Session(atw) Then
            _ErrorMsg = ari.ErrorMsg
            Return False
        End If

        asg = True
        Return True
    End Function

    Private Sub f_Fermer_session()
        Dim oSession As dsSession0.crmx_sessionRow
        Dim tsDuree As TimeSpan
        Dim sLibelle As String
        Dim sMessageErreur As String = String.Empty

        sLibelle = CStr(IIf(atg = "", "" & arm, arm))

        If Not ari.Base_est_connectee Then
            atl = arn & "" & Global.j.aao.GetText(Asy.IdRes, "", "", New String() {sLibelle}) & Environment.NewLine & atl
            atl &= Environment.NewLine & "" & Global.j.aao.GetText(Asy.IdRes, "", "", New String() {}) & ""
            atf += 1
            Return
        End If

        oSession = CType(atw.crmx_session.Rows(0), dsSession0.crmx_sessionRow)
        oSession.session_terminee = True
        oSession.date_fin = ari.Get_Date_Actuelle_Base()
        tsDuree = oSession.date_fin.Subtract(oSession.date_debut)
        oSession.duree = CInt(tsDuree.TotalSeconds)
        atm = String.Format("", tsDuree.Hours, tsDuree.Minutes, tsDuree.Seconds)
        oSession.nb_modifs_in = atc
        oSession.nb_modifs_out = atb
        oSession.nb_erreurs = atf
        oSession.message = ath

        sMessageErreur = _ErrorMsg
        If ati.Length > 0 Then
            If sMessageErreur.Length > 0 Then
                sMessageErreur &= ""
            End If
            sMessageErreur = sMessageErreur & "" & ati.Replace("", "")
        End If
        If atj.Length > 0 Then
            If sMessageErreur.Length > 0 Then
                sMessageErreur &= ""
            End If
            sMessageErreur = sMessageErreur & "" & atj.Replace("", "")
        End If
        If atw.crmx_session.message_erreurColumn.MaxLength > -1 AndAlso sMessageErreur.Length > atw.crmx_session.message_erreurColumn.MaxLength Then
            sMessageErreur = sMessageErreur.Substring(0, atw.crmx_session.message_erreurColumn.MaxLength - 8) & ""
        End If
        oSession.message_erreur = sMessageErreur

        If Not ari.Update_Detail_Session(atw) Then
            atl = arn & "" & Global.j.aao.GetText(Asy.IdRes, "", "", New String() {sLibelle}) & Environment.NewLine & atl
            atl &= Environment.NewLine & "" & Environment.NewLine & ari.ErrorMsg
            atf += 1
            Return
        End If

        If atg = "" OrElse atg = "" OrElse atg = "" Then
            ayi(oSession)
            If Not arx Then
                arh.Update_Date_dern_synchro_User(CInt(_oBag.UserInfo.Id_User), oSession.date_fin)
                ari.Update_Date_dern_synchro_User(CInt(_oBag.UserInfo.Id_User), oSession.date_fin)
            End If
            arh.Registre.WriteKey("", CalreVo.Kernel.DateTimeTools.DateTimeToISO(oSession.date_fin))
        End If

        If atg <> "" Then
            If atf > 0 Then
                atl = arn & "" & Global.j.aao.GetText(Asy.IdRes, "", "", New String() {sLibelle}) & Environment.NewLine & atl
                Return
            End If

            atl = arn & "" & Global.j.aao.GetText(Asy.IdRes, "", "", New String() {sLibelle}) & Environment.NewLine
            atl &= "" & Global.j.aao.GetText(Asy.IdRes, "", "", New String() {}) & "" & CStr(atb) & Environment.NewLine
            atl &= "" & Global.j.aao.GetText(Asy.IdRes, "", "", New String() {}) & "" & CStr(atc)
            If atd > 0 Then
                atl &= Environment.NewLine & "" & Global.j.aao.GetText(Asy.IdRes, "", "", New String() {}) & "" & CStr(atd)
            End If
            If atf = 0 AndAlso ati.Length > 0 Then
                atl &= Environment.NewLine & "" & Global.j.aao.GetText(Asy.IdRes, "", "", New String() {}) & "" & Environment.NewLine & ati
            End If
        End If
    End Sub


End Class
