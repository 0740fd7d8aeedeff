' Extends the claDataBase data layer with server-specific operations. It checks whether a database
' is initialised, reads the server version and derives capacity limits from it, and lists
' databases, tables, columns and files. It also runs maintenance and patch scripts, queries
' synchronisation dates and drives a generic table adapter. Most public methods start with
' Raz_Result, which clears the inherited result state and _Result_Count. Failures go through
' f_Catch_Error with a False return, or through f_Throw_Error. Init_Adapter_Generique_CRM must run
' before Fill_Liste_Generique_CRM or Update_Liste_Generique_CRM, because both reuse the adapter it
' stores in _DataAdapter_Generique.
Option Strict Off
Option Explicit On

Imports System
Imports System.Data
Imports CalreVo.Data

Public Class claDataBaseReflex
  Inherits claDataBase

  Protected _oSchema As New ReflexClient.Common.claSchemaBase
  ''' <summary>
  ''' Registry wrapper that Catch_Patch_SQL reads and writes to record which patch files were
  ''' already applied; it has to be assigned through Registre before that method runs.
  ''' </summary>
  Protected _oRegistre As claDataRegistre

  ''' <summary>
  ''' Adapter built by Init_Adapter_Generique_CRM and reused by the generic fill and update methods;
  ''' it stays Nothing until that initialisation has run.
  ''' </summary>
  Protected _DataAdapter_Generique As claDataAdapter

  ''' <summary>
  ''' Server details filled by Lire_Version_SQLServer; until then they keep the defaults set by
  ''' Init_Variables_claDataBaseReflex.
  ''' </summary>
  Protected _SQLServer_Version As String
  Protected _SQLServer_Level As String
  Protected _SQLServer_Edition As String
  Protected _SQLServer_IsExpress As Boolean
  ''' <summary>
  ''' Size limits in megabytes; they start at 4000 and 2 and are raised only when the parsed major
  ''' version exceeds 9.
  ''' </summary>
  Protected _CapaciteMax_Mo As Int32
  Protected _TailleMaxDoc_Mo As Int32

  ''' <summary>
  ''' Rows affected by the last Delete_Total_Table; Raz_Result puts it back to 0.
  ''' </summary>
  Protected _Result_Count As Int32

  Public Sub New()
    Init_Variables_claDataBaseReflex()
  End Sub

#Region "Propriétés"

  Public ReadOnly Property Schema As ReflexClient.Common.claSchemaBase
    Get
      Return _oSchema
    End Get
  End Property
  Public Property Registre As claDataRegistre
    Get
      Return _oRegistre
    End Get
    Set(ByVal Value As claDataRegistre)
      _oRegistre = Value
    End Set
  End Property

  Public ReadOnly Property Result_Count As Int32
    Get
      Return _Result_Count
    End Get
  End Property

  Public ReadOnly Property SQLServer_Version As String
    Get
      Return _SQLServer_Version
    End Get
  End Property

  Public ReadOnly Property SQLServer_Level As String
    Get
      Return _SQLServer_Level
    End Get
  End Property

  Public ReadOnly Property SQLServer_Edition As String
    Get
      Return _SQLServer_Edition
    End Get
  End Property

  Public ReadOnly Property SQLServer_IsExpress As Boolean
    Get
      Return _SQLServer_IsExpress
    End Get
  End Property

  Public ReadOnly Property CapaciteMax_Mo As Int32
    Get
      Return _CapaciteMax_Mo
    End Get
  End Property

  Public ReadOnly Property TailleMaxDoc_Mo As Int32
    Get
      Return _TailleMaxDoc_Mo
    End Get
  End Property

#End Region

#Region "Methodes lecture informations base de données"

  ''' <summary>
  ''' Returns True only when the scalar query succeeds and yields a positive value. Only
  ''' eConnexion.Server has a query assigned; a failed execution, DBNull or a value of 0 or less all
  ''' give False. With Option Strict Off, the untyped Result is compared to 0 through late binding.
  ''' </summary>
  Public Function DetermineBaseInitialisee(ByVal w_type_base As eConnexion) As Boolean

    Dim sqlCmd As claDataCommand = _oDataObjectProvider.NewDataCommand

    Select Case w_type_base

      Case eConnexion.Server
        sqlCmd.CommandText = c_select_Exist_Table_AxGENEVAPARAM

      Case Else
        sqlCmd.CommandText = ""

    End Select

    If Not sqlCmd.ExecuteScalar Then
      f_Catch_Error(sqlCmd.ErrorMsg, sqlCmd.CommandText, "", "")
      Return False
    End If

    If IsDBNull(sqlCmd.Result) Then
      Return False
    Else
      If sqlCmd.Result <= 0 Then Return False
    End If

    Return True

  End Function

  ''' <summary>
  ''' Reinitialises the server fields before reading, so a failed or skipped read leaves the
  ''' defaults rather than values from an earlier call. The query runs only when _InfoBase.Moteur is
  ''' empty.
  ''' </summary>
  Public Sub Lire_Version_SQLServer()

    Dim drdData As claDataReader
    Dim iVersion As Int32

    Raz_Result()
    Init_Variables_claDataBaseReflex()

    If _InfoBase.Moteur = "" Then

      drdData = _oDataObjectProvider.NewDataReader

      With drdData
        .CommandText = ""
        If Not .ExecuteReader Then
          f_Throw_Error(.ErrorMsg, .CommandText, "", "")
        ElseIf .HasRows Then
          If .Read Then
            ' Columns are read by position as version, level and edition, so the query must return
            ' them in that order.
            _SQLServer_Version = .GetString(0)
            _SQLServer_Level = .GetString(1)
            _SQLServer_Edition = .GetString(2)

            If _SQLServer_Edition.StartsWith("", StringComparison.OrdinalIgnoreCase) Then
              _SQLServer_IsExpress = True
            Else
              _SQLServer_IsExpress = False
            End If

            ' Only the part before the first dot is parsed. For example, "15.0.2000.5" gives 15,
            ' which is above 9, so the limits become 10000 and 10. "9.00.1399" gives 9 and keeps
            ' 4000 and 2, as does a major part that cannot be parsed.
            If Int32.TryParse(_SQLServer_Version.Split("."c)(0), iVersion) AndAlso iVersion > 9 Then
              _CapaciteMax_Mo = 10000
              _TailleMaxDoc_Mo = 10
            End If
          End If
        End If
        .Close()
      End With

      drdData = Nothing

    End If

  End Sub

#End Region

#Region "Manipulation d'une base"

  ''' <summary>
  ''' Sends c_Use followed by the name, unquoted, through Executer_Commande.
  ''' </summary>
  Public Sub UseBase(ByVal p_NomBase As String)
    Executer_Commande(c_Use & p_NomBase)
  End Sub

  ''' <summary>
  ''' Both lists are cleared first, so they must not be Nothing. Each returned name is checked
  ''' against both prefixes on its own, so a name matching both ends up in both lists. A reader
  ''' failure exits with the default False.
  ''' </summary>
  Public Function Fill_Liste_Bases_Reflex_SQLServer( _
        ByRef p_ListeBasesClient As List(Of String), _
        ByRef p_ListeBasesServeur As List(Of String) _
      ) As Boolean

    Dim drdData As claDataReader = Nothing
    Dim sNom As String = ""

    Raz_Result()
    drdData = _oDataObjectProvider.NewDataReader
    p_ListeBasesClient.Clear()
    p_ListeBasesServeur.Clear()

    With drdData
      .CommandText = c_select_Bases_Serveur_AxGENEVAPARAM
      If Not .ExecuteReader Then
        f_Catch_Error(.ErrorMsg, .CommandText, "Erreur lors de la lecture des bases de données Réflex", "")
        Exit Function
      End If
      If .HasRows Then
        While .Read
          sNom = .GetString(0)
          If (Left(sNom, c_cst_Prefixe_Base_Client.Length) = c_cst_Prefixe_Base_Client) Then
            p_ListeBasesClient.Add(sNom)
          End If
          If (Left(sNom, c_cst_Prefixe_Base_AxSERVEUR.Length) = c_cst_Prefixe_Base_AxSERVEUR) Then
            p_ListeBasesServeur.Add(sNom)
          End If
        End While
      End If
      .Close()
    End With

    drdData = Nothing

    Fill_Liste_Bases_Reflex_SQLServer = True

  End Function

#End Region

#Region "Manipulation des tables"

  ''' <summary>
  ''' Appends the table name to the command text and, on success, stores the affected row count in
  ''' _Result_Count.
  ''' </summary>
  Public Function Delete_Total_Table(ByVal p_nom_table As String) As Boolean

    Dim sqlCmd As claDataCommand = Nothing

    Raz_Result()

    sqlCmd = _oDataObjectProvider.NewDataCommand

    With sqlCmd
      .CommandText = "" & p_nom_table
      If Not .ExecuteNonQuery Then
        f_Catch_Error(.ErrorMsg, .CommandText, "" & p_nom_table, "")
        Return False
      End If
      _Result_Count = .RowCount
    End With

    sqlCmd = Nothing

    Delete_Total_Table = True

  End Function

  ''' <summary>
  ''' The caller's dataset is always replaced by a new dsDataInfo0, even when the call then fails,
  ''' because ds is passed ByRef.
  ''' </summary>
  Public Function Fill_Liste_Table(ByRef ds As DataSet) As Boolean

    ds = New dsDataInfo0

    Raz_Result()

    If _connection Is Nothing Then
      f_Catch_Error("", "", "", "")
      Return False
    End If

    If Not _connection.FillTableList(ds) Then
      f_Catch_Error(_connection.ErrorMsg, "", "", "")
      Return False
    End If

    Fill_Liste_Table = True

  End Function

  ''' <summary>
  ''' Appends to the caller's list without clearing it, so repeated calls accumulate names. The list
  ''' must already exist. Names are lowercased by the connection and again here.
  ''' </summary>
  Public Function Fill_Liste_Colonnes( _
        ByVal p_nom_table As String, _
        ByRef p_liste_colonnes As ArrayList _
      ) As Boolean

    Dim al_temp As New ArrayList
    Dim sColonne As String

    Raz_Result()

    If _connection Is Nothing Then
      f_Catch_Error("", "", "", "")
      Return False
    End If

    If Not _connection.FillColumnList(p_nom_table, al_temp, eDataLetterCase.ToLower) Then
      f_Catch_Error(_connection.ErrorMsg, "", "", "")
      Return False
    End If

    For Each sColonne In al_temp
      p_liste_colonnes.Add(sColonne.ToLower())
    Next

    Fill_Liste_Colonnes = True

  End Function

#End Region

#Region "Manipulation des informations de la base"

  ''' <summary>
  ''' Like Fill_Liste_Table, it swaps in a new dsDataInfo0 before any check and delegates the
  ''' filling to the connection.
  ''' </summary>
  Public Function Fill_Infos_Base(ByRef ds As DataSet) As Boolean

    ds = New dsDataInfo0

    Raz_Result()

    If _connection Is Nothing Then
      f_Catch_Error("", "", "", "")
      Return False
    End If

    If Not _connection.FillInfosBase(ds) Then
      f_Catch_Error(_connection.ErrorMsg, "", "", "")
      Return False
    End If

    Fill_Infos_Base = True

  End Function

#End Region

#Region "Manipulation des fichiers"

  ''' <summary>
  ''' The dataset is replaced before the connection check, so on failure the caller receives an
  ''' empty dsDataInfo0.
  ''' </summary>
  Public Function Fill_Liste_Fichier( _
        ByRef ds As DataSet _
      ) As Boolean

    ds = New dsDataInfo0()

    Raz_Result()

    If _connection Is Nothing Then
      f_Catch_Error("", "", "", "")
      Return False
    End If

    If Not _connection.FillFileList(ds) Then
      f_Catch_Error(_connection.ErrorMsg, "", "", "")
      Return False
    End If

    Fill_Liste_Fichier = True

  End Function

#End Region

#Region "Manipulation des tailles "

  ''' <summary>
  ''' Returns the size through the ByRef argument and, unlike the neighbouring methods, does not
  ''' call Raz_Result first.
  ''' </summary>
  Public Sub GetDataBaseSizeKo(ByRef p_Size As Long)

    If _connection Is Nothing Then
      f_Throw_Error("", "", "", "")
    End If

    If Not _connection.GetDataBaseSizeKo(p_Size) Then
      f_Throw_Error(_connection.ErrorMsg, "", "", "")
    End If

  End Sub

#End Region

#Region "Shrink base de données"

  ''' <summary>
  ''' Runs the loaded script commands in order. The first exception stops the loop and returns
  ''' False, while commands already executed stay applied.
  ''' </summary>
  Public Function ShrinkBase(ByVal p_NomBase As String) As Boolean

    Dim sCommande As String

    Raz_Result()

    'Spécifique SQL Server
    SQLServerTool.LoadScript_ShrinkBase(p_NomBase)

    For Each sCommande In SQLServerTool.al_ScriptTool
      Try
        Executer_Commande(sCommande)
      Catch ex As Exception
        Return False
      End Try
    Next

    Return True

  End Function

#End Region

#Region "Opération de recalcul des statistiques et des index"

  ''' <summary>
  ''' Same pattern as ShrinkBase: the tool fills al_ScriptTool for the named base, and the first
  ''' failing command ends the run with False.
  ''' </summary>
  Public Function Reorganize_Or_rebuild_All_Indexes(ByVal p_NomBase As String) As Boolean

    Dim sCommande As String

    Raz_Result()

    SQLServerTool.LoadScript_Reorganize_Or_rebuild_All_Indexes(p_NomBase)

    For Each sCommande In SQLServerTool.al_ScriptTool
      Try
        Executer_Commande(sCommande)
      Catch ex As Exception
        Return False
      End Try
    Next

    Return True

  End Function

#End Region

#Region "Mise à jour des données - Version SQL"

  Public Sub MiseAJourDataBase_Patches()
  End Sub

  ''' <summary>
  ''' Applies a patch file at most once. A registry marker skips files already run, and a missing
  ''' file is recorded with a not-present message instead. Lines are grouped into batches, and a
  ''' line that passes the separator test flushes the batch built so far. All batches run inside one
  ''' transaction.
  ''' </summary>
  Private Sub Catch_Patch_SQL(ByVal p_nom_fichier As String)

    Dim sDirectoryPath As String
    Dim ligne As String
    Dim script_a_executer As String
    Dim tableauLignes As String()

    If _oRegistre.ReadKey(p_nom_fichier, c_cst_PATCH_Executed) = c_cst_Value_PATCH_Executed Then Exit Sub

    script_a_executer = ""

    sDirectoryPath = My.Application.Info.DirectoryPath & c_DirectoryPath & p_nom_fichier & c_Fichier_Patch
    'Test d'existence du fichier
    If Dir$(sDirectoryPath) = "" Then
      _oRegistre.WriteKey(p_nom_fichier, c_cst_Message_PATCH_NOT_PRESENT)
      Exit Sub
    End If

    tableauLignes = System.IO.File.ReadAllLines(sDirectoryPath)

    BeginTransaction()
    Try

      For Each ligne In tableauLignes
        If ligne.Trim().ToUpper() = "" Then
          Executer_Commande_Sans_TimeOut(script_a_executer)
          script_a_executer = ""
        Else
          script_a_executer = script_a_executer & ligne & Environment.NewLine
        End If
      Next

      ' Runs the trailing batch when the file does not end with a separator line.
      If Not String.IsNullOrWhiteSpace(script_a_executer) Then
        Executer_Commande_Sans_TimeOut(script_a_executer)
      End If

    Catch ex As Exception
      ' On any failure the transaction is rolled back and the registry is left unmarked, so the
      ' next call retries the whole file.
      Rollback()
      Exit Sub
    End Try

    ' The executed marker is written before Commit.
    _oRegistre.WriteKey(p_nom_fichier, c_cst_Value_PATCH_Executed)
    Commit()

  End Sub

#End Region

#Region "Mise à jour de la base - version SQL"

  Public Sub Update_Date_dern_synchro_User( _
        ByVal p_Id_User As Int32, _
        ByVal p_date_dern_synchro As Date _
      )
    Dim sqlCmd As claDataCommand

    sqlCmd = _oDataObjectProvider.NewDataCommand

    Raz_Result()

    With sqlCmd
      ' The date goes through the provider's SQLvalue_DateTime formatting, and the user id is
      ' appended as plain digits after the where clause.
      .CommandText = c_update_Date_dern_synchro_AxGENEVAUSER _
            & _oDataObjectProvider.SQLvalue_DateTime(p_date_dern_synchro) _
            & c_where _
            & p_Id_User.ToString
      If Not .ExecuteNonQuery Then
        f_Throw_Error(.ErrorMsg, .CommandText, "", CStr(p_Id_User))
      End If
    End With

  End Sub

#End Region

#Region "Synchronisation"

  ''' <summary>
  ''' Fills the caller's existing dataset rather than replacing it; the cutoff date is formatted by
  ''' the provider and appended to the select.
  ''' </summary>
  Public Function Fill_Liste_Date_dern_sync(ByRef ds As DataSet, ByVal p_date_dern_synchro As Date) As Boolean

    Dim fa As claDataAdapter

    fa = _oDataObjectProvider.NewFillAdapter
    Raz_Result()
    With fa
      .SelectText = c_select_Date_dern_sync & _oDataObjectProvider.SQLvalue_DateTime(p_date_dern_synchro)
      If Not .Fill(ds) Then
        f_Catch_Error(.ErrorMsg, .SelectText, "Problème lors du remplissage d'un dataset ", "")
        Exit Function
      End If
    End With
    fa = Nothing
    Fill_Liste_Date_dern_sync = True

  End Function

  ''' <summary>
  ''' A DBNull maximum, for instance when no rows exist, is mapped to ctDATE_MIN rather than raised.
  ''' </summary>
  Public Function Get_Max_Date_dern_sync() As Date

    Dim sqlCmd As claDataCommand

    Raz_Result()

    sqlCmd = _oDataObjectProvider.NewDataCommand

    With sqlCmd

      .CommandText = c_select_Max_Date_dern_sync

      If Not .ExecuteScalar Then
        f_Throw_Error(.ErrorMsg, .CommandText, "Problème lors de la lecture d'une date", "")
        Get_Max_Date_dern_sync = Constantes.ctDATE_MIN
        Exit Function
      End If

      If IsDBNull(.Result) Then
        Get_Max_Date_dern_sync = Constantes.ctDATE_MIN
      Else
        Get_Max_Date_dern_sync = CDate(.Result)
      End If

    End With

  End Function

  ''' <summary>Date de la dernière modification enregistrée dans une table (ctDATE_MIN si elle est vide).</summary>
  Public Function Get_Max_Date_modif(ByVal p_nom_table As String) As Date

    Raz_Result()

    With _oDataObjectProvider.NewDataCommand

      ' Brackets the name and doubles any closing bracket, so "a]b" becomes [a]]b].
      .CommandText = "SELECT MAX(date_modif) FROM [" & p_nom_table.Replace("]", "]]") & "]"

      If Not .ExecuteScalar Then
        f_Throw_Error(.ErrorMsg, .CommandText, "Get_Max_Date_modif", p_nom_table)
        Return Constantes.ctDATE_MIN
      End If

      If .NotFound OrElse IsDBNull(.Result) Then Return Constantes.ctDATE_MIN
      Return CDate(.Result)

    End With

  End Function

  ''' <summary>
  ''' Builds the shared adapter for one table. The first column of the dataset table is the key,
  ''' used for insert, the where clause and delete; every later column becomes a write parameter.
  ''' When the dataset lacks the table, only the select text and mapping are set and no write
  ''' commands are built.
  ''' </summary>
  Public Sub Init_Adapter_Generique_CRM(ByVal ds As DataSet, ByVal p_nom_table As String)

    Dim bKey As Boolean
    Dim fa As claDataAdapter
    Dim dcPrimaryKey(1) As DataColumn
    Dim dtSchema As DataTable
    Dim dcCol As DataColumn

    bKey = True

    Raz_Result()

    _DataAdapter_Generique = _oDataObjectProvider.NewDataAdapter

    fa = _DataAdapter_Generique

    With fa
      .SelectText = "" & p_nom_table
      .AddTableMappings(p_nom_table)

      If ds.Tables.Contains(p_nom_table) Then

        dtSchema = ds.Tables(p_nom_table)

        For Each dcCol In dtSchema.Columns
          ' bKey starts True and is cleared on the first column, so only that column takes this
          ' branch.
          If bKey Then
            bKey = False
            .AddInsertParameter("" & dcCol.ColumnName, dcCol.ColumnName, claDataObjectProvider.Get_eDataType_DataColumn(dcCol), False)
            .AddWhereParameter("" & dcCol.ColumnName, dcCol.ColumnName, claDataObjectProvider.Get_eDataType_DataColumn(dcCol), False)
            .DeleteText = "" & p_nom_table & "" & dcCol.ColumnName & "" & dcCol.ColumnName
            .AddDeleteParameter("" & dcCol.ColumnName, dcCol.ColumnName, claDataObjectProvider.Get_eDataType_DataColumn(dcCol), False)

            If p_nom_table.StartsWith("") OrElse p_nom_table.StartsWith("") Then
              dcCol.Unique = True
              dcPrimaryKey(0) = dcCol
              dtSchema.PrimaryKey = dcPrimaryKey
            End If
          Else
            .AddWriteParameter("" & dcCol.ColumnName, dcCol.ColumnName, claDataObjectProvider.Get_eDataType_DataColumn(dcCol), False)
          End If
        Next

        ' Write commands are generated only after every parameter is registered.
        .BuildWriteCommands()

      End If
    End With

    fa = Nothing

  End Sub

#End Region

#Region "Lecture - Ecriture dans les DataSet"

  ''' <summary>
  ''' Uses whatever adapter Init_Adapter_Generique_CRM last stored; the table name serves only the
  ''' error text.
  ''' </summary>
  Public Function Fill_Liste_Generique_CRM(ByVal ds As DataSet, ByVal p_nom_table As String) As Boolean

    Dim fa As claDataAdapter

    Raz_Result()

    fa = _DataAdapter_Generique

    With fa
      If Not .Fill(ds) Then
        f_Catch_Error(.ErrorMsg, .SelectText, CST_ERROR_ID_FILL_TABLE, CST_ERROR_TXT_FILL_TABLE & _connection.DataBaseName & c_Table & p_nom_table)
        Exit Function
      End If
    End With
    Fill_Liste_Generique_CRM = True

  End Function

  ''' <summary>
  ''' Pushes the dataset's changes through the adapter's generated write commands, which exist only
  ''' when the table was present at initialisation.
  ''' </summary>
  Public Function Update_Liste_Generique_CRM( _
        ByVal ds As DataSet, _
        ByVal p_nom_table As String _
      ) As Boolean

    Dim fa As claDataAdapter

    Raz_Result()

    fa = _DataAdapter_Generique

    With fa
      If Not .Update(ds) Then
        f_Throw_Error(.ErrorMsg, "", CST_ERROR_ID_UPDATE_TABLE, CST_ERROR_TXT_UPDATE_TABLE & _connection.DataBaseName & "" & p_nom_table)
        Exit Function
      End If
    End With
    Update_Liste_Generique_CRM = True

  End Function

#End Region

#Region "Initialisation des valeurs par défaut des propriétés"

  ''' <summary>
  ''' Called at the start of most operations so that results from a previous call never leak into
  ''' the next one.
  ''' </summary>
  Friend Sub Raz_Result()
    f_Raz_Result()
    _Result_Count = 0
  End Sub

  ''' Définir le schéma de données de la base (tables, clés) avant de l'utiliser
  Protected Sub DefinirDataSchema()
    ' Creates the schema only when it is Nothing, so an existing schema and its definitions are
    ' kept.
    If _oSchema Is Nothing Then _oSchema = New ReflexClient.Common.claSchemaBase
  End Sub

  ''' <summary>
  ''' Defaults assume an Express edition with the smaller limits until Lire_Version_SQLServer reads
  ''' the real values.
  ''' </summary>
  Private Sub Init_Variables_claDataBaseReflex()

    _SQLServer_Version = c_cst_Non_determine
    _SQLServer_Level = ""
    _SQLServer_Edition = ""
    _SQLServer_IsExpress = True
    _CapaciteMax_Mo = 4000
    _TailleMaxDoc_Mo = 2

  End Sub

#End Region

End Class
