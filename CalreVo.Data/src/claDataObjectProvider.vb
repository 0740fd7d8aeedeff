' Creates connection, reader, command, adapter and bulk-copy objects for a database engine, and
' formats values as SQL literals for that engine. SQL Server objects are built directly. MySQL and
' Oracle objects are built by reflection from a driver assembly named "CalreVo.Data." plus a short
' name, and its classes are found by the prefix of its connection subclass. NewDataConnection must
' run first, or a connection must be given to the constructor, because the other factories and
' most formatters read the engine and driver name from _DataConnection. The loaded assembly, its
' type list and the class prefix are cached in fields and reused until NewDataConnection clears
' them.
Option Explicit On

Partial Public Class claDataObjectProvider
    ''' <summary>
    ''' The factories read the engine and driver name from this connection and pass it to the
    ''' constructors of driver objects; NewDataConnection replaces it.
    ''' </summary>
    Protected _DataConnection As CalreVo.Data.claDataConnection

    ''' <summary>
    ''' Driver assembly cache: when it is Nothing, the next CreateDriverObject call loads an
    ''' assembly.
    ''' </summary>
    Private evg_AssemblyLoaded As System.Reflection.Assembly
    ''' <summary>
    ''' Every type of the loaded driver assembly, searched by name in CreateDriverObject.
    ''' </summary>
    Private evg_LoadedTypes() As System.Type
    ''' <summary>
    ''' Space-separated names of the loaded types, appended to error messages to show what the
    ''' driver assembly holds.
    ''' </summary>
    Private svg_LoadedTypesMessage As String = ""
    ' Préfixe des classes du driver, lu sur sa classe de connexion (claOraConnection donne "claora")
    Private svg_DriverClassPrefix As String = ""

    ''' <summary>
    ''' Selects the ODP driver and is also passed as the assembly short name, giving
    ''' CalreVo.Data.odp.
    ''' </summary>
    Public Const ctOracleDriver_ODP As String = "odp"
    ''' <summary>
    ''' Selects the CalreVo.Data.Oracle.ManagedDataAccess assembly; unlike odp, this value is not
    ''' itself the short name.
    ''' </summary>
    Public Const ctOracleDriver_ManagedDataAccess As String = "omda"

    Sub New()
        _DataConnection = Nothing
        evg_AssemblyLoaded = Nothing
    End Sub

    ''' <summary>
    ''' Wraps an existing connection without loading anything; the first driver object request loads
    ''' the assembly that matches the connection's DriverName.
    ''' </summary>
    Sub New(ByVal p_DataConnection As CalreVo.Data.claDataConnection)
        _DataConnection = p_DataConnection
    End Sub

    Protected Property DataConnection() As CalreVo.Data.claDataConnection
        Get
            DataConnection = _DataConnection
        End Get
        Set(ByVal Value As CalreVo.Data.claDataConnection)
            _DataConnection = Value
        End Set
    End Property

    Public Function NewDataConnection(ByVal p_DataEngine As eDataEngine) As CalreVo.Data.claDataConnection
        Return NewDataConnection(p_DataEngine, "")
    End Function

    Public Function NewDataConnection(ByVal p_DataEngine As eDataEngine, ByVal p_DriverName As String) As CalreVo.Data.claDataConnection
        Dim vl_DataEngine As eDataEngine

        ' Clearing the cache makes CreateDriverObject load this engine's assembly instead of
        ' reusing one loaded for an earlier connection.
        evg_AssemblyLoaded = Nothing
        vl_DataEngine = p_DataEngine

        Select Case vl_DataEngine
            Case eDataEngine.SQLServer
                _DataConnection = New CalreVo.Data.claSQLConnection
            Case eDataEngine.MySQL
                _DataConnection = CType(CreateDriverObject("MySql.Data", "Connection", Nothing), claDataConnection)
            Case eDataEngine.Oracle
                ' An empty or unknown driver name takes the ODP driver, as "odp" does.
                If p_DriverName = ctOracleDriver_ODP Then
                    _DataConnection = CType(CreateDriverObject(ctOracleDriver_ODP, "Connection", Nothing), claDataConnection)
                ElseIf p_DriverName = ctOracleDriver_ManagedDataAccess Then
                    _DataConnection = CType(CreateDriverObject("Oracle.ManagedDataAccess", "Connection", Nothing), claDataConnection)
                Else
                    _DataConnection = CType(CreateDriverObject(ctOracleDriver_ODP, "Connection", Nothing), claDataConnection)
                End If
            Case Else
                Throw New System.Exception("No Default DataConnection for DataEngine " & CStr(p_DataEngine))
        End Select
        ' The name is stored as passed, so an empty name stays empty and the later factories also
        ' reach ODP through their Else branches.
        _DataConnection.DriverName = p_DriverName
        NewDataConnection = _DataConnection
    End Function

    ''' <summary>
    ''' Repeats NewDataConnection's engine and driver choice so the reader comes from the same
    ''' assembly; for driver engines CreateDriverObject requires a ready connection, and unsupported
    ''' engines give Nothing.
    ''' </summary>
    Public Function NewDataReader() As CalreVo.Data.claDataReader
        Select Case _DataConnection.DataEngine
            Case eDataEngine.SQLServer
                NewDataReader = New CalreVo.Data.claSQLReader(_DataConnection)
            Case eDataEngine.Oracle
                If _DataConnection.DriverName = ctOracleDriver_ODP Then
                    NewDataReader = CType(CreateDriverObject(ctOracleDriver_ODP, "Reader", _DataConnection), claDataReader)
                ElseIf _DataConnection.DriverName = ctOracleDriver_ManagedDataAccess Then
                    NewDataReader = CType(CreateDriverObject("Oracle.ManagedDataAccess", "Reader", _DataConnection), claDataReader)
                Else
                    NewDataReader = CType(CreateDriverObject(ctOracleDriver_ODP, "Reader", _DataConnection), claDataReader)
                End If
            Case eDataEngine.MySQL
                NewDataReader = CType(CreateDriverObject("MySql.Data", "Reader", _DataConnection), claDataReader)
            Case Else
                Return Nothing 'Not Supported or Not Tested for this DataEngine
        End Select
    End Function

    ''' <summary>
    ''' Same dispatch as NewDataReader, creating the engine's command class around the current
    ''' connection.
    ''' </summary>
    Public Function NewDataCommand() As CalreVo.Data.claDataCommand
        Select Case _DataConnection.DataEngine
            Case eDataEngine.SQLServer
                NewDataCommand = New CalreVo.Data.claSQLCommand(_DataConnection)
            Case eDataEngine.Oracle
                If _DataConnection.DriverName = ctOracleDriver_ODP Then
                    NewDataCommand = CType(CreateDriverObject(ctOracleDriver_ODP, "Command", _DataConnection), claDataCommand)
                ElseIf _DataConnection.DriverName = ctOracleDriver_ManagedDataAccess Then
                    NewDataCommand = CType(CreateDriverObject("Oracle.ManagedDataAccess", "Command", _DataConnection), claDataCommand)
                Else
                    NewDataCommand = CType(CreateDriverObject(ctOracleDriver_ODP, "Command", _DataConnection), claDataCommand)
                End If
            Case eDataEngine.MySQL
                NewDataCommand = CType(CreateDriverObject("MySql.Data", "Command", _DataConnection), claDataCommand)
            Case Else
                Return Nothing 'Not Supported or Not Tested for this DataEngine
        End Select
    End Function

    ''' <summary>
    ''' Same dispatch, creating the adapter class that NewGenericDataAdapter configures for reading
    ''' and writing.
    ''' </summary>
    Public Function NewDataAdapter() As claDataAdapter
        Select Case _DataConnection.DataEngine
            Case eDataEngine.SQLServer
                NewDataAdapter = New claSQLAdapter(_DataConnection)
            Case eDataEngine.MySQL
                NewDataAdapter = CType(CreateDriverObject("MySql.Data", "Adapter", _DataConnection), claDataAdapter)
            Case eDataEngine.Oracle
                If _DataConnection.DriverName = ctOracleDriver_ODP Then
                    NewDataAdapter = CType(CreateDriverObject(ctOracleDriver_ODP, "Adapter", _DataConnection), claDataAdapter)
                ElseIf _DataConnection.DriverName = ctOracleDriver_ManagedDataAccess Then
                    NewDataAdapter = CType(CreateDriverObject("Oracle.ManagedDataAccess", "Adapter", _DataConnection), claDataAdapter)
                Else
                    NewDataAdapter = CType(CreateDriverObject(ctOracleDriver_ODP, "Adapter", _DataConnection), claDataAdapter)
                End If
            Case Else
                Return Nothing 'Not Supported or Not Tested for this DataEngine
        End Select
    End Function

    ''' <summary>
    ''' Same dispatch, creating the FillAdapter class used by NewGenericFillAdapter.
    ''' </summary>
    Public Function NewFillAdapter() As claDataAdapter
        Select Case _DataConnection.DataEngine
            Case eDataEngine.SQLServer
                NewFillAdapter = New CalreVo.Data.claSQLFillAdapter(_DataConnection)
            Case eDataEngine.Oracle
                If _DataConnection.DriverName = ctOracleDriver_ODP Then
                    NewFillAdapter = CType(CreateDriverObject(ctOracleDriver_ODP, "FillAdapter", _DataConnection), claDataAdapter)
                ElseIf _DataConnection.DriverName = ctOracleDriver_ManagedDataAccess Then
                    NewFillAdapter = CType(CreateDriverObject("Oracle.ManagedDataAccess", "FillAdapter", _DataConnection), claDataAdapter)
                Else
                    NewFillAdapter = CType(CreateDriverObject(ctOracleDriver_ODP, "FillAdapter", _DataConnection), claDataAdapter)
                End If
            Case eDataEngine.MySQL
                NewFillAdapter = CType(CreateDriverObject("MySql.Data", "FillAdapter", _DataConnection), claDataAdapter)
            Case Else
                Return Nothing 'Not Supported or Not Tested for this DataEngine
        End Select
    End Function

    Public Function NewGenericDataAdapter(ByVal p_Table As System.Data.DataTable) As CalreVo.Data.claDataAdapter
        Dim vl_DataAdapter As claDataAdapter
        Dim vl_KeyColumns() As DataColumn
        Dim vl_Column As DataColumn

        vl_DataAdapter = NewDataAdapter()
        ' Passes Nothing back for unsupported engines before any setup is done on the adapter.
        If vl_DataAdapter Is Nothing Then Return Nothing

        ' Clé primaire de la table, sinon sa première colonne
        vl_KeyColumns = p_Table.PrimaryKey
        ' A table without columns keeps an empty key array, so the loop below adds no parameters.
        If vl_KeyColumns.Length = 0 AndAlso p_Table.Columns.Count > 0 Then vl_KeyColumns = {p_Table.Columns(0)}

        With vl_DataAdapter
            .AddTableMappings(p_Table.TableName)
            .TableName = p_Table.TableName
            ' The table name is concatenated unquoted, so it must be a valid identifier for the
            ' engine.
            .SelectText = "SELECT * FROM " & p_Table.TableName
            For Each vl_Column In p_Table.Columns
                ' For columns Id (key) and Name, Id gets an insert and a where parameter, while
                ' Name only gets a write parameter.
                If Array.IndexOf(vl_KeyColumns, vl_Column) >= 0 Then
                    .AddInsertParameter(vl_Column)
                    .AddWhereParameter(vl_Column)
                Else
                    .AddWriteParameter(vl_Column)
                End If
            Next
            .BuildWriteCommands()
            .BuildDeleteCommand()
        End With
        NewGenericDataAdapter = vl_DataAdapter
    End Function

    Public Function NewGenericFillAdapter(ByVal p_Table As System.Data.DataTable) As CalreVo.Data.claDataAdapter
        Dim vl_DataAdapter As claDataAdapter

        vl_DataAdapter = NewFillAdapter()
        If vl_DataAdapter Is Nothing Then
            NewGenericFillAdapter = Nothing
        Else
            ' Only the mapping, table name and SELECT are set here; no parameters, write or delete
            ' commands are added.
            vl_DataAdapter.AddTableMappings(p_Table.TableName)
            With vl_DataAdapter
                .TableName = p_Table.TableName
                .SelectText = "SELECT * FROM " & p_Table.TableName
            End With
            NewGenericFillAdapter = vl_DataAdapter
        End If
    End Function

    'Only Supported for SQL Data Engine
    Public Function NewBulkCopy() As claDataBulkCopy
        ' MySQL, Oracle and any unknown engine all give Nothing.
        Select Case _DataConnection.DataEngine
            Case eDataEngine.SQLServer
                NewBulkCopy = New claSQLBulkCopy(_DataConnection)
            Case Else
                Return Nothing 'Not Supported or Not Tested for this DataEngine
        End Select
    End Function

    ''' <summary>
    ''' Both branches produce the same quoted yyyy-MM-dd text, and the quoted separators in the
    ''' format are written as literal characters.
    ''' </summary>
    Public Function SQLvalue_Date(ByVal p_Date As Date) As String
        Dim vl_Value As String

        Select Case _DataConnection.DataEngine
            Case eDataEngine.SQLServer
                Return "'" & p_Date.ToString("yyyy'-'MM'-'dd") & "'"
            Case Else
                vl_Value = p_Date.ToString("yyyy'-'MM'-'dd")
        End Select
        SQLvalue_Date = "'" & vl_Value & "'"
    End Function

    ''' <summary>
    ''' Quoted text with 24-hour time and three-digit milliseconds, identical for every engine.
    ''' </summary>
    Public Function SQLvalue_DateTime(ByVal p_Date As DateTime) As String
        Dim vl_Value As String

        Select Case _DataConnection.DataEngine
            Case eDataEngine.SQLServer
                Return "'" & p_Date.ToString("yyyy'-'MM'-'dd' 'HH':'mm':'ss'.'fff") & "'"
            Case Else
                vl_Value = p_Date.ToString("yyyy'-'MM'-'dd' 'HH':'mm':'ss'.'fff")
        End Select
        SQLvalue_DateTime = "'" & vl_Value & "'"
    End Function

    ''' <summary>
    ''' On a DateTime, the zzz specifier writes the local system time zone offset, such as +02:00,
    ''' rather than an offset held by the value.
    ''' </summary>
    Public Function SQLvalue_DateTimeOffset(ByVal p_Date As DateTime) As String
        Dim vl_Value As String

        Select Case _DataConnection.DataEngine
            Case eDataEngine.SQLServer
                Return "'" & p_Date.ToString("yyyy'-'MM'-'dd' 'HH':'mm':'ss'.'fff zzz") & "'"
            Case Else
                vl_Value = p_Date.ToString("yyyy'-'MM'-'dd' 'HH':'mm':'ss'.'fff zzz")
        End Select
        SQLvalue_DateTimeOffset = "'" & vl_Value & "'"
    End Function

    ''' <summary>
    ''' VB converts True to -1, so negating gives "1" for True and "0" for False, whatever the
    ''' engine.
    ''' </summary>
    Public Function SQLvalue_Boolean(ByVal p_Boolean As Boolean) As String
        'return 0 for false
        Return (-CInt(p_Boolean)).ToString
    End Function

    ''' <summary>
    ''' Each single quote is doubled, so it's becomes 'it''s'; SQL Server gets an N prefix for a
    ''' Unicode literal. p_String must not be Nothing, since Replace is called on it.
    ''' </summary>
    Public Function SQLvalue_String(ByVal p_String As String) As String
        Select Case _DataConnection.DataEngine
            Case eDataEngine.SQLServer
                SQLvalue_String = "N'" & p_String.Replace("'", "''") & "'"
            Case Else
                SQLvalue_String = "'" & p_String.Replace("'", "''") & "'"
        End Select
    End Function

    ''' <summary>
    ''' Byte(), TimeSpan and DateTimeOffset have TypeCode Object, so they are tested after the
    ''' Select; any other type, such as Char or Guid, is reported as String.
    ''' </summary>
    Public Shared Function Get_eDataType_DataColumn(ByVal p_DataColumn As System.Data.DataColumn) As eDataType
        Select Case Type.GetTypeCode(p_DataColumn.DataType)
            Case TypeCode.DateTime : Return eDataType.Date
            Case TypeCode.Boolean : Return eDataType.Boolean
            Case TypeCode.Byte : Return eDataType.Tinyint
            Case TypeCode.Int16 : Return eDataType.Smallint
            Case TypeCode.Int32 : Return eDataType.Integer
            Case TypeCode.Int64 : Return eDataType.Bigint
            Case TypeCode.Decimal : Return eDataType.Decimal
            Case TypeCode.Double, TypeCode.Single : Return eDataType.Double
        End Select
        If p_DataColumn.DataType Is GetType(Byte()) Then Return eDataType.Binary
        If p_DataColumn.DataType Is GetType(TimeSpan) Then Return eDataType.Time
        If p_DataColumn.DataType Is GetType(DateTimeOffset) Then Return eDataType.DateTimeOffset
        Return eDataType.String
    End Function

    ' Charge l'assembly du driver "CalreVo.Data.<nom court>" (CalreVo.Data.odp pour claOra*)
    Private Function LoadDriverAssembly(ByVal p_AssemblyFileShortName As String) As Boolean
        Dim vl_Type As System.Type

        ' Assembly.Load throws if the assembly cannot be found, so a missing driver surfaces as an
        ' exception rather than a False result.
        evg_AssemblyLoaded = System.Reflection.Assembly.Load("CalreVo.Data." & p_AssemblyFileShortName)
        evg_LoadedTypes = evg_AssemblyLoaded.GetTypes()
        svg_DriverClassPrefix = ""
        svg_LoadedTypesMessage = "Types of " & evg_AssemblyLoaded.FullName & ":"
        For Each vl_Type In evg_LoadedTypes
            svg_LoadedTypesMessage &= " " & vl_Type.Name
            ' The prefix is taken from a claDataConnection subclass whose name ends in Connection;
            ' if several match, the last one in the list wins.
            If vl_Type.IsSubclassOf(GetType(claDataConnection)) AndAlso vl_Type.Name.EndsWith("Connection") Then
                svg_DriverClassPrefix = vl_Type.Name.Substring(0, vl_Type.Name.Length - "Connection".Length).ToLower
            End If
        Next
        ' False when no such subclass exists; the assembly and type list stay in the fields either
        ' way.
        Return svg_DriverClassPrefix.Length > 0
    End Function

    ''' <summary>
    ''' Finds the type whose lower-case name equals the prefix plus p_ClassFullName and instantiates
    ''' it, passing p_Parameter to its constructor when given; with prefix claora, "Reader" matches
    ''' a type named claOraReader in any letter case.
    ''' </summary>
    Private Function CreateDriverObject(ByVal p_AssemblyFileShortName As String, ByVal p_ClassFullName As String, ByVal p_Parameter As Object) As Object
        Dim vl_Found As Boolean
        Dim vl_Type As System.Type
        Dim vl_ExceptionMessage As String
        Dim vl_Exception As System.Exception
        Dim vl_CallDescription As String

        vl_CallDescription = "CreateDriverObject from " & p_AssemblyFileShortName.ToLower & " " & p_ClassFullName.ToLower
        vl_Found = False
        vl_Type = Nothing

        ' Only the connection class may be created without a ready connection, because every other
        ' driver class is given the connection.
        If p_ClassFullName.ToLower <> "connection" Then
            If _DataConnection Is Nothing Then Throw New System.Exception("Error: " & vl_CallDescription & " - No DataConnection defined in claDataObjectProvider")
            If Not _DataConnection.IsReady Then Throw New System.Exception("Error: " & vl_CallDescription & " - DataConnection is not ready")
        End If
        ' The first call after the cache is cleared loads the assembly; later calls reuse its
        ' types and prefix and ignore p_AssemblyFileShortName.
        If evg_AssemblyLoaded Is Nothing Then
            If LoadDriverAssembly(p_AssemblyFileShortName) = False Then
                Return Nothing
            End If
        End If

        For Each vl_Type In evg_LoadedTypes
            If vl_Type.Name.ToLower = svg_DriverClassPrefix & p_ClassFullName.ToLower Then
                vl_Found = True
                Exit For
            End If
        Next
        If Not vl_Found Then
            ' Listing the loaded type names shows which names were searched.
            Throw New System.Exception("Could not find Type: " & vl_CallDescription & vbNewLine & Me.svg_LoadedTypesMessage)
        End If

        Try
            If p_Parameter Is Nothing Then
                CreateDriverObject = Activator.CreateInstance(vl_Type)
            Else
                CreateDriverObject = Activator.CreateInstance(vl_Type, p_Parameter)
            End If
        Catch flv_Exception As System.Exception
            vl_Exception = flv_Exception
            vl_ExceptionMessage = "Error: " & vl_CallDescription & vbNewLine & Me.svg_LoadedTypesMessage & vbNewLine & flv_Exception.Message
            ' Activator.CreateInstance wraps constructor failures, so each inner message is
            ' appended to reach the underlying cause, and the caught exception is kept as
            ' InnerException.
            Do Until vl_Exception.InnerException Is Nothing
                vl_ExceptionMessage = vl_ExceptionMessage & vbNewLine & vl_Exception.InnerException.Message
                vl_Exception = vl_Exception.InnerException
            Loop
            Throw New System.Exception(vl_ExceptionMessage, flv_Exception)
        End Try
    End Function

End Class
