' Records changes to database records in a modification journal, and turns journal entries back
' into readable table and column labels. On the write side, Trace_Add, the Trace_Update overloads,
' Trace_Logical_Remove, Trace_Logical_UnRemove and Extract_Changes all go through pr_Add. pr_Add
' builds a one-row crms_modif dataset and passes it to the data layer's Update_Liste_Modif. On the
' read side, Fill_Liste_Modif and Fill_Liste_ReferenceERP let the data layer fill a dataset, then
' add table names from the schema and column names from IdColumn_2_ColumnName, which caches them
' in instance fields. Numeric column ids come from the I_PROP_IDCOLONNE extended property of the
' typed dataset columns returned by Get_Dataset_ByIdTable. Failures leave a text in ErrorMsg, and
' the column lookups also show a message box.
Option Explicit On

Imports CalreVo.Kernel
Imports ReflexClient.Common

Partial Public Class claAppModif

    ' Couche data associée
    Private m_DataModif As DataLayer.claDataModif

    ' Msg erreur:
    Private _ErrorMsg As String = ""


#Region "New"

    ''' <summary>
    ''' Builds the data layer on the global oDataBase connection.
    ''' </summary>
    Public Sub New()
        m_DataModif = New DataLayer.claDataModif(oDataBase)
    End Sub

    ''' <summary>
    ''' Shares the database client of another application-layer object, so both work against the
    ''' same connection.
    ''' </summary>
    Public Sub New(ByVal p_Base As ClaAppLayer)
        m_DataModif = New DataLayer.claDataModif(p_Base.DataBaseClient)
    End Sub

    ''' <summary>
    ''' Assembly-internal entry that takes the data-layer database directly.
    ''' </summary>
    Friend Sub New(ByVal p_db As DataLayer.claDataBase)
        m_DataModif = New DataLayer.claDataModif(p_db)
    End Sub

#End Region

#Region "Propriétés"

    Public ReadOnly Property ErrorMsg() As String
        Get
            Return _ErrorMsg
        End Get
    End Property

#End Region

