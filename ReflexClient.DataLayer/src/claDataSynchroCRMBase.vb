' Computes and records integrity figures (row count, key checksum sum, whole-row checksum sum) for
' a client table, and prepares readers, commands and adapters that list keys, test whether a key
' exists, and load and write back rows during synchronisation. Table names and key columns come
' from the schema object held in _oSchema_CRM. Each Init_Adapter_Generique_* call replaces the
' shared _oAdapter_Synchro, which Fill_Liste_Generique and Update_Liste_Generique then use, so an
' Init call must come first. DataObjectProvider must be assigned before any method runs, because
' every reader, command and adapter is created through it. A session region also numbers sessions,
' writes session detail rows and reads the server date.
#Region "Imports"

Imports CalreVo.Data
Imports CalreVo.Kernel
Imports ReflexClient.Common

#End Region

Public Class claDataSynchroCRMBase
    Inherits claDataAccess

#Region "Declarations des variables de classe"
    ''' <summary>
    ''' Schema lookup that turns an eSchemaTable value into a table description (Nom_Table, Col_Cle,
    ''' Domaine, Id_Table and related flags) used to build every statement below.
    ''' </summary>
    Private _oSchema_CRM As New ReflexClient.Common.claSchemaBase

    ''' <summary>
    ''' Results of the last Calculer_CheckSum_Integrite call, in the same order as the SELECT
    ''' columns; they are reset to 0 at the start of each call and stay 0 when the query returns no
    ''' row.
    ''' </summary>
    Private _Integrite_Count As Integer
    Private _Integrite_Sum_1 As Integer
    Private _Integrite_Sum_2 As Integer

    ''' <summary>
    ''' Adapter shared by the Init_Adapter_Generique_* methods and by Fill_Liste_Generique and
    ''' Update_Liste_Generique; each Init call overwrites it.
    ''' </summary>
    Private _oAdapter_Synchro As claDataAdapter
    ''' <summary>
    ''' Set only by Get_Next_Id_Session and exposed read-only through Id_Session.
    ''' </summary>
    Private _Id_Session As Integer
#End Region

#Region "Constructeur"
    Sub New(p_Cnx As claDataConnection)
        MyBase.New(0, p_Cnx)
    End Sub
#End Region

#Region "Proprietes"

    ''' <summary>
    ''' Wraps the inherited provider field; it must be set before calling any method that creates a
    ''' reader, command or adapter, otherwise those calls dereference Nothing.
    ''' </summary>
    Public Property DataObjectProvider As claDataObjectProvider
        Get
            Return _oDataObjectProvider
        End Get
        Set(value As claDataObjectProvider)
            _oDataObjectProvider = value
        End Set
    End Property

    Public ReadOnly Property Integrite_Count As Integer
        Get
            Return _Integrite_Count
        End Get
    End Property

    Public ReadOnly Property Integrite_Sum_1 As Integer
        Get
            Return _Integrite_Sum_1
        End Get
    End Property

    Public ReadOnly Property Integrite_Sum_2 As Integer
        Get
            Return _Integrite_Sum_2
        End Get
    End Property

    Public ReadOnly Property Id_Session As Integer
        Get
            Return _Id_Session
        End Get
    End Property

#End Region

#Region "SynchroCentrale"

    ''' <summary>
    ''' Builds a single aggregate query giving the key count, the sum of key checksums and the sum
    ''' of whole-row checksums, runs it, and stores the three values in the Integrite_* fields.
    ''' Returns True after a successful run, including when no row comes back; on a failed execution
    ''' it reports through f_Catch_Error and returns the default False.
    ''' </summary>
    Public Function Calculer_CheckSum_Integrite(p_id_table As eSchemaTable, p_id_base As Short, p_id_env_unique As Short) As Boolean

        Dim ls_WhereClause As String = String.Empty

        Dim lo_DataReader As claDataReader
        Dim lo_DataReader_Integrite As claDataReader
        Dim lo_Integrite As claDataReader

        Dim lo_Table_Client As claSchemaTable

        Dim lb_Result As Boolean

        Dim lo_Engine As eDataEngine

        '--> Raz du resultat de la methode d'acces aux données
        Me.f_Raz_Result()

        '==> Initialisation 
        _Integrite_Count = 0
        ' All three figures are cleared before any query runs, so a caller never reads values left
        ' over from an earlier table.
        _Integrite_Sum_1 = 0
        _Integrite_Sum_2 = 0

        '==> On charge la config de l'enregistrement dans la table client
        lo_Table_Client = Me._oSchema_CRM.Tables(p_id_table)

        ' A single reader object is created here; lo_DataReader_Integrite and lo_Integrite below
        ' are only other references to this same instance.
        lo_DataReader = Me._oDataObjectProvider.NewDataReader()

        lo_DataReader_Integrite = lo_DataReader

        lo_Engine = Me._oCnx.DataEngine

        ' The SQL Server branch uses BINARY_CHECKSUM(*) over the unaliased table, while the other
        ' branch aliases the table as "a" so that joined tables can be appended and the aggregates
        ' still point at the client table's columns.
        If lo_Engine = eDataEngine.SQLServer Then

            lo_DataReader_Integrite.CommandText = "SELECT COUNT(" & lo_Table_Client.Col_Cle & "), " _
                                & "SUM(" + "CHECKSUM(" & lo_Table_Client.Col_Cle & "))," _
                                       & "SUM(BINARY_CHECKSUM(*)) FROM " & lo_Table_Client.Nom_Table

            '==> Calcul de la clause WHERE par tranche de clé
            If p_id_base <> -1 Then

                ' A p_id_base of -1 means the whole table; any other value keeps keys at or above
                ' it, e.g. p_id_base 3 adds "Col_Cle >= 3". In this branch no environment filter
                ' is applied.
                CalreVo.Kernel.SqlTools.addAnd(ls_WhereClause, lo_Table_Client.Col_Cle & " >= " & p_id_base)

            End If

        Else

            lo_DataReader_Integrite.CommandText = "SELECT COUNT(a." & lo_Table_Client.Col_Cle & "), " _
                                & "SUM(" + "CHECKSUM(a." & lo_Table_Client.Col_Cle & "))," _
                                       & "SUM(CHECKSUM(a.*)) FROM " & lo_Table_Client.Nom_Table & " a"

            '==> Calcul de la clause WHERE par tranche de clé
            If p_id_base <> -1 Then

                CalreVo.Kernel.SqlTools.addAnd(ls_WhereClause, lo_Table_Client.Col_Cle & " >= " & p_id_base)

            End If

            ' The environment restriction applies only when an environment is given (value above
            ' 0) and the table's Domaine is 0.
            If p_id_env_unique > 0 Then

                If lo_Table_Client.Domaine = 0 Then

                    Select Case lo_Table_Client.Id_Table

                        ' The invoice detail table is filtered through joins: the helper fills
                        ' both a FROM fragment and a WHERE fragment for the environment.
                        Case eSchemaTable.T_FACTURE_DETAIL_FAC

                            Dim ls_FROM As String = String.Empty
                            Dim ls_WHERE As String = String.Empty

                            claDataMeta_VB.Construire_SQL_Join_All_Tables(ls_FROM, ls_WHERE, p_id_env_unique)

                            CalreVo.Kernel.SqlTools.addAnd(ls_WhereClause, ls_WHERE)

                            ' The join text is appended right after the aliased table name, before
                            ' the WHERE clause is added below, so the FROM part stays complete.
                            lo_DataReader_Integrite.CommandText &= ls_FROM

                        Case Else

                            CalreVo.Kernel.SqlTools.addAnd(ls_WhereClause, "" & p_id_env_unique & " IN (SELECT a.)")

                    End Select

                End If

            End If

        End If

        ' A WHERE clause is added only when one of the branches above produced a condition;
        ' otherwise the aggregates cover every row.
        If Not String.IsNullOrWhiteSpace(ls_WhereClause) Then

            lo_DataReader_Integrite.CommandText &= " WHERE " & ls_WhereClause

        End If

        ' The statement is recorded before execution so that it is still available in _LastRequest
        ' if execution fails.
        Me._LastRequest = lo_DataReader_Integrite.CommandText

        lo_DataReader_Integrite = Nothing

        lo_Integrite = lo_DataReader

        If Not lo_Integrite.ExecuteReader() Then

            lo_Integrite.Close()

            Me.f_Catch_Error(lo_Integrite.ErrorMsg, lo_Integrite.CommandText, "Calculer_CheckSum_Integrite", "")

            lb_Result = False

            ' lb_Result is always False at this point, so any failed execution leaves the function
            ' here with its default False return value.
            If Not lb_Result Then

                Exit Function

            End If

        End If

        If lo_Integrite.HasRows Then

            lo_Integrite.Read()

            ' Indexes 0 to 2 follow the SELECT order (count, key checksum sum, row checksum sum)
            ' and are read as 32-bit integers.
            _Integrite_Count = lo_Integrite.GetInt32(0)
            _Integrite_Sum_1 = lo_Integrite.GetInt32(1)
            _Integrite_Sum_2 = lo_Integrite.GetInt32(2)

            lo_Integrite.Close()

        End If

        lo_Integrite = Nothing

        lb_Result = True

        Calculer_CheckSum_Integrite = lb_Result

        Exit Function

    End Function

    ''' Lecteur des clés d'une table : toutes, ou à partir de la tranche de clés d'une base (p_id_base), pour l'environnement unique
    Public Function Get_Datareader_Liste_Cles(p_id_table As eSchemaTable, p_id_base As Short, p_id_env_unique As Short) As claDataReader

        ' The reader is only prepared, not executed; the caller runs it and iterates keys in
        ' ascending order. Filters are combined with addAnd and passed as parameters.
        Dim lo_Table As claSchemaTable = Me._oSchema_CRM.Tables(p_id_table)
        Dim lo_DataReader As claDataReader = Me._oDataObjectProvider.NewDataReader()
        Dim ls_Where As String = String.Empty

        Me.f_Raz_Result()

        If p_id_base <> -1 Then CalreVo.Kernel.SqlTools.addAnd(ls_Where, lo_Table.Col_Cle & " >= @id_base")
        ' The environment filter depends only on Cle_AvecIdEnv, so p_id_env_unique is bound even
        ' when it is 0 or negative.
        If lo_Table.Cle_AvecIdEnv Then CalreVo.Kernel.SqlTools.addAnd(ls_Where, "id_env = @id_env")

        lo_DataReader.CommandText = "SELECT " & lo_Table.Col_Cle & " FROM " & lo_Table.Nom_Table
        If Not String.IsNullOrWhiteSpace(ls_Where) Then lo_DataReader.CommandText &= " WHERE " & ls_Where
        lo_DataReader.CommandText &= " ORDER BY " & lo_Table.Col_Cle

        ' Parameters are declared under the same conditions that added their placeholders, so the
        ' parameter list always matches the placeholders in the text.
        If p_id_base <> -1 Then
            lo_DataReader.AddParameter("@id_base", lo_Table.Col_Cle, eDataType.Integer, False)
            lo_DataReader.Parameters("@id_base") = p_id_base
        End If
        If lo_Table.Cle_AvecIdEnv Then
            lo_DataReader.AddParameter("@id_env", "id_env", eDataType.Smallint, False)
            lo_DataReader.Parameters("@id_env") = p_id_env_unique
        End If

        Return lo_DataReader

    End Function

    ''' <summary>
    ''' Returns an unexecuted command that counts rows whose key equals the parameter, so it can be
    ''' prepared once and reused: the caller assigns the key value to parameter "k" for each test,
    ''' and a count of 0 means the key is absent.
    ''' </summary>
    Public Function Get_Datacommand_Existence_Cle(p_id_table As eSchemaTable) As claDataCommand

        Dim lo_Table_Client As claSchemaTable

        Dim lo_DataCommand As claDataCommand

        '--> Raz du resultat de la methode d'acces aux données
        Me.f_Raz_Result()

        lo_Table_Client = Me._oSchema_CRM.Tables(p_id_table)

        lo_DataCommand = Me._oDataObjectProvider.NewDataCommand()

        lo_DataCommand.CommandText = "SELECT COUNT(*) FROM " & lo_Table_Client.Nom_Table _
                                    & " WHERE " & lo_Table_Client.Col_Cle & " = @k"

        '--> Preparation le la commande 
        lo_DataCommand.AddParameter("k", lo_Table_Client.Col_Cle, eDataType.Integer, False)

        Get_Datacommand_Existence_Cle = lo_DataCommand

    End Function

    ''' <summary>
    ''' First builds the select side of _oAdapter_Synchro, then, only when p_avec_Mise_a_jour_Base
    ''' is True, builds update commands keyed on Col_Cle that write the listed columns. Returns
    ''' False with _ErrorMsg set when the table or a listed column is missing, and True otherwise,
    ''' including immediately when no update is requested.
    ''' </summary>
    Public Function Init_Adapter_Generique_Reparation_Client(ds As DataSet _
                                    , p_oSchemaTable As ReflexClient.Common.claSchemaTable _
                                    , p_id_base As Short _
                                    , p_id_env_unique As Short _
                                    , p_tab_colonnes() As String _
                                    , p_avec_Mise_a_jour_Base As Boolean) As Boolean

        Dim lo_DataTable As DataTable

        Dim li_Index As Integer
        Dim li_Index_Max As Integer

        '--> Initialisation de l'adpatateur -- Contient tte l table CLIENT
        Me.Init_Adapter_Generique_Srv_vers_Client(ds, p_oSchemaTable, p_id_base, p_id_env_unique)

        '--> Preparation des commandes de mise à jour
        Do

            If p_avec_Mise_a_jour_Base Then

                ' The check is made against ds as it stands now, since the Init call above does
                ' not fill it; the table must already be present in the DataSet.
                If ds.Tables.Contains(p_oSchemaTable.Nom_Table) = False Then

                    Me._ErrorMsg = String.Format("", p_oSchemaTable.Nom_Table)

                    Return False

                End If

                lo_DataTable = ds.Tables(p_oSchemaTable.Nom_Table)

                '==> Verification que la table spécifiée en
                '    dispose
                Do

                    ' The Do/Exit Do pairs here run exactly once and only serve as blocks that can
                    ' be left early.
                    If lo_DataTable.Columns.Contains(p_oSchemaTable.Col_Cle) = False Then

                        Me._ErrorMsg = String.Format("Colonne {0} inexistante", p_oSchemaTable.Col_Cle)

                        Return False

                    End If

                    Exit Do
                Loop

                ' The key column becomes the WHERE parameter, so each update targets the row with
                ' the same key value.
                Me._oAdapter_Synchro.AddWhereParameter(lo_DataTable.Columns(p_oSchemaTable.Col_Cle), False)

                ' For an empty column array the maximum is -1, the loop body never runs, and the
                ' write commands end up with only the key condition.
                li_Index_Max = p_tab_colonnes.Length - 1

                For li_Index = 0 To li_Index_Max

                    '==> Verification que pour chaque colonne demandée
                    '    la table serveur, destination de la mise à jour
                    '    dispose de ces colonnes 
                    Do

                        If lo_DataTable.Columns.Contains(p_tab_colonnes(li_Index)) = False Then

                            Me._ErrorMsg = String.Format("Colonne {0} inexistante" _
                                                         , p_tab_colonnes(li_Index))

                            Return False

                        End If

                        Exit Do
                    Loop

                    Me._oAdapter_Synchro.AddUpdateParameter(lo_DataTable.Columns(p_tab_colonnes(li_Index)), False)

                Next

                '--> Preparation des commandes de mise à jour
                Me._oAdapter_Synchro.BuildWriteCommands()

            End If

            Exit Do
        Loop

        Init_Adapter_Generique_Reparation_Client = True

    End Function

    ''' <summary>
    ''' Chooses how the synchronisation adapter selects rows: only the invoice detail table with a
    ''' given environment (value above 0) uses the join variant; every other case, including every
    ''' call without an environment, uses the single-table variant.
    ''' </summary>
    Public Sub Init_Adapter_Generique_Srv_vers_Client(ds As DataSet _
                                    , p_oSchemaTable As ReflexClient.Common.claSchemaTable _
                                    , p_id_base As Short _
                                    , p_id_env_unique As Short)

        '--> Selon le numéro de table client
        If p_id_env_unique > 0 Then

            If p_oSchemaTable.Id_Table = eSchemaTable.T_FACTURE_DETAIL_FAC Then

                Me.Init_Adapter_Generique_Srv_vers_Client_Jointure(ds _
                      , p_oSchemaTable _
                      , p_id_base _
                      , p_id_env_unique)

            Else

                Me.Init_Adapter_Generique_Srv_vers_Client_Table(ds _
                      , p_oSchemaTable _
                      , p_id_base _
                      , p_id_env_unique)

            End If

        Else

            Me.Init_Adapter_Generique_Srv_vers_Client_Table(ds _
                  , p_oSchemaTable _
                  , p_id_base _
                  , p_id_env_unique)

        End If

    End Sub

    ''' <summary>
    ''' Creates a new adapter in _oAdapter_Synchro, maps it to the client table, and builds its
    ''' select text with optional restrictions combined through addAnd. The ds argument is not used
    ''' here.
    ''' </summary>
    Private Sub Init_Adapter_Generique_Srv_vers_Client_Table(ds As DataSet _
                                , p_oSchemaTable As ReflexClient.Common.claSchemaTable _
                                , p_id_base As Short _
                                , p_id_env_unique As Short)

        Dim ls_ClauseWhere As String = String.Empty

        '--> Raz du resultat de la methode d'acces aux données
        Me.f_Raz_Result()

        '--> NEW Adapteur vers la base client
        Me._oAdapter_Synchro = Me._oDataObjectProvider.NewDataAdapter()

        '--> Table source 
        Me._oAdapter_Synchro.AddTableMappings(p_oSchemaTable.Nom_Table)

        '--> Construcion de la commande de selection
        Me._oAdapter_Synchro.SelectText = "" & p_oSchemaTable.Nom_Table

        '==> On traite la restriction à l'environnement
        If p_id_env_unique > 0 Then

            ' As in the checksum query, the environment filter is added only when an environment
            ' is given and Domaine is 0.
            If p_oSchemaTable.Domaine = 0 Then

                CalreVo.Kernel.SqlTools.addAnd(ls_ClauseWhere, "" & p_id_env_unique & " IN (SELECT ")

            End If

        End If

        '==> En synchro partielle, on borne la clé
        '    de la table destination
        If p_oSchemaTable.SynchroPartielle = True Then

            ' For tables marked SynchroPartielle, the key is bounded by a value derived from the
            ' highest existing key and p_id_base.
            CalreVo.Kernel.SqlTools.addAnd(ls_ClauseWhere, p_oSchemaTable.Col_Cle &
                                        " <= (SELECT MAX(" & p_oSchemaTable.Col_Cle & ") " _
                                                        & "+ " & p_id_base)

        End If

        '==> S'il y a une clause sur l'environnement
        If String.IsNullOrWhiteSpace(ls_ClauseWhere) = False Then

            ' WHERE is appended only when at least one restriction was built, so unrestricted
            ' tables keep a plain select.
            Me._oAdapter_Synchro.SelectText &= " WHERE " & ls_ClauseWhere

        End If

    End Sub

    ''' <summary>
    ''' Builds the adapter for the invoice detail table: the column list comes from the connection,
    ''' the joins and environment conditions come from Construire_SQL_Join_All_Tables, and the
    ''' mapping stays on the detail table so filled rows land in that DataTable.
    ''' </summary>
    Private Sub Init_Adapter_Generique_Srv_vers_Client_Jointure(ds As DataSet _
                                , p_oSchemaTable As ReflexClient.Common.claSchemaTable _
                                , p_id_base As Short _
                                , p_id_env_unique As Short)

        Dim ls_Colonnes As String
        Dim ls_WHERE As String
        Dim ls_FROM As String = String.Empty

        ls_WHERE = String.Empty

        '--> Raz du resultat de la methode d'acces aux données
        Me.f_Raz_Result()

        '==> Création de la liste des colonnes redescendues
        ls_Colonnes = Me._oCnx.GetColumnListString(p_oSchemaTable.Nom_Table, "CLE_SNC_MA_ORIGINE_SED", eDataLetterCase.Unchanged)

        ' The helper fills both ls_FROM (joined tables) and ls_WHERE (join and environment
        ' conditions), which are appended in that order below.
        claDataMeta_VB.Construire_SQL_Join_All_Tables(ls_FROM, ls_WHERE, p_id_env_unique)

        '--> NEW Adapteur vers la base client 
        Me._oAdapter_Synchro = Me._oDataObjectProvider.NewDataAdapter()

        '--> Table source c'est à dire la table  portant les liens 
        Me._oAdapter_Synchro.AddTableMappings(p_oSchemaTable.Nom_Table)

        '--> Construcion de la commande de selection
        Me._oAdapter_Synchro.SelectText = "" & ls_Colonnes

        ' The FROM text must come after the column list and before the join text so that the
        ' joined tables follow the detail table.
        Me._oAdapter_Synchro.SelectText &= " FROM " & p_oSchemaTable.Nom_Table & ""

        '==> Jointure des tables
        Me._oAdapter_Synchro.SelectText &= ls_FROM

        ' The constant condition gives the appended ls_WHERE text a WHERE clause to follow, even
        ' when that text is empty.
        Me._oAdapter_Synchro.SelectText &= " WHERE 1 = 1 "

        '--> Et la clause Where ( jointure et environnement )
        Me._oAdapter_Synchro.SelectText &= ls_WHERE

    End Sub

    ''' <summary>
    ''' Fills ds through the adapter prepared by the last Init_Adapter_Generique_* call; if no Init
    ''' call ran, the adapter is Nothing. Returns True on success; on failure it passes the adapter
    ''' error and select text to f_Catch_Error and returns the default False.
    ''' </summary>
    Public Function Fill_Liste_Generique(ds As DataSet) As Boolean

        Dim lo_DataAdapater As CalreVo.Data.claDataAdapter

        '--> Raz du resultat de la methode d'acces aux données
        Me.f_Raz_Result()

        lo_DataAdapater = Me._oAdapter_Synchro

        Do

            '--> Execution de la commande
            If Not lo_DataAdapater.Fill(ds) Then

                Me.f_Catch_Error(lo_DataAdapater.ErrorMsg, lo_DataAdapater.SelectText, "Fill_Liste_Generique", "")

                Exit Do

            End If

            '--> Retourner le résultat
            Fill_Liste_Generique = True

            Exit Do
        Loop

    End Function

    ''' <summary>
    ''' Writes ds changes through _oAdapter_Synchro, which needs write commands built by
    ''' Init_Adapter_Generique_Reparation_Client with updates enabled. On failure it calls
    ''' f_Throw_Error with the database and table names and returns False if control comes back.
    ''' </summary>
    Public Function Update_Liste_Generique(ds As DataSet _
                                            , p_nom_table As String) As Boolean

        Dim lo_DataAdapater As CalreVo.Data.claDataAdapter

        '--> Raz du resultat de la methode d'acces aux données
        Me.f_Raz_Result()

        lo_DataAdapater = Me._oAdapter_Synchro

        '--> Execution de la commande
        If lo_DataAdapater.Update(ds) = False _
        Then

            Me.f_Throw_Error(lo_DataAdapater.ErrorMsg, "", "Update_Liste_Generique", "Impossible d'exécuter la commande sur la table " & Me._oCnx.DataBaseName & "." & p_nom_table)

            Exit Function

        End If

        '--> Retourner le résultat
        Update_Liste_Generique = True

    End Function

#End Region


#Region "Gestion des Sessions"

    ''' <summary>
    ''' Computes the next session number from T_SESSION_DEV and stores it in _Id_Session. Returns
    ''' True on success; after a failed query it calls f_Throw_Error and returns the default False.
    ''' </summary>
    Public Function Get_Next_Id_Session() As Boolean

        Dim lo_DataCommand As claDataCommand

        lo_DataCommand = Me._oDataObjectProvider.NewDataCommand()

        lo_DataCommand.CommandText = "SELECT MAX(ID_SESSION) + 1 FROM T_SESSION_DEV"


        Do

            '==> Execution requete 
            If Not lo_DataCommand.ExecuteScalar() Then

                Me.f_Throw_Error(lo_DataCommand.ErrorMsg, lo_DataCommand.CommandText, "Get_Next_Id_Session", "")

                Exit Do

            End If

            ' On an empty table MAX is NULL, so the scalar is DBNull and numbering starts at 1.
            If IsDBNull(lo_DataCommand.Result) Then

                Me._Id_Session = 1

            Else

                ' Otherwise the stored value is the query result plus one; e.g. a MAX of 41 gives
                ' 42 from the query and 43 here.
                Me._Id_Session = lo_DataCommand.Result + 1


            End If

            lo_DataCommand = Nothing

            Get_Next_Id_Session = True

            Exit Do
        Loop

    End Function


    ''' <summary>
    ''' Builds a one-off adapter for T_SESSION_DETAIL_SED that maps each DataSet column name (first
    ''' argument) to a database column, selects by the session detail key, and lets Update insert
    ''' new detail rows or update existing ones. Returns True on success and False after a failed
    ''' update.
    ''' </summary>
    Public Function Update_Detail_Session(ds As ReflexClient.Common.dsSession0) As Boolean

        Dim lo_DataAdapater As CalreVo.Data.claDataAdapter

        '--> NEW Adapteur vers la base client 
        lo_DataAdapater = Me._oDataObjectProvider.NewDataAdapter()

        '--> Table source 
        lo_DataAdapater.AddTableMappings("T_SESSION_DETAIL_SED")

        '--> Commande de selection 
        lo_DataAdapater.AddSelectParameter("KY_SESSION_DETAIL_SED", "CLE_SNC_MA_ORIGINE_SED", eDataType.Integer, False)

        ' The select uses a colon-prefixed named parameter bound to the key declared just above.
        lo_DataAdapater.SelectText = "SELECT * FROM T_SESSION_DETAIL_SED" _
                            & " WHERE KY_SESSION_DETAIL_SED = :KY_SESSION_DETAIL_SED"

        '--> Parametres pour l'update 
        lo_DataAdapater.AddWriteParameter("DATE_FIN_SED", "DT_FIN_SED", eDataType.Date, False)

        ' Write parameters cover the end-of-session figures (percentage, total/processed/ok
        ' counts, error text, normalisation date, integrity flag); the insert parameters below
        ' carry the identifying values set when a row is first created.
        lo_DataAdapater.AddWriteParameter("PERCENT_IMPORT_SED", "TX_COMP_IMPORT_SED", eDataType.Double, False)
        lo_DataAdapater.AddWriteParameter("NBR_ENR_TT_SED", "NB_SNC_TT_CLI_SED", eDataType.Integer, False)
        lo_DataAdapater.AddWriteParameter("NBR_ENR_TR_SED", "NB_SNC_TR_CLI_SED", eDataType.Integer, False)
        lo_DataAdapater.AddWriteParameter("NBR_ENR_OK_SED", "NB_SNC_OK_CLI_SED", eDataType.Integer, False)

        lo_DataAdapater.AddWriteParameter("ERREUR_Tech_SED", "LI_ERR_TECH_SED", eDataType.Text, False)

        lo_DataAdapater.AddWriteParameter("LAST_DATE_NORMALISATION_SED", "DT_DNR_TT_SED", eDataType.Integer, False)
        lo_DataAdapater.AddWriteParameter("OK_SANS_INTEGRITE_SED", "IN_SNC_SS_INT_SED", eDataType.Text, False)


        '--> Parametres pour InsertUpdate
        lo_DataAdapater.AddInsertParameter("KY_SESSION_DETAIL_SED", "CLE_SNC_MA_ORIGINE_SED", eDataType.Integer, False)

        lo_DataAdapater.AddInsertParameter("FK_TABLE_SED", "FK_TABLE_SED", eDataType.Smallint, False)
        lo_DataAdapater.AddInsertParameter("FK_ENV", "FK_ENV", eDataType.Smallint, False)
        lo_DataAdapater.AddInsertParameter("DATE_DEBUT_SED", "DT_DEB_SED", eDataType.Text, False)
        lo_DataAdapater.AddInsertParameter("", "", eDataType.Double, False)

        '--> Parametres pour le where
        lo_DataAdapater.AddWhereParameter("KY_SESSION_DETAIL_SED", "CLE_SNC_MA_ORIGINE_SED", eDataType.Integer, False)

        '--> Preparation des commandes de mise à jour
        lo_DataAdapater.BuildWriteCommands()

        '--> Execution de la commande
        If lo_DataAdapater.Update(ds) = False Then

            Me.f_Throw_Error(lo_DataAdapater.ErrorMsg, "", "Update_Detail_Session", "")

            Exit Function

        End If

        '--> Retourner le résultat
        Update_Detail_Session = True

    End Function

    ''' <summary>
    ''' Reads the current date and time from the database server, so all sessions are timestamped on
    ''' one clock rather than the client's. On failure it calls f_Throw_Error and returns Nothing,
    ''' which for a Date is its default value.
    ''' </summary>
    Public Function Get_Date_Actuelle_Base() As Date

        Dim lo_DataCommand As claDataCommand

        lo_DataCommand = Me._oDataObjectProvider.NewDataCommand()

        lo_DataCommand.CommandText = "SELECT SYSDATE FROM DUAL"

        '==> Execution requete 
        If Not lo_DataCommand.ExecuteScalar() Then

            Me.f_Throw_Error(lo_DataCommand.ErrorMsg, lo_DataCommand.CommandText, "Get_Date_Actuelle_Base", "")

            Get_Date_Actuelle_Base = Nothing

            Exit Function

        End If

        ' The scalar result is turned into text and parsed with Date.Parse under the current
        ' culture before being passed to DateTimeTools.DateTimeInSeconds.
        Get_Date_Actuelle_Base = DateTimeTools.DateTimeInSeconds(Date.Parse(lo_DataCommand.Result))

    End Function

#End Region

End Class
