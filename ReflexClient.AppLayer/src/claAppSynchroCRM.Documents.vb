Partial Public Class claAppSynchroCRM
    Inherits claAppRoot
#Region "Attributes"
    ''' <summary>
    ''' Document data access bound to the local connection; it is recreated by Init_PJ and again by
    ''' each session method.
    ''' </summary>
    Private m_oDataDocClient As DataLayer.claDataDoc
    ''' <summary>
    ''' Same class, bound to the server connection.
    ''' </summary>
    Private m_oDataDocServeur As DataLayer.claDataDoc
#End Region
#Region "méthodes publiques"
    ''' <summary>
    ''' Synchronizes the given document ids one at a time through
    ''' Synchronize_One_Document_With_Its_ActionDo, stopping at the first failure; the result is
    ''' that of the last call made. 60 points of progress are divided among the documents.
    ''' </summary>
    Public Function Effectue_Session_Synchro_Documents_Ponctuelle(p_Tab_Id_Doc As List(Of Integer)) As Boolean
        Dim solRetour As Boolean
        Dim solOk As Boolean


        Dim solIncrementationProgress As Integer
        Dim solDoc As Integer
        Dim solIncrementProgessCurrent As Integer
        Dim solIncrementTransfert As Integer

        Call InitIndicateursSession()

        Call riseProgress(10, "")

        ' Init_PJ as shown always returns True, so only the server check below can end the session
        ' early here.
        If Init_PJ() = False Then Nb_Erreurs += 1 : m_CompteRendu_Session = _ErrorMsg : solRetour = False : Return solRetour

        If Verifier_Connexion_Serveur() = False Then Nb_Erreurs += 1 : m_CompteRendu_Session = _ErrorMsg : solRetour = False : Return solRetour

        m_oDataDocClient = New DataLayer.claDataDoc(0, 0, m_oReflexDbClientLocale)

        m_oDataDocServeur = New DataLayer.claDataDoc(0, 0, m_oReflexDbServeur)

        ' The list must not be empty, since integer division by zero throws. With 3 ids each
        ' document gets 20 points and each transfer step 20 \ 4 = 5; with 7 ids, 8 and 2.
        solIncrementationProgress = 60 \ p_Tab_Id_Doc.Count


        solIncrementTransfert = solIncrementationProgress \ 4

        solIncrementProgessCurrent = 20

        solDoc = 0

        For Each i_IdDoc As Integer In p_Tab_Id_Doc

            solOk = Synchronize_One_Document_With_Its_ActionDo(i_IdDoc, solIncrementProgessCurrent, solIncrementTransfert)

            If solOk = False Then Exit For

            solDoc = solDoc + 1
            solIncrementProgessCurrent = solIncrementProgessCurrent + (solIncrementationProgress * solDoc)

        Next

        ' The report takes whatever _ErrorMsg holds when the loop ends.
        m_CompteRendu_Session = _ErrorMsg

        ' Both connections return to their CRM bases, whatever the document steps left selected.
        m_oReflexDbClientLocale.UseBaseCRM()

        m_oReflexDbServeur.UseBaseCRM()

        solRetour = solOk

        Return solRetour
    End Function

    ''' <summary>
    ''' Runs the full document synchronization in order. It pushes missing bodies to the server,
    ''' purges cancelled bodies if either side recorded cancellations, copies server-created headers
    ''' to the client, then pulls missing bodies per table when the client recorded creations. Each
    ''' failure increments Nb_Erreurs and sets the session report. Failures after the push also
    ''' restore both CRM bases and run the purge refresh before returning False.
    ''' </summary>
    Public Function Effectue_Session_Synchro_Documents(p_Niveau As Short) As Boolean
        Dim solRetour As Boolean

        Call InitIndicateursSession()

        If Init_PJ() = False Then Nb_Erreurs += 1 : m_CompteRendu_Session = _ErrorMsg : solRetour = False : Return solRetour

        If Verifier_Connexion_Serveur() = False Then Nb_Erreurs += 1 : m_CompteRendu_Session = _ErrorMsg : solRetour = False : Return solRetour

        Call riseProgress(5, Loc.GetText(Asy.IdRes, t.bdy("", 61764), t.bdy("", 61081), New String() {}))

        m_Message_Erreur = t.bdy("", 57385)

        ' The push uses the data objects created by Init_PJ; they are rebuilt just after it.
        If Synchro_Doc_Body() = False Then
            Nb_Erreurs += 1
            m_CompteRendu_Session = Loc.GetText(Asy.IdRes, t.bdy("", 57989), t.bdy("", 57478), New String() {})
            m_CompteRendu_Session &= Environment.NewLine & _ErrorMsg
            solRetour = False : Return solRetour
        End If

        m_oDataDocClient = New DataLayer.claDataDoc(0, 0, m_oReflexDbClientLocale)

        m_oDataDocServeur = New DataLayer.claDataDoc(0, 0, m_oReflexDbServeur)

        ' Bodies of cancelled documents are purged only when a cancellation flag is set on either
        ' side.
        If m_Flag_DocHeader_Annulation_Client OrElse m_Flag_DocHeader_Annulation_Serveur Then
            If Epurer_Doc_Bodys_Annules() = False Then
                m_CompteRendu_Session = Loc.GetText(Asy.IdRes, t.bdy("", 62710), t.bdy("", 63621), New String() {})
                m_CompteRendu_Session &= Environment.NewLine & _ErrorMsg
                m_Message_Erreur = t.bdy("", 57379)
                Nb_Erreurs += 1
                m_oReflexDbClientLocale.UseBaseCRM()
                m_oReflexDbServeur.UseBaseCRM()
                Call SynchronizeActionDOFresh_SensClinetCRM_PurgeCRM()
                solRetour = False : Return solRetour
            End If
        End If

        If m_Flag_DocHeader_Creation_Serveur Then
            If Effectue_Maj_Client() = False Then
                m_CompteRendu_Session = Loc.GetText(Asy.IdRes, t.bdy("", 63163), t.bdy("", 57432), New String() {})
                m_CompteRendu_Session &= Environment.NewLine & _ErrorMsg
                If m_Message_Erreur.Length = 0 Then m_Message_Erreur = t.bdy("", 60771)
                Nb_Erreurs += 1
                m_oReflexDbClientLocale.UseBaseCRM()
                m_oReflexDbServeur.UseBaseCRM()
                Call SynchronizeActionDOFresh_SensClinetCRM_PurgeCRM()
                solRetour = False : Return solRetour
            End If
        End If

        ' Pulling happens only when the client creation flag is set. The action/DO refresh runs
        ' before it, and again afterwards only if m_Nb_Enr_In is positive.
        If m_Flag_DocHeader_Creation_Client Then

            Call SynchronizeActionDOFresh_SensCliinetCRM_NormalCRM()

            ' p_Niveau becomes the iFiltre passed to every table's filter.
            If Synchro_Doc_Body_Client(p_Niveau) = False Then
                m_CompteRendu_Session = Loc.GetText(Asy.IdRes, t.bdy("", 63290), t.bdy("", 61731), New String() {})
                m_CompteRendu_Session &= Environment.NewLine & _ErrorMsg
                m_Message_Erreur = t.bdy("", 57886)
                Nb_Erreurs += 1
                m_oReflexDbClientLocale.UseBaseCRM()
                m_oReflexDbServeur.UseBaseCRM()
                Call SynchronizeActionDOFresh_SensClinetCRM_PurgeCRM()
                solRetour = False : Return solRetour
            End If

            If m_Nb_Enr_In > 0 Then Call SynchronizeActionDOFresh_SensCliinetCRM_NormalCRM()

        End If

        m_oReflexDbClientLocale.UseBaseCRM()
        m_oReflexDbServeur.UseBaseCRM()

        m_Message_Erreur = t.bdy("", 62530)

        ' The purge refresh also ends a successful session, after both connections are back on
        ' CRM.
        Call SynchronizeActionDOFresh_SensClinetCRM_PurgeCRM()

        solRetour = True

        Return solRetour
    End Function

    ''' <summary>
    ''' Deletes cancelled bodies from the local document base. Then, when Update_GCV_Data_Size
    ''' returns True, it runs attachment auto-purge against _iSynchro_Base_Taille. If
    ''' Update_GCV_Data_Size returns False, the attachment step is skipped and the method still
    ''' returns True.
    ''' </summary>
    Public Function Effectue_AutoEpuration_Client() As Boolean
        Dim solRetour As Boolean

        Call InitIndicateursSession()

        m_oDataDocClient = New DataLayer.claDataDoc(0, 0, m_oReflexDbClientLocale)

        m_oReflexDbClientLocale.UseBaseDoc()

        Call riseProgress(30, Loc.GetText(Asy.IdRes, t.bdy("", 58971), t.bdy("", 59167), New String() {}))

        ' On either failure the local connection is put back on its CRM base before returning
        ' False.
        If m_oDataDocClient.Delete_Doc_Bodys_Annules() = False Then
            m_CompteRendu_Session = Loc.GetText(Asy.IdRes, t.bdy("", 62964), t.bdy("", 59623), New String() {})
            m_CompteRendu_Session &= Environment.NewLine & _ErrorMsg
            m_oReflexDbClientLocale.UseBaseCRM()
            solRetour = False : Return solRetour
        End If

        If Update_GCV_Data_Size() Then

            Call riseProgress(60, Loc.GetText(Asy.IdRes, t.bdy("", 57466), t.bdy("", 58042), New String() {}))

            ' Attachment helper created with table 0 for this purge.
            m_oAppPJ = New claAppPJ(Me._oBag, 0)

            If m_oAppPJ.AutoEpuration_PJ(_iSynchro_Base_Taille) = False Then
                m_CompteRendu_Session = Loc.GetText(Asy.IdRes, t.bdy("", 61231), t.bdy("", 61523), New String() {})
                m_CompteRendu_Session &= Environment.NewLine & _ErrorMsg
                m_oReflexDbClientLocale.UseBaseCRM()
                solRetour = False : Return solRetour
            End If

        End If

        solRetour = True

        Return solRetour
    End Function
#End Region

#Region "méthodes privées"
    ' Les pièces jointes et les documents du poste et du serveur
    Private Function Init_PJ() As Boolean
        ' Creates the attachment helper for the default table and both data objects; no step here
        ' reports failure.
        m_oAppPJ = New claAppPJ(_oBag, eSchemaTable.Defaut)
        m_oDataDocClient = New DataLayer.claDataDoc(0, 0, m_oReflexDbClientLocale)
        m_oDataDocServeur = New DataLayer.claDataDoc(0, 0, m_oReflexDbServeur)
        Return True
    End Function

    ' Les en-têtes des documents créés sur le serveur sont repris sur le poste : leurs corps
    ' manquants sont ensuite rapatriés selon le niveau choisi
    Private Function Effectue_Maj_Client() As Boolean
        ' A new typed table is built only to read its TableName, so the copied table name follows
        ' the dataset schema.
        Return Copy_DataTableFromCRM_ToClient(New Common.dsDocHeader0.crmd_doc_headerDataTable().TableName)
    End Function
#End Region

End Class
