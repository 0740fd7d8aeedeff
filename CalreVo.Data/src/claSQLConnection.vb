Imports System.Data.SqlClient

Public Class claSQLConnection
  Inherits claDataConnection

  Private _Connection As SqlConnection
  Private _Transaction As SqlTransaction

  Public Shared SQLDataType() As SqlDbType =
    {
      SqlDbType.NVarChar,
      SqlDbType.DateTime,
      SqlDbType.Bit,
      SqlDbType.TinyInt,
      SqlDbType.SmallInt,
      SqlDbType.Int,
      SqlDbType.BigInt,
      SqlDbType.Decimal,
      SqlDbType.Float,
      SqlDbType.Text,
      SqlDbType.VarBinary,
      SqlDbType.Time,
      SqlDbType.DateTimeOffset
    }

  Public ReadOnly Property SQLConnection As SqlConnection
    Get
      Return _Connection
    End Get
  End Property

  Public ReadOnly Property SQLTransaction As SqlTransaction
    Get
      Return _Transaction
    End Get
  End Property

  Public Sub New()
    _DataEngine = eDataEngine.SQLServer
    _UserId = ""
    _UserPassword = ""
    _DataSourceName = ""
    _DataBaseName = ""
  End Sub

  ReadOnly Property State As String
    Get
      If _Connection Is Nothing Then

        Return ""

      End If
      Return System.Enum.GetName(GetType(System.Data.ConnectionState), _Connection.State)
    End Get
  End Property

