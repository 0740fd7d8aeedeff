Partial Public Class claAppSynchroCRM
    Inherits claAppRoot
#Region "Attributes"
    Private asz As Long
    Private avx As DataLayer.claDataDoc
    Private avy As DataLayer.claDataDoc
#End Region
#Region "méthodes publiques"
    Public Function Effectue_Session_Synchro_Documents_Ponctuelle(p_Tab_Id_Doc As List(Of Integer)) As Boolean
        Dim solRetour As Boolean
        Dim solOk As Boolean


        Dim solIncrementationProgress As Integer
        Dim solDoc As Integer
        Dim solIncrementProgessCurrent As Integer
        Dim solIncrementTransfert As Integer

        Call Init_Session()

        Call _OnProgress(10, "")

        If Init_PJ() = False Then atf += 1 : atl = _ErrorMsg : solRetour = False : Return solRetour

        If Effectue_Connection() = False Then atf += 1 : atl = _ErrorMsg : solRetour = False : Return solRetour

        avx = New DataLayer.claDataDoc(0, 0, m_oReflexDbClientLocale)

        avy = New DataLayer.claDataDoc(0, 0, m_oReflexDbServeur)

        solIncrementationProgress = 60 \ p_Tab_Id_Doc.Count


        solIncrementTransfert = solIncrementationProgress \ 4

        solIncrementProgessCurrent = 20

        solDoc = 0

        For Each i_IdDoc As Integer In p_Tab_Id_Doc

            solOk = Effectue_Transfert_Document(i_IdDoc, solIncrementProgessCurrent, solIncrementTransfert)

            If solOk = False Then Exit For

            solDoc = solDoc + 1
            solIncrementProgessCurrent = solIncrementProgessCurrent + (solIncrementationProgress * solDoc)

        Next

        atl = _ErrorMsg

        m_oReflexDbClientLocale.UseBaseCRM()

        m_oReflexDbServeur.UseBaseCRM()

        solRetour = solOk

        Return solRetour
    End Function

    Public Function Effectue_Session_Synchro_Documents(p_Niveau As Short) As Boolean
        Dim solRetour As Boolean

        Call Init_Session()

        If Init_PJ() = False Then atf += 1 : atl = _ErrorMsg : solRetour = False : Return solRetour

        If Effectue_Connection() = False Then atf += 1 : atl = _ErrorMsg : solRetour = False : Return solRetour

        Call _OnProgress(5, Loc.GetText(Asy.IdRes, Global.t.bdy("", 61764), Global.t.bdy("", 61081), New String() {}))

        ath = Global.t.bdy("", 57385)

        If Effectue_Collecte_PJ() = False Then
            atf += 1
            atl = Loc.GetText(Asy.IdRes, Global.t.bdy("", 57989), Global.t.bdy("", 57478), New String() {})
            atl &= Environment.NewLine & _ErrorMsg
            solRetour = False : Return solRetour
        End If

        avx = New DataLayer.claDataDoc(0, 0, m_oReflexDbClientLocale)

        avy = New DataLayer.claDataDoc(0, 0, m_oReflexDbServeur)

        If asv OrElse asw Then
            If Effectue_Maj_Serveur() = False Then
                atl = Loc.GetText(Asy.IdRes, Global.t.bdy("", 62710), Global.t.bdy("", 63621), New String() {})
                atl &= Environment.NewLine & _ErrorMsg
                ath = Global.t.bdy("", 57379)
                atf += 1
                m_oReflexDbClientLocale.UseBaseCRM()
                m_oReflexDbServeur.UseBaseCRM()
                Call Termine_Session()
                solRetour = False : Return solRetour
            End If
        End If

        If asu Then
            If Effectue_Maj_Client() = False Then
                atl = Loc.GetText(Asy.IdRes, Global.t.bdy("", 63163), Global.t.bdy("", 57432), New String() {})
                atl &= Environment.NewLine & _ErrorMsg
                If ath.Length = 0 Then ath = Global.t.bdy("", 60771)
                atf += 1
                m_oReflexDbClientLocale.UseBaseCRM()
                m_oReflexDbServeur.UseBaseCRM()
                Call Termine_Session()
                solRetour = False : Return solRetour
            End If
        End If

        If ast Then

            Call Effectue_Maj_Synchro_CRM()

            If Effectue_Maj_CRM(p_Niveau) = False Then
                atl = Loc.GetText(Asy.IdRes, Global.t.bdy("", 63290), Global.t.bdy("", 61731), New String() {})
                atl &= Environment.NewLine & _ErrorMsg
                ath = Global.t.bdy("", 57886)
                atf += 1
                m_oReflexDbClientLocale.UseBaseCRM()
                m_oReflexDbServeur.UseBaseCRM()
                Call Termine_Session()
                solRetour = False : Return solRetour
            End If

            If atc > 0 Then Call Effectue_Maj_Synchro_CRM()

        End If

        m_oReflexDbClientLocale.UseBaseCRM()
        m_oReflexDbServeur.UseBaseCRM()

        ath = Global.t.bdy("", 62530)

        Call Termine_Session()

        solRetour = True

        Return solRetour
    End Function

    Public Function Effectue_AutoEpuration_Client() As Boolean
        Dim solRetour As Boolean

        Call Init_Session()

        avx = New DataLayer.claDataDoc(0, 0, m_oReflexDbClientLocale)

        m_oReflexDbClientLocale.UseBaseDoc()

        Call _OnProgress(30, Loc.GetText(Asy.IdRes, Global.t.bdy("", 58971), Global.t.bdy("", 59167), New String() {}))

        If avx.Delete_Doc_Bodys_Annules() = False Then
            atl = Loc.GetText(Asy.IdRes, Global.t.bdy("", 62964), Global.t.bdy("", 59623), New String() {})
            atl &= Environment.NewLine & _ErrorMsg
            m_oReflexDbClientLocale.UseBaseCRM()
            solRetour = False : Return solRetour
        End If

        If Verifie_Epuration_PJ() Then

            Call _OnProgress(60, Loc.GetText(Asy.IdRes, Global.t.bdy("", 57466), Global.t.bdy("", 58042), New String() {}))

            m_oAppPJ = New claAppPJ(Me._oBag, 0)

            If m_oAppPJ.AutoEpuration_PJ(asz) = False Then
                atl = Loc.GetText(Asy.IdRes, Global.t.bdy("", 61231), Global.t.bdy("", 61523), New String() {})
                atl &= Environment.NewLine & _ErrorMsg
                m_oReflexDbClientLocale.UseBaseCRM()
                solRetour = False : Return solRetour
            End If

        End If

        solRetour = True

        Return solRetour
    End Function
#End Region
End Class
