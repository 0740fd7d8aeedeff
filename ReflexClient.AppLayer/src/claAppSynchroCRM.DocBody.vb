Imports ReflexClient.Common

Partial Public Class claAppSynchroCRM
    Inherits claAppRoot


    ''' <summary>
    ''' Size of the server document base in Ko as last returned by GetDataBaseSizeKo; it is compared
    ''' against the Ko limits computed in Synchro_Doc_Body.
    ''' </summary>
    Private _lngTailleBase_Synch_avant_co As Long
    ''' <summary>
    ''' Also the modulus in Synchro_Doc_Body_Manquant_Client: the action/DO refresh runs whenever
    ''' _tbRowsInserted is a multiple of it, so it must not be zero, since integer Mod by zero
    ''' throws.
    ''' </summary>
    Private _tbRowsToDelete As Integer = 5 ' corps rapatriés entre deux contrôles de la taille de la base documents
    ''' <summary>
    ''' Count of bodies pushed to the server by Synchro_Doc_Body; nothing here resets it, so it
    ''' accumulates over calls.
    ''' </summary>
    Private _tbRowsToInsert As Integer
    ''' <summary>
    ''' Count of bodies inserted into the local document base; it persists across tables and calls,
    ''' so the refresh cadence set by _tbRowsToDelete carries over from one table to the next.
    ''' </summary>
    Private _tbRowsInserted As Integer
    ''' <summary>
    ''' Set only when the size check stops the push because the document base is full.
    ''' </summary>
    Private _ChaineErreur As String

    ''' <summary>
    ''' Pushes to the server each body that the server CRM base reports as missing. Each body is
    ''' read from the local document base, forced to Added and written to the server document base,
    ''' then passed to Write_Document_Body with the server on its CRM base. On SQL Server Express
    ''' the base size is checked on the first body and then at a variable interval, and going over
    ''' the DOC limit returns False. Any read or write failure returns False with _ErrorMsg set, and
    ''' bodies already written are not undone here.
    ''' </summary>
    Private Function Synchro_Doc_Body() As Boolean

        Dim odsIdBodyManquants As New DataSet
        Dim dsBody As dsDocBody0
        Dim drBody As dsDocBody0.crmd_doc_bodyRow
        Dim lngMaxSpaceBaseClientCRM As Long
        Dim bytMaxTailleDoc_Mo As Integer
        Dim lngMaxSpaceBaseClientDOC As Long
        Dim intNbMaxLignesBodySynchroAvantCommit As Integer
        Dim bolAlreadyWarning As Boolean = False
        Dim dr As DataRow
        Dim iRowCount As Integer
        Dim nbIdBodyManquant As Integer

        ' Initial check interval; the first size check on Express recomputes it from the remaining
        ' space.
        intNbMaxLignesBodySynchroAvantCommit = 5

        ' 1- Connexion à la BD CRM pour récupérer la liste des id_body manquant
        ' ------------------------------------------------------------------
        If _oBag.GlobalInfo.ModeBatch Then
            _oBag.Batch.Journal.AjouterInfo(Loc.GetText(Asy.IdRes, "SYNCHRO_DOC_VERIF_INTEGRITE", "Vérification de l'intégrité des exports des documents..."))
        End If
        riseProgress(20, Loc.GetText(Asy.IdRes, "SYNCHRO_DOC_VERIF_INTEGRITE", "Vérification de l'intégrité des exports des documents..."))
        ' The missing-id list comes from the server CRM base, so that base must be selected before
        ' the fill.
        m_oReflexDbServeur.UseBaseCRM()
        If Not m_oDataDocServeur.Fill_Liste_Id_Body_Manquant_Serveur(odsIdBodyManquants) Then
            _ErrorMsg = m_oDataDocServeur.ErrorMsg
            Return False
        End If

        nbIdBodyManquant = odsIdBodyManquants.Tables(0).Rows.Count
        ' When nothing is missing, the limits and base switches below are skipped and the method
        ' returns True.
        If nbIdBodyManquant <> 0 Then


            ' 2- Paramétrage de la limite maxi de la base client, INDIPENSABLE pour la suite !
            lngMaxSpaceBaseClientCRM = CLng(m_oReflexDbServeur.CapaciteMax_Mo * 1024 * 0.9)
            ' Limits are in Ko to match GetDataBaseSizeKo. With CapaciteMax_Mo = 10240, the
            ' warning limit above is 10240*1024*0.9 = 9,437,184 Ko and this abort limit is
            ' (10240-100)*1024 = 10,383,360 Ko. Above 1000 Mo of capacity the warning limit is the
            ' lower of the two.
            lngMaxSpaceBaseClientDOC = CLng((m_oReflexDbServeur.CapaciteMax_Mo - 100) * 1024) ' Pour base CRM Express pour garder de la marge car pas de partitionnement auto
            ' Despite its name this holds the per-document maximum in Ko (20 Mo gives 20480), the
            ' unit needed to turn the remaining Ko into a document count below; a zero maximum
            ' would make that integer division throw.
            bytMaxTailleDoc_Mo = m_oReflexDbServeur.TailleMaxDoc_Mo * 1024

            ' 3- On rapatrie les documents manquants
            ' --------------------------------------------------------------------------------
            m_oReflexDbClientLocale.UseBaseDoc()
            ' Both connections move to their document bases: the loop reads bodies locally and
            ' writes them to the server.
            m_oReflexDbServeur.UseBaseDoc()


            ' 3B - Boucle sur les documents manquants
            ' ---------------------------------------
            iRowCount = 0
            For Each dr In odsIdBodyManquants.Tables(0).Rows
                dsBody = New dsDocBody0
                ' m_oDataDocClient is bound to the local connection, so the body is read from the
                ' local document base.
                If Not m_oDataDocClient.Fill_Detail_Doc_Body(dsBody, dr("id_doc")) Then
                    _ErrorMsg = m_oDataDocClient.ErrorMsg
                    Return False
                Else

                    ' An id_doc that yields no body, or more than one, is skipped without counting
                    ' toward progress or size checks.
                    If dsBody.crmd_doc_body.Rows.Count = 1 Then
                        drBody = CType(dsBody.crmd_doc_body.Rows(0), dsDocBody0.crmd_doc_bodyRow)


                        ' 3C - Calcul du nombre max de lignes body avant le prochain contrôle de taille
                        ' Si la base finale est trop grosse alors abandon !
                        ' -------------------------------------------------------------------------------------
                        iRowCount += 1
                        f_SetProgress(iRowCount, nbIdBodyManquant)

                        ' Size control applies only when the server runs SQL Server Express;
                        ' otherwise bodies are pushed with no limit check.
                        If m_oReflexDbServeur.SQLServer_IsExpress Then
                            ' Checks on the first body and whenever the count is a multiple of the
                            ' current interval. Because the interval can change, the next check
                            ' falls on its next multiple rather than a fixed number of rows later:
                            ' a check at row 5 that sets 21 leads to the next one at row 21.
                            If iRowCount = 1 OrElse iRowCount Mod intNbMaxLignesBodySynchroAvantCommit = 0 Then
                                m_oReflexDbServeur.GetDataBaseSizeKo(_lngTailleBase_Synch_avant_co)
                                ' Above the abort limit nothing more is pushed; the message tells
                                ' a base already full at the first body from one that filled
                                ' during the run.
                                If _lngTailleBase_Synch_avant_co > lngMaxSpaceBaseClientDOC Then
                                    _ChaineErreur = "Espace insuffisant dans la base client"
                                    If iRowCount = 1 Then
                                        _ErrorMsg = Loc.GetText(Asy.IdRes, "SYNCHRO_DOC_BASE_PLEINE", "La base client est pleine, aucun document ne peut être synchronisé")
                                    Else
                                        _ErrorMsg = Loc.GetText(Asy.IdRes, "SYNCHRO_DOC_BASE_PLEINE_INTERROMPUE", "La base client est pleine, la synchronisation des documents a été interrompue")
                                    End If
                                    Return False
                                End If
                                ' Between the warning and abort limits, the user is warned once
                                ' and the interval shrinks to how many maximum-size documents
                                ' still fit below the abort limit, never fewer than 5.
                                If _lngTailleBase_Synch_avant_co > lngMaxSpaceBaseClientCRM Then
                                    If Not bolAlreadyWarning Then
                                        ' Size is reported in Mo by integer division of the Ko
                                        ' value.
                                        ChangeActionCodeProgress(Loc.GetText(Asy.IdRes, "SYNCHRO_DOC_BASE_PRESQUE_PLEINE", "La base client atteint %1 Mo sur %2 Mo autorisés", CStr(_lngTailleBase_Synch_avant_co \ 1024), CStr(m_oReflexDbServeur.CapaciteMax_Mo)))
                                        bolAlreadyWarning = True
                                    End If
                                    intNbMaxLignesBodySynchroAvantCommit = CInt(Math.Max((lngMaxSpaceBaseClientDOC - _lngTailleBase_Synch_avant_co) \ bytMaxTailleDoc_Mo, 5L))
                                Else
                                    ' Below the warning limit, the interval is how many
                                    ' maximum-size documents fit before reaching it, at least 10.
                                    ' With 9,000,000 Ko used, a 9,437,184 Ko limit and 20480 Ko
                                    ' per document, 437,184 \ 20480 = 21.
                                    intNbMaxLignesBodySynchroAvantCommit = CInt(Math.Max((lngMaxSpaceBaseClientCRM - _lngTailleBase_Synch_avant_co) \ bytMaxTailleDoc_Mo, 10L))
                                End If
                            End If
                        End If


                        ' 3C - Mise à jour systématique car les Id_Body sont réutilisés dans certains cas
                        '      et fin de la synchro pour CE document
                        ' ------------------------------------------------------------------------------------
                        drBody.SetAdded()
                        If Not m_oDataDocServeur.Update_Detail_Doc_Body(dsBody) Then
                            _ErrorMsg = m_oDataDocServeur.ErrorMsg
                            Return False
                        Else
                            ' The server connection goes to its CRM base for Write_Document_Body
                            ' and back to DOC, which the next iteration's Update_Detail_Doc_Body
                            ' needs.
                            m_oReflexDbServeur.UseBaseCRM()
                            ' Mise à jour systématique pour créer l'enregistement (bug NewRow/GetChanges IDataAdapter)
                            Write_Document_Body(drBody)
                            m_oReflexDbServeur.UseBaseDoc()
                            ' Counted only after both server writes succeeded.
                            _tbRowsToInsert += 1
                        End If
                    End If
                End If
            Next
        End If
        Return True

    End Function

    ''' <summary>
    ''' Pulls missing bodies from the server table by table in a fixed order: contact, entreprise,
    ''' action, adresse, appartenance, affaire, projet, ticket. It stops at the first failure with
    ''' _ErrorMsg left by that table's pass, and iFiltre is passed unchanged to each pass.
    ''' </summary>
    Private Function Synchro_Doc_Body_Client(ByVal iFiltre As Short) As Boolean

        ' The local CRM base is selected for listing headers; each table pass switches the local
        ' side to DOC itself.
        m_oReflexDbClientLocale.UseBaseCRM()
        m_oReflexDbServeur.UseBaseDoc()

        ' Synchronisation des documents table par table
        ' ---------------------------------------------
        riseProgress(25, Loc.GetText(Asy.IdRes, "SYNCHRO_DOC_TABLE", "Synchronisation des documents : %1", "Contacts"))
        If Not Synchro_Doc_Body_Manquant_Client(eSchemaTable.contact, iFiltre) Then
            Return False
        End If

        riseProgress(30, Loc.GetText(Asy.IdRes, "SYNCHRO_DOC_TABLE", "Synchronisation des documents : %1", "Entreprises"))
        If Not Synchro_Doc_Body_Manquant_Client(eSchemaTable.entreprise, iFiltre) Then
            Return False
        End If

        riseProgress(40, Loc.GetText(Asy.IdRes, "SYNCHRO_DOC_TABLE", "Synchronisation des documents : %1", "Actions"))
        If Not Synchro_Doc_Body_Manquant_Client(eSchemaTable.action, iFiltre) Then
            Return False
        End If

        riseProgress(50, Loc.GetText(Asy.IdRes, "SYNCHRO_DOC_TABLE", "Synchronisation des documents : %1", "Adresses"))
        If Not Synchro_Doc_Body_Manquant_Client(eSchemaTable.adresse, iFiltre) Then
            Return False
        End If

        riseProgress(60, Loc.GetText(Asy.IdRes, "SYNCHRO_DOC_TABLE", "Synchronisation des documents : %1", "Appartenances"))
        If Not Synchro_Doc_Body_Manquant_Client(eSchemaTable.appartenance, iFiltre) Then
            Return False
        End If

        riseProgress(70, Loc.GetText(Asy.IdRes, "SYNCHRO_DOC_TABLE", "Synchronisation des documents : %1", "Affaires"))
        If Not Synchro_Doc_Body_Manquant_Client(eSchemaTable.affaire, iFiltre) Then
            Return False
        End If

        riseProgress(75, Loc.GetText(Asy.IdRes, "SYNCHRO_DOC_TABLE", "Synchronisation des documents : %1", "Projets"))
        If Not Synchro_Doc_Body_Manquant_Client(eSchemaTable.projet, iFiltre) Then
            Return False
        End If

        riseProgress(75, Loc.GetText(Asy.IdRes, "SYNCHRO_DOC_TABLE", "Synchronisation des documents : %1", "Tickets"))
        If Not Synchro_Doc_Body_Manquant_Client(eSchemaTable.ticket, iFiltre) Then
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' For one table, lists the document headers whose body is missing locally and filters them. It
    ''' then fetches each body from the server document base and inserts it into the local document
    ''' base. A header with no body on the server is skipped, and only the first such id is reported
    ''' per call.
    ''' </summary>
    Private Function Synchro_Doc_Body_Manquant_Client(ByVal x As eSchemaTable, ByVal iFiltre As Short) As Boolean

        Dim dsHeader As New dsDocHeader2
        Dim dsBody As dsDocBody0
        Dim iNbLignes As Integer
        Dim iRowCount As Integer
        Dim iDernierIdDoc As Integer
        Dim bolAlreadyWarning As Boolean = False

        ' 1- Liste des documents dont le body manque côté client
        ' ------------------------------------------------------
        m_oReflexDbClientLocale.UseBaseCRM()
        ' A new attachment helper bound to this table supplies the per-table filter; it replaces
        ' m_oAppPJ for the rest of the session.
        m_oAppPJ = New claAppPJ(_oBag, x)
        If Not m_oDataDocClient.Fill_Liste_Id_Body_Manquant_Client(x, dsHeader) Then
            _ErrorMsg = m_oDataDocClient.ErrorMsg
            Return False
        End If

        ' 2- Filtrage des documents selon la table
        ' ----------------------------------------
        If x = eSchemaTable.action Then
            ' Sentinel meaning no row has been kept yet.
            iDernierIdDoc = -1
            For Each drHeader As dsDocHeader2.crmd_doc_headerRow In dsHeader.Tables(0).Rows
                If drHeader.id_doc = iDernierIdDoc Then
                    drHeader.Delete()
                ElseIf m_oAppPJ.Filtrer_Synchro_par_Table(CInt(x), drHeader, iFiltre) Then
                    iDernierIdDoc = drHeader.id_doc
                Else
                    drHeader.Delete()
                End If
            Next
        ElseIf x <> eSchemaTable.contact Then
            For Each drHeader As dsDocHeader2.crmd_doc_headerRow In dsHeader.Tables(0).Rows
                If Not m_oAppPJ.Filtrer_Synchro_par_Table(CInt(x), drHeader, iFiltre) Then
                    drHeader.Delete()
                End If
            Next
        End If
        ' Commits the deletions so the rows dropped above leave Rows before counting and fetching.
        dsHeader.AcceptChanges()

        ' 3- On rapatrie les bodies manquants
        ' -----------------------------------
        m_oReflexDbClientLocale.UseBaseDoc()
        ' Count is taken after filtering, so progress runs over the kept headers only.
        iNbLignes = dsHeader.crmd_doc_header.Rows.Count
        iRowCount = 0
        For Each drHeader As dsDocHeader2.crmd_doc_headerRow In dsHeader.Tables(0).Rows
            dsBody = New dsDocBody0
            iRowCount += 1
            f_SetProgress(iRowCount, iNbLignes)
            ' Runs the action/DO refresh before the first fetch (0 Mod 5 = 0) and after every
            ' fifth insert. While the counter sits on a multiple, for example when bodies are not
            ' found on the server, it runs again on every row.
            If _tbRowsInserted Mod _tbRowsToDelete = 0 Then
                SynchronizeActionDOFresh_SensCliinetCRM_NormalCRM()
                ' Reselects the local document base, since the refresh runs between fetches and
                ' the insert below needs DOC.
                m_oReflexDbClientLocale.UseBaseDoc()
            End If
            If Not m_oDataDocServeur.Fill_Detail_Doc_Body(dsBody, drHeader.id_doc) Then
                _ErrorMsg = m_oDataDocServeur.ErrorMsg
                Return False
            End If
            If dsBody.crmd_doc_body.Rows.Count = 1 Then
                ' Forced to Added so the local update inserts the body rather than skipping an
                ' unchanged row.
                CType(dsBody.crmd_doc_body.Rows(0), dsDocBody0.crmd_doc_bodyRow).SetAdded()
                If Not m_oDataDocClient.Update_Detail_Doc_Body(dsBody) Then
                    _ErrorMsg = m_oDataDocClient.ErrorMsg
                    Return False
                End If
                _tbRowsInserted += 1
            ElseIf Not bolAlreadyWarning Then
                ChangeActionCodeProgress(Loc.GetText(Asy.IdRes, "SYNCHRO_DOC_BODY_INTROUVABLE", "Le document %1 est introuvable sur le serveur", CStr(drHeader.id_doc)))
                bolAlreadyWarning = True
            End If
        Next
        Return True

    End Function

End Class
