Imports ReflexClient.DataLayer
Imports ReflexClient.Common.BagTools
Imports ReflexClient.AppLayer.claAppContact.EN_DIR_SYNCHRO
Imports ReflexClient.AppLayer.claAppContact.EN_TYPE_SYNCHRO
Imports ReflexClient.Common

Partial Public Class claAppSynchroCRM
    Inherits claAppRoot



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

    Private Function f_Ouvrir_session() As Boolean
        Dim oSession As dsSession0.crmx_sessionRow

        Select Case atg
            Case "", "", "", "", "", "", "", "", ""
            Case Else
                _ErrorMsg = "" & atg
                Return False
        End Select

        If Not m_oReflexDbServeur.Get_Next_Id_Session() Then
            _ErrorMsg = m_oReflexDbServeur.ErrorMsg
            Return False
        End If

        m_ds_Session = New dsSession0
        oSession = m_ds_Session.crmx_session.Newcrmx_sessionRow()
        oSession.id_session = m_oReflexDbServeur.Id_Session
        oSession.id_base = CShort(m_oReflexDbClientLocale.Id_Base)
        oSession.id_user = _oBag.UserInfo.Id_User
        oSession.type_session = atg
        oSession.session_terminee = False
        oSession.date_debut = m_oReflexDbServeur.Get_Date_Actuelle_Base()
        oSession.user_windows = Environment.UserName
        oSession.nb_modifs_in = 0
        oSession.nb_modifs_out = 0
        oSession.message = ath
        oSession.nb_erreurs = 0
        oSession.message_erreur = ""
        m_ds_Session.crmx_session.Addcrmx_sessionRow(oSession)

        If Not m_oReflexDbServeur.Update_Detail_Session(m_ds_Session) Then
            _ErrorMsg = m_oReflexDbServeur.ErrorMsg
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

        If Not m_oReflexDbServeur.Base_est_connectee Then
            atl = arn & "" & Loc.GetText(Asy.IdRes, "", "", New String() {sLibelle}) & Environment.NewLine & atl
            atl &= Environment.NewLine & "" & Loc.GetText(Asy.IdRes, "", "", New String() {}) & ""
            atf += 1
            Return
        End If

        oSession = CType(m_ds_Session.crmx_session.Rows(0), dsSession0.crmx_sessionRow)
        oSession.session_terminee = True
        oSession.date_fin = m_oReflexDbServeur.Get_Date_Actuelle_Base()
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
        If m_ds_Session.crmx_session.message_erreurColumn.MaxLength > -1 AndAlso sMessageErreur.Length > m_ds_Session.crmx_session.message_erreurColumn.MaxLength Then
            sMessageErreur = sMessageErreur.Substring(0, m_ds_Session.crmx_session.message_erreurColumn.MaxLength - 8) & ""
        End If
        oSession.message_erreur = sMessageErreur

        If Not m_oReflexDbServeur.Update_Detail_Session(m_ds_Session) Then
            atl = arn & "" & Loc.GetText(Asy.IdRes, "", "", New String() {sLibelle}) & Environment.NewLine & atl
            atl &= Environment.NewLine & "" & Environment.NewLine & m_oReflexDbServeur.ErrorMsg
            atf += 1
            Return
        End If

        If atg = "" OrElse atg = "" OrElse atg = "" Then
            ayi(oSession)
            If Not arx Then
                m_oReflexDbClientLocale.Update_Date_dern_synchro_User(CInt(_oBag.UserInfo.Id_User), oSession.date_fin)
                m_oReflexDbServeur.Update_Date_dern_synchro_User(CInt(_oBag.UserInfo.Id_User), oSession.date_fin)
            End If
            m_oReflexDbClientLocale.Registre.WriteKey("", CalreVo.Kernel.DateTimeTools.DateTimeToISO(oSession.date_fin))
        End If

        If atg <> "" Then
            If atf > 0 Then
                atl = arn & "" & Loc.GetText(Asy.IdRes, "", "", New String() {sLibelle}) & Environment.NewLine & atl
                Return
            End If

            atl = arn & "" & Loc.GetText(Asy.IdRes, "", "", New String() {sLibelle}) & Environment.NewLine
            atl &= "" & Loc.GetText(Asy.IdRes, "", "", New String() {}) & "" & CStr(atb) & Environment.NewLine
            atl &= "" & Loc.GetText(Asy.IdRes, "", "", New String() {}) & "" & CStr(atc)
            If atd > 0 Then
                atl &= Environment.NewLine & "" & Loc.GetText(Asy.IdRes, "", "", New String() {}) & "" & CStr(atd)
            End If
            If atf = 0 AndAlso ati.Length > 0 Then
                atl &= Environment.NewLine & "" & Loc.GetText(Asy.IdRes, "", "", New String() {}) & "" & Environment.NewLine & ati
            End If
        End If
    End Sub


End Class
