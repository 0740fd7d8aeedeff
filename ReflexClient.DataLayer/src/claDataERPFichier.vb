' Moves DataTable contents into temporary database tables through a bulk-copy helper, and reads
' the highest ERP measure number for a code prefix. The helper is created only in
' Initialize_Cube_From_Cnx after base initialization succeeds, so that call must come before
' creating, filling or dropping a temporary table. All three table methods prefix the name the
' same way.
Imports ReflexClient.Common

Imports CalreVo.Data


Partial Public Class claDataERPFichier
	Inherits claDataERPAbstract

	Private _oBulkCopy As claDataBulkCopy


	Public Sub New(ByVal p_Id_Env_Distant As Integer)
		MyBase.New(p_Id_Env_Distant)
		_keyFilterDisabled = True

	End Sub


	Public Overrides Function Initialize_Cube_From_Cnx(p_BaseInfo As claDataBaseInfo, p_Base As claDataBase) As Boolean
		If MyBase.Initialize_Cube_From_Cnx(p_BaseInfo, p_Base) = False Then
			Return False
		End If

		' Stays Nothing if base initialization fails, because the method returns before reaching
		' this line.
		_oBulkCopy = _oDataObjectProvider.NewBulkCopy()

		Return True

	End Function

	Public Function Creer_Table_Temporaire(ByVal dt As DataTable) As Boolean
		Dim b As Boolean
		Dim strTable As String

		Init_Erreur()

		strTable = _Prefixe_Tables_Temporaires & dt.TableName
		b = Me._oBulkCopy.Write_New_dbTempTable(dt, strTable)

		If Not b Then
			Me.f_Catch_Error(_oBulkCopy.ErrorMsg, "", "Erreur lors de la création de la table temporaire ERP", strTable)
			Return False
		End If

		Return True

	End Function


	''' <summary>
	''' This is called to fill table or add lines to the table
	''' </summary>
	Public Function Completer_Table_Temporaire(ByVal dt As DataTable) As Boolean
		Dim b As Boolean
		Dim strTable As String

		Init_Erreur()

		strTable = _Prefixe_Tables_Temporaires & dt.TableName
		' Uses the same prefixed name as Creer_Table_Temporaire, so rows go into the table it
		' created.
		b = Me._oBulkCopy.Write(dt, strTable)

		If Not b Then

			Me.f_Catch_Error(_oBulkCopy.ErrorMsg, "", "Erreur lors de la création de la table temporaire ERP", strTable)
			Return False

		End If

		Return True

	End Function


	#Region "SPECIFIQUES MESURES ERP"

	Public Sub Detruire_Table_Temporaire(ByVal p_TableName As String)

		p_TableName = Me._Prefixe_Tables_Temporaires & p_TableName
		Me._oBulkCopy.Drop_dbTempTable(p_TableName)

	End Sub

	Public Function GetNumeroMesureERP_Max(p_SuffixeMesureERP_DansRegistre As String) As Integer

		Dim Sql As CalreVo.Data.claDataCommand
		Dim m As Integer = 0

		Init_Erreur()

		If String.IsNullOrWhiteSpace(p_SuffixeMesureERP_DansRegistre) Then
			Return 0
		End If

		Sql = _oDataObjectProvider.NewDataCommand()
		' For environment 12 and suffix AB, this reads the max numero from table 12_voe over codes
		' starting with AB.
		Sql.CommandText = "Select max(numero) from " & _idEnvDistant.ToString().Trim() & "_voe where code like '" & p_SuffixeMesureERP_DansRegistre & "%'"
		If Sql.ExecuteScalar() Then

			' A max over no matching rows gives NULL, so m stays 0.
			If Not IsDBNull(Sql.Result) Then
				m = CInt(Sql.Result)
			End If

		Else
			Me.f_Throw_Error(Sql.ErrorMsg, Sql.CommandText, "Erreur lors de la lecture du numéro de mesure ERP maximum", "")
		End If

		Sql = Nothing

		Return m

	End Function

	#End Region



End Class
