' Wraps a SqlDataAdapter so that callers can set SQL text and parameters, read rows, write changes
' back, and get a True/False result with the error text kept in _ErrorMsg instead of an exception.
' The four SqlCommand objects are created once and share the connection's SqlConnection. Fill,
' FillSchema and Update copy the current command texts, the open transaction if there is one, and
' the timeout onto those commands just before they run. Callers add table mappings, parameters and
' where parameters first, then call BuildWriteCommands and BuildDeleteCommand to generate
' InsertText, UpdateText and DeleteText. Tracing attaches OnRowUpdated to the adapter's RowUpdated
' event so that each written row can be logged into _StackTrace.
Imports System.Data.SqlClient

''' <summary>
''' Supports special adapter functionality for retrieving a single row or a number of rows from a Sql Database.
''' </summary>
Public Class claSQLAdapter
    Inherits claDataAdapter


    ''' <summary>
    ''' SQL data adapter
    ''' </summary>
    Private m_Adapter As New SqlDataAdapter
    ''' <summary>
    ''' Select command
    ''' </summary>
    Private m_SelectCommand As SqlCommand
    ''' <summary>
    ''' Insert command
    ''' </summary>
    Private m_InsertCommand As SqlCommand
    ''' <summary>
    ''' Update command
    ''' </summary>
    Private m_UpdateCommand As SqlCommand
    ''' <summary>
    ''' Delete command
    ''' </summary>
    Private m_DeleteCommand As SqlCommand
    ''' <summary>
    ''' Name of the autoincrement field in the database table
    ''' </summary>
    Private m_IdentityField As String
    ''' <summary>
    ''' Value to increment the identity field value by
    ''' </summary>
    Private m_IdentityIncrement As Integer

    ''' <summary>
    ''' Each command is tied to the wrapped SqlConnection here, so later code only has to set the
    ''' text, the transaction and the timeout. _TimeOut is later copied into CommandTimeout, which
    ''' is in seconds, so 900 means fifteen minutes. The identity fields start empty with an
    ''' increment of 1 until SetAutoIncrementOn is called.
    ''' </summary>
    Public Sub New(ByVal Connection As claSQLConnection)
        MyBase.New(Connection)
        m_SelectCommand = New SqlCommand
        m_UpdateCommand = New SqlCommand
        m_InsertCommand = New SqlCommand
        m_DeleteCommand = New SqlCommand
        _TimeOut = 900
        m_SelectCommand.Connection = Connection.SQLConnection
        m_UpdateCommand.Connection = Connection.SQLConnection
        m_InsertCommand.Connection = Connection.SQLConnection
        m_DeleteCommand.Connection = Connection.SQLConnection
        m_Adapter.SelectCommand = m_SelectCommand
        m_Adapter.UpdateCommand = m_UpdateCommand
        m_Adapter.InsertCommand = m_InsertCommand
        m_Adapter.DeleteCommand = m_DeleteCommand
        _Connection = Connection
        m_IdentityField = String.Empty
        m_IdentityIncrement = 1
    End Sub


    ''' <summary>
    ''' Handles the adapter's RowUpdated event, but only while tracing is on. At level 2 it logs the
    ''' statement type and up to the first six column values of each row, because the loop runs from
    ''' 0 to Math.Min(5, upper bound). If any value can't be appended, it writes "???" instead.
    ''' </summary>
    Protected Sub OnRowUpdated(ByVal sender As Object, ByVal e As SqlRowUpdatedEventArgs)

        If _TraceLevel = 2 Then
            _StackTrace.Append(e.StatementType.ToString & " ")

            Try
                Dim l_ColIndex As Integer

                For l_ColIndex = 0 To Math.Min(5, e.Row.ItemArray.GetUpperBound(0))
                    _StackTrace.Append(e.Row(l_ColIndex) & " ")
                Next
            Catch
                _StackTrace.Append("???")
            End Try

            _StackTrace.AppendLine()
        End If

        ' This check runs at both trace levels. It keeps the failing row in _ErrorRow and adds the
        ' status and SQL text to the log, so a caller can inspect them after Update returns False.
        If (e.Status = UpdateStatus.ErrorsOccurred) Then
            _ErrorRow = e.Row
            _StackTrace.AppendLine(e.Status.ToString)
            _StackTrace.AppendLine(e.Command.CommandText)
        End If

    End Sub


    ''' <summary>
    ''' Level 1 records only errors and level 2 also logs every row. Tracing is switched off first
    ''' so the handler is never attached twice, which would log every row twice.
    ''' </summary>
    Public Overrides Sub SetTraceOn(ByVal p_ErrorOnly As Boolean)
        'CHANGE 02/08/2017
        'If we have traceon for the object,
        'then before setting trace for a new criteria we need to switch it off.
        If _TraceLevel > 0 Then
            Me.SetTraceOff()
        End If
        Try
            AddHandler m_Adapter.RowUpdated, AddressOf Me.OnRowUpdated

        Catch
            ' If the handler can't be attached, tracing stays off instead of reporting a level
            ' that has no handler behind it.
            _TraceLevel = 0
            Return
        End Try
        _TraceLevel = IIf(p_ErrorOnly = True, 1, 2)
    End Sub


    ''' <summary>
    ''' The handler is detached only when tracing was on, and any failure to detach is ignored. The
    ''' level is reset to 0 in every case.
    ''' </summary>
    Public Overrides Sub SetTraceOff()
        If _TraceLevel > 0 Then
            Try
                RemoveHandler m_Adapter.RowUpdated, AddressOf Me.OnRowUpdated

            Catch
            End Try
        End If

        _TraceLevel = 0
    End Sub


    ''' <summary>
    ''' Reads only the table structure into the dataset under p_NewTableName, and SchemaType.Mapped
    ''' applies the adapter's table mappings. Unlike Fill, it sets no parameter values or timeout,
    ''' only the select text and the transaction.
    ''' </summary>
    Public Overrides Function FillSchema(ByRef p_DataSet As System.Data.DataSet, ByVal p_NewTableName As String) As Boolean

        _ErrorMsg = ""

        m_SelectCommand.CommandText = _SelectText

        ' The command must join the connection's open transaction, otherwise SqlClient rejects it.
        ' When no transaction is open, the field is cleared so a finished transaction is not
        ' reused.
        If _Connection.TransactionStarted Then
            m_SelectCommand.Transaction = CType(_Connection, claSQLConnection).SQLTransaction

        Else
            m_SelectCommand.Transaction = Nothing

        End If

        Try
            m_Adapter.FillSchema(p_DataSet, SchemaType.Mapped, p_NewTableName)
            Return True

        Catch ex As SqlClient.SqlException
            ' SqlExceptions are turned into text by the connection's SetErrorMsg, while any other
            ' exception keeps its own message.
            _ErrorMsg = CType(_Connection, claSQLConnection).SetErrorMsg(ex)
            Return False

        Catch ex As Exception
            _ErrorMsg = ex.Message
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Same as the dataset overload, but it loads the schema into a single DataTable.
    ''' </summary>
    Public Overrides Function FillSchema(ByRef p_DataTable As System.Data.DataTable) As Boolean

        _ErrorMsg = ""
        m_SelectCommand.CommandText = _SelectText

        If _Connection.TransactionStarted Then
            m_SelectCommand.Transaction = CType(_Connection, claSQLConnection).SQLTransaction

        Else
            m_SelectCommand.Transaction = Nothing

        End If

        Try
            m_Adapter.FillSchema(p_DataTable, SchemaType.Mapped)
            Return True

        Catch ex As SqlException
            _ErrorMsg = CType(_Connection, claSQLConnection).SetErrorMsg(ex)
            Return False

        Catch ex As Exception
            _ErrorMsg = ex.Message
            Return False

        End Try
    End Function


    ''' <summary>
    ''' Runs the select into the dataset and retries failed SQL Server errors. It first clears the
    ''' trace log and the error row so they only describe this call.
    ''' </summary>
    Public Overrides Function Fill(p_Dataset As DataSet) As Boolean
        _ErrorMsg = ""

        Dim l_NumAttempts As Integer

        _StackTrace.Clear()
        _ErrorRow = Nothing
        l_NumAttempts = 1

        If Me._Connection.TransactionStarted Then
            m_SelectCommand.Transaction = CType(_Connection, claSQLConnection).SQLTransaction

        Else
            m_SelectCommand.Transaction = Nothing

        End If

        m_SelectCommand.CommandTimeout = _TimeOut

        ' Values staged in _ValSelectParameters are copied onto the select command's parameters.
        ' The lookup works because both use the trimmed, lowercased name given by
        ' AddSelectParameter.
        If _ValSelectParameters.Count > 0 Then

            Dim l_Enum As IDictionaryEnumerator = _ValSelectParameters.GetEnumerator
            While l_Enum.MoveNext
                m_SelectCommand.Parameters(l_Enum.Key).Value = l_Enum.Value
            End While
        End If

        m_SelectCommand.CommandText = _SelectText

        ' The SQL is tried up to five times. A SqlException whose message has neither of the two
        ' permission-denied texts waits 100 ms and tries again, while a permission error or any
        ' other exception returns False at once. For example, five failures in a row means five
        ' waits of 100 ms, the counter reaches 6, and the loop ends with the last error still in
        ' _ErrorMsg.
        While l_NumAttempts <= 5

            Try
                m_Adapter.Fill(p_Dataset)
                Return True

            Catch ex As SqlClient.SqlException
                _ErrorMsg = CType(_Connection, claSQLConnection).SetErrorMsg(ex)
                If (Not _ErrorMsg.Contains("(SELECT permission denied on object " & Chr(39))) Then
                    If (Not _ErrorMsg.Contains(" is not empty.) (UPDATE permission denied on object " & Chr(39))) Then
                        Threading.Thread.Sleep(100)
                        GoTo NextAttempt
                    End If
                End If

                Return False

            Catch ex As Exception
                _ErrorMsg = ex.Message
                Return False

            End Try

NextAttempt:
            l_NumAttempts += 1
        End While

        Return False

    End Function

    ''' <summary>
    ''' Writes the dataset's added, changed and deleted rows through the insert, update and delete
    ''' commands. The command texts are copied in first, so any Build call must come before this.
    ''' </summary>
    Public Overrides Function Update(p_Dataset As DataSet) As Boolean

        _ErrorMsg = ""

        ' Despite its name, this flag only says whether the connection already has a transaction
        ' open. If so, all three write commands join it, so commit or rollback stays with the
        ' caller.
        Dim pl_LocalTransaction As Boolean = Me._Connection.TransactionStarted

        _ErrorRow = Nothing
        m_UpdateCommand.CommandText = _UpdateText
        _LastPrimaryKey = -1
        m_InsertCommand.CommandText = _InsertText
        m_DeleteCommand.CommandText = _DeleteText
        _StackTrace.Clear()

        If pl_LocalTransaction Then
            m_UpdateCommand.Transaction = CType(_Connection, claSQLConnection).SQLTransaction
            m_DeleteCommand.Transaction = CType(_Connection, claSQLConnection).SQLTransaction
            m_InsertCommand.Transaction = CType(_Connection, claSQLConnection).SQLTransaction

        Else
            m_UpdateCommand.Transaction = Nothing
            m_InsertCommand.Transaction = Nothing
            m_DeleteCommand.Transaction = Nothing

        End If

        m_UpdateCommand.CommandTimeout = _TimeOut
        m_InsertCommand.CommandTimeout = _TimeOut
        m_DeleteCommand.CommandTimeout = _TimeOut

        Try
            m_Adapter.Update(p_Dataset)
            Return True

        Catch ex As SqlClient.SqlException
            _ErrorMsg = CType(_Connection, claSQLConnection).SetErrorMsg(ex)
            Return False

        Catch ex As Exception
            _ErrorMsg = ex.Message
            Return False

        Finally
            ' This runs in Finally, so _LastPrimaryKey is refreshed even after a failed update. It
            ' stays -1 when nothing set it.
            SetLastPrimaryKey()

        End Try

    End Function

    ''' <summary>
    ''' The counter is increased before use, so a counter that reaches 0 maps "TABLE" and later
    ''' calls map "TABLE1", "TABLE2" and so on. These follow the names the adapter gives to each
    ''' result set of a multi-result select, so each one can be sent to its own dataset table.
    ''' </summary>
    Public Overrides Sub AddTableMappings(DatasetTable As String)
        Dim l_Alias As String

        _IdxTableMappings += 1

        l_Alias = CStr(IIf(_IdxTableMappings = 0, "TABLE", "TABLE" & _IdxTableMappings.ToString))
        m_Adapter.TableMappings.Add(l_Alias, DatasetTable)
    End Sub


    Public Overrides Sub AddSelectParameter(Name As String, Column As String, Type As eDataType, Optional Original As Boolean = False)

        Dim l_Parameter As SqlClient.SqlParameter

        l_Parameter = New SqlClient.SqlParameter
        l_Parameter.ParameterName = Name.Trim.ToLower
        l_Parameter.SourceColumn = Column.Trim
        l_Parameter.SourceVersion = CType(IIf(Original, DataRowVersion.Original, DataRowVersion.Current), DataRowVersion)
        l_Parameter.SqlDbType = claSQLConnection.SQLDataType(Type)
        _ValSelectParameters.Add(l_Parameter.ParameterName, "")

        m_SelectCommand.Parameters.Add(l_Parameter)

    End Sub

    ''' <summary>
    ''' Insert parameters decide both the column list and the VALUES list of the generated insert,
    ''' in the order they were added.
    ''' </summary>
    Public Overrides Sub AddInsertParameter(Name As String, Column As String, Type As eDataType, Optional Original As Boolean = False)

        Dim l_Parameter As SqlClient.SqlParameter

        l_Parameter = New SqlClient.SqlParameter
        l_Parameter.ParameterName = Name.Trim.ToLower
        l_Parameter.SourceColumn = Column.Trim
        l_Parameter.SourceVersion = CType(IIf(Original, DataRowVersion.Original, DataRowVersion.Current), DataRowVersion)
        l_Parameter.SqlDbType = claSQLConnection.SQLDataType(Type)
        m_InsertCommand.Parameters.Add(l_Parameter)

    End Sub

    ''' <summary>
    ''' Each update parameter becomes one "column = parameter" pair in the SET clause built by
    ''' BuildUpdateCommand.
    ''' </summary>
    Public Overrides Sub AddUpdateParameter(Name As String, Column As String, Type As eDataType, Optional Original As Boolean = False)

        Dim l_Parameter As SqlClient.SqlParameter

        l_Parameter = New SqlClient.SqlParameter
        l_Parameter.ParameterName = Name.Trim.ToLower
        l_Parameter.SourceColumn = Column.Trim
        l_Parameter.SourceVersion = CType(IIf(Original, DataRowVersion.Original, DataRowVersion.Current), DataRowVersion)
        l_Parameter.SqlDbType = claSQLConnection.SQLDataType(Type)
        m_UpdateCommand.Parameters.Add(l_Parameter)

    End Sub

    ''' <summary>
    ''' Delete parameters added here sit alongside the ones that BuildDeleteCommand makes from the
    ''' where parameters.
    ''' </summary>
    Public Overrides Sub AddDeleteParameter(Name As String, Column As String, Type As eDataType, Optional Original As Boolean = False)

        Dim l_Parameter As SqlClient.SqlParameter

        l_Parameter = New SqlClient.SqlParameter
        l_Parameter.ParameterName = Name.Trim.ToLower
        l_Parameter.SourceColumn = Column.Trim
        l_Parameter.SourceVersion = CType(IIf(Original, DataRowVersion.Original, DataRowVersion.Current), DataRowVersion)
        l_Parameter.SqlDbType = claSQLConnection.SQLDataType(Type)
        m_DeleteCommand.Parameters.Add(l_Parameter)

    End Sub


    ''' <summary>
    ''' Two separate SqlParameter objects are created, one for each command, because a single
    ''' SqlParameter can belong to only one parameter collection.
    ''' </summary>
    Public Overrides Sub AddWriteParameter(Name As String, Column As String, Type As eDataType, Optional Original As Boolean = False)
        AddInsertParameter(Name, Column, Type, Original)
        AddUpdateParameter(Name, Column, Type, Original)
    End Sub


    ''' <summary>
    ''' Only a description is stored here. BuildUpdateCommand and BuildDeleteCommand each turn it
    ''' into their own WHERE condition and their own SqlParameter. Setting Original makes the match
    ''' use the row's original value, so a row whose key column was edited can still be found.
    ''' </summary>
    Public Overrides Sub AddWhereParameter(Name As String, Column As String, Type As eDataType, Optional Original As Boolean = False)

        Dim l_Param As New claBagParameter

        l_Param.Name = Name.Trim.ToLower
        l_Param.Column = Column.Trim
        l_Param.DataType = Type
        l_Param.Original = Original
        _BagWhereParameters.Add(l_Param)
    End Sub

    ''' <summary>
    ''' Only the first call has any effect, because later calls find m_IdentityField already set. It
    ''' adds an integer input parameter for the identity column and an integer output parameter to
    ''' the insert command, and sets the increment to 1000 or 1.
    ''' </summary>
    Public Overrides Sub SetAutoIncrementOn(Name As String, Column As String, Increment1000 As Boolean)

        If m_IdentityField = String.Empty Then

            Dim l_Param As SqlClient.SqlParameter

            m_IdentityField = Name

            l_Param = New SqlClient.SqlParameter
            l_Param.SourceColumn = Column.Trim
            l_Param.ParameterName = Name.Trim.ToLower
            l_Param.SqlDbType = claSQLConnection.SQLDataType(eDataType.Integer)
            l_Param.SourceVersion = DataRowVersion.Current
            m_InsertCommand.Parameters.Add(l_Param)

            l_Param = New SqlClient.SqlParameter
            l_Param.ParameterName = ""
            l_Param.SqlDbType = claSQLConnection.SQLDataType(eDataType.Integer)
            l_Param.Direction = ParameterDirection.Output
            m_InsertCommand.Parameters.Add(l_Param)

            m_IdentityIncrement = CType(IIf(Increment1000, 1000, 1), Integer) 'Default to an increment of 1
        End If
    End Sub


    ''' <summary>
    ''' Call this after the table mappings and parameters are in place. With no mapping it does
    ''' nothing. An insert is built only when insert parameters exist, using the identity form once
    ''' SetAutoIncrementOn has run. An update needs both update parameters and where parameters.
    ''' </summary>
    Public Overrides Sub BuildWriteCommands()

        If m_Adapter.TableMappings.Count = 0 Then Return

        If m_InsertCommand.Parameters.Count > 0 Then

            If m_IdentityField = String.Empty Then
                BuildInsertCommand()

            Else
                BuildIdentityInsertCommand()
            End If
        End If

        If m_UpdateCommand.Parameters.Count <= 0 Then Return
        If _BagWhereParameters.Count <= 0 Then Return

        BuildUpdateCommand()
    End Sub


    Private Sub BuildInsertCommand()
        Dim sqlC As New Text.StringBuilder("INSERT INTO ")
        Dim l_Ct As Integer
        Dim l_Ix As Integer
        Dim l_Lt As Integer

        'Dataset table name
        sqlC.Append(m_Adapter.TableMappings(0).DataSetTable)
        sqlC.Append(" (")

        With m_InsertCommand
            l_Ct = .Parameters.Count - 1
            l_Ix = 1
            'Columns
            sqlC.Append(.Parameters(0).SourceColumn)
            While l_Ix <= l_Ct
                sqlC.Append(", ")
                sqlC.Append(.Parameters(l_Ix).SourceColumn)
                l_Ix += 1
            End While
            sqlC.Append(") VALUES (")
            'Values
            sqlC.Append(.Parameters(0).ParameterName)

            l_Lt = .Parameters.Count - 1
            l_Ix = 1
            While l_Ix <= l_Lt
                sqlC.Append(", " & .Parameters(l_Ix).ParameterName)
                l_Ix += 1
            End While

            sqlC.Append(")")
        End With

        InsertText = sqlC.ToString()

    End Sub


    ''' <summary>
    ''' Puts InsertText together from the identity field name, the increment and two statements
    ''' returned by BuildInsertStatement.
    ''' </summary>
    Private Sub BuildIdentityInsertCommand()
        Dim sqlC As New Text.StringBuilder("")

        sqlC.AppendFormat("", m_IdentityField)
        sqlC.Append("")
        sqlC.Append(BuildInsertStatement())
        sqlC.Append("")
        sqlC.Append("")
        sqlC.AppendFormat("", m_IdentityIncrement)
        sqlC.Append("")
        sqlC.Append(BuildInsertStatement())
        sqlC.Append("")
        sqlC.Append("")

        InsertText = sqlC.ToString()

    End Sub


    ''' <summary>
    ''' Lists the columns and then the values of the insert command's parameters, skipping the one
    ''' whose name matches that check. A value whose parameter name equals m_IdentityField is
    ''' written in its own way instead of as the parameter name.
    ''' </summary>
    Private Function BuildInsertStatement() As String
        Dim sqlC As Text.StringBuilder
        Dim l_IsFirst As Boolean
        Dim l_Ct As Integer
        Dim l_Ix As Integer

        With m_InsertCommand
            sqlC = New Text.StringBuilder("")
            sqlC.Append(m_Adapter.TableMappings(0).DataSetTable)
            sqlC.Append("")
            l_IsFirst = True

            'Columns
            l_Ct = .Parameters.Count - 1
            For l_Ix = 0 To l_Ct
                If .Parameters(l_Ix).ParameterName <> "" Then
                    If Not l_IsFirst Then
                        sqlC.Append("")
                    End If
                    sqlC.Append(.Parameters(l_Ix).SourceColumn)
                    l_IsFirst = False
                End If
            Next

            sqlC.Append("")
            l_IsFirst = True

            'Values
            l_Ct = .Parameters.Count - 1
            For l_Ix = 0 To l_Ct
                If .Parameters(l_Ix).ParameterName <> "" Then
                    If Not l_IsFirst Then
                        sqlC.Append("")
                    End If
                    If .Parameters(l_Ix).ParameterName = m_IdentityField Then
                        sqlC.Append("")
                    Else
                        sqlC.Append(.Parameters(l_Ix).ParameterName)
                    End If
                    l_IsFirst = False
                End If
            Next

            sqlC.Append("")
        End With

        Return sqlC.ToString()
    End Function


    ''' <summary>
    ''' The output parameter's Value is overwritten for each inserted row, so after Update it holds
    ''' the value from the last insert, converted to Long.
    ''' </summary>
    Private Sub SetLastPrimaryKey()
        If m_InsertCommand.Parameters.Contains("") Then
            _LastPrimaryKey = CLng(m_InsertCommand.Parameters("").Value)
        Else
            _LastPrimaryKey = -1
        End If
    End Sub


    Private Sub BuildUpdateCommand()
        Dim sqlC As New Text.StringBuilder
        Dim sqlI As New Text.StringBuilder
        Dim l_Param As SqlParameter
        Dim l_Ct As Integer
        Dim l_Ix As Integer

        l_Ct = m_UpdateCommand.Parameters.Count - 1

        'SET CLAUSE
        For l_Ix = 0 To l_Ct
            If sqlC.Length = 0 Then
                sqlC.Append(" SET ")
            Else
                sqlC.Append(", ")
            End If
            sqlC.Append(m_UpdateCommand.Parameters(l_Ix).SourceColumn)
            sqlC.Append(" = ")
            sqlC.Append(m_UpdateCommand.Parameters(l_Ix).ParameterName)
        Next

        Dim l_Enum As IEnumerator = _BagWhereParameters.GetEnumerator
        Dim l_Where As claBagParameter

        'BUILD WHERE CLAUSE ACCORDING TO BAG PARAMETERS
        While l_Enum.MoveNext
            l_Where = CType(l_Enum.Current, claBagParameter)
            If sqlI.Length <> 0 Then
                sqlI.Append(" AND ")
            Else
                sqlI.Append(" WHERE ")
            End If
            sqlI.Append(l_Where.Column)
            sqlI.Append(" = ")
            sqlI.Append(l_Where.Name)

            ' Where parameters are added to the update command after the SET parameters. SqlClient
            ' matches parameters by name, so their position in the collection has no effect.
            l_Param = New SqlClient.SqlParameter
            l_Param.ParameterName = l_Where.Name
            l_Param.SqlDbType = claSQLConnection.SQLDataType(l_Where.DataType)
            l_Param.SourceColumn = l_Where.Column
            l_Param.SourceVersion = CType(IIf(l_Where.Original, DataRowVersion.Original, DataRowVersion.Current), DataRowVersion)
            m_UpdateCommand.Parameters.Add(l_Param)

        End While

        'Build full command
        UpdateText = "UPDATE " & m_Adapter.TableMappings(0).DataSetTable & sqlC.ToString & sqlI.ToString
    End Sub


    Public Overrides Sub BuildDeleteCommand()
        Dim sqlC As New Text.StringBuilder
        Dim sqlI As New Text.StringBuilder
        Dim l_Param As SqlParameter

        If m_Adapter.TableMappings.Count = 0 Then Return

        If _BagWhereParameters.Count <= 0 Then Return

        Dim l_Enum As IEnumerator = _BagWhereParameters.GetEnumerator
        Dim l_Where As claBagParameter

        'BUILD WHERE CLAUSE ACCORDING TO BAG PARAMETERS
        While l_Enum.MoveNext
            l_Where = CType(l_Enum.Current, claBagParameter)
            If sqlI.Length <> 0 Then
                sqlI.Append(" AND ")
            Else
                sqlI.Append(" WHERE ")
            End If
            sqlI.Append(l_Where.Column)
            sqlI.Append(" = ")
            sqlI.Append(l_Where.Name)

            l_Param = New SqlClient.SqlParameter
            l_Param.SourceVersion = CType(IIf(l_Where.Original, DataRowVersion.Original, DataRowVersion.Current), DataRowVersion)
            l_Param.ParameterName = l_Where.Name
            l_Param.SourceColumn = l_Where.Column
            l_Param.SqlDbType = claSQLConnection.SQLDataType(l_Where.DataType)
            m_DeleteCommand.Parameters.Add(l_Param)

        End While

        'Build full command
        DeleteText = "DELETE FROM " & m_Adapter.TableMappings(0).DataSetTable & sqlC.ToString & sqlI.ToString

    End Sub


    ''' <summary>
    ''' The base class is cancelled first, and then any select that is still running is stopped.
    ''' Only the select command is cancelled here.
    ''' </summary>
    Public Overrides Sub Cancel()

        MyBase.Cancel()

        If Not m_SelectCommand Is Nothing Then
            m_SelectCommand.Cancel()

        End If

    End Sub
End Class