#Region "Gestion erreurs"

    ''' <summary>
    ''' Called at the start of pr_Add and Extract_Changes, so a True result always comes with an
    ''' empty ErrorMsg for those calls.
    ''' </summary>
    Private Sub ResetErrorMsg()
        _ErrorMsg = ""
    End Sub

    ''' <summary>
    ''' Shows the stored _ErrorMsg first and the given detail in parentheses on the next line, so
    ''' callers set _ErrorMsg before calling it; this opens a modal message box from the application
    ''' layer.
    ''' </summary>
    Private Sub DisplayErrorMsg(ByVal p_msg_erreur As String)
        MsgBox(_ErrorMsg & vbCrLf & "(" & _
                p_msg_erreur & ")")
    End Sub


#End Region

#Region "pr_Add"

    ''' <summary>
    ''' Enregistrer une modification (table, colonne, clé et nouvelle valeur : texte, entier ou date) dans le
    ''' journal des modifications à synchroniser.
    ''' </summary>
    Private Function pr_Add(ByVal p_id_table As eSchemaTable _
                            , ByVal p_id_column As Integer _
                            , ByVal p_id_cle_table As Integer _
                            , ByVal p_val_text As Object _
                            , ByVal p_val_entiere As Object _
                            , ByVal p_val_datetime As Object) As Boolean
        ' Clears the message first, so a failure reported below is the only text left in ErrorMsg.
        ResetErrorMsg()

        ' A fresh dataset per call holds exactly one new row; the data layer receives only this
        ' entry, never earlier ones.
        Dim ds As New Common.dsModif0
        Dim rw As Common.dsModif0.crms_modifRow = ds.crms_modif.Newcrms_modifRow
        rw.id_table = CInt(p_id_table)
        rw.id_colonne = p_id_column
        rw.id_cle_table = p_id_cle_table
        ' The timestamp is taken here, at journaling time, not from the changed record.
        rw.date_modif = DateTimeTools.NowInSeconds()
        ' The value columns are set through the untyped indexer so that Convert.DBNull can be
        ' stored. Each public caller passes a real value in at most one of the three columns, and
        ' Trace_Add passes none.
        rw("val_text") = p_val_text
        ' Booleans are stored as integers: True becomes 1 and False becomes 0. For example,
        ' Trace_Update(table, 5, 12, True) writes val_entiere = 1, and Trace_Logical_Remove writes
        ' 0.
        rw("val_entiere") = If(TypeOf p_val_entiere Is Boolean, CInt(If(CBool(p_val_entiere), 1, 0)), p_val_entiere)
        rw("val_datetime") = p_val_datetime
        ds.crms_modif.Addcrms_modifRow(rw)

        ' On failure the data layer's own message is copied up, so callers only need to read this
        ' class's ErrorMsg.
        If Not m_DataModif.Update_Liste_Modif(ds) Then
            _ErrorMsg = m_DataModif.ErrorMsg
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Enregistrer dans le journal des modifications chaque colonne changée des lignes modifiées de la table
    ''' p_NomTable du dataset (la première table si le dataset n'en a pas de ce nom), et les lignes ajoutées.
    ''' </summary>
    Public Function Extract_Changes(ByVal ds As DataSet _
                                    , ByVal p_id_table As eSchemaTable _
                                    , ByVal p_id_cle_table As Integer _
                                    , ByVal p_NomTable As String _
                                    , ByVal p_Complement As String) As Boolean
        ' Callers can rely on ErrorMsg being empty when this returns True.
        ResetErrorMsg()

        ' A missing or empty dataset counts as "nothing to record" and succeeds without writing
        ' anything.
        If ds Is Nothing OrElse ds.Tables.Count = 0 Then Return True
        ' Picks the named table when it exists. An empty name or an unknown name silently falls
        ' back to the first table.
        Dim l_Table As DataTable = If(Not String.IsNullOrEmpty(p_NomTable) AndAlso ds.Tables.Contains(p_NomTable), ds.Tables(p_NomTable), ds.Tables(0))

        For Each l_Row As DataRow In l_Table.Rows
            ' Only Added and Modified rows are journaled. Deleted, Unchanged and Detached rows are
            ' skipped without any entry.
            Select Case l_Row.RowState
                Case DataRowState.Added
                    ' Each added row writes one Trace_Add entry (column id 250). Every row is
                    ' recorded under the same p_id_cle_table given by the caller, not a key read
                    ' from the row.
                    If Not Trace_Add(p_id_table, p_id_cle_table) Then Return False
                Case DataRowState.Modified
                    ' The first failed journal write stops the loop and returns False. Entries
                    ' already written for earlier columns or rows stay in the journal.
                    For Each l_Col As DataColumn In l_Table.Columns
                        ' Compares the Original and Current versions and skips unchanged columns.
                        ' Object.Equals treats two DBNull values as equal, so a null left as null
                        ' is skipped too.
                        If Object.Equals(l_Row(l_Col, DataRowVersion.Original), l_Row(l_Col, DataRowVersion.Current)) Then Continue For
                        ' This lookup shows a message box on its own when the table has no
                        ' identified columns or the name is unknown.
                        Dim l_Id_Colonne As Integer = ColumnName_2_IdColumn(l_Table, l_Col.ColumnName)
                        ' Columns without a positive id cannot be journaled and are skipped. This
                        ' covers the -1 error result and a 0 from a missing extended property.
                        If l_Id_Colonne <= 0 Then Continue For
                        ' For a Modified row, the default indexer returns the Current version,
                        ' which is the new value to record.
                        Dim l_Valeur As Object = l_Row(l_Col)
                        Dim l_Ok As Boolean
                        ' A value changed to null writes an entry with all three value columns
                        ' null, the same shape as Trace_Add but with the real column id.
                        If IsDBNull(l_Valeur) Then
                            l_Ok = pr_Add(p_id_table, l_Id_Colonne, p_id_cle_table, Convert.DBNull, Convert.DBNull, Convert.DBNull)
                        ElseIf TypeOf l_Valeur Is Date Then
                            l_Ok = Trace_Update(p_id_table, l_Id_Colonne, p_id_cle_table, CDate(l_Valeur))
                        ElseIf TypeOf l_Valeur Is Boolean Then
                            l_Ok = Trace_Update(p_id_table, l_Id_Colonne, p_id_cle_table, CBool(l_Valeur))
                        ElseIf TypeOf l_Valeur Is Byte OrElse TypeOf l_Valeur Is Short OrElse TypeOf l_Valeur Is Integer Then
                            l_Ok = Trace_Update(p_id_table, l_Id_Colonne, p_id_cle_table, CInt(l_Valeur))
                        Else
                            ' Text conversion of the remaining types goes through
                            ' Convert.ToString, so the stored text follows the current culture's
                            ' formatting.
                            l_Ok = Trace_Update(p_id_table, l_Id_Colonne, p_id_cle_table, Convert.ToString(l_Valeur))
                        End If
                        ' Stops on the first failed write and leaves ErrorMsg as set by pr_Add.
                        If Not l_Ok Then Return False
                    Next
            End Select
        Next

        Return True
    End Function

#End Region

#Region "Trace_Update"

    ''' <summary>
    ''' Text overload: the value goes to val_text and both other value columns are null.
    ''' </summary>
    Public Function Trace_Update(ByVal p_id_table As eSchemaTable _
                                , ByVal p_id_column As Integer _
                                , ByVal p_id_cle_table As Integer _
                                , ByVal p_val As String) As Boolean
        Return pr_Add(p_id_table _
                      , p_id_column _
                      , p_id_cle_table _
                      , p_val _
                      , Convert.DBNull _
                      , Convert.DBNull _
                      )
    End Function

    ''' <summary>
    ''' Integer overload: the value goes to val_entiere.
    ''' </summary>
    Public Function Trace_Update(ByVal p_id_table As eSchemaTable _
                                , ByVal p_id_column As Integer _
                                , ByVal p_id_cle_table As Integer _
                                , ByVal p_val As Int32) As Boolean
        Return pr_Add(p_id_table _
                      , p_id_column _
                      , p_id_cle_table _
                      , Convert.DBNull _
                      , p_val _
                      , Convert.DBNull _
                      )
    End Function


    ''' <summary>
    ''' Boolean overload: it also fills val_entiere, where pr_Add stores 1 or 0.
    ''' </summary>
    Public Function Trace_Update(ByVal p_id_table As eSchemaTable _
                                 , ByVal p_id_column As Integer _
                                 , ByVal p_id_cle_table As Integer _
                                 , ByVal p_val As Boolean) As Boolean
        Return pr_Add(p_id_table _
                      , p_id_column _
                      , p_id_cle_table _
                      , Convert.DBNull _
                      , p_val _
                      , Convert.DBNull _
                      )
    End Function


    ''' <summary>
    ''' Date overload: the value goes to val_datetime.
    ''' </summary>
    Public Function Trace_Update(ByVal p_id_table As eSchemaTable _
                                   , ByVal p_id_column As Integer _
                                   , ByVal p_id_cle_table As Integer _
                                   , ByVal p_val As DateTime) As Boolean
        Return pr_Add(p_id_table _
                       , p_id_column _
                       , p_id_cle_table _
                       , Convert.DBNull _
                       , Convert.DBNull _
                       , p_val _
                       )
    End Function

#End Region

#Region "Trace Add"

    ''' <summary>
    ''' Logs a record creation under column id 250 with no value. IdColumn_2_ColumnName labels that
    ''' id "(ajout)", and Fill_Liste_Colonnes_Modif offers it as a filter.
    ''' </summary>
    Public Function Trace_Add(ByVal p_id_table As eSchemaTable _
                               , ByVal p_id_cle_table As Integer) As Boolean
        Return pr_Add(p_id_table _
                       , 250 _
                       , p_id_cle_table _
                      , Convert.DBNull _
                      , Convert.DBNull _
                      , Convert.DBNull _
                      )

    End Function

#End Region

#Region "Trace_Logical_Remove"


    ''' <summary>
    ''' Column id 200 with integer 0 in val_entiere. IdColumn_2_ColumnName has no special case for
    ''' 200, so it is looked up like an ordinary column id.
    ''' </summary>
    Public Function Trace_Logical_Remove(ByVal p_id_table As eSchemaTable _
                                         , ByVal p_id_cle_table As Integer) As Boolean
        Return pr_Add(p_id_table _
                            , 200 _
                            , p_id_cle_table _
                            , Convert.DBNull _
                            , False _
                            , Convert.DBNull _
                            )
    End Function


    ''' <summary>
    ''' Same column id 200 as Trace_Logical_Remove, but stores integer 1, so the two entries differ
    ''' only by their val_entiere value.
    ''' </summary>
    Public Function Trace_Logical_UnRemove(ByVal p_id_table As eSchemaTable _
                                           , ByVal p_id_cle_table As Integer) As Boolean
        Return pr_Add(p_id_table _
                            , 200 _
                            , p_id_cle_table _
                            , Convert.DBNull _
                            , True _
                            , Convert.DBNull _
                            )

    End Function

#End Region

    ''' <summary>
    ''' Cache of resolved column names, keyed by table id * 1000 + column id. It lives as long as
    ''' this object and is never cleared, so a name found once is reused.
    ''' </summary>
    Private m_IdColumn_2_ColumnName_dico As New Dictionary(Of Int32, String)
    ''' <summary>
    ''' Id of the table whose dataset is loaded in m_Dataset. It starts at -1 so the first lookup
    ''' always loads one, and it is reset to 0 while a new table is being loaded.
    ''' </summary>
    Private m_id_table As Int32 = -1
    Private m_lib_table As String = ""
    Private m_Dataset As DataSet


#Region "ColumnName_2_IdColumn"


    ''' <summary>
    ''' Returns the I_PROP_IDCOLONNE id of the named column, or -1 with a message box on failure. A
    ''' matching column without the property gives 0, not -1, and shows no message.
    ''' </summary>
    Public Function ColumnName_2_IdColumn(ByVal p_table As DataTable, _
                                          ByVal p_ColumnName As String _
                                            ) As Int32
        Dim id_column As Int32 = -1
        Dim columnname As String

        ' Although the message speaks of a column, this checks for a null table.
        If p_table Is Nothing Then
            _ErrorMsg = "erreur colonne nulle."
            DisplayErrorMsg("Erreur colonne.")
            Return -1
        End If


        ' First pass: checks that the table has at least one positive id before searching by name,
        ' so a table that was never identified gives a clear error.
        Dim found As Boolean = False

        For Each oCol As DataColumn In p_table.Columns

            ' CType of a missing property (Nothing) gives 0, so columns without the property never
            ' count as identified.
            id_column = CType(oCol.ExtendedProperties(DmColonne.I_PROP_IDCOLONNE), Int32)
            If id_column > 0 Then
                found = True
                Exit For
            End If

        Next

        If found = False Then
            _ErrorMsg = "ERREUR : La table " & p_table.TableName & " n'a pas de colonnes ID identifiées."
            DisplayErrorMsg("Erreur colonne.")
            Return -1
        End If

        ' The name match ignores case: "Nom_Societe" and "NOM_SOCIETE" find the same column. A
        ' null p_ColumnName makes ToUpper throw.
        columnname = p_ColumnName.ToUpper
        id_column = -1

        For Each oCol As DataColumn In p_table.Columns

            Select Case oCol.ColumnName.ToUpper

                Case columnname
                    ' The first column whose name matches wins. Its id is taken as stored and may
                    ' be 0 when the property is absent.
                    id_column = CType(oCol.ExtendedProperties(DmColonne.I_PROP_IDCOLONNE), Int32)
                    Exit For

            End Select

        Next

        ' Only "no column of that name" counts as an error here. The message goes to _ErrorMsg and
        ' the box is shown before -1 is returned.
        If id_column = -1 Then
            _ErrorMsg = "Table " & p_table.TableName & " : l’ID de la colonne " & columnname & " n’a pas été trouvé"
            DisplayErrorMsg("Erreur colonne.")
        End If

        Return id_column

    End Function


#End Region


    ''' <summary>
    ''' IdColumn_2_ColumnName : retrouver le nom court de la colonne à partir de l'id 
    ''' </summary>
    Public Function IdColumn_2_ColumnName(ByVal p_Id_Table As Int32, _
                                          ByVal p_Id_Column As Byte) As String

        Dim retval As String

        ' Ids are grouped by range. 250 to 253 get localized labels, 0, 201 to 249, 254 and 255
        ' get a plain placeholder, and 1 to 200 are looked up in the table's dataset. None of the
        ' fixed ranges touch the cache.
        Select Case p_Id_Column

            Case 250
                Return Loc.GetText(Asy.IdRes, "rCommun", "message_modification", New String() {}) & " (ajout)"

            Case 251
                Return Loc.GetText(Asy.IdRes, "rCommun", "message_modification", New String() {}) & " (modification multiple)"

            Case 252
                Return Loc.GetText(Asy.IdRes, "rCommun", "message_modification", New String() {}) & " (suppression)"

            Case 253
                Return Loc.GetText(Asy.IdRes, "rCommun", "message_modification", New String() {}) & " (restauration)"

            ' Ids with no column behind them come back as "id colonne {n}" and skip any dataset or
            ' cache access.
            Case 0, 201 To 249, 254, 255
                Return "id colonne {" & p_Id_Column & "}"


            Case Else
                Dim lib_column As String = String.Empty
                ' Example: table 3, column 17 gives key 3017. Column ids here are at most 200,
                ' below 1000, so two pairs never share a key.
                Dim dico_id As Int32 = (p_Id_Table * 1000) + p_Id_Column

                If m_IdColumn_2_ColumnName_dico.TryGetValue(dico_id, lib_column) = False Then

                    '--------------------------------------
                    ' Memo : on met dans des variables
                    ' locales pour éviter d'appeler
                    ' des props à chaque accès.
                    ' (perfs)
                    Dim ocol As DataColumn
                    Dim oTable As DataTable

                    ' A dataset is reloaded only when the table changes. Consecutive lookups for
                    ' the same table reuse m_Dataset and m_lib_table.
                    If m_id_table <> p_Id_Table Then

                        ' Resets the remembered table before loading, so that any early return
                        ' below forces a full reload on the next call instead of reusing a
                        ' half-set state.
                        m_id_table = 0

                        ' Builds a new typed dataset each time the table changes. An unknown table
                        ' yields an empty DataSet, which the next test catches.
                        m_Dataset = Get_Dataset_ByIdTable(CType(p_Id_Table, eSchemaTable))

                        ' Si fichier xml non maj, et qu'il n'y a pas de dataset associé
                        ' => sortie immédiate
                        If m_Dataset.Tables.Count = 0 Then
                            retval = "id colonne {" & p_Id_Column & "}"
                            Return retval
                        End If

                        ' The schema gives the table name under which the typed dataset is
                        ' searched.
                        Dim l_TableDicoName As String = oDataBase.Schema.Get_NomTable(p_Id_Table)

                        ' Error results below return an empty string and are not cached, so the
                        ' same lookup is retried and reported again on a later call.
                        If m_Dataset.Tables.Contains(l_TableDicoName) = False Then

                            ' Si fichier xml non maj, et que la table n'est pas dans le schema
                            ' (on n'affiche pas l'id de la colonne en cours
                            ' si cette dernière est inconnue)
                            _ErrorMsg = "ERREUR : La table " & l_TableDicoName & " n'est pas dans le schéma de contrôle."
                            DisplayErrorMsg("Erreur")
                            retval = ""
                            Return retval

                        Else
                            m_lib_table = l_TableDicoName
                        End If

                        ' Dico modif
                        Dim bColFound As Boolean = False
                        ' Same check as in ColumnName_2_IdColumn: the table must have at least one
                        ' positive column id before any id can be resolved.
                        oTable = m_Dataset.Tables(l_TableDicoName)

                        For Each ocol In oTable.Columns

                            If CInt(ocol.ExtendedProperties(DmColonne.I_PROP_IDCOLONNE)) > 0 Then

                                bColFound = True
                                Exit For

                            End If
                        Next ocol

                        ' Si fichier xml non maj, et que la table n'a pas de colonnes 
                        'IDCOLONNE (erreur cache, modification table non synchronisée)
                        ' (on n'affiche pas l'id de la colonne en cours
                        ' si cette dernière est inconnue)
                        If bColFound = False Then
                            _ErrorMsg = "ERREUR : La table " & oTable.TableName & " n'est pas dans le schéma de contrôle."
                            DisplayErrorMsg("Erreur")
                            retval = ""
                            Return retval
                        End If

                        ' Remembered only after every check has passed, so the Else branch below
                        ' always finds a dataset whose table is named m_lib_table.
                        m_id_table = p_Id_Table

                    Else
                        ' Same table as the previous call: reuse the dataset and table name kept
                        ' from that load.
                        oTable = m_Dataset.Tables(m_lib_table)
                    End If

                    ' The search compares the stored property with the Byte id. A missing property
                    ' reads as 0, which can never match, since ids 0 and above 200 were handled
                    ' earlier.
                    lib_column = String.Empty

                    For Each ocol In oTable.Columns

                        If CInt(ocol.ExtendedProperties(DmColonne.I_PROP_IDCOLONNE)) = p_Id_Column Then

                            lib_column = ocol.ColumnName
                            Exit For

                        End If

                    Next ocol


                    ' An id the dataset does not know still gets the placeholder text, and that
                    ' placeholder is cached like a real name.
                    If String.IsNullOrEmpty(lib_column) = True Then

                        ' Si fichier xml non maj, et que la colonne n'a pas sa propriété 
                        '"IDCOLONNE" (erreur cache, modification colonne non synchronisée)
                        lib_column = "id colonne {" & p_Id_Column & "}"

                    End If

                    ' Add is safe here because this code runs only after TryGetValue missed this
                    ' key.
                    m_IdColumn_2_ColumnName_dico.Add(dico_id, lib_column)

                End If

                retval = lib_column

        End Select

        Return retval

    End Function


    ''' <summary>
    ''' Get_Dataset_ByIdTable : renvoie le dataset de la table donnée
    ''' en paramètre
    ''' </summary>
    Public Function Get_Dataset_ByIdTable(ByVal p_id_table As eSchemaTable) As DataSet

        ' Each call returns a new typed dataset with IdentifyColumns run on the requested table.
        ' Callers read the I_PROP_IDCOLONNE extended property of that table's columns.
        Select Case p_id_table
            Case eSchemaTable.crmd_societe
                Dim oDs As New Common.dsSociete0
                oDs.crmd_societe.IdentifyColumns()
                Return oDs

            Case eSchemaTable.crmd_contact
                Dim oDs As New Common.dsContact0
                oDs.crmd_contact.IdentifyColumns()
                Return oDs

            Case eSchemaTable.crmd_etablissement
                Dim oDs As New Common.dsEtablissement0
                oDs.crmd_etablissement.IdentifyColumns()
                Return oDs

            Case eSchemaTable.crmd_groupe
                Dim oDs As New Common.dsGroupe0
                oDs.crmd_groupe.IdentifyColumns()
                Return oDs

            Case eSchemaTable.crmd_filiale
                Dim oDs As New Common.dsFiliale0
                oDs.crmd_filiale.IdentifyColumns()
                Return oDs

            Case eSchemaTable.crmd_opport_info
                Dim oDs As New Common.dsOpport0
                oDs.crmd_opport_info.IdentifyColumns()
                Return oDs

            Case eSchemaTable.crmd_opport_etape
                Dim oDs As New Common.dsOpportEtape0
                oDs.crmd_opport_etape.IdentifyColumns()
                Return oDs

            Case eSchemaTable.crmd_opport_prod
                Dim oDs As New Common.dsOpportProd0
                oDs.crmd_opport_prod.IdentifyColumns()
                Return oDs

            Case eSchemaTable.crmd_opport_part
                Dim oDs As New Common.dsOpportPart0
                oDs.crmd_opport_part.IdentifyColumns()
                Return oDs

            Case eSchemaTable.crmd_opport_conc
                Dim oDs As New Common.dsOpportConc0
                oDs.crmd_opport_conc.IdentifyColumns()
                Return oDs

            Case eSchemaTable.crmd_memo
                Dim oDs As New Common.dsMemo0
                oDs.crmd_memo.IdentifyColumns()
                Return oDs

            Case eSchemaTable.crmd_meta_data
                Dim oDs As New Common.dsMetaData0
                oDs.crmd_meta_data.IdentifyColumns()
                Return oDs

            Case eSchemaTable.crmd_doc_header
                Dim oDs As New Common.dsDocHeader0
                oDs.crmd_doc_header.IdentifyColumns()
                Return oDs

            Case eSchemaTable.crmd_xmldoc
                Dim oDs As New Common.dsXmldoc0
                oDs.crmd_xmldoc.IdentifyColumns()
                Return oDs

            ' xmldoc_part shares the dsXmldoc0 dataset with xmldoc. Only the requested table has
            ' IdentifyColumns called, so the other table in the set is not prepared here.
            Case eSchemaTable.crmd_xmldoc_part
                Dim oDs As New Common.dsXmldoc0
                oDs.crmd_xmldoc_part.IdentifyColumns()
                Return oDs

            Case eSchemaTable.crmd_rdv
                Dim oDs As New Common.dsRdv0
                oDs.crmd_rdv.IdentifyColumns()
                Return oDs

            ' Like xmldoc_part, rdv_particip comes from dsRdv0, with only the participant table
            ' prepared.
            Case eSchemaTable.crmd_rdv_particip
                Dim oDs As New Common.dsRdv0
                oDs.crmd_rdv_particip.IdentifyColumns()
                Return oDs

            Case eSchemaTable.crmd_absence
                Dim oDs As New Common.dsAbsence0
                oDs.crmd_absence.IdentifyColumns()
                Return oDs

            Case eSchemaTable.crmd_annonce
                Dim oDs As New Common.dsAnnonce0
                oDs.crmd_annonce.IdentifyColumns()
                Return oDs

            Case eSchemaTable.crmd_tache
                Dim oDs As New Common.dsTache0
                oDs.crmd_tache.IdentifyColumns()
                Return oDs

            ' Any other table gets an empty DataSet. Callers test Tables.Count = 0 to detect this
            ' and return a placeholder or exit, instead of raising an error.
            Case Else
                Return New DataSet

        End Select
    End Function


    ''' <summary>
    ''' Fill_Liste_Tables_Modif dans un dataTable
    ''' </summary>
    ''' <param name="dt">table à remplir</param>
    Public Sub Fill_Liste_Tables_Modif(ByRef dt As DataTable)

        Dim dr As DataRow


        ' Clear removes rows but not columns. dt must not already have these two columns, because
        ' Columns.Add throws on a duplicate name.
        dt.Clear()

        With dt
            ' The id column is a Byte, so every listed table id has to fit in 0 to 255.
            .Columns.Add(DmColonne.I_FLD_ID_TABLE, GetType(Byte))
            .Columns.Add(DmColonne.S_FLD_LIB_TABLE, GetType(String))

            ' Id 0 is the "all tables" choice. Fill_Liste_Colonnes_Modif treats table 0 as having
            ' no specific columns.
            dr = .NewRow()
            dr(DmColonne.I_FLD_ID_TABLE) = 0
            dr(DmColonne.S_FLD_LIB_TABLE) = Loc.GetText(Asy.IdRes, "rCommun", "message_toutes_tables", New String() {})
            .Rows.Add(dr)

            dr = .NewRow()
            dr(DmColonne.I_FLD_ID_TABLE) = eSchemaTable.crmd_societe
            .Rows.Add(dr)

            dr = .NewRow()
            dr(DmColonne.I_FLD_ID_TABLE) = eSchemaTable.crmd_contact
            .Rows.Add(dr)

            dr = .NewRow()
            dr(DmColonne.I_FLD_ID_TABLE) = eSchemaTable.crmd_etablissement
            .Rows.Add(dr)

            dr = .NewRow()
            dr(DmColonne.I_FLD_ID_TABLE) = eSchemaTable.crmd_groupe
            .Rows.Add(dr)

            dr = .NewRow()
            dr(DmColonne.I_FLD_ID_TABLE) = eSchemaTable.crmd_filiale
            .Rows.Add(dr)

            dr = .NewRow()
            dr(DmColonne.I_FLD_ID_TABLE) = eSchemaTable.crmd_opport_info
            .Rows.Add(dr)

            dr = .NewRow()
            dr(DmColonne.I_FLD_ID_TABLE) = eSchemaTable.crmd_opport_etape
            .Rows.Add(dr)

            dr = .NewRow()
            dr(DmColonne.I_FLD_ID_TABLE) = eSchemaTable.crmd_opport_prod
            .Rows.Add(dr)

            dr = .NewRow()
            dr(DmColonne.I_FLD_ID_TABLE) = eSchemaTable.crmd_opport_part
            .Rows.Add(dr)

            dr = .NewRow()
            dr(DmColonne.I_FLD_ID_TABLE) = eSchemaTable.crmd_opport_conc
            .Rows.Add(dr)

            dr = .NewRow()
            dr(DmColonne.I_FLD_ID_TABLE) = eSchemaTable.crmd_memo
            .Rows.Add(dr)

            dr = .NewRow()
            dr(DmColonne.I_FLD_ID_TABLE) = eSchemaTable.crmd_meta_data
            .Rows.Add(dr)

            dr = .NewRow()
            dr(DmColonne.I_FLD_ID_TABLE) = eSchemaTable.crmd_doc_header
            .Rows.Add(dr)

            dr = .NewRow()
            dr(DmColonne.I_FLD_ID_TABLE) = eSchemaTable.crmd_xmldoc
            .Rows.Add(dr)

            dr = .NewRow()
            dr(DmColonne.I_FLD_ID_TABLE) = eSchemaTable.crmd_xmldoc_part
            .Rows.Add(dr)

            dr = .NewRow()
            dr(DmColonne.I_FLD_ID_TABLE) = eSchemaTable.crmd_rdv
            .Rows.Add(dr)

            dr = .NewRow()
            dr(DmColonne.I_FLD_ID_TABLE) = eSchemaTable.crmd_rdv_particip
            .Rows.Add(dr)
        End With

        ' Table names are filled in a second pass from the schema for every row except row 0,
        ' which keeps its localized label.
        For Each dr In dt.Rows
            If dr(DmColonne.I_FLD_ID_TABLE) > 0 Then
                dr(DmColonne.S_FLD_LIB_TABLE) = oDataBase.Schema.Get_NomTable(dr(DmColonne.I_FLD_ID_TABLE))
            End If
        Next

    End Sub


    ''' <summary>
    ''' Fill_Liste_Colonnes_Modif dans un dataTable
    ''' </summary>
    ''' <param name="dt_liste">table à remplir</param>
    ''' <param name="p_id_table">table dont on liste les colonnes</param>
    Public Sub Fill_Liste_Colonnes_Modif(ByVal dt_liste As DataTable, _
                                         ByVal p_id_table As eSchemaTable)

        Dim dr As DataRow
        Dim ds As DataSet


        ' Same precondition as Fill_Liste_Tables_Modif: dt_liste must not already have these
        ' columns.
        dt_liste.Clear()

        With dt_liste
            .Columns.Add(DmColonne.I_FLD_ID_COLONNE, GetType(Byte))
            .Columns.Add(DmColonne.S_FLD_LIB_COLONNE, GetType(String))
        End With

        dr = dt_liste.NewRow()
        dr(DmColonne.I_FLD_ID_COLONNE) = 0
        dr(DmColonne.S_FLD_LIB_COLONNE) = Loc.GetText(Asy.IdRes, "rCommun", "message_toutes_colonnes", New String() {})
        dt_liste.Rows.Add(dr)

        Select Case p_id_table
            ' For "all tables" (0), only the "all columns" row is listed.
            Case 0

            Case Else

                ' The creation entries written by Trace_Add use column id 250, so they can be
                ' chosen as a filter value.
                dr = dt_liste.NewRow()
                dr(DmColonne.I_FLD_ID_COLONNE) = 250
                dr(DmColonne.S_FLD_LIB_COLONNE) = "(" & Loc.GetText(Asy.IdRes, "rCommun", "message_ajout", New String() {}) & ")"
                dt_liste.Rows.Add(dr)

                ' With an empty dataset (an unlisted table), the list keeps only the "all columns"
                ' and "(ajout)" rows.
                ds = Get_Dataset_ByIdTable(p_id_table)

                If ds.Tables.Count = 0 Then

                    ' mode controle leger : pas d'accès au dataset associé, on ne lève pas d'erreur
                    Exit Sub

                End If

                ' The table is looked up by the enum member's name (for example "crmd_societe"),
                ' so the typed dataset table must carry exactly that name.
                Dim oTable As DataTable = ds.Tables(p_id_table.ToString)

                For Each colonne As DataColumn In oTable.Columns
                    ' Only columns with a positive id are offered, the same ids that
                    ' Extract_Changes can journal.
                    Dim l_id_column As Int32 = CType(colonne.ExtendedProperties(DmColonne.I_PROP_IDCOLONNE), Int32)
                    If l_id_column > 0 Then
                        dr = dt_liste.NewRow()
                        dr(DmColonne.I_FLD_ID_COLONNE) = l_id_column
                        dr(DmColonne.S_FLD_LIB_COLONNE) = colonne.ColumnName
                        dt_liste.Rows.Add(dr)
                    End If
                Next

        End Select

    End Sub

    ''' <summary>
    ''' Remplit la liste des modifications.
    ''' </summary>
    Public Sub Fill_Liste_Modif(ByVal ds As Common.dsModif2 _
                                  , ByVal p_id_table As Int32 _
                                  , ByVal p_id_colonne As Int32 _
                                  , ByVal p_id_cle_table As Int32 _
                                  )

        ' Clears old rows first, so the dataset holds only the result of this query.
        ds.Clear()
        ' The data layer fills both crms_modif_e and crms_modif_d with the filter values as given.
        ' The ids of 0 that the list builders offer as "all" choices are passed on unchanged.
        m_DataModif.Fill_Liste_Modif(ds, p_id_table, p_id_colonne, p_id_cle_table)
        ' lib_table is not stored in the journal; it is computed here from the schema for display.
        For Each drE As Common.dsModif2.crms_modif_eRow In ds.crms_modif_e.Rows
            drE.lib_table = oDataBase.Schema.Get_NomTable(drE.id_table)
        Next

        For Each drD As Common.dsModif2.crms_modif_dRow In ds.crms_modif_d.Rows
            ' Column names resolve through the cache, so many detail rows for the same table load
            ' its dataset only once.
            drD.lib_colonne = IdColumn_2_ColumnName(drD.id_table, drD.id_colonne)
            ' Text takes priority over integer and integer over date, the order in which pr_Add
            ' fills at most one column per entry. Only the first line of a text is shown, and a
            ' Boolean entry shows as "1" or "0".
            If drD.Isval_textNull = False Then
                drD.val_avant = StringTools.Get_1stLine(drD.val_text, True)
            ElseIf drD.Isval_entiereNull = False Then
                drD.val_avant = drD.val_entiere.ToString
            ElseIf drD.Isval_datetimeNull = False Then
                drD.val_avant = drD.val_datetime.ToString(ModifConst.S_FMT_DATETIME)
            Else
                drD.Setval_avantNull()
            End If
        Next

        ' AcceptChanges marks the computed labels as unchanged, so they do not look like pending
        ' edits if the dataset is saved later.
        ds.AcceptChanges()
    End Sub

    ''' <summary>
    ''' Libellé de la clé d'un enregistrement modifié : colonne clé de sa table et valeur ("id_societe = 12").
    ''' </summary>
    Public Function Get_TableIdValue(ByVal p_id_cle_table As Int32, ByVal p_id_table As Int32) As String
        ' Passed to Get_PrimaryKeyTable and not used afterward.
        Dim l_Avec_Id_Env As Boolean
        Dim l_Schema As Common.claSchemaBase = oDataBase.Schema
        ' A table missing from the schema gives just the number, for example "12", instead of
        ' "id_societe = 12".
        If Not l_Schema.Tables.ContainsKey(CType(p_id_table, eSchemaTable)) Then Return p_id_cle_table.ToString
        Return l_Schema.Get_PrimaryKeyTable(CType(p_id_table, eSchemaTable), l_Avec_Id_Env) & " = " & p_id_cle_table.ToString
    End Function

#Region "Fill_Liste_ReferenceERP"

    ''' <summary>
    ''' Remplit la liste des références ERP.
    ''' </summary>
    Public Sub Fill_Liste_ReferenceERP(ByVal ds As Common.dsReferenceERP1)

        ' Same pattern as Fill_Liste_Modif: clear the dataset, let the data layer fill it, then
        ' add display labels.
        ds.Clear()
        m_DataModif.Fill_Liste_ReferenceERP(ds)

        ' lib_table and lib_colonne are derived here for each row, the column name through the
        ' shared cache.
        For Each drE As Common.dsReferenceERP1.crms_reference_erpRow In ds.crms_reference_erp.Rows
            drE.lib_table = oDataBase.Schema.Get_NomTable(drE.id_table)
            drE.lib_colonne = IdColumn_2_ColumnName(drE.id_table, drE.id_colonne)
        Next

        ' Keeps the computed labels from being seen as row changes.
        ds.AcceptChanges()

    End Sub

#End Region
    

#Region "Est_En_Attente_Synchronisation"
    ''' <summary>
    ''' Est_En_Attente_Synchronisation : la donnée est elle marquée
    ''' en mode à resynchroniser
    ''' </summary>
    Public Function Est_En_Attente_Synchronisation(ByVal p_id_table As eSchemaTable _
                                                   , ByVal p_id_cle_table As Int32 _
                                                   , ByVal p_id_column As Int32 _
                                                   ) As Boolean

        ' The data layer looks for a journal entry matching the table, key and column. Any id
        ' above 0 means an entry exists, and 0 or less means none.
        Dim l_id_modif As Long = m_DataModif.GetId_Modif(CType(p_id_table, Int32), p_id_cle_table, p_id_column)

        If l_id_modif > 0 Then

            Return True

        Else

            Return False

        End If

    End Function

#End Region


End Class
