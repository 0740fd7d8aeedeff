Imports ReflexClient.Common

Partial Public Class claAppSynchroCRM
    Inherits claAppRoot



    ''' <summary>
    ''' Progress text put back by SynchronizeActionDOFresh_SensClinetCRM_PurgeCRM after the
    ''' attachment purge.
    ''' </summary>
    Private _sRapportSynchroUserview As String


    ''' <summary>
    ''' Size of the local document base, filled by GetDataBaseSizeKo in Update_GCV_Data_Size.
    ''' </summary>
    Private _iSynchro_Base_Taille As Long ' En Ko
    ''' <summary>
    ''' Computed by Update_GCV_Data_Size and never below 100.
    ''' </summary>
    Private _iSynchro_Base_New_Doc_Size As Integer


    ''' <summary>
    ''' Both bases are switched to the document database first. If the local body already has
    ''' exactly one row, it returns True without contacting the server. Otherwise it reads the body
    ''' from the server into the same dataset and inserts it locally. Progress steps by
    ''' p_iIncrement_Action: for example, 20 with step 2 shows 20, 22, 24, 26.
    ''' </summary>
    Private Function Synchronize_One_Document_With_Its_ActionDo(ByVal p_iId_Ligne As Integer, ByVal p_iId_Action As Integer, ByVal p_iIncrement_Action As Integer) As Boolean

        Dim oDS_Doc As dsDocBody0

        Dim oDS_Doc_Header As New dsDocHeader2

        Dim iId_action As Integer

        m_oReflexDbClientLocale.UseBaseDoc()
        m_oReflexDbServeur.UseBaseDoc()

        oDS_Doc = New dsDocBody0

        iId_action = p_iId_Action
        riseProgress(iId_action, "")

        If Not m_oDataDocClient.Fill_Detail_Doc_Body(oDS_Doc, p_iId_Ligne) Then
            _ErrorMsg = m_oDataDocClient.ErrorMsg
            Return False
        End If

        If oDS_Doc.crmd_doc_body.Rows.Count = 1 Then Return True

        iId_action += p_iIncrement_Action
        riseProgress(iId_action, "")

        If Not m_oDataDocServeur.Fill_Detail_Doc_Body(oDS_Doc, p_iId_Ligne) Then
            _ErrorMsg = m_oDataDocServeur.ErrorMsg
            Return False
        End If

        If oDS_Doc.crmd_doc_body.Rows.Count = 0 Then
            _ErrorMsg = Loc.GetText(Asy.IdRes, "", "", New String() {CStr(p_iId_Ligne)})
            Return False
        End If

        ' The row came from the server as unchanged, so marking it Added makes the local update
        ' insert it instead of skipping it.
        oDS_Doc.crmd_doc_body.Rows(0).SetAdded()

        iId_action += p_iIncrement_Action
        riseProgress(iId_action, "")

        If Not m_oDataDocClient.Update_Detail_Doc_Body(oDS_Doc) Then
            _ErrorMsg = m_oDataDocClient.ErrorMsg
            Return False
        End If

        iId_action += p_iIncrement_Action
        riseProgress(iId_action, "")

        Return True

    End Function

    ''' <summary>
    ''' Deletes cancelled document bodies on each side only when that side's header-cancellation
    ''' flag is set, client first and then server.
    ''' </summary>
    Private Function Epurer_Doc_Bodys_Annules() As Boolean

        m_oReflexDbClientLocale.UseBaseDoc()
        m_oReflexDbServeur.UseBaseDoc()

        If m_Flag_DocHeader_Annulation_Client Then
            riseProgress(10, Loc.GetText(Asy.IdRes, "", "", New String() {}))
            If Not m_oDataDocClient.Delete_Doc_Bodys_Annules() Then
                _ErrorMsg = m_oDataDocClient.ErrorMsg
                Return False
            End If
        End If

        If m_Flag_DocHeader_Annulation_Serveur Then
            riseProgress(15, Loc.GetText(Asy.IdRes, "", "", New String() {}))
            If Not m_oDataDocServeur.Delete_Doc_Bodys_Annules() Then
                _ErrorMsg = m_oDataDocServeur.ErrorMsg
                Return False
            End If
        End If

        Return True

    End Function

    ''' <summary>
    ''' Returns True when the local document base has reached 90% of its capacity, which is the
    ''' signal callers use to start purging attachments. All sizes are in KB. For example, a
    ''' capacity of 100 MB gives a limit of 92160, and with a 2 MB document limit (2048) and a size
    ''' of 50000, (92160 - 50000) \ 2048 = 20, raised to the floor of 100.
    ''' </summary>
    Private Function Update_GCV_Data_Size() As Boolean

        Dim iTaille_Max_Ko As Long
        Dim iTaille_Max_Doc_Ko As Integer

        _ErrorMsg = ""

        iTaille_Max_Ko = CLng(m_oReflexDbClientLocale.CapaciteMax_Mo * 1024 * 0.9)
        iTaille_Max_Doc_Ko = m_oReflexDbServeur.TailleMaxDoc_Mo * 1024

        m_oReflexDbClientLocale.UseBaseDoc()
        m_oReflexDbClientLocale.GetDataBaseSizeKo(_iSynchro_Base_Taille)
        ' Switches back to the CRM database so later calls on this connection do not stay on the
        ' document base.
        m_oReflexDbClientLocale.UseBaseCRM()

        _iSynchro_Base_New_Doc_Size = CInt(Math.Max((iTaille_Max_Ko - _iSynchro_Base_Taille) \ iTaille_Max_Doc_Ko, 100L))

        ' The size is always computed, even when the limit is not reached.
        If _iSynchro_Base_Taille >= iTaille_Max_Ko Then Return True

        Return False

    End Function

    ''' <summary>
    ''' Purges attachments only when Update_GCV_Data_Size reports the base is full. It builds a
    ''' fresh claAppPJ for this and logs a failed purge only in batch mode.
    ''' </summary>
    Private Sub SynchronizeActionDOFresh_SensCliinetCRM_NormalCRM()
        Dim bOK As Boolean = Update_GCV_Data_Size()

        If Not bOK Then Exit Sub

        If _oBag.GlobalInfo.ModeBatch Then
            _oBag.Batch.Journal.AjouterInfo(Loc.GetText(Asy.IdRes, "", "", New String() {}))
        End If
        riseProgress(80, Loc.GetText(Asy.IdRes, "", "", New String() {}))

        m_oAppPJ = New claAppPJ(_oBag, eSchemaTable.Defaut)

        If Not m_oAppPJ.AutoEpuration_PJ(_iSynchro_Base_Taille) Then
            If _oBag.GlobalInfo.ModeBatch Then
                _oBag.Batch.Journal.AjouterInfo(Loc.GetText(Asy.IdRes, "", "", New String() {}) & " : " & _ErrorMsg)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same trigger as the normal variant, but it reuses the existing m_oAppPJ instead of creating
    ''' one, so that object must already exist. Afterwards it puts _sRapportSynchroUserview back as
    ''' the progress text.
    ''' </summary>
    Private Sub SynchronizeActionDOFresh_SensClinetCRM_PurgeCRM()
        Dim bOK As Boolean = Update_GCV_Data_Size()

        If Not bOK Then Return

        If _oBag.GlobalInfo.ModeBatch Then
            _oBag.Batch.Journal.AjouterInfo(Loc.GetText(Asy.IdRes, "", "", New String() {}))
        End If

        ChangeActionCodeProgress("" & Loc.GetText(Asy.IdRes, "", "", New String() {}) & "..." & vbCrLf)

        If Not m_oAppPJ.AutoEpuration_PJ(_iSynchro_Base_Taille) Then
            If _oBag.GlobalInfo.ModeBatch Then
                _oBag.Batch.Journal.AjouterInfo(Loc.GetText(Asy.IdRes, "", "", New String() {}) & " : " & _ErrorMsg)
            End If
        End If

        ChangeActionCodeProgress(_sRapportSynchroUserview)

    End Sub

    ''' <summary>
    ''' Upserts the server reference row for table, key and column, setting its session and origin
    ''' modification. Column 0 is refused. CByte makes table and column ids above 255 throw. Callers
    ''' use column 251 for initial copies and 252 for client modifications.
    ''' </summary>
    Private Function bSynchronize_One_Document_Reference_SensGCV_CRM(ByVal p_iId_Doc As Short, ByVal p_iId_Ligne As Integer, ByVal p_iId_Col As Short, ByVal p_iId_Session As Integer, ByVal p_iIdModifOrigine As Integer) As Boolean

        Dim objDS_RefDest As New dsReference0
        Dim oRow As dsReference0.crmx_referenceRow

        If p_iId_Col = 0 Then
            _ErrorMsg = ""
            Return False
        End If

        If Not m_oReflexDbServeur.Fill_Detail_Reference(objDS_RefDest, p_iId_Doc, p_iId_Ligne, p_iId_Col) Then
            _ErrorMsg = m_oReflexDbServeur.ErrorMsg
            Return False
        End If

        If objDS_RefDest.crmx_reference.Rows.Count = 0 Then
            oRow = objDS_RefDest.crmx_reference.Newcrmx_referenceRow
            oRow.id_table = CByte(p_iId_Doc)
            oRow.id_cle_table = p_iId_Ligne
            oRow.id_colonne = CByte(p_iId_Col)
            oRow.id_session = p_iId_Session
            oRow.id_modif = p_iIdModifOrigine
            objDS_RefDest.crmx_reference.Addcrmx_referenceRow(oRow)
        Else
            ' An existing reference keeps its key columns; only the session and origin
            ' modification move forward.
            oRow = objDS_RefDest.crmx_reference(0)
            oRow.id_session = p_iId_Session
            oRow.id_modif = p_iIdModifOrigine
        End If

        If Not m_oReflexDbServeur.Update_Detail_Reference(objDS_RefDest) Then
            _ErrorMsg = m_oReflexDbServeur.ErrorMsg
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Finds the oldest session still used by any base, then purges older references and then older
    ''' treatments. The lookup must run first because it sets Id_Session_Sync_Bases, which both
    ''' purges read.
    ''' </summary>
    Private Function Epurer_Anterieur_Session() As Boolean

        If Not m_oReflexDbServeur.Get_Session_la_plus_vielle_parmis_les_Bases() Then
            _ErrorMsg = m_oReflexDbServeur.ErrorMsg
            Return False
        End If

        If Not m_oReflexDbServeur.Epure_Reference_Anterieure_a_Session(m_oReflexDbServeur.Id_Session_Sync_Bases) Then
            _ErrorMsg = m_oReflexDbServeur.ErrorMsg
            Return False
        End If

        If Not m_oReflexDbServeur.Epure_Traitement_Anterieur_a_Session(m_oReflexDbServeur.Id_Session_Sync_Bases) Then
            _ErrorMsg = m_oReflexDbServeur.ErrorMsg
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Tests a statement by actually running it on the server. Any exception is caught, its message
    ''' goes to _ErrorMsg and the method returns False.
    ''' </summary>
    Public Function Tester_Syntaxe_Traitement(ByVal p_Chaine_SQL As String) As Boolean

        _ErrorMsg = ""
        p_Chaine_SQL &= ""

        Try
            m_oReflexDbServeur.Executer_Commande(p_Chaine_SQL)
        Catch ex As Exception
            _ErrorMsg = ex.Message
            Return False
        End Try

        Return True

    End Function

    Public Function Fill_Liste_Traitement(ByRef ds As dsTraitement0) As Boolean
        ' Reads the full treatment list from the server into the dataset that the caller passes
        ' in.
        Return m_oReflexDbServeur.Fill_Liste_Traitement_Complete(ds)
    End Function
End Class
