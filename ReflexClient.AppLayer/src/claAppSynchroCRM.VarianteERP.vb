Imports ReflexClient.DataLayer
Imports ReflexClient.Common

Partial Public Class claAppSynchroCRM
    Inherits claAppRoot

#Region "Variables"
    ''' <summary>
    ''' Copies generic table contents between the server base m_oReflexDbServeur and the client base
    ''' ocrm, and replays the recorded modification rows of a schema table. IsPimsSynchroCRM reads
    ''' the server table, clones that dataset for the client, merges the two through MAJ_TableCRM
    ''' and saves the client copy. MettrePIMSmodifBASE_MERE2SCHEMA does the same in the opposite
    ''' direction. ConfigurerSynchroERP walks the modification rows of one table and groups them by
    ''' id_cle_table. Each finished group goes to GererTableMereFille, and its rows are then
    ''' deleted. The flags, counters and dsPurge datasets are class fields shared by these methods,
    ''' so each call overwrites what the previous one left in them.
    ''' </summary>
    Private ocrm As claDataBaseClient

    ''' <summary>
    ''' Ids of modification rows that are deleted from odsModif once the current group has been
    ''' handled; the list is cleared at each group change.
    ''' </summary>
    Private arrId As ArrayList
    ''' <summary>
    ''' When True, tables whose schema entry has SynchroERP False are skipped, and the method
    ''' returns True so the caller carries on.
    ''' </summary>
    Private vbModifs As Boolean
    Private vbModifEtat As Boolean
    ''' <summary>
    ''' When True at a group change or after the loop, the pending group is passed to
    ''' GererTableMereFille.
    ''' </summary>
    Private vbIsPK As Boolean
    ''' <summary>
    ''' When True, the next modification row starts a new group even if its id_cle_table has not
    ''' changed.
    ''' </summary>
    Private vbIsLastID As Boolean
    Private vbIsComptable As Boolean
    Private vbIsMere As Boolean
    Private vbIsCleUser As Boolean

    ''' <summary>
    ''' Reset to DBNull before each modification row is analysed.
    ''' </summary>
    Private vIsCleUser As Object
    Private vIsLastID As Object
    Private vIsClePk As Object

    ''' <summary>
    ''' Running totals of groups applied and of failed saves of the modification list; nothing in
    ''' these methods resets them.
    ''' </summary>
    Private iNbModifOk As Integer
    Private iNbModifNotOk As Integer

    Private sTableSchema As String

    ''' <summary>
    ''' Working datasets for the copy methods; DateSynchro_UpdateDNSynchro_User also reuses
    ''' dsPurgeFromCRM.
    ''' </summary>
    Private dsPurgeFromSchema As DataSet
    Private dsPurgeFromCRM As DataSet

#End Region

    ''' <summary>
    ''' Copies one table from server to client. The server is read first, and the client dataset is
    ''' a Clone of it so both share the same columns. MAJ_TableCRM brings the client rows in line
    ''' with the server rows, and the client adapter then saves them. Returns False with _ErrorMsg
    ''' set at the first failing step.
    ''' </summary>
    Private Function IsPimsSynchroCRM(ByVal lstTablePimsClient As String) As Boolean

        If vbModifs = True Then
            If Me.ocrm.Schema.Find_Schema(lstTablePimsClient).SynchroERP = False Then
                Return True
            End If
        End If

        Try

            dsPurgeFromCRM = New DataSet
            m_oReflexDbServeur.Init_Adapter_Generique_CRM(dsPurgeFromCRM, lstTablePimsClient)

            If m_oReflexDbServeur.Fill_Liste_Generique_CRM(dsPurgeFromCRM, lstTablePimsClient) = False Then
                _ErrorMsg = m_oReflexDbServeur.ErrorMsg
                Return False
            End If

            m_oReflexDbServeur.Init_Adapter_Generique_CRM(dsPurgeFromCRM, lstTablePimsClient)

            ' Clone copies the structure without rows, so the client fill starts from the server's
            ' columns.
            dsPurgeFromSchema = dsPurgeFromCRM.Clone()
            ocrm.Init_Adapter_Generique_CRM(dsPurgeFromSchema, lstTablePimsClient)

            If ocrm.Fill_Liste_Generique_CRM(dsPurgeFromSchema, lstTablePimsClient) = False Then
                _ErrorMsg = ocrm.ErrorMsg
                Return False
            End If

            If MAJ_TableCRM(dsPurgeFromCRM, dsPurgeFromSchema) = False Then
                ' The message left by MAJ_TableCRM is kept and prefixed with the table name.
                _ErrorMsg = "Impossible de synchroniser " & lstTablePimsClient & " en raison : " & _ErrorMsg
                Return False
            End If

            If ocrm.Update_Liste_Generique_CRM(dsPurgeFromSchema, lstTablePimsClient) = False Then
                _ErrorMsg = ocrm.ErrorMsg
                Return False
            End If

            'Destruction des dataset de purge
            dsPurgeFromSchema.Dispose()
            dsPurgeFromCRM.Dispose()
        Catch ex As Exception
            ' Any exception becomes a False result whose message carries the table name, the
            ' exception text and the stack trace.
            _ErrorMsg = "Impossible de synchroniser " & lstTablePimsClient & " en raison : " & ex.Message & " - " & ex.StackTrace
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Reverse of IsPimsSynchroCRM. The client table is read first, and the server dataset is
    ''' cloned from it. MAJ_TableCRM applies the client rows onto the server copy, and the server
    ''' adapter saves it. Unlike IsPimsSynchroCRM, there is no SynchroERP skip.
    ''' </summary>
    Private Function MettrePIMSmodifBASE_MERE2SCHEMA(ByVal lstTablePimsClient As String) As Boolean

        Try
            dsPurgeFromSchema = New DataSet
            ocrm.Init_Adapter_Generique_CRM(dsPurgeFromSchema, lstTablePimsClient)

            If Me.ocrm.Fill_Liste_Generique_CRM(dsPurgeFromSchema, lstTablePimsClient) = False Then
                _ErrorMsg = ocrm.ErrorMsg
                Return False
            Else

                ocrm.Init_Adapter_Generique_CRM(dsPurgeFromSchema, lstTablePimsClient)

                dsPurgeFromCRM = dsPurgeFromSchema.Clone()
                m_oReflexDbServeur.Init_Adapter_Generique_CRM(dsPurgeFromCRM, lstTablePimsClient)

                If Me.m_oReflexDbServeur.Fill_Liste_Generique_CRM(dsPurgeFromCRM, lstTablePimsClient) = False Then
                    _ErrorMsg = m_oReflexDbServeur.ErrorMsg
                    Return False
                End If

                If MAJ_TableCRM(dsPurgeFromSchema, dsPurgeFromCRM) = False Then
                    _ErrorMsg = "Impossible de synchroniser " & lstTablePimsClient & " en raison : " & _ErrorMsg
                    Return False
                End If

                If m_oReflexDbServeur.Update_Liste_Generique_CRM(dsPurgeFromCRM, lstTablePimsClient) = False Then
                    _ErrorMsg = m_oReflexDbServeur.ErrorMsg
                    Return False
                End If

                dsPurgeFromSchema.Dispose()
                dsPurgeFromCRM.Dispose()

            End If
        Catch ex As Exception
            _ErrorMsg = "Impossible de synchroniser " & lstTablePimsClient & " en raison : " & ex.Message & " - " & ex.StackTrace
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Replays the modification rows of table pim in dataset order. Consecutive rows with the same
    ''' id_cle_table form one group. When the key changes, or vbIsLastID forces a break, the pending
    ''' group is applied, its arrId rows are deleted and iNbModifOk grows. Flags are then cleared
    ''' and VariableInit loads the new key's settings. Example: keys 7, 7, 9 give the groups {7,7}
    ''' and {9}; the second is applied after the loop.
    ''' </summary>
    Private Function ConfigurerSynchroERP(ByVal pim As eSchemaTable) As Boolean

        Dim oTable As claSchemaTable
        Dim odsModif As dsModif0

        Dim oRowModif As dsModif0.crms_modifRow = Nothing

        Dim iNbEnreg As Integer
        Dim iRecord As Integer
        Dim iIDModifADelete As Integer
        Dim iIDModif As Integer
        Dim sSaveError As String
        Dim IDtable As Integer

        Dim Quitter As Boolean

        Quitter = False
        oTable = ocrm.Schema.Tables(pim)
        odsModif = New dsModif0
        ' With -1 the first row always starts a group, unless its id_cle_table is itself -1.
        IDtable = -1
        arrId = New ArrayList
        vbModifEtat = False
        vbIsPK = False
        vbIsLastID = False
        vbIsComptable = False
        vbIsMere = False
        vbIsCleUser = False

        ' This check runs after the field resets, so the flags are cleared even when the table is
        ' skipped.
        If vbModifs = True Then
            If oTable.SynchroERP = False Then
                Return True
            End If
        End If

        Try
            If Me.m_oDataSynchroCRM.Fill_Liste_Modif(odsModif, pim) = False Then
                _ErrorMsg = m_oReflexDbServeur.ErrorMsg
                Return False
            End If

            iNbEnreg = odsModif.crms_modif.Count
            iRecord = 0

            For Each oRowModif In odsModif.crms_modif.Rows

                iRecord += 1
                ' Progress is 1-based: the third of ten rows reports 3 of 10.
                AfficherProgression(iRecord, iNbEnreg)

                vbIsCleUser = False
                vIsCleUser = System.DBNull.Value
                vIsLastID = System.DBNull.Value
                vIsClePk = System.DBNull.Value

                If oRowModif.id_cle_table <> IDtable OrElse vbIsLastID = True Then    'si on change de fichier, on repart à blanc

                    If vbIsPK = True Then
                        ' vbIsPK is cleared on failure so the flush after the loop does not try
                        ' the same group again.
                        If GererTableMereFille(CByte(pim)) = False Then
                            vbIsPK = False
                            Quitter = True
                            Exit For
                        End If

                        For Each iIDModifADelete In arrId
                            ' Deletions only mark rows in odsModif; they reach the base when
                            ' Update_Liste_Modif runs after the loop.
                            odsModif.crms_modif.DeleteByid_modif(iIDModifADelete)
                        Next

                        iNbModifOk += 1
                    End If

                    arrId.Clear()
                    vbModifEtat = False
                    vbIsPK = False
                    vbIsLastID = False
                    vbIsComptable = False
                    vbIsMere = False

                    IDtable = oRowModif.id_cle_table
                    'lecture des propriétés de l'objet
                    If Me.VariableInit(CByte(pim), oRowModif.id_cle_table) = False Then
                        _ErrorMsg = "Fennenex : Erreur lecture des propriétés d'export table/colonne " & oTable.Nom_Table & "-" & _ErrorMsg
                        Quitter = True
                        Exit For
                    End If
                End If

                'analyse de la colonne lu
                Select Case oRowModif.id_colonne
                    ' 250 handles a key change, 1 to 200 handle text columns, and any other id
                    ' (for example 201) aborts with the column number in the message.
                    Case 250 'Clé primaire ou nouvelle table

                        If GererChangementCodeClientParTable(oRowModif, oTable) = True Then
                            Continue For
                        Else
                            Quitter = True
                            Exit For
                        End If

                    Case 1 To 200    'colonne Varchar

                        If GererColonneVarchar(oRowModif) = True Then
                            Continue For
                        Else
                            Quitter = True
                            Exit For
                        End If

                    Case Else
                        _ErrorMsg = "Fennenex : Erreur lecture des propriétés d'export table/colonne " & oTable.Nom_Table & " - colonne " & CStr(oRowModif.id_colonne)
                        Quitter = True
                        Exit For
                End Select

            Next

            ' The last group gets no key change to trigger it, so it is applied here, and only
            ' when the loop was not aborted.
            If vbIsPK = True Then

                If Quitter = False Then

                    If GererTableMereFille(CByte(pim)) = False Then
                        Quitter = True
                    Else
                        For Each iIDModif In arrId
                            odsModif.crms_modif.DeleteByid_modif(iIDModif)
                        Next

                        iNbModifOk += 1
                    End If

                    vbIsPK = False
                End If
            End If

        Catch ex As Exception
            _ErrorMsg = "Fennenex : Erreur lecture des propriétés d'export table/colonne " & oTable.Nom_Table & "-" & ex.Message & " - " & ex.StackTrace
            Quitter = True
        End Try

        ' Builds a header from the table name and the last key read, appends the column and
        ' modification id when a row was reached, then adds the original message after a carriage
        ' return.
        If Quitter = True Then

            sSaveError = _ErrorMsg
            _ErrorMsg = "Erreur lors de lactualisation des modifications des objets pour la table " & oTable.Nom_Table & " - " & CStr(IDtable)

            If Not oRowModif Is Nothing Then
                _ErrorMsg += "- colonne : " & CStr(oRowModif.id_colonne) & "- identifiant de modif : " & CStr(oRowModif.id_modif)
            End If

            _ErrorMsg += Chr(13) & sSaveError

        End If

        ' This save runs even after a failure, so deletions from groups applied before the failure
        ' are kept.
        If m_oDataSynchroCRM.Update_Liste_Modif(odsModif) = False Then
            _ErrorMsg = m_oReflexDbServeur.ErrorMsg
            iNbModifNotOk += 1
            Quitter = True
        End If

        If Quitter = True Then
            Return False
        End If

        'Point d'arrêt, on passe à la table suivante
        If GererSauvegardeParTable(pim) = False Then
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Compares the latest modification dates of the client and server bases. When the client date
    ''' is older, six fixed tables are copied server to client in array order, stopping at the first
    ''' failure with its message kept in sTableSchema, and then MajDataBaseClient runs. Equal dates
    ''' or a newer client date leave everything unchanged.
    ''' </summary>
    Private Function VerificationDerniereSynchro() As Boolean

        Dim iCpt As Integer
        Dim iBorneSup As Integer

        Dim MaxDateModifOK As Date
        Dim MaxDateModifNotOK As Date

        MaxDateModifOK = ocrm.Get_Max_Date_modif(My.Resources.resINSERT_modif)
        MaxDateModifNotOK = m_oReflexDbServeur.Get_Max_Date_modif(My.Resources.resINSERT_modif)

        If MaxDateModifOK < MaxDateModifNotOK Then

            ' The upper bound 5 gives six slots, indices 0 to 5.
            Dim Arrtable(5) As String

            Arrtable(0) = My.Resources.resTabERP
            Arrtable(1) = My.Resources.resTabSociete
            Arrtable(2) = My.Resources.resTabCodiciel
            Arrtable(3) = My.Resources.resTabFormuleCodiciel
            Arrtable(4) = My.Resources.resTabParamModule
            Arrtable(5) = My.Resources.resINSERT_modif

            iBorneSup = Arrtable.GetUpperBound(0)

            For iCpt = 0 To iBorneSup

                If IsPimsSynchroCRM(Arrtable(iCpt)) = False Then
                    sTableSchema = _ErrorMsg
                    _oBag.AddTraceOut("Erreur lors de la vérification de la dernière synchronisation")
                    Return False
                End If
            Next

            Call MajDataBaseClient() 'Toujours pour le CRM

        End If

        Return True

    End Function

#Region "Test si CRM ou Mere"

    ''' <summary>
    ''' Takes the client's latest sync date and asks the server for matching rows. Each row's
    ''' dernier_jour_synchro is written to the client for its id_user. No table or no rows returns
    ''' True with nothing written, and the result of each update call is ignored.
    ''' </summary>
    Private Function DateSynchro_UpdateDNSynchro_User() As Boolean

        Dim datesynchroMere As Date
        Dim dr As DataRow

        datesynchroMere = ocrm.Get_Max_Date_dern_sync

        dsPurgeFromCRM = New DataSet
        If m_oReflexDbServeur.Fill_Liste_Date_dern_sync(dsPurgeFromCRM, datesynchroMere) = True Then
            If dsPurgeFromCRM.Tables.Count <> 0 Then
                If dsPurgeFromCRM.Tables(0).Rows.Count = 0 Then
                    Return True
                End If
            Else
                Return True
            End If
        Else
            _ErrorMsg = m_oReflexDbServeur.ErrorMsg
            Return False
        End If


        For Each dr In dsPurgeFromCRM.Tables(0).Rows
            ocrm.Update_Date_dern_synchro_User(CInt(dr("id_user")), CDate(dr("dernier_jour_synchro")))
        Next

        Return True

    End Function
#End Region


End Class
