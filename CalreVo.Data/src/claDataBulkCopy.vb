''' <summary>
''' Provides a base for bulk-writing a DataTable into a database table, holding timeout, batch size
''' and duplicate-key settings. Its write, mapping and drop members do nothing or return False here,
''' so derived classes must override them to have any effect. The parameterless Drop_dbTempTable
''' passes the stored temp table name to the overridable overload, so a subclass that records that
''' name can drop the table later without the caller supplying it.
''' </summary>
Public Class claDataBulkCopy
    Protected _Connection As claDataConnection
    ''' <summary>
    ''' Starts empty, and no member of this class changes it.
    ''' </summary>
    Protected _ErrorMsg As String = ""
    Protected _CreateTableScript As String
    Protected _dbTempTableName As String
    Protected _IgnoreDuplicateKeys As Boolean
    Protected _TimeOut As Integer
    Protected _BatchSize As Integer

    Property TimeOut As Integer
        Get
            Return _TimeOut
        End Get
        Set(ByVal value As Integer)
            _TimeOut = value
        End Set
    End Property
    Property BatchSize As Integer
        Get
            Return _BatchSize
        End Get
        Set(ByVal value As Integer)
            _BatchSize = value
        End Set
    End Property
    Property IgnoreDuplicateKeys As Boolean
        Get
            Return _IgnoreDuplicateKeys
        End Get
        Set(ByVal value As Boolean)
            _IgnoreDuplicateKeys = value
        End Set
    End Property

    Public ReadOnly Property CreateTableScript As String
        Get
            Return _CreateTableScript
        End Get
    End Property
    Public ReadOnly Property dbTempTableName As String
        Get
            Return _dbTempTableName
        End Get
    End Property
    'Read-only properties
    Public ReadOnly Property ErrorMsg As String
        Get
            Return _ErrorMsg
        End Get
    End Property

    Sub New(ByVal Connection As claDataConnection)
        _CreateTableScript = ""
        _dbTempTableName = ""
        ' Nothing converts to False and 0 here, so TimeOut and BatchSize start at 0 until they are
        ' set.
        _IgnoreDuplicateKeys = Nothing
        _TimeOut = Nothing
        _BatchSize = Nothing
    End Sub

    Overridable Sub Set_ColumnMapping_DataTable(ByVal p_DataTable As DataTable, ByVal p_TableName As String)
    End Sub

    Overridable Sub Add_ColumnMapping(ByVal p_ColumnName As String)

    End Sub
    Overridable Sub Add_ColumnMapping(ByVal p_ColumnName_Datatable As String, ByVal p_ColumnName_db As String)

    End Sub


    ''' <summary>
    ''' The base version always reports failure by returning False.
    ''' </summary>
    Overridable Function Write(ByVal p_table As DataTable, ByVal p_DestinationTableName As String) As Boolean
        Return False
    End Function

    Overridable Function Write_New_dbTempTable(ByVal p_Datatable As DataTable, ByVal p_DestinationTableName As String) As Boolean
        Return False
    End Function
    Sub Drop_dbTempTable()
        Drop_dbTempTable(_dbTempTableName)
    End Sub
    ''' <summary>
    ''' Empty here, so nothing is dropped unless a subclass supplies the drop.
    ''' </summary>
    Overridable Sub Drop_dbTempTable(ByVal p_TempTableName As String)

    End Sub

End Class
