' Reads and writes document headers and their bodies on the connection of a claDataBase, through
' one claDataObjectProvider. The constructor builds the header write adapter and the header select
' adapters at once, while the body adapter is built on the first body fill or update and then
' kept. Every public method first calls Init_Result, then runs one adapter or command. On failure
' it goes through RaiseError, which keeps the provider's message in ErrorMsg and raises a run-time
' error. Some queries are bound through adapter parameters; others splice the integer id straight
' into the SQL text.
Imports CalreVo.Data

Imports ReflexClient.Common

Partial Public Class claDataDoc

    ''' <summary>
    ''' Taken from the claDataBase passed to the constructor, so every adapter and command here runs
    ''' on that one shared connection.
    ''' </summary>
    Protected Connection As claDataConnection
    ''' <summary>
    ''' Factory for every adapter and command in this class; it is built on Connection, so it must
    ''' be created after Connection is set.
    ''' </summary>
    Private _oProvider As claDataObjectProvider
    Private _Adp_Write_Header As claDataAdapter
    Private _Adp_Write_Body As claDataAdapter
    Private _Adp_Select_Header_By_IdMemo As claDataAdapter
    Private _Adp_Select_Header As claDataAdapter
    Private _Adp_Select_Body As claDataAdapter
    Private _Adp_Select_Header1_By_IdDoc As claDataAdapter

    Private _DatabaseName As String
    ''' <summary>
    ''' Holds only the database name, and it is appended after the table name in the query built by
    ''' Fill_Liste_Id_Body_Manquant_Client.
    ''' </summary>
    Private _PostTransactionCommand As String
    Private _Id_Env As Integer
    Private _Id_Table As eSchemaTable
    Private _Result_Id As Integer
    Private _Result_Libelle As String
    Private _Result_Count As Integer
    ''' <summary>
    ''' Starts as an empty string, is cleared by Init_Result, and is filled by RaiseError just
    ''' before the error is raised.
    ''' </summary>
    Private _ErrorMsg As String = ""


    ''' <summary>
    ''' Order matters here: Connection is needed by the provider, and the provider is needed by both
    ''' adapter builders called at the end. p_Id_env and p_Id_Table are stored; _Id_Table later
    ''' filters both attachment list queries.
    ''' </summary>
    Public Sub New(ByVal p_Id_env As Integer, ByVal p_Id_Table As eSchemaTable, ByVal p_Base As claDataBase)
        Connection = p_Base.Connection
        _oProvider = New claDataObjectProvider(Connection)
        _Id_Env = p_Id_env
        _Id_Table = p_Id_Table
        _DatabaseName = Connection.DataBaseName
        ' Concatenating with "" turns a Nothing database name into an empty string instead of
        ' Nothing.
        _PostTransactionCommand = "" & _DatabaseName
        ' Only the header adapters are built here. _Adp_Write_Body stays Nothing until a body
        ' method needs it.
        CreateAdapterWriteDataHeader()
        CreateAdaptersSelectHeader()
    End Sub

    Public ReadOnly Property Result_Id() As Integer
        Get
            Return _Result_Id
        End Get
    End Property
    Public ReadOnly Property Result_Libelle() As String
        Get
            Return _Result_Libelle
        End Get
    End Property
    Public ReadOnly Property Result_Count() As Integer
        Get
            Return _Result_Count
        End Get
    End Property
    Public ReadOnly Property ErrorMsg() As String
        Get
            Return _ErrorMsg
        End Get
    End Property
    ''' <summary>
    ''' The message is the provider's text followed directly by the procedure name. Err.Raise then
    ''' throws, so the caller's Return False after this call does not run, and the error propagates
    ''' unless the caller traps it.
    ''' </summary>
    Private Sub RaiseError(ByVal pDataErrorMsg As String, ByVal pProcName As String)
        _ErrorMsg = pDataErrorMsg & "Error in procedure " & pProcName
        ' The error number is offset from vbObjectError, the range Visual Basic reserves for
        ' application-defined errors.
        Err.Raise(vbObjectError + 513, pProcName, _ErrorMsg)
    End Sub

    ''' <summary>
    ''' Clears the results and error text left by the previous call, so ErrorMsg only ever describes
    ''' the current operation.
    ''' </summary>
    Private Sub Init_Result()
        _Result_Id = 0
        _Result_Libelle = ""
        _Result_Count = 0
        _ErrorMsg = ""

    End Sub

    ''' <summary>
    ''' One adapter serves both reading a header by id (Fill_Detail_Doc_Header) and saving it back
    ''' (Update_Detail_Doc_Header). Because of this, a dataset it filled already has the columns its
    ''' write commands expect.
    ''' </summary>
    Private Sub CreateAdapterWriteDataHeader()

        _Adp_Write_Header = _oProvider.NewDataAdapter

        With _Adp_Write_Header

            .AddTableMappings(PRM_CAI_DOC)

            'Définition des paramètres de sélection
            .AddSelectParameter(PRM_ID_DOC, DOM_ID, eDataType.Integer, False)

            '1 - Requete Select
            .SelectText = _
                "SELECT " & _
                    PRM_ID_DOC & "," & _
                    PRM_PERI_YEAR & "," & _
                    PRM_BODY_MANQUANT_CLIENT & "," & _
                    PRM_DATE_UPDATE & "," & _
                    PRM_CALC_CUMUL_BODYID_DOC & "," & _
                    PRM_CALC_SUM_MONTANT_GLOBAL_DOC & "," & _
                    PRM_FLAG_DOC_DEFINITIF & _
                  " FROM " & TBL_CAI_DOC & _
                  " WHERE " & _
                      PRM_ID_DOC & " = @" & PRM_ID_DOC & _
                      " ORDER BY " & PRM_ID_DOC & " ASC"

            'Définition des paramètres d'écritures
            .AddWriteParameter(PRM_DATE_UPDATE, PRM_DATE_UPDATE, eDataType.Date, False)
            ' The period year, entity, third-party, payment and flag columns are supplied only on
            ' insert; on update only the date column registered just above is written.
            .AddInsertParameter(PRM_PERI_YEAR, PRM_PERI_YEAR, eDataType.Smallint, False)
            .AddInsertParameter(PRM_ID_DOC, DOM_ID, eDataType.Integer, False)
            .AddInsertParameter(PRM_NUM_ENTITE, PRM_NUM_ENTITE, eDataType.Integer, False)
            .AddInsertParameter(PRM_NUM_ENTITE_PART, PRM_NUM_ENTITE_PART, eDataType.Integer, False)
            .AddInsertParameter(PRM_NUM_TIERS, PRM_NUM_TIERS, eDataType.Integer, False)
            .AddInsertParameter(PRM_CALC_CUMUL_BODYID_DOC, PRM_CALC_CUMUL_BODYID_DOC, eDataType.Decimal, False)
            .AddInsertParameter(PRM_CALC_SUM_MONTANT_GLOBAL_DOC, PRM_CALC_SUM_MONTANT_GLOBAL_DOC, eDataType.Decimal, False)
            .AddInsertParameter(PRM_NUM_PAIE, PRM_NUM_PAIE, eDataType.Integer, False)
            .AddInsertParameter(PRM_BODY_MANQUANT_CLIENT, PRM_BODY_MANQUANT_CLIENT, eDataType.Boolean, False)
            .AddInsertParameter(PRM_NUM_BA, PRM_NUM_BA, eDataType.Integer, False)
            .AddInsertParameter(PRM_FLAG_DOC_DEFINITIF, PRM_FLAG_DOC_DEFINITIF, eDataType.Boolean, False)
            .AddInsertParameter(PRM_DATETRANS, PRM_DATETRANS, eDataType.Date, False)

            ' Updates target the single row whose id matches the row's id column.
            .AddWhereParameter(PRM_ID_DOC, DOM_ID, eDataType.Integer, False)

            ' Called after the select text and every parameter are registered, so the write
            ' commands are built from the complete set.
            .BuildWriteCommands()

        End With

    End Sub
    ''' <summary>
    ''' Called lazily by Fill_Detail_Doc_Body and Update_Detail_Doc_Body when _Adp_Write_Body is
    ''' still Nothing. The select wraps the usage column in ISNULL so a null reads as an empty
    ''' string under the same column name.
    ''' </summary>
    Private Sub CreateAdapterWriteDataBody()

        _Adp_Write_Body = _oProvider.NewDataAdapter

        With _Adp_Write_Body

            .AddTableMappings(PRM_CAI_BODY)

            'Définition des paramètres de sélection
            .AddSelectParameter(PRM_ID_DOC, DOM_ID, eDataType.Integer, False)

            '1 - Requete Select
            .SelectText = _
                "SELECT " & _
                    "ISNULL(" & PRM_USAGE & ",'') " & PRM_USAGE & "," & _
                    PRM_RUBEN1 & "," & _
                    PRM_RUBEN2 & "," & _
                    PRM_TVA_TAUX_NORMAL & "," & _
                    PRM_TVA_TAUX_INTERMEDIAIRE & "," & _
                    PRM_TVA_TAUX_REDUIT & "," & _
                    PRM_LIBELLE & "," & _
                    PRM_ID_DEVISE & _
                  " FROM " & TBL_CAI_BODY & _
                  " WHERE " & _
                      PRM_ID_DOC & " = @" & PRM_ID_DOC & _
                      " ORDER BY " & PRM_ID_DOC & " ASC"

            ' The body has insert parameters only, with no where parameter added, so the write
            ' commands built below come from these six columns.
            .AddInsertParameter(PRM_ID_DOC, DOM_ID, eDataType.Integer, False)
            .AddInsertParameter(PRM_LIBELLE, PRM_LIBELLE, eDataType.String, False)
            .AddInsertParameter(PRM_TVA_TAUX_NORMAL, PRM_TVA_TAUX_NORMAL, eDataType.Decimal, False)
            .AddInsertParameter(PRM_TVA_TAUX_INTERMEDIAIRE, PRM_TVA_TAUX_INTERMEDIAIRE, eDataType.Decimal, False)
            .AddInsertParameter(PRM_ID_BODY, PRM_ID_BODY, eDataType.Integer, False)
            .AddInsertParameter(PRM_USAGE, PRM_USAGE, eDataType.Integer, False)

            .BuildWriteCommands()

        End With

    End Sub

    ''' <summary>
    ''' Fills the header dataset for one document id through _Adp_Select_Header1_By_IdDoc. Select
    ''' Case True picks the first Case that evaluates to True, so a successful Fill returns True;
    ''' otherwise RaiseError is called.
    ''' </summary>
    Public Function Fill_Detail_Doc_Header1_Entite_ByIdDoc(ByVal ds As dsDocHeader1, ByVal p_id_doc As Integer) As Boolean
        Init_Result()

        With _Adp_Select_Header1_By_IdDoc
            .SelectParameters(PRM_ID_DOC) = p_id_doc
            Select Case True

                Case .Fill(ds)
                    Return True

                Case Else
                    Call RaiseError(.ErrorMsg, MTH_FILL_DETAIL_DOC_HEADER1_ENTITE)
                    Return False

            End Select
        End With

    End Function
    ''' <summary>
    ''' Same pattern as the method above, but filtered by memo id through
    ''' _Adp_Select_Header_By_IdMemo, so one call may return several headers.
    ''' </summary>
    Public Function Fill_Liste_Doc_Header_ByIdMemo(ByVal ds As dsDocHeader1, ByVal p_Id_Memo As Integer) As Boolean
        Init_Result()

        With _Adp_Select_Header_By_IdMemo
            .SelectParameters(PRM_ID_MEMO) = p_Id_Memo
            Select Case True

                Case .Fill(ds)
                    Return True

                Case Else
                    Call RaiseError(.ErrorMsg, MTH_FILL_LISTE_DOC_HEADER_BYIDMEMO)
                    Return False

            End Select
        End With

    End Function
    Public Function Fill_Detail_Doc_Header(ByRef ds As dsDocHeader0, ByVal p_id_doc As Integer) As Boolean
        Init_Result()


        ' The write adapter's select reads by id, so the filled dataset can later be passed to
        ' Update_Detail_Doc_Header unchanged.
        With _Adp_Write_Header
            .SelectParameters(PRM_ID_DOC) = p_id_doc
            Select Case True

                Case .Fill(ds)
                    Return True

                Case Else
                    Call RaiseError(.ErrorMsg, MTH_FILL_DETAIL_DOC_HEADER)
                    Return False

            End Select
        End With

    End Function

    ''' <summary>
    ''' Saves every pending change in ds.crmd_doc_header in one Update call. Rows added since the
    ''' fill are first given body_epure = False; modified and deleted rows are left as they are.
    ''' </summary>
    Public Function Update_Detail_Doc_Header(ByVal ds As dsDocHeader0) As Boolean

        Dim Row As dsDocHeader0.crmd_doc_headerRow
        Init_Result()

        For Each Row In ds.crmd_doc_header.Rows

            Select Case Row.RowState

                Case DataRowState.Added

                    ' Only new rows get this value before insert, so a header created on the
                    ' client always starts with body_epure False.
                    Row.body_epure = False

            End Select

        Next

        With _Adp_Write_Header
            Select Case True

                Case .Update(ds)
                    Return True

                Case Else
                    ' The procedure name passed on is the transaction label followed by the id of
                    ' the first header row. For example, a first row with id 42 gives the label
                    ' followed by "42".
                    Call RaiseError(.ErrorMsg, TRS_UPDATE_DOC_HEADER_BY_IDDOC & ds.crmd_doc_header(0).id_doc.ToString)
                    Return False

            End Select
        End With


    End Function

    Public Function Fill_Detail_Doc_Body(ByRef ds As dsDocBody0, ByVal p_id_doc As Integer) As Boolean
        Init_Result()

        'Les lignes de document n' étant pas partageable au niveau serveur,
        'le dataAdapter n 'est initialisé que la première fois
        If _Adp_Write_Body Is Nothing Then
            ' The adapter is created once and reused by every later body fill or update on this
            ' instance.
            Call CreateAdapterWriteDataBody()
        End If

        With _Adp_Write_Body
            .SelectParameters(PRM_ID_DOC) = p_id_doc
            If .Fill(ds) = False Then
                Call RaiseError(.ErrorMsg, MTH_FILL_DETAIL_DOC_BODY)
                Return False
            End If

            Return True

        End With

    End Function

    ''' <summary>
    ''' Writes the added body rows of ds through the same lazily built adapter used by
    ''' Fill_Detail_Doc_Body.
    ''' </summary>
    Public Function Update_Detail_Doc_Body(ByVal ds As dsDocBody0) As Boolean
        Init_Result()

        'Les lignes de document n' étant pas partageable au niveau serveur,
        'le dataAdapter n 'est initialisé que la première fois
        If _Adp_Write_Body Is Nothing Then
            Call CreateAdapterWriteDataBody()
        End If

        With _Adp_Write_Body
            If .Update(ds) = False Then
                Call RaiseError(.ErrorMsg, MTH_UPDATE_DETAIL_DOC_BODY)
                Return False
            End If

            Return True

        End With

    End Function
    ''' <summary>
    ''' Sets the date column of one header to p_Date. The date is formatted by the provider's
    ''' SQLvalue_DateTime and the id is spliced in as text, so id 42 ends the statement with
    ''' PRM_ID_DOC = 42.
    ''' </summary>
    Public Function Actualiser_Date_Consultation_Doc(ByVal p_id_Doc As Integer _
                                                , ByVal p_Date As Date) As Boolean

        Dim cmd As claDataCommand
        Init_Result()

        cmd = _oProvider.NewDataCommand

        'Remplissage de la commande
        cmd.CommandText = "UPDATE  " & TBL_CAI_DOC & " SET " & PRM_DATE_UPDATE & " = " & _oProvider.SQLvalue_DateTime(p_Date) & " WHERE " & PRM_ID_DOC & " = " & p_id_Doc

        ' ExecuteNonQuery reports success as a Boolean; on False the command's own error text is
        ' passed to RaiseError.
        If cmd.ExecuteNonQuery() = False Then
            Call RaiseError(cmd.ErrorMsg, MTH_ACTUALISER_DATE_CONSULTATION_DOC)
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Deletes only the header row. Its body rows stay until Delete_Doc_Body or
    ''' Delete_Doc_Bodys_Annules removes them.
    ''' </summary>
    Public Function Remove_Doc_Header(ByVal p_id_Doc As Integer) As Boolean
        Dim cmd As claDataCommand
        Init_Result()


        cmd = _oProvider.NewDataCommand

        'Remplissage de la commande
        cmd.CommandText = "DELETE FROM " & TBL_CAI_DOC & " WHERE " & PRM_ID_DOC & " = " & p_id_Doc.ToString

        If cmd.ExecuteNonQuery() = False Then
            Call RaiseError(cmd.ErrorMsg, MTH_REMOVE_DOC_HEADER)
            Return False
        End If

        Return True

    End Function
    ''' <summary>
    ''' Resets the missing-body flag of one header to 0 and leaves every other column as it is.
    ''' </summary>
    Public Function Epurer_Doc_Header(ByVal p_id_Doc As Integer) As Boolean

        Dim cmd As claDataCommand


        Init_Result()
        cmd = _oProvider.NewDataCommand

        'Remplissage de la commande
        cmd.CommandText = "UPDATE " & TBL_CAI_DOC & " SET " & PRM_BODY_MANQUANT_CLIENT & " = 0 " & " WHERE " & PRM_ID_DOC & " = " & p_id_Doc.ToString

        If cmd.ExecuteNonQuery() = False Then
            Call RaiseError(cmd.ErrorMsg, MTH_EPURER_DOC_HEADER)
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Picks the source table from p_Id_Table rather than the _Id_Table field. The enum's integer
    ''' value also becomes the id_entite filter, so CAI_DOC reads ids from TBL_CAI_DOC WHERE
    ''' id_entite equals CInt(eSchemaTable.CAI_DOC).
    ''' </summary>
    Public Function Fill_Liste_Id_Body_Manquant_Client(ByVal p_Id_Table As eSchemaTable, ByRef ds As dsDocHeader2) As Boolean

        Dim adp As claDataAdapter
        Dim sReqSql As String = ""
        Dim sIdDoc As String = "SELECT " & PRM_ID_DOC & " FROM "
        Init_Result()

        adp = _oProvider.NewFillAdapter

        Select Case p_Id_Table

            ' CRM_DOC and DOC_ENTITE both read from TBL_CRM_DOC_ENTITE; CRM_DOC writes its SELECT
            ' out in full instead of reusing sIdDoc.
            Case eSchemaTable.CRM_DOC
                sReqSql = "SELECT " & PRM_ID_DOC & " FROM " & TBL_CRM_DOC_ENTITE

            Case eSchemaTable.CAI_DOC
                sReqSql = sIdDoc & TBL_CAI_DOC

            Case eSchemaTable.DOC_MOTIF
                sReqSql = sIdDoc & TBL_DOC_MOTIF

            Case eSchemaTable.CRA_DOC
                sReqSql = sIdDoc & TBL_CRA_DOC

            Case eSchemaTable.DOC_QUOTATION
                sReqSql = sIdDoc & TBL_DOC_QUOTATION

            Case eSchemaTable.DOC_ENTITE
                sReqSql = sIdDoc & TBL_CRM_DOC_ENTITE

            ' Both RUBENES cases read from the same view; they differ only in the id_entite value
            ' added below.
            Case eSchemaTable.DOC_RUBENES1
                sReqSql = sIdDoc & TBL_DOC_RUBENES_VIEW

            Case eSchemaTable.DOC_RUBENES2
                sReqSql = sIdDoc & TBL_DOC_RUBENES_VIEW

            ' Any other table raises at once, so no query is built or run for it.
            Case Else
                Call RaiseError(DataEx.INVALID_TABLE_RUBENES, MTH_FILL_LISTE_ID_BODY_MANQUANT_CLIENT)

        End Select

        With adp

            .AddTableMappings(PRM_DOC_HEADER2)

            ' Built in this order: the chosen SELECT, then _PostTransactionCommand, then the
            ' id_entite filter, then an ORDER BY on the header id and then the body id.
            .SelectText = sReqSql & "" & _PostTransactionCommand & " WHERE id_entite = " & CInt(p_Id_Table) _
                & " ORDER BY " & TBL_CAI_DOC & "." & PRM_ID_DOC _
                & ", " & TBL_CAI_BODY & "." & PRM_ID_BODY

            Select Case True

                Case .Fill(ds)
                    Return True

                Case Else
                    Call RaiseError(.ErrorMsg, MTH_FILL_LISTE_ID_BODY_MANQUANT_CLIENT)
                    Return False

            End Select
        End With

    End Function

    ''' <summary>Les pièces jointes d'une fiche de la table du document (hors pièces des mémos).</summary>
    Public Function Fill_Liste_Doc_Header_Entite_ByCleTable(ByVal ds As dsDocHeader1, ByVal p_id_cle_table As Integer) As Boolean
        Init_Result()

        With _oProvider.NewFillAdapter
            .AddTableMappings(PRM_CAI_DOC)
            ' The LEFT JOINs keep documents that have no matching user or body row; a missing body
            ' gives taille_zip_body 0. The original size is divided by 1024 and returned as
            ' taille_ori_ko. ISNULL(h.id_memo, 0) = 0 treats a null memo and memo 0 alike as not
            ' attached to a memo.
            .SelectText = "SELECT h.id_doc, h.id_memo, h.nom_fichier, h.extension_doc, h.date_creation, h.id_user_creation," &
                " u.prenom + ' ' + u.nom AS lib_user_creation, h.taille_ori / 1024 AS taille_ori_ko, ISNULL(b.taille_zip, 0) AS taille_zip_body" &
                " FROM " & TBL_CAI_DOC & " h LEFT JOIN crmp_user u ON u.id_user = h.id_user_creation" &
                " LEFT JOIN " & TBL_CAI_BODY & " b ON b.id_doc = h.id_doc" &
                " WHERE h.id_table = @id_table AND h.id_cle_table = @id_cle_table AND ISNULL(h.id_memo, 0) = 0"
            .AddSelectParameter("@id_table", "id_table", eDataType.Smallint, False)
            .AddSelectParameter("@id_cle_table", "id_cle_table", eDataType.Integer, False)
            ' _Id_Table is converted to Short to match the Smallint parameter declared just above.
            .SelectParameters("@id_table") = CShort(_Id_Table)
            .SelectParameters("@id_cle_table") = p_id_cle_table

            If Not .Fill(ds) Then
                Call RaiseError(.ErrorMsg, "Fill_Liste_Doc_Header_Entite_ByCleTable")
                Return False
            End If
        End With

        Return True
    End Function

    ''' <summary>Les pièces jointes des mémos d'une fiche de la table du document.</summary>
    Public Function Fill_Liste_Doc_Header_Memo_ByCleTable(ByVal ds As dsMemo1, ByVal p_id_cle_table As Integer) As Boolean
        Init_Result()

        With _oProvider.NewFillAdapter
            .AddTableMappings(PRM_CAI_DOC)
            ' The INNER JOIN keeps only documents whose memo row exists. The table and key filters
            ' apply to the memo, not to the document header.
            .SelectText = "SELECT h.id_doc, h.id_memo, h.nom_fichier, ISNULL(b.taille_zip, 0) AS taille_zip_body" &
                " FROM " & TBL_CAI_DOC & " h INNER JOIN crmd_memo m ON m.id_memo = h.id_memo" &
                " LEFT JOIN " & TBL_CAI_BODY & " b ON b.id_doc = h.id_doc" &
                " WHERE m.id_table = @id_table AND m.id_cle_table = @id_cle_table"
            .AddSelectParameter("@id_table", "id_table", eDataType.Smallint, False)
            .AddSelectParameter("@id_cle_table", "id_cle_table", eDataType.Integer, False)
            ' Uses the same table filter as Fill_Liste_Doc_Header_Entite_ByCleTable, so the two
            ' lists together cover the plain and the memo attachments of one record.
            .SelectParameters("@id_table") = CShort(_Id_Table)
            .SelectParameters("@id_cle_table") = p_id_cle_table

            If Not .Fill(ds) Then
                Call RaiseError(.ErrorMsg, "Fill_Liste_Doc_Header_Memo_ByCleTable")
                Return False
            End If
        End With

        Return True
    End Function

    Public Function Delete_Doc_Body(ByVal p_id_Doc As Integer) As Boolean
        Init_Result()

        With _oProvider.NewDataCommand
            ' Unlike the other deletes, the id is bound through a parameter instead of spliced
            ' into the SQL text.
            .CommandText = "DELETE FROM " & TBL_CAI_BODY & " WHERE " & PRM_ID_DOC & " = @" & PRM_ID_DOC
            .AddParameter("@" & PRM_ID_DOC, PRM_ID_DOC, eDataType.Integer, False)
            .Parameters("@" & PRM_ID_DOC) = p_id_Doc

            If Not .ExecuteNonQuery() Then
                Call RaiseError(.ErrorMsg, "Delete_Doc_Body")
                Return False
            End If
        End With

        Return True
    End Function

    ''' <summary>Supprime les corps de document dont l'en-tête n'existe plus.</summary>
    Public Function Delete_Doc_Bodys_Annules() As Boolean
        Init_Result()

        With _oProvider.NewDataCommand
            ' Removes in one statement every body left behind after Remove_Doc_Header deleted its
            ' header row.
            .CommandText = "DELETE FROM " & TBL_CAI_BODY & " WHERE NOT EXISTS (SELECT 1 FROM " & TBL_CAI_DOC & " h WHERE h." & PRM_ID_DOC & " = " & TBL_CAI_BODY & "." & PRM_ID_DOC & ")"

            If Not .ExecuteNonQuery() Then
                Call RaiseError(.ErrorMsg, "Delete_Doc_Bodys_Annules")
                Return False
            End If
        End With

        Return True
    End Function

    ''' <summary>Les documents dont le corps manque dans la base (id_doc).</summary>
    Public Function Fill_Liste_Id_Body_Manquant_Serveur(ByVal ds As DataSet) As Boolean
        Init_Result()

        With _oProvider.NewFillAdapter
            .AddTableMappings(PRM_CAI_DOC)
            ' NOT EXISTS keeps headers with no body row at all, sorted by id. The ids go into the
            ' table mapped to PRM_CAI_DOC in the caller's dataset.
            .SelectText = "SELECT h.id_doc FROM " & TBL_CAI_DOC & " h WHERE NOT EXISTS (SELECT 1 FROM " & TBL_CAI_BODY & " b WHERE b.id_doc = h.id_doc) ORDER BY h.id_doc"

            If Not .Fill(ds) Then
                Call RaiseError(.ErrorMsg, "Fill_Liste_Id_Body_Manquant_Serveur")
                Return False
            End If
        End With

        Return True
    End Function

    ''' <summary>Les documents qui ont encore leur corps, avec sa taille compressée, les moins récemment consultés d'abord.</summary>
    Public Function Fill_Liste_Id_Body_Taille(ByVal ds As DataSet) As Boolean
        Init_Result()

        With _oProvider.NewFillAdapter
            .AddTableMappings(PRM_CAI_BODY)
            ' The INNER JOIN drops headers without a body. The sort puts the oldest consultation
            ' first, with creation date and then id breaking ties; under SQL Server's ascending
            ' order, a null consultation date sorts before any dated one.
            .SelectText = "SELECT h.id_doc, b.taille_zip FROM " & TBL_CAI_DOC & " h INNER JOIN " & TBL_CAI_BODY & " b ON b.id_doc = h.id_doc" &
                " ORDER BY h.date_consultation, h.date_creation, h.id_doc"

            If Not .Fill(ds) Then
                Call RaiseError(.ErrorMsg, "Fill_Liste_Id_Body_Taille")
                Return False
            End If
        End With

        Return True
    End Function


End Class
