''' <summary>
''' Fills DataSets and table schemas from SQL Server through a claSQLConnection, reporting failure
''' as a False result with _ErrorMsg set instead of throwing. The constructor binds one SqlCommand
''' to the connection and installs it as the adapter's select command. Every call then reuses that
''' command: it copies _SelectText into it and enlists the connection's transaction when one has
''' been started. Parameters added by AddSelectParameter are given their stored values in Fill, and
''' table mappings decide which DataSet tables receive the result sets.
''' </summary>
Public Class claSQLFillAdapter
	Inherits claDataAdapter

	Private m_SqlDataAdapter As System.Data.SqlClient.SqlDataAdapter = New System.Data.SqlClient.SqlDataAdapter
	Private m_SelectCommand As System.Data.SqlClient.SqlCommand

	Public Sub New(ByVal Connection As claSQLConnection)
		MyBase.New(Connection)
		m_SelectCommand = New System.Data.SqlClient.SqlCommand
		' Only Fill copies this value onto the command, so FillSchema runs with whatever timeout
		' the command last had.
		_TimeOut = 900
		m_SelectCommand.Connection = Connection.SQLConnection
		m_SqlDataAdapter.SelectCommand = m_SelectCommand
		_Connection = Connection
	End Sub

#Region "Member Functions"

#Region "Accessories"

	Public Overrides Function FillSchema(ByRef p_DataSet As System.Data.DataSet, ByVal p_NewTableName As String) As Boolean
		_ErrorMsg = ""
		Me.m_SelectCommand.CommandText = Me._SelectText
		' A command run on a connection with a pending local transaction must carry that
		' transaction. It is reset to Nothing otherwise so a transaction left from an earlier call
		' is not reused.
		If Me._Connection.TransactionStarted Then
			Me.m_SelectCommand.Transaction = DirectCast(Me._Connection, claSQLConnection).SQLTransaction
		Else
			Me.m_SelectCommand.Transaction = Nothing
		End If
		Try
			' SchemaType.Mapped applies the adapter's TableMappings, and p_NewTableName is passed
			' as the source table name to map.
			Me.m_SqlDataAdapter.FillSchema(p_DataSet, System.Data.SchemaType.Mapped, p_NewTableName)
			FillSchema = True
		Catch ex As System.Data.SqlClient.SqlException
			_ErrorMsg = DirectCast(_Connection, claSQLConnection).SetErrorMsg(ex)
			FillSchema = False
		Catch ex As System.Exception
			_ErrorMsg = ex.Message
			FillSchema = False
		End Try
		Return FillSchema
	End Function

	Public Overrides Function FillSchema(ByRef p_DataTable As System.Data.DataTable) As Boolean
		_ErrorMsg = ""
		Me.m_SelectCommand.CommandText = Me._SelectText
		If Me._Connection.TransactionStarted Then
			Me.m_SelectCommand.Transaction = DirectCast(Me._Connection, claSQLConnection).SQLTransaction
		Else
			Me.m_SelectCommand.Transaction = Nothing
		End If
		Try
			Me.m_SqlDataAdapter.FillSchema(p_DataTable, System.Data.SchemaType.Mapped)
			FillSchema = True
		Catch ex As System.Data.SqlClient.SqlException
			_ErrorMsg = DirectCast(_Connection, claSQLConnection).SetErrorMsg(ex)
			FillSchema = False
		Catch ex As System.Exception
			_ErrorMsg = ex.Message
			FillSchema = False
		End Try
		Return FillSchema
	End Function

#End Region

#Region "Data Related Behaviors"

	Public Overrides Function Fill(ByVal p_Dataset As System.Data.DataSet) As Boolean
		_ErrorMsg = ""
		_StackTrace.Clear()
		_ErrorRow = Nothing
		' These guards return before the command is touched. The message texts come from
		' StringResources.
		If p_Dataset Is Nothing Then _ErrorMsg = StringResources.DecodeString("", 59609) : Return False
		If _Connection Is Nothing Then _ErrorMsg = StringResources.DecodeString("", 58558) : Return False
		If Not _Connection.IsReady Then _ErrorMsg = StringResources.DecodeString("", 61177) + DirectCast(_Connection, claSQLConnection).State : Return False

		m_SelectCommand.CommandText = _SelectText
		If Me._Connection.TransactionStarted Then
			m_SelectCommand.Transaction = DirectCast(_Connection, claSQLConnection).SQLTransaction
		Else
			m_SelectCommand.Transaction = Nothing
		End If

		m_SelectCommand.CommandTimeout = _TimeOut

		'Sets the Select Parameters
		If _ValSelectParameters.Count > 0 Then
			Dim l_enumerator As IDictionaryEnumerator
			l_enumerator = _ValSelectParameters.GetEnumerator
			While l_enumerator.MoveNext
				m_SelectCommand.Parameters.Item(l_enumerator.Key).Value = l_enumerator.Value
			End While
		End If

		Try
			m_SqlDataAdapter.Fill(p_Dataset)
			Fill = True
		Catch ex As System.Data.SqlClient.SqlException
			' The message is built on separate lines: a resource text, the connection's SQL error
			' text, then the connection state.
			_ErrorMsg = StringResources.DecodeString("", 58838)
			_ErrorMsg += System.Environment.NewLine + DirectCast(_Connection, claSQLConnection).SetErrorMsg(ex)
			_ErrorMsg += System.Environment.NewLine + StringResources.DecodeString("", 60124) + DirectCast(_Connection, claSQLConnection).State
			Fill = False
		Catch ex As System.Exception
			_ErrorMsg = StringResources.DecodeString("", 59786)
			_ErrorMsg += System.Environment.NewLine + ex.Message
			_ErrorMsg += System.Environment.NewLine + StringResources.DecodeString("", 60124) + DirectCast(_Connection, claSQLConnection).State
			Fill = False
		End Try
		Return Fill
	End Function

	Public Overrides Sub AddSelectParameter(ByVal Name As String, ByVal Column As String, ByVal Type As eDataType, Optional ByVal Original As Boolean = False)
		Dim l_Parameter As New System.Data.SqlClient.SqlParameter
		With l_Parameter
			' The trimmed, lowercased name is also the key stored in _ValSelectParameters. Its
			' value starts as an empty string until the caller assigns one.
			.ParameterName = Name.Trim.ToLower
			.SqlDbType = claSQLConnection.SQLDataType(Type)
			.SourceColumn = Column.Trim
			.SourceVersion = CInt(IIf(Original, System.Data.DataRowVersion.Original, System.Data.DataRowVersion.Current))
			Me.m_SelectCommand.Parameters.Add(l_Parameter)
			_ValSelectParameters.Add(.ParameterName, "")
		End With
	End Sub

	Public Overrides Sub AddTableMappings(ByVal DatasetTable As String)
		_IdxTableMappings += 1
		' The counter is incremented before the test. If it starts at -1, the first call maps
		' "TABLE", the next "TABLE1", then "TABLE2".
		m_SqlDataAdapter.TableMappings.Add(CStr(IIf(_IdxTableMappings = 0, "TABLE", "TABLE" & _IdxTableMappings.ToString)), DatasetTable)
	End Sub

	Public Overrides Sub Cancel()
		MyBase.Cancel()
		' After the base cancel, any command still executing on the server is asked to stop.
		If Not Me.m_SelectCommand Is Nothing Then Me.m_SelectCommand.Cancel()
	End Sub

#End Region

#End Region

End Class
