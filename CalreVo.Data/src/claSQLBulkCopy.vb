Imports System.Data.SqlClient
Imports CalreVo
Imports CalreVo.Tools

#Region "claSQLBulkCopy"
''' <summary>
''' Fills SQL Server tables from DataTables through SqlBulkCopy and can create and drop a local
''' temporary table for the upload; errors are reported through _ErrorMsg and a False result instead
''' of exceptions.
''' </summary>
Public Class claSQLBulkCopy
    Inherits claDataBulkCopy

    Dim _SqlBulkCopy As System.Data.SqlClient.SqlBulkCopy

    Sub New(Connection As claSQLConnection)
        MyBase.New(Connection)

        ' A timeout of 0 means no time limit for SqlBulkCopy, and a batch size of 0 sends all rows
        ' as one batch.
        _Connection = Connection
        _TimeOut = 0
        _BatchSize = 0
        ' While a transaction is open the bulk copy must be enlisted in it; otherwise the server
        ' refuses the copy on that connection.
        If _Connection.TransactionStarted Then
            _SqlBulkCopy = New System.Data.SqlClient.SqlBulkCopy(Connection.SQLConnection, SqlBulkCopyOptions.Default, CType(_Connection, claSQLConnection).SQLTransaction)
        Else
            _SqlBulkCopy = New System.Data.SqlClient.SqlBulkCopy(Connection.SQLConnection)
        End If
    End Sub

    ''' <summary>
    ''' Maps DataTable columns to the destination's columns without regard to case, using the
    ''' database's spelling of each name. Columns missing from the table are left unmapped, and
    ''' mappings add up over repeated calls.
    ''' </summary>
    Public Overrides Sub Set_ColumnMapping_DataTable(p_DataTable As System.Data.DataTable, p_TableName As String)

        _ErrorMsg = ""

        Dim al_Column As New ArrayList()
        If _Connection.FillColumnList(p_TableName, al_Column, eDataLetterCase.Unchanged) = False Then
            _ErrorMsg = _Connection.ErrorMsg
            Exit Sub
        End If

        Dim d_Column As New Dictionary(Of String, String)
        For Each cn As String In al_Column
            d_Column.Add(cn.ToUpper(), cn)
        Next

        For Each dc As System.Data.DataColumn In p_DataTable.Columns
            If d_Column.ContainsKey(dc.ColumnName.ToUpper()) = True Then
                _SqlBulkCopy.ColumnMappings.Add(dc.ColumnName, d_Column(dc.ColumnName.ToUpper()))
            End If
        Next


    End Sub
    Public Overrides Sub Add_ColumnMapping(p_ColumnName As String)
        _ErrorMsg = ""

        _SqlBulkCopy.ColumnMappings.Add(p_ColumnName, p_ColumnName)
        Return

    End Sub
    Public Overrides Sub Add_ColumnMapping(p_ColumnName_Datatable As String, p_ColumnName_db As String)

        _ErrorMsg = ""

        _SqlBulkCopy.ColumnMappings.Add(p_ColumnName_Datatable, p_ColumnName_db)
        Return
    End Sub

    Public Overrides Function Write(p_Datatable As DataTable, p_DestinationTableName As String) As Boolean
        _ErrorMsg = ""

        Try

            ' The name is bracket-quoted with any ] doubled, so "My]Tab" becomes "[My]]Tab]" and
            ' is sent as one identifier.
            _SqlBulkCopy.DestinationTableName = "[" & p_DestinationTableName.Trim().Replace("]", "]]") & "]"

            _SqlBulkCopy.BulkCopyTimeout = _TimeOut
            _SqlBulkCopy.BatchSize = _BatchSize

            _SqlBulkCopy.WriteToServer(p_Datatable)

            Return True


        Catch ex As SqlException
            ' SQL errors are formatted by the connection; any other exception keeps only its
            ' message.
            _ErrorMsg = CType(_Connection, claSQLConnection).SetErrorMsg(ex)
            Return False
        Catch ex As Exception
            _ErrorMsg = ex.Message
            Return False
        End Try

    End Function

    Public Overrides Function Write_New_dbTempTable(p_Datatable As DataTable, p_DestinationTableName As String) As Boolean

        _ErrorMsg = ""
        _CreateTableScript = ""
        _dbTempTableName = ""

        ' Forces a local temporary table name, so "Import" becomes "#Import", visible only to this
        ' connection.
        If p_DestinationTableName.StartsWith("#") = False Then
            p_DestinationTableName = "#" & p_DestinationTableName
        End If

        SQLServerTool.LoadScript_CreateTable_FromDatatable(p_Datatable, p_DestinationTableName, _IgnoreDuplicateKeys)

        Dim cmd As New claSQLCommand(CType(_Connection, claSQLConnection))

        ' Runs the statements that LoadScript_CreateTable_FromDatatable left in the shared
        ' al_ScriptTool list, in order. It stops at the first failure with the message
        ' "error@statement".
        For Each ssql As String In SQLServerTool.al_ScriptTool
            cmd.CommandText = ssql
            _CreateTableScript &= ssql & ""
            If cmd.ExecuteScalar() = False Then
                _ErrorMsg = cmd.ErrorMsg & "@" & ssql
                Return False
            End If
        Next

        ' The name is recorded only after every create statement succeeded, and before the rows
        ' are written, so Drop_dbTempTable can find it even if Write fails.
        _dbTempTableName = p_DestinationTableName

        Return Me.Write(p_Datatable, p_DestinationTableName)

    End Function

    Public Overrides Sub Drop_dbTempTable(p_TempTableName As String)

        _ErrorMsg = ""

        If String.IsNullOrWhiteSpace(p_TempTableName) Then Exit Sub

        ' Le nom gardé par Write_New_dbTempTable commence par # : le script l'ajoute lui-même
        p_TempTableName = p_TempTableName.TrimStart("#"c)
        SQLServerTool.LoadScript_DropTempTable(p_TempTableName)

        Dim cmd As New claSQLCommand(CType(_Connection, claSQLConnection))
        ' Only the first statement that the drop script leaves in al_ScriptTool is executed.
        cmd.CommandText = CStr(SQLServerTool.al_ScriptTool(0))
        If cmd.ExecuteScalar() = False Then
            _ErrorMsg = cmd.ErrorMsg & "@" & cmd.CommandText
            Exit Sub
        End If

        ' The recorded name is cleared only when it matches the dropped one without its leading #,
        ' so "#Imp" and "Imp" both clear a stored "#Imp".
        If _dbTempTableName.TrimStart("#"c) <> p_TempTableName Then
            Exit Sub
        End If

        _dbTempTableName = ""

    End Sub

End Class
#End Region
