Imports System.Data.OleDb
Imports ReflexClient.Common

Partial Public Class claDataBaseServeur
	Inherits claDataBaseReflex

#Region " Declarations "

#End Region

	''' <summary>
	''' Builds the adapter for t_session. The SELECT reads the row whose sess_id matches, write
	''' parameters cover the columns sent on insert and update, insert parameters add columns that
	''' are sent only on insert, and the where parameter keys update and delete on sess_id.
	''' BuildWriteCommands is called once every parameter is registered.
	''' </summary>
	Private Sub InitializeDataAdapter()
		_dataAdapter = _oDataObjectProvider.NewDataAdapter()
		_dataAdapter.AddTableMappings("t_session")
		With _dataAdapter
			.AddSelectParameter("sess_id", "sess_id", CalreVo.Data.eDataType.Decimal, False)
			.SelectText = "SELECT * FROM t_session " & _
												"WHERE sess_id = @sess_id"
			.AddWriteParameter("sess_uid", "sess_uid", CalreVo.Data.eDataType.String, False)
			.AddWriteParameter("sess_created", "sess_created", CalreVo.Data.eDataType.Date, False)
			.AddWriteParameter("sess_state", "sess_state", CalreVo.Data.eDataType.Decimal, False)
			.AddWriteParameter("sess_organizer_idx", "sess_organizer_idx", CalreVo.Data.eDataType.Decimal, False)
			.AddWriteParameter("sess_proj_id", "sess_proj_id", CalreVo.Data.eDataType.Decimal, False)
			.AddWriteParameter("sess_numero", "sess_numero", CalreVo.Data.eDataType.Text, False)
			.AddWriteParameter("sess_date", "sess_date", CalreVo.Data.eDataType.Decimal, False)
			.AddWriteParameter("sess_compte_rendu", "sess_compte_rendu", CalreVo.Data.eDataType.Text, False)
			.AddInsertParameter("sess_id", "sess_id", CalreVo.Data.eDataType.Decimal, False)
			.AddInsertParameter("sess_ese_id", "sess_ese_id", CalreVo.Data.eDataType.Integer, False)
			.AddInsertParameter("sess_prs_id", "sess_prs_id", CalreVo.Data.eDataType.Integer, False)
			.AddInsertParameter("sess_cs_id", "sess_cs_id", CalreVo.Data.eDataType.Text, False)
			.AddInsertParameter("sess_copyright", "sess_copyright", CalreVo.Data.eDataType.Date, False)
			.AddInsertParameter("sess_objet_lrc", "sess_objet_lrc", CalreVo.Data.eDataType.Text, False)
			.AddWhereParameter("sess_id", "sess_id", CalreVo.Data.eDataType.Decimal, False)
			.BuildWriteCommands()
		End With
	End Sub

	''' <summary>
	''' The three commands are created here once and then reused by Get_Sessions_Precedentes and
	''' Get_Next_Id_Session. Initialize calls this only when the database is not SYNTHESE, so those
	''' methods depend on that path having run.
	''' </summary>
	Private Sub InitializeCommands()
		_mainCommand = _oDataObjectProvider.NewDataCommand()
		_mainCommand.CommandText = "SELECT MAX(sess_id) FROM t_session"
		_mainCommand.AddParameter("sess_previous_id", "sess_id", CalreVo.Data.eDataType.Integer, False)

		_lastSessionCommand = _oDataObjectProvider.NewDataCommand()
		_lastSessionCommand.CommandText = "SELECT MAX(sess_previous_id) FROM t_session " & _
										"WHERE sess_previous_id <> @sess_previous_id"
		_lastSessionCommand.AddParameter("sess_previous_id", "sess_id", CalreVo.Data.eDataType.Integer, False)

		_nextIdCommand = _oDataObjectProvider.NewDataCommand()
		_nextIdCommand.CommandText = "SELECT MAX(sess_id) FROM t_session"
	End Sub

	''' <summary>
	''' Pushes the dataset's pending changes to t_session through _dataAdapter. On failure the error
	''' is reported and Exit Function leaves the Boolean default, so the caller gets False.
	''' </summary>
	Public Function Update_Detail_Session(ByVal ds As dsSession0) As Boolean
		If Not _dataAdapter.Update(ds) Then
			Me.f_Throw_Error(_dataAdapter.ErrorMsg, "", "mets ici ton test A", "")
			Exit Function
		End If
		Return True
	End Function

	''' <summary>
	''' Runs two scalar queries in turn and stores their results in _previousSessionCount and
	''' _lastServerUpdateSessionId. If the first query fails, the second is never run, so
	''' _lastServerUpdateSessionId keeps whatever value it had before. Every failure path returns
	''' False.
	''' </summary>
	Public Function Get_Sessions_Precedentes(ByVal p_id_base As Short) As Boolean
		Try
			' The Short base id is stored under the parameter name that InitializeCommands
			' registered.
			_mainCommand.Parameters("sess_previous_id") = p_id_base

			If Not _mainCommand.ExecuteScalar Then
				Me.f_Throw_Error(_mainCommand.ErrorMsg, _mainCommand.CommandText, "mets ici ton test B", "")
				Exit Function
			End If

			' MAX over no rows yields NULL, which is stored as 0 rather than converted.
			If IsDBNull(_mainCommand.Result) Then
				_previousSessionCount = 0
			Else
				_previousSessionCount = CType(_mainCommand.Result, Integer)
			End If

			' The same base id is passed here, so rows whose sess_previous_id equals it are left
			' out of the MAX.
			_lastSessionCommand.Parameters("sess_previous_id") = p_id_base

			If Not _lastSessionCommand.ExecuteScalar Then
				Me.f_Throw_Error(_lastSessionCommand.ErrorMsg, _lastSessionCommand.CommandText, "mets ici ton test C", "")
				Exit Function
			End If

			If IsDBNull(_lastSessionCommand.Result) Then
				_lastServerUpdateSessionId = 0
			Else
				_lastServerUpdateSessionId = CType(_lastSessionCommand.Result, Integer)
			End If

		Catch Ex As Exception
			' Unexpected exceptions, such as a failed CType conversion, are reported with their
			' full text, and the function returns False.
			Me.f_Throw_Error(Ex.Message, "", "Procedure Get_Sessions_Precedentes", Ex.ToString)
			Exit Function
		End Try
		Return True
	End Function

	''' <summary>
	''' Computes the next session number as the highest sess_id plus one, or 1 when t_session is
	''' empty. For example, a highest sess_id of 41 gives _nextSessionId = 42, which callers read
	''' through Id_Session.
	''' </summary>
	Public Function Get_Next_Id_Session() As Boolean
		With _nextIdCommand
			If Not .ExecuteScalar Then
				Me.f_Throw_Error(.ErrorMsg, .CommandText, "mets ici ton test D", "")
				Exit Function
			End If

			If IsDBNull(.Result) Then
				_nextSessionId = 1
			Else
				_nextSessionId = .Result + 1
			End If
		End With
		Return True
	End Function

End Class
