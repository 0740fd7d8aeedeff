Option Explicit On

Partial Public Class claDataObjectProvider
    Protected _DataConnection As CalreVo.Data.claDataConnection

    Private evg_AssemblyLoaded As System.Reflection.Assembly
    Private evg_LoadedTypes() As System.Type
    Private svg_LoadedTypesMessage As String = ""

    Public Const ctOracleDriver_ODP As String = "odp"
    Public Const ctOracleDriver_ManagedDataAccess As String = "omda"

    Sub New()
        _DataConnection = Nothing
        evg_AssemblyLoaded = Nothing
    End Sub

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

        evg_AssemblyLoaded = Nothing
        vl_DataEngine = p_DataEngine

        Select Case vl_DataEngine
            Case eDataEngine.MS_SQLServer
                _DataConnection = New CalreVo.Data.claSQLConnection
            Case eDataEngine.MySQL
                _DataConnection = CType(CreateDriverObject("MySql.Data", "Connection", Nothing), claDataConnection)
            Case eDataEngine.Oracle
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
        _DataConnection.DriverName = p_DriverName
        NewDataConnection = _DataConnection
    End Function

    Public Function NewDataReader() As CalreVo.Data.claDataReader
        Select Case _DataConnection.DataEngine
            Case eDataEngine.MS_SQLServer
                NewDataReader = New CalreVo.Data.claSQLReader(_DataConnection)
            Case eDataEngine.Oracle
                If _DataConnection.DriverName = ctOracleDriver_ODP Then
                    NewDataReader = CType(CreateDriverObject(ctOracleDriver_ODP, "DataReader", _DataConnection), claDataReader)
                ElseIf _DataConnection.DriverName = ctOracleDriver_ManagedDataAccess Then
                    NewDataReader = CType(CreateDriverObject("Oracle.ManagedDataAccess", "DataReader", _DataConnection), claDataReader)
                Else
                    NewDataReader = CType(CreateDriverObject(ctOracleDriver_ODP, "DataReader", _DataConnection), claDataReader)
                End If
            Case eDataEngine.MySQL
                NewDataReader = CType(CreateDriverObject("MySql.Data", "DataReader", _DataConnection), claDataReader)
            Case Else
                Return Nothing 'Not Supported or Not Tested for this DataEngine
        End Select
    End Function

    Public Function NewDataCommand() As CalreVo.Data.claDataCommand
        Select Case _DataConnection.DataEngine
            Case eDataEngine.MS_SQLServer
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

    Public Function NewDataAdapter() As claDataAdapter
        Select Case _DataConnection.DataEngine
            Case eDataEngine.MS_SQLServer
                NewDataAdapter = New claSQLAdapter(_DataConnection)
            Case eDataEngine.MySQL
                NewDataAdapter = CType(CreateDriverObject("MySql.Data", "DataAdapter", _DataConnection), claDataAdapter)
            Case eDataEngine.Oracle
                If _DataConnection.DriverName = ctOracleDriver_ODP Then
                    NewDataAdapter = CType(CreateDriverObject(ctOracleDriver_ODP, "DataAdapter", _DataConnection), claDataAdapter)
                ElseIf _DataConnection.DriverName = ctOracleDriver_ManagedDataAccess Then
                    NewDataAdapter = CType(CreateDriverObject("Oracle.ManagedDataAccess", "DataAdapter", _DataConnection), claDataAdapter)
                Else
                    NewDataAdapter = CType(CreateDriverObject(ctOracleDriver_ODP, "DataAdapter", _DataConnection), claDataAdapter)
                End If
            Case Else
                Return Nothing 'Not Supported or Not Tested for this DataEngine
        End Select
    End Function

    Public Function NewFillAdapter() As claDataAdapter
        Select Case _DataConnection.DataEngine
            Case eDataEngine.MS_SQLServer
                NewFillAdapter = New CalreVo.Data.claSQLFillAdapter(_DataConnection)
            Case eDataEngine.Oracle
                If _DataConnection.DriverName = ctOracleDriver_ODP Then
                    NewFillAdapter = CType(CreateDriverObject(ctOracleDriver_ODP, "FillAdapter", _DataConnection), claDataAdapter)
                ElseIf _DataConnection.DriverName = ctOracleDriver_ManagedDataAccess Then
                    NewFillAdapter = CType(CreateDriverObject("Oracle.ManagedDataAccess", "FillAdapterDriver", _DataConnection), claDataAdapter)
                Else
                    NewFillAdapter = CType(CreateDriverObject(ctOracleDriver_ODP, "FillAdapter", _DataConnection), claDataAdapter)
                End If
            Case eDataEngine.MySQL
                NewFillAdapter = CType(CreateDriverObject("MySql.Data", "FillAdapterDriver", _DataConnection), claDataAdapter)
            Case Else
                Return Nothing 'Not Supported or Not Tested for this DataEngine
        End Select
    End Function

    Public Function NewGenericFillAdapter(ByVal p_Table As System.Data.DataTable) As CalreVo.Data.claDataAdapter
        Dim vl_DataAdapter As claDataAdapter

        vl_DataAdapter = NewFillAdapter()
        If vl_DataAdapter Is Nothing Then
            NewGenericFillAdapter = Nothing
        Else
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
        Select Case _DataConnection.DataEngine
            Case eDataEngine.MS_SQLServer
                NewBulkCopy = New claSQLBulkCopy(_DataConnection)
            Case Else
                Return Nothing 'Not Supported or Not Tested for this DataEngine
        End Select
    End Function

    Public Function SQLvalue_Date(ByVal p_Date As Date) As String
        Dim vl_Value As String

        Select Case _DataConnection.DataEngine
            Case eDataEngine.MS_SQLServer
                Return "'" & p_Date.ToString("yyyy'-'MM'-'dd") & "'"
            Case Else
                vl_Value = p_Date.ToString("yyyy'-'MM'-'dd")
        End Select
        SQLvalue_Date = "'" & vl_Value & "'"
    End Function

    Public Function SQLvalue_DateTime(ByVal p_Date As DateTime) As String
        Dim vl_Value As String

        Select Case _DataConnection.DataEngine
            Case eDataEngine.MS_SQLServer
                Return "'" & p_Date.ToString("yyyy'-'MM'-'dd' 'HH':'mm':'ss'.'fff") & "'"
            Case Else
                vl_Value = p_Date.ToString("yyyy'-'MM'-'dd' 'HH':'mm':'ss'.'fff")
        End Select
        SQLvalue_DateTime = "'" & vl_Value & "'"
    End Function

    Public Function SQLvalue_DateTimeOffset(ByVal p_Date As DateTime) As String
        Dim vl_Value As String

        Select Case _DataConnection.DataEngine
            Case eDataEngine.MS_SQLServer
                Return "'" & p_Date.ToString("yyyy'-'MM'-'dd' 'HH':'mm':'ss'.'fff zzz") & "'"
            Case Else
                vl_Value = p_Date.ToString("yyyy'-'MM'-'dd' 'HH':'mm':'ss'.'fff zzz")
        End Select
        SQLvalue_DateTimeOffset = "'" & vl_Value & "'"
    End Function

    Public Function SQLvalue_Boolean(ByVal p_Boolean As Boolean) As String
        'return 0 for false
        Return (-CInt(p_Boolean)).ToString
    End Function

    Public Function SQLvalue_String(ByVal p_String As String) As String
        Select Case _DataConnection.DataEngine
            Case eDataEngine.MS_SQLServer
                SQLvalue_String = "N'" & p_String.Replace("'", "''") & "'"
            Case Else
                SQLvalue_String = "'" & p_String.Replace("'", "''") & "'"
        End Select
    End Function

    Private Function CreateDriverObject(ByVal p_AssemblyFileShortName As String, ByVal p_ClassFullName As String, ByVal p_Parameter As Object) As Object
        Dim vl_Found As Boolean
        Dim vl_Type As System.Type
        Dim vl_ExceptionMessage As String
        Dim vl_Exeption As System.Exception
        Dim vl_AssemblyFileShortName As String

        vl_AssemblyFileShortName = "CreateDriverObject from " & p_AssemblyFileShortName.ToLower & p_ClassFullName.ToLower
        vl_Found = False
        vl_Type = Nothing

        If p_ClassFullName.ToLower <> "connection" Then
            If _DataConnection Is Nothing Then Throw New System.Exception("Error: " & vl_AssemblyFileShortName & " - No DataConnection defined in claDataObjectProvider")
            If Not _DataConnection.IsReady Then Throw New System.Exception("Error: " & vl_AssemblyFileShortName & " - DataConnection is not ready")
        End If
        If evg_AssemblyLoaded Is Nothing Then
            If LoadDriverAssembly(p_AssemblyFileShortName) = False Then
                Return Nothing
            End If
        End If

        For Each vl_Type In evg_LoadedTypes
            If vl_Type.Name.ToLower = vl_AssemblyFileShortName Then
                vl_Found = True
                Exit For
            End If
        Next
        If Not vl_Found Then
            Throw New System.Exception("Could not find Type: " & vl_AssemblyFileShortName & vbNewLine & Me.svg_LoadedTypesMessage)
        End If

        Try
            If p_Parameter Is Nothing Then
                CreateDriverObject = Activator.CreateInstance(vl_Type)
            Else
                CreateDriverObject = Activator.CreateInstance(vl_Type, p_Parameter)
            End If
        Catch flv_Exeption As System.Exception
            vl_Exeption = flv_Exeption
            vl_ExceptionMessage = "Error: " & vl_AssemblyFileShortName & vbNewLine & Me.svg_LoadedTypesMessage & vbNewLine & flv_Exeption.Message
            Do Until vl_Exeption.InnerException Is Nothing
                vl_ExceptionMessage = vl_ExceptionMessage & vbNewLine & vl_Exeption.InnerException.Message
                vl_Exeption = vl_Exeption.InnerException
            Loop
            Throw New System.Exception(vl_ExceptionMessage, flv_Exeption)
        End Try
    End Function

End Class