#Region "Procédures spécifiques"

  ''' <summary>
  ''' Ouvre la connexion à une base définie.
  ''' </summary>
  ''' <returns>True si ouverture réussie, False sinon.</returns>
  ''' <remarks></remarks>
  Public Overrides Function Open() As Boolean

    f_Raz_Result()

    If Not (_Connection Is Nothing) Then
      If _Connection.State <> ConnectionState.Closed Then
        _Connection.Close()
        _Connection.Dispose()
      End If
    End If

    _Connection = New SqlConnection
    _TransactionStarted = False

    If _TimeOut = 0 Then
      _TimeOut = 15
    End If

    If String.IsNullOrEmpty(_FileName) Then
      _Connection.ConnectionString =
        "Data Source=" & _DataSourceName &
        ";Initial Catalog=" & _DataBaseName &
        ";User ID=" & _UserId &
        ";Password=" & _UserPassword &
        ";Connect Timeout=" &
        _TimeOut.ToString &
        ";"
    Else
      _Connection.ConnectionString =
        "Data Source=" & _DataSourceName &
        ";AttachDbFileName=" & _FileName &
        ";Connect Timeout=" &
        _TimeOut.ToString &
        ";"
    End If

    Try

      _Connection.Open()

      With New SqlCommand("SET LANGUAGE English", _Connection)
        .ExecuteNonQuery()
      End With

      Open = True

    Catch SQLException As SqlException

      _Connection = Nothing
      _ErrorMsg = SetErrorMsg(SQLException)
      _StackTrace = SQLException.StackTrace
      Open = False

    Catch Exception As Exception

      _Connection = Nothing
      _ErrorMsg = Exception.Message
      _StackTrace = Exception.StackTrace
      Open = False

    End Try


  End Function

  ''' <summary>
  ''' Ferme la connexion à la base définie.
  ''' </summary>
  ''' <remarks></remarks>
  Public Overrides Sub Close()

    If Not (_Connection Is Nothing) Then

      _Connection.Close()

      _Connection.Dispose()

      _Connection = Nothing

      _TransactionStarted = False

    End If

  End Sub

  Public Sub Close_Connection_Only()

    If Not (_Connection Is Nothing) Then

      _Connection.Close()

      _TransactionStarted = False

    End If

  End Sub

  ''' <summary>
  ''' Indique si la connexion est prête à l'emploi.
  ''' </summary>
  ''' <returns>True si la connexion est ouverte, False sinon.</returns>
  ''' <remarks></remarks>
  Public Overrides Function IsReady() As Boolean

    If Not (_Connection Is Nothing) Then

      If _Connection.State = ConnectionState.Open Then
        IsReady = True
      Else
        IsReady = False
      End If

    Else

      IsReady = False

    End If

  End Function

  ''' <summary>
  ''' Démarre une transaction.
  ''' </summary>
  ''' <returns>True si la transaction a pu démarer, False sinon.</returns>
  ''' <remarks>Seulement si aucune transaction en cours.</remarks>
  Public Overrides Function BeginTransaction() As Boolean

    f_Raz_Result()

    If _TransactionStarted = True Then
      _ErrorMsg = "Transaction in progress"
      BeginTransaction = False
      Exit Function
    End If

    Try

      _Transaction = _Connection.BeginTransaction

      _TransactionStarted = True
      BeginTransaction = True

    Catch SQLException As SqlException

      _ErrorMsg = SetErrorMsg(SQLException)
      _StackTrace = SQLException.StackTrace
      BeginTransaction = False

    Catch Exception As Exception

      _ErrorMsg = Exception.Message
      _StackTrace = Exception.StackTrace
      BeginTransaction = False

    End Try

  End Function

  ''' <summary>
  ''' Valide la transaction en cours.
  ''' </summary>
  ''' <returns>True si commit OK, False sinon.</returns>
  ''' <remarks></remarks>
  Public Overrides Function Commit() As Boolean

    f_Raz_Result()

    If Me._TransactionStarted = False Then
      _ErrorMsg = "Aucune transaction en cours"
      Commit = False
      Exit Function
    End If

    Try

      _Transaction.Commit()

      _TransactionStarted = False
      Commit = True

    Catch SQLException As SqlException

      _ErrorMsg = SetErrorMsg(SQLException)
      _StackTrace = SQLException.StackTrace

      Try

        _Transaction.Rollback()

      Catch Exception As Exception

        _ErrorMsg &=
          System.Environment.NewLine &
          "--> Rollback impossible" &
          System.Environment.NewLine &
          Exception.Message

      Finally
        _TransactionStarted = False
      End Try

      Commit = False

    Catch Exception As Exception

      _ErrorMsg = Exception.Message
      _StackTrace = Exception.StackTrace

      Try

        _Transaction.Rollback()

      Catch Exception2 As Exception

        _ErrorMsg &=
          System.Environment.NewLine &
          "--> Rollback impossible" &
          System.Environment.NewLine &
          Exception2.Message

      Finally

        _TransactionStarted = False

      End Try

      Commit = False

    End Try

  End Function

  ''' <summary>
  ''' Annule la transaction en cours.
  ''' </summary>
  ''' <remarks></remarks>
  Public Overrides Sub Rollback()

    If _TransactionStarted = False Then
      Exit Sub
    End If

    _Transaction.Rollback()
    _TransactionStarted = False

  End Sub

  ''' <summary>
  ''' Remplit une arraylist avec la liste des bases de données disponibles dans une instance de SQL Server.
  ''' </summary>
  ''' <param name="al">ArrayList devant contenir la liste des bases.</param>
  ''' <returns>True si méthode correctement effectuée.</returns>
  ''' <remarks></remarks>
  Public Overrides Function FillBaseList(ByRef al As System.Collections.ArrayList) As Boolean

    Dim Reader As New claSQLReader(Me)
    Dim DataReader As claDataReader

    al = New System.Collections.ArrayList

    f_Raz_Result()

    DataReader = Reader
    DataReader.CommandText =
    "SELECT name FROM master.dbo.sysdatabases"

    If DataReader.ExecuteReader = False Then

      ' La lecture de la base a échouée.
      _ErrorMsg = DataReader.ErrorMsg
      FillBaseList = False
      Exit Function
    Else
      ' La lecture est OK
      If DataReader.HasRows = False Then
        ' Il n'y a aucun enregistrement dans la base: inconstance mais tolérée.
      Else
        While DataReader.Read
          al.Add(DataReader.GetString(0))
        End While
      End If

    End If

    DataReader.Close()

    DataReader = Nothing

    FillBaseList = True

  End Function

  ''' <summary>
  ''' Remplit un DataSet avec la liste des tables de la base de données actuellement sélectionnée.
  ''' </summary>
  ''' <param name="ds">Reference du DataSet à remplir.</param>
  ''' <returns>True si opération réussie, False sinon.</returns>
  ''' <remarks></remarks>
  Public Overrides Function FillTableList(ByRef ds As DataSet) As Boolean

    Dim Reader As New claSQLReader(Me)
    Dim drdatainfo As dsDataInfo0.datainfoRow

    f_Raz_Result()

    ds.Clear()

    With Reader

      .CommandText =
        "SELECT *" & _
        "  FROM INFORMATION_SCHEMA.TABLES" & _
        "  WHERE TABLE_TYPE = 'BASE TABLE'" & _
        "  AND TABLE_NAME LIKE '%'" & _
        "  AND TABLE_NAME NOT IN ('datainfo','repinfo')"

      If .ExecuteReader = False Then

        ' La lecture de la base a échouée.
        _ErrorMsg = .ErrorMsg
        FillTableList = False
        Exit Function

      Else
        ' La lecture est OK

        If .HasRows = False Then

          ' Il n'y a aucun enregistrement dans la base: inconstance mais tolérée.

        Else

          While .Read

            drdatainfo = CType(ds, dsDataInfo0).datainfo.NewdatainfoRow
            drdatainfo.name = .GetString(2)
            CType(ds, dsDataInfo0).datainfo.AdddatainfoRow(drdatainfo)

          End While

        End If

      End If

      .Close()

    End With

    For Each drdatainfo In CType(ds, dsDataInfo0).datainfo.Rows
      If FillTableInfo(drdatainfo) = False Then
        Exit For
      End If
    Next drdatainfo

    FillTableList = True

  End Function

  ''' <summary>
  ''' Remplit un DataSet avec l'espace occupé par la base de données (sp_spaceused) : taille et espace
  ''' libre en Mo, puis espace réservé, données, index et inutilisé en Ko.
  ''' </summary>
  ''' <param name="ds">Reference du DataSet à remplir.</param>
  ''' <returns>True si opération réussie, False sinon.</returns>
  Public Overrides Function FillInfosBase(ByRef ds As DataSet) As Boolean

    Dim Reader As New claSQLReader(Me)
    Dim drinfo As dsDataInfo0.datainfoRow

    f_Raz_Result()

    ds.Clear()

    With Reader

      .CommandText = "exec sp_spaceused"

      If .ExecuteReader = False Then
        _ErrorMsg = .ErrorMsg
        Return False
      End If

      drinfo = CType(ds, dsDataInfo0).datainfo.NewdatainfoRow
      drinfo.name = _DataBaseName

      If .Read Then
        drinfo.size_base = Val(.GetString(1))
        drinfo.unallocated_base = Val(.GetString(2))
      End If

      If .NextResult AndAlso .Read Then
        drinfo.reserved = Val(.GetString(0))
        drinfo.size_data = Val(.GetString(1))
        drinfo.size_index = Val(.GetString(2))
        drinfo.unused = Val(.GetString(3))
      End If

      .Close()

    End With

    CType(ds, dsDataInfo0).datainfo.AdddatainfoRow(drinfo)

    Return True

  End Function

  Private Function FillTableInfo(ByRef drinfo As dsDataInfo0.datainfoRow) As Boolean

    Dim Reader As claDataReader

    f_Raz_Result()

    Reader = New claSQLReader(Me)

    With Reader

      .CommandText =
        "SELECT * FROM information_schema.key_column_usage " &
        " WHERE table_name='" & Replace(drinfo.name, "'", "''") & "'"

      If .ExecuteReader = False Then ' La lecture de la base a échouée.

        _ErrorMsg = .ErrorMsg
        FillTableInfo = False
        Exit Function

      End If

      ' La lecture est OK

      If .HasRows = False Then ' Il n'y a aucun enregistrement dans la base: inconstance mais tolérée.

      Else

        If .Read Then

          drinfo.rows = Val(.GetString(1))
          drinfo.reserved = Val(.GetString(2))
          drinfo.size_data = Val(.GetString(3))
          drinfo.size_index = Val(.GetString(4))
          drinfo.unused = Val(.GetString(5))

        End If

      End If

      .Close()

    End With

    FillTableInfo = True

  End Function

  ''' <summary>
  ''' Remplit un DataSet à champs variables avec les noms des fichiers associés à une base de données dans leur état d'origine.
  ''' </summary>
  ''' <param name="ds">Reference du DataSet à remplir.</param>
  ''' <returns>True si opération réussie, False sinon.</returns>
  ''' <remarks></remarks>
  Public Overrides Function FillFileList(ByRef ds As DataSet) As Boolean

    Dim drinfo As dsDataInfo0.datainfoRow
    Dim Reader As New claSQLReader(Me)
    Dim DataReader As claDataReader

    f_Raz_Result()

    ds.Clear()

    DataReader = Reader
    DataReader.CommandText =
      "SELECT name,physical_name = Substring(physical_name,1,Len(physical_name)-len('" & Replace(_DataBaseName, "'", "''") & "')-3), size,max_size,growth,type_desc " &
      "  FROM sys.master_files" &
      "  WHERE [database_id] = DB_ID('" & Replace(_DataBaseName, "'", "''") & "');"

    If DataReader.ExecuteReader = False Then

      ' La lecture de la base a échouée.
      _ErrorMsg = DataReader.ErrorMsg
      FillFileList = False
      Exit Function

    End If

    ' La lecture est OK

    If DataReader.HasRows = False Then

      ' Il n'y a aucun enregistrement dans la base: inconstance mais tolérée.

    Else

      While DataReader.Read

        drinfo = CType(ds, dsDataInfo0).datainfo.NewdatainfoRow

        With DataReader
          drinfo.name = .GetString(2)
          drinfo.size_base = Val(.GetString(4))
          If Val(.GetString(5)) <= Integer.MaxValue Then
            drinfo.size_max = Val(.GetString(5))
          Else
            drinfo.size_max = 0
          End If
          drinfo.increment = .GetString(6)
          drinfo.type = .GetString(7)

        End With

        CType(ds, dsDataInfo0).datainfo.AdddatainfoRow(drinfo)

      End While

    End If

    DataReader.Close()
    DataReader = Nothing

    FillFileList = True

  End Function

  ''' <summary>
  ''' Remplit une ArrayList avec la liste des champs d'une table.
  ''' </summary>
  ''' <param name="p_TableName">Nom de la table.</param>
  ''' <param name="al">ArrayList devant contenir la liste des colonnes.</param>
  ''' <returns>True si la méthode a pu s'exécuter correctement, False sinon.</returns>
  ''' <remarks></remarks>
  Public Overrides Function FillColumnList(
    ByVal p_TableName As String,
    ByRef al As System.Collections.ArrayList,
    Optional ByVal LetterCase As eDataLetterCase = eDataLetterCase.ToUpper
    ) As Boolean

    Dim DataReader As claDataReader

    al = New System.Collections.ArrayList

    f_Raz_Result()

    ' Lecture du DataReader.
    DataReader = New claSQLReader(Me)
    DataReader.CommandText =
      "SELECT COLUMN_NAME" & _
      " FROM INFORMATION_SCHEMA.COLUMNS" & _
      " WHERE TABLE_NAME = '" & Replace(p_TableName, "'", "''") & "'"

    If DataReader.ExecuteReader = False Then

      ' La lecture de la base a échouée.
      _ErrorMsg = DataReader.ErrorMsg
      FillColumnList = False
      Exit Function

    End If

    If DataReader.HasRows = False Then

      ' Il n'y a aucun enregistrement : impossible

    Else

      While DataReader.Read
        ' Lecture des champs
        Select Case LetterCase

          Case eDataLetterCase.ToLower

            al.Add(DataReader.GetString(0).ToLower)

          Case eDataLetterCase.ToUpper

            al.Add(DataReader.GetString(0).ToUpper)

          Case Else

            al.Add(DataReader.GetString(0))

        End Select
      End While

    End If

    DataReader.Close()
    DataReader = Nothing

    FillColumnList = True

  End Function

  ''' <summary>
  ''' Retourne la liste des champs d'une table.
  ''' </summary>
  ''' <param name="TableName">Nom de la table.</param>
  ''' <param name="TableAlias">Alias de la table.</param>
  ''' <param name="LetterCase">Indique si renvoi de la liste en majuscule ou minuscule.</param>
  ''' <returns>Une chaine contenant la liste des champs séparés par une virgule, ou vide en cas d'échec.</returns>
  ''' <remarks></remarks>
  Public Overrides Function GetColumnListString(
    ByVal TableName As String,
    Optional ByVal TableAlias As String = "",
    Optional ByVal LetterCase As eDataLetterCase = eDataLetterCase.ToUpper
    ) As String

    Dim al As New System.Collections.ArrayList
    Dim str As String = String.Empty

    If FillColumnList(TableName, al, LetterCase) = False Then

      Return "Error: " + _ErrorMsg + vbCrLf

    End If

    Select Case TableAlias

      Case String.Empty

        For Each fieldname As String In al

          str += ", " + fieldname

        Next

      Case Else

        If TableAlias.EndsWith(".") = False Then
          TableAlias += "."
        End If

        For Each fieldname As String In al

          str += ", " + TableAlias + fieldname

        Next

    End Select

    If str.Length = 0 Then
      Return str
    End If

    Return str.Substring(1)

  End Function

  Public Overrides Function GetDataBaseSizeKo(
    ByRef p_Size As Long
    ) As Boolean

    Dim Reader As claDataReader

    f_Raz_Result()

    p_Size = 0

    Reader = New claSQLReader(Me)

    With Reader

      .CommandText =
        "exec xp_getdbsize"

      If .ExecuteReader = False Then

        ' La lecture de la base a échouée.
        _ErrorMsg = .ErrorMsg
        GetDataBaseSizeKo = False
        Exit Function

      End If

      ' La lecture est OK

      If .HasRows = False Then

        ' On n'a pas droit au résultat ...

      Else

        If .Read Then

          p_Size = .GetInt64(3) * 64

        End If

      End If

      .Close()

    End With

    GetDataBaseSizeKo = True

  End Function

  ''' <summary>
  ''' Indique si une base de données existe sur le serveur.
  ''' </summary>
  ''' <param name="p_NomBase">Nom de la base de données.</param>
  ''' <returns>True si la base existe, False sinon.</returns>
  ''' <remarks></remarks>
  Public Function ExisteDataBase(ByVal p_NomBase As String) As Boolean

    Dim DataReader As claDataReader

    ExisteDataBase = False

    Dim Reader As New claSQLReader(Me)
    f_Raz_Result()
    DataReader = Reader
    DataReader.CommandText =
      "SELECT * FROM master.dbo.sysdatabases" & _
      "  WHERE name='" & Replace(p_NomBase, "'", "''") & "'"

    If DataReader.ExecuteReader = False Then

      ' La lecture de la base a échouée.
      _ErrorMsg = DataReader.ErrorMsg
      ExisteDataBase = False

    ElseIf DataReader.HasRows = False Then

      ' Il n'y a pas d'enregistrement: c'est normal
      ExisteDataBase = False

    Else
      ExisteDataBase = True
    End If

    DataReader.Close()
    DataReader = Nothing

  End Function

  ''' <summary>
  ''' Formate le message d'une erreur SQL Server et garde son code dans ErrorCode.
  ''' </summary>
  Public Function SetErrorMsg(ByVal e As SqlException) As String

    _ErrorCode = e.ErrorCode

    Return e.Message & ControlChars.NewLine & "Code    : " & e.ErrorCode

  End Function

#End Region

End Class
