' Reads and writes one named table at a time through the CalreVo data layer, on top of
' claDataAccess, whose environment id, object provider and result fields it shares.
' Initialiser_Adapter_Liste must run first: it stores the table name and first column and builds
' the class-wide adapter's select, insert, delete and write commands from the DataSet's first
' table. Ajouter_Orderby_Adapter_Liste, Fill_Liste and Update_Liste then reuse that same adapter.
' The other methods stand alone and create their own adapter or command on each call. Several of
' them resolve the key and label columns through claSchemaBase, from a table name or an
' eSchemaTable value.
Imports ReflexClient.Common
Imports CalreVo.Kernel

''' <summary>
''' classe permettant d'accéder à une table en SELECT ou ECRITURE
''' </summary>
''' <remarks></remarks>
Public Class claDataGenerique
    Inherits claDataAccess

    ''' <summary>
    ''' Schema catalogue for this instance, queried both by table name (String) and by eSchemaTable
    ''' value.
    ''' </summary>
    Private _oSchemaBase As New claSchemaBase
    ''' <summary>
    ''' Stays Nothing until Initialiser_Adapter_Liste assigns it, so Ajouter_Orderby_Adapter_Liste,
    ''' Fill_Liste and Update_Liste need that call first.
    ''' </summary>
    Private da As CalreVo.Data.claDataAdapter
    ''' <summary>
    ''' Fill_Liste and Update_Liste compare ds.Tables(0).TableName with this, so the DataSet's first
    ''' table must carry the name given to Initialiser_Adapter_Liste.
    ''' </summary>
    Private _NomTable As String = ""
    ''' <summary>
    ''' Holds the first column of the DataSet's first table, treated as the key; stays empty when
    ''' that DataSet has no tables.
    ''' </summary>
    Private _NomColonneCle As String = ""

    ''' <summary>Permettre de lire les enregistrement système VM avec Me.eDelete différent de 0</summary>
    Private _VoirAnnules As Boolean = False

    ''' <summary>
    ''' Initialise une classe de lecture / écriture
    ''' </summary>
    ''' <param name="p_Id_env">identifant de l'environnement du système</param>
    ''' <param name="p_Base">accès base de données</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal p_Id_env As Integer, ByVal p_Base As claDataBase)
        MyBase.New(p_Id_env, p_Base)
    End Sub

    ''' <summary>
    ''' Permettre de lire les enregistrement système VM avec Me.eDelete différent de 0
    ''' </summary>
    Public Property VoirAnnules As Boolean
        Get
            Return _VoirAnnules
        End Get
        Set(value As Boolean)
            _VoirAnnules = value
        End Set
    End Property

    ''' <summary>
    ''' Initilialise l'adapter pour un nom de table
    ''' </summary>
    Public Sub Initialiser_Adapter_Liste(ByVal ds As DataSet, ByVal p_nom_table As String)

        Dim dt As System.Data.DataTable
        Dim dv As System.Data.DataColumn
        Dim ar(1) As System.Data.DataColumn
        Dim bAjoutOrderBy As Boolean

        bAjoutOrderBy = True
        Dim blnRQ_Where_Ajoutee As Boolean = False
        ' A new adapter replaces any earlier one and the table name and key are reset, so calling
        ' this again switches the instance to another table.
        da = _oDataObjectProvider.NewDataAdapter
        _NomTable = p_nom_table
        _NomColonneCle = ""

        With da
            .SelectText = TextLookup.hd("", 62535) + p_nom_table
            .AddTableMappings(p_nom_table)
            ' With no table there is nothing to build from: the adapter keeps only its select text
            ' and table mapping, and BuildWriteCommands is never reached.
            If ds.Tables.Count = 0 Then
                Exit Sub
            End If
            dt = ds.Tables(0)
            For Each dv In dt.Columns()
                ' Only the first column takes this branch: it gets insert, where and delete
                ' parameters, and Continue For keeps it out of the write parameters added below.
                If bAjoutOrderBy Then
                    bAjoutOrderBy = False
                    _NomColonneCle = dv.ColumnName
                    .AddInsertParameter(TextLookup.hd("", 58583) + dv.ColumnName, dv.ColumnName, CalreVo.Data.claDataObjectProvider.Get_eDataType_DataColumn(dv), False)
                    .AddWhereParameter(TextLookup.hd("", 58583) + dv.ColumnName, dv.ColumnName, CalreVo.Data.claDataObjectProvider.Get_eDataType_DataColumn(dv), False)
                    .DeleteText = TextLookup.hd("", 60948) + p_nom_table + TextLookup.hd("", 60416) + dv.ColumnName + TextLookup.hd("", 58479) + dv.ColumnName
                    .AddDeleteParameter(TextLookup.hd("", 58583) + dv.ColumnName, dv.ColumnName, CalreVo.Data.claDataObjectProvider.Get_eDataType_DataColumn(dv), False)
                    ' For table names starting with either of two looked-up prefixes, the first
                    ' column is also made unique and set as the DataTable's primary key.
                    If p_nom_table.StartsWith(TextLookup.hd("", 59190)) OrElse p_nom_table.StartsWith(TextLookup.hd("", 62045)) Then
                        dv.Unique = True
                        ar(0) = dv
                        ds.Tables(0).PrimaryKey = ar
                    End If
                    Continue For
                End If

                ' The column name is lowercased before the comparison, and the branch only applies
                ' when _Id_env is 0 or more. blnRQ_Where_Ajoutee picks one joining text for the
                ' first added condition and another for each later one.
                If dv.ColumnName.ToLower = TextLookup.hd("", 58269) AndAlso _Id_env >= 0 Then
                    If blnRQ_Where_Ajoutee Then
                        .SelectText = .SelectText + TextLookup.hd("", 63288)
                    Else
                        .SelectText = .SelectText + TextLookup.hd("", 60416)
                        blnRQ_Where_Ajoutee = True
                    End If
                    .SelectText = .SelectText + " WHERE " + _NomColonneCle + ".ID_Env=" & _Id_env & ")"
                    ' This column gets an insert parameter only, so updates never write it.
                    .AddInsertParameter(TextLookup.hd("", 58919), TextLookup.hd("", 58269), CalreVo.Data.eDataType.Integer, False)

                ElseIf dv.ColumnName.ToLower = TextLookup.hd("", 61797) AndAlso Not _VoirAnnules Then

                    If blnRQ_Where_Ajoutee Then
                        .SelectText = .SelectText + TextLookup.hd("", 63288)
                    Else
                        .SelectText = .SelectText + TextLookup.hd("", 60416)
                        blnRQ_Where_Ajoutee = True
                    End If
                    ' VoirAnnules is read only here, while the adapter is built, so it must be set
                    ' before Initialiser_Adapter_Liste to change which rows the select returns.
                    .SelectText = .SelectText + TextLookup.hd("", 59502)

                    ' The column is still written, as Smallint, whatever VoirAnnules holds; only
                    ' the select filter depends on it.
                    .AddWriteParameter(TextLookup.hd("", 57350), TextLookup.hd("", 61797), CalreVo.Data.eDataType.Smallint, False)

                Else
                    ' Every remaining column is a write parameter whose type comes from
                    ' Get_eDataType_DataColumn.
                    .AddWriteParameter(TextLookup.hd("", 58583) + dv.ColumnName, dv.ColumnName, CalreVo.Data.claDataObjectProvider.Get_eDataType_DataColumn(dv), False)
                End If

            Next
            ' Runs once, after every column has registered its parameters.
            .BuildWriteCommands()
        End With
    End Sub


    ''' <summary>
    ''' Appends a looked-up text and the first column whose lowercased name starts with
    ''' p_nom_colonne. p_nom_colonne is not lowercased, so "code" matches a column "Code_Client" but
    ''' "Code" matches nothing. Without a match the select is unchanged. Call it after
    ''' Initialiser_Adapter_Liste and before Fill_Liste.
    ''' </summary>
    Public Sub Ajouter_Orderby_Adapter_Liste(ByVal ds As DataSet, ByVal p_nom_colonne As String)

        Dim dt As System.Data.DataTable
        Dim dv As System.Data.DataColumn

        With da
            If ds.Tables.Count = 0 Then
                Exit Sub
            End If
            dt = ds.Tables(0)
            For Each dv In dt.Columns()
                If dv.ColumnName.ToLower.StartsWith(p_nom_colonne) Then
                    .SelectText = .SelectText + TextLookup.hd("", 63167) + dv.ColumnName
                    Exit For
                End If
            Next
        End With

    End Sub

    ''' <summary>
    ''' Checks run in order (null DataSet, no table, table name not equal to _NomTable), each
    ''' reported through f_Throw_Error; the fill then goes through the shared adapter.
    ''' </summary>
    Public Sub Fill_Liste(ByVal ds As DataSet)

        If ds Is Nothing Then
            f_Throw_Error(TextLookup.hd("", 59887), "", TextLookup.hd("", 60366), "")
        ElseIf ds.Tables.Count = 0 Then
            f_Throw_Error(TextLookup.hd("", 63086), "", TextLookup.hd("", 60366), "")
        ElseIf ds.Tables(0).TableName <> _NomTable Then
            f_Throw_Error(TextLookup.hd("", 58165), "", TextLookup.hd("", 60366), "")
        End If
        With da
            ' A failed fill is reported with the adapter's own ErrorMsg.
            If Not .Fill(ds) Then
                f_Throw_Error(.ErrorMsg, "", TextLookup.hd("", 60366), "")
            End If
        End With

    End Sub

    ''' <summary>
    ''' Runs the same checks as Fill_Liste but reports them through f_Catch_Error and returns False,
    ''' so callers must test the result. True comes only after the shared adapter's Update succeeds.
    ''' </summary>
    Public Function Update_Liste(ByVal ds As DataSet) As Boolean

        If ds Is Nothing Then
            f_Catch_Error(TextLookup.hd("", 60060), "", TextLookup.hd("", 61367), "")
            Return False
        End If
        If ds.Tables.Count = 0 Then
            f_Catch_Error(TextLookup.hd("", 62370), "", TextLookup.hd("", 61367), "")
            Return False
        End If
        If ds.Tables(0).TableName <> _NomTable Then
            f_Catch_Error(TextLookup.hd("", 61185), "", TextLookup.hd("", 61367), "")
            Return False
        End If

        With da
            If Not .Update(ds) Then
                f_Catch_Error(.ErrorMsg, "", TextLookup.hd("", 61367), "")
                Return False
            End If
        End With

        Return True
    End Function


    ''' <summary>
    ''' The select joins looked-up texts with the table name, the key column name and _Id_env. It
    ''' uses its own fill adapter, not the shared one, so no write commands exist for this fill. A
    ''' failure report carries the select text plus the table and key names.
    ''' </summary>
    Public Sub Fill_Liste_Rapide_avec_Env(ByVal ds As DataSet, ByVal p_nom_table As String, ByVal p_nom_cle As String)

        With _oDataObjectProvider.NewFillAdapter
            .SelectText = TextLookup.hd("", 58665) & p_nom_table & TextLookup.hd("", 61540) & p_nom_cle & TextLookup.hd("", 62144) & _Id_env & TextLookup.hd("", 60561)
            .AddTableMappings(p_nom_table)
            If Not .Fill(ds) Then
                f_Throw_Error(.ErrorMsg, .SelectText, TextLookup.hd("", 63106), p_nom_table & TextLookup.hd("", 58870) & p_nom_cle)
            End If
        End With

    End Sub


    ''' <summary>
    ''' Same pattern without any environment value, using a fresh data adapter; a failure report
    ''' carries the select text and table name.
    ''' </summary>
    Public Sub Fill_Liste_Rapide_sans_Env(ByVal ds As DataSet, ByVal p_nom_table As String)

        With _oDataObjectProvider.NewDataAdapter
            .SelectText = TextLookup.hd("", 60853) & p_nom_table & TextLookup.hd("", 62646)
            .AddTableMappings(p_nom_table)
            If Not .Fill(ds) Then
                f_Throw_Error(.ErrorMsg, .SelectText, TextLookup.hd("", 63462), p_nom_table)
            End If
        End With

    End Sub

    ''' <summary>
    ''' Selects the schema's key and label columns. An _Id_env condition is added when Cle_AvecIdEnv
    ''' is set, and p_Filtre is appended unchanged when non-empty. The result is ordered on the
    ''' label column.
    ''' </summary>
    Public Sub Fill_Liste_CodeLibelle(ByVal ds As DataSet, ByVal p_nom_table As String, ByVal p_Filtre As String)

        f_Raz_Result()
        With _oDataObjectProvider.NewFillAdapter
            Dim eSchema As claSchemaTable = _oSchemaBase.Find_Schema(p_nom_table)
            If eSchema Is Nothing Then
                f_Throw_Error(TextLookup.hd("", 60398) + p_nom_table & TextLookup.hd("", 60689), "", TextLookup.hd("", 58241), p_nom_table)
            End If
            .SelectText = TextLookup.hd("", 59652) + eSchema.Col_Cle & TextLookup.hd("", 57640) & eSchema.Col_Libelle & TextLookup.hd("", 62896) & p_nom_table & TextLookup.hd("", 58372) & eSchema.Col_Cle & TextLookup.hd("", 62447)
            If eSchema.Cle_AvecIdEnv Then
                .SelectText = .SelectText + TextLookup.hd("", 61494) + _Id_env.ToString
            End If
            If Not String.IsNullOrEmpty(p_Filtre) Then
                .SelectText = .SelectText + TextLookup.hd("", 60054) + p_Filtre
            End If
            .SelectText = .SelectText + TextLookup.hd("", 57692) + eSchema.Col_Libelle
            .AddTableMappings(p_nom_table)
            If Not .Fill(ds) Then
                f_Throw_Error(.ErrorMsg, .SelectText, TextLookup.hd("", 58241), p_nom_table)
            End If
        End With

    End Sub

    ''' <summary>
    ''' The label is left in _Result_Libelle, which is assigned String.Empty when the command fails
    ''' and is not assigned here when no row is found.
    ''' </summary>
    Public Function Get_Libelle(ByVal p_code As String, ByVal p_nom_table As String, ByVal p_Filtre As String) As String

        Dim eSchema As claSchemaTable

        f_Raz_Result()

        With _oDataObjectProvider.NewDataCommand
            eSchema = _oSchemaBase.Find_Schema(p_nom_table)
            If eSchema Is Nothing Then
                f_Throw_Error(TextLookup.hd("", 63569) & p_nom_table & TextLookup.hd("", 58805), "", TextLookup.hd("", 60037), p_nom_table)
            End If
            ' p_code is passed through SQLvalue_String unless the key column name starts with a
            ' looked-up prefix; in that case the code goes into the command text unchanged.
            If Not eSchema.Col_Cle.StartsWith(TextLookup.hd("", 60447)) Then
                p_code = _oDataObjectProvider.SQLvalue_String(p_code)
            End If
            .CommandText = TextLookup.hd("", 58624) + eSchema.Col_Libelle & TextLookup.hd("", 60114) + p_nom_table & TextLookup.hd("", 59110) + eSchema.Col_Cle & TextLookup.hd("", 60323) + p_code
            If Not String.IsNullOrEmpty(p_Filtre) Then
                .CommandText = .CommandText + TextLookup.hd("", 62927) + p_Filtre
            End If
            If Not .ExecuteScalar Then
                _Result_Libelle = String.Empty
                f_Catch_Error(.ErrorMsg, .CommandText, TextLookup.hd("", 60037), p_code)
                Return False
            End If
            If .NotFound Then
                Return True
            End If
            _Result_Libelle = .Result
            Return True
        End With
    End Function

    ''' <summary>
    ''' The scalar result is stored in _Result_Count; a not-found result returns True without
    ''' assigning it.
    ''' </summary>
    Public Function Count_NbEnr_Table(ByVal p_nom_table As String) As Boolean

        f_Raz_Result()
        With _oDataObjectProvider.NewDataCommand()
            .CommandText = TextLookup.hd("", 63078) + p_nom_table
            If Not .ExecuteScalar Then
                f_Catch_Error(.ErrorMsg, .CommandText, TextLookup.hd("", 61469), p_nom_table)
                Return False
            End If
            If .NotFound Then
                Return True
            End If
            _Result_Count = .Result
            Return True
        End With
    End Function

    ''' <summary>
    ''' Runs p_requete exactly as given. Failure, no row and DBNull all return Nothing, so the
    ''' return value alone cannot tell them apart; only failure goes to f_Catch_Error.
    ''' </summary>
    Public Function ExecuteScalar(ByVal p_requete As String) As Object

        f_Raz_Result()

        With _oDataObjectProvider.NewDataCommand
            .CommandText = p_requete
            If Not .ExecuteScalar Then
                f_Catch_Error(.ErrorMsg, .CommandText, TextLookup.hd("", 57552), p_requete)
                Return Nothing
            End If
            If .NotFound Then
                Return Nothing
            End If
            If IsDBNull(.Result) Then
                Return Nothing
            End If
            Return .Result
        End With

    End Function


    ''' <summary>
    ''' Stamps the row with the current time from DateTimeTools.NowInSeconds, formatted by
    ''' SQLvalue_DateTime.
    ''' </summary>
    Public Sub Update_Date_consultation(ByVal p_Id_table As eSchemaTable, ByVal p_Id_cle As Integer)

        Dim lstr_Date As String
        lstr_Date = _oDataObjectProvider.SQLvalue_DateTime(DateTimeTools.NowInSeconds())

        Update_Date_consultation(p_Id_table, p_Id_cle, lstr_Date)

    End Sub

    ''' <summary>
    ''' Same update as Update_Date_consultation, but the value written is Constantes.ctDATE_MAX
    ''' instead of the current time.
    ''' </summary>
    Public Sub Update_Date_consultation_Marquer_Lu(ByVal p_Id_table As eSchemaTable, ByVal p_Id_cle As Integer)

        Dim lstr_Date As String
        lstr_Date = _oDataObjectProvider.SQLvalue_DateTime(Constantes.ctDATE_MAX)

        Update_Date_consultation(p_Id_table, p_Id_cle, lstr_Date)

    End Sub

    ''' <summary>
    ''' Shared worker for both public overloads. The looked-up template receives {0} the table name,
    ''' {1} the formatted date, {2} the key column and {3} the key value. A failure report carries
    ''' the table name and key.
    ''' </summary>
    Private Sub Update_Date_consultation(p_Id_table As eSchemaTable, p_Id_cle As Integer, p_lstr_Date As String)
        Dim eSchema As claSchemaTable
        Dim ocmd As CalreVo.Data.claDataCommand = _oDataObjectProvider.NewDataCommand()
        f_Raz_Result()
        eSchema = _oSchemaBase.Find_Schema(p_Id_table)
        ocmd.CommandText = String.Format(TextLookup.hd("", 63673), eSchema.Nom_Table, p_lstr_Date, eSchema.Col_Cle, p_Id_cle.ToString)
        If Not ocmd.ExecuteNonQuery() Then
            f_Throw_Error(ocmd.ErrorMsg, ocmd.CommandText, TextLookup.hd("", 63014), eSchema.Nom_Table & TextLookup.hd("", 58386) & p_Id_cle.ToString)
        End If
    End Sub

    ''' <summary>
    ''' Mets à jour la date de visibilité de reconstruction client
    ''' </summary>
    Public Sub Update_Date_visibilite_Reconstruction_Client(ByVal p_Id_table As eSchemaTable)
        Dim eSchema As claSchemaTable
        Dim lstr_Date As String
        Dim ocmd As CalreVo.Data.claDataCommand = _oDataObjectProvider.NewDataCommand()
        f_Raz_Result()
        eSchema = _oSchemaBase.Find_Schema(p_Id_table)
        lstr_Date = _oDataObjectProvider.SQLvalue_DateTime(DateTimeTools.NowInSeconds())
        ocmd.CommandText = String.Format(TextLookup.hd("", 61306), eSchema.Nom_Table, lstr_Date, lstr_Date)
        If Not ocmd.ExecuteNonQuery() Then
            f_Throw_Error(ocmd.ErrorMsg, ocmd.CommandText, TextLookup.hd("", 59464), eSchema.Nom_Table)
        End If
    End Sub

    ''' <summary>
    ''' The flag is formatted with SQLvalue_Boolean and passed in the same four-argument layout as
    ''' Update_Date_consultation: table, value, key column, key value.
    ''' </summary>
    Public Sub Update_Favori(ByVal p_Id_table As eSchemaTable, ByVal p_Id_cle As Integer, ByVal p_Favori As Boolean)
        Dim eSchema As claSchemaTable
        Dim lstr_sqlValue As String
        Dim ocmd As CalreVo.Data.claDataCommand = _oDataObjectProvider.NewDataCommand()
        f_Raz_Result()
        eSchema = _oSchemaBase.Find_Schema(p_Id_table)
        lstr_sqlValue = _oDataObjectProvider.SQLvalue_Boolean(p_Favori)
        ocmd.CommandText = String.Format(TextLookup.hd("", 61520), eSchema.Nom_Table, lstr_sqlValue, eSchema.Col_Cle, p_Id_cle.ToString)
        If Not ocmd.ExecuteNonQuery() Then
            f_Throw_Error(ocmd.ErrorMsg, ocmd.CommandText, TextLookup.hd("", 59131), eSchema.Nom_Table & TextLookup.hd("", 63002) & p_Id_cle.ToString)
        End If
    End Sub

End Class
