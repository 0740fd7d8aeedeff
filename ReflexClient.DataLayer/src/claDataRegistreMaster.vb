' Loads, saves and deletes rows of the sys_registre table over the given database's connection.
' Setup builds one shared adapter over the typed sys_registre table and one parameterized delete
' command, which the public methods reuse. Each method first calls f_Raz_Result, then hands any
' failure to f_Throw_Error with its own code.
Imports CalreVo.Data
Imports System.Data.SqlTypes

Public Class claDataRegistreMaster
	Inherits claDataAccess
	Private _dadSysRegistre As claDataAdapter
	Private _ddcDeleteChapitre As claDataCommand

	Public Sub New(ByVal p_Database As claDataBase)
		MyBase.New(0, p_Database.Connection)
		Init_Instance()
	End Sub

	Private Sub Init_Instance()

		_dadSysRegistre = _oDataObjectProvider.NewGenericDataAdapter(New ReflexClient.Common.dsSysRegistre0.sys_registreDataTable)

		'Delete_Chapitre
		_ddcDeleteChapitre = _oDataObjectProvider.NewDataCommand
		With _ddcDeleteChapitre
			.CommandText = "DELETE FROM sys_registre where chapitre = @chapitre"
			.AddParameter("@chapitre", "chapitre", eDataType.String, False)
		End With

	End Sub

#Region "Fill"

	Public Sub Fill_SysRegistre(ByRef ds As ReflexClient.Common.dsSysRegistre0)
		Dim dad As claDataAdapter

		f_Raz_Result()

		dad = _dadSysRegistre
		If Not dad.Fill(ds) Then
			' The select text is passed along so the error shows which query failed.
			f_Throw_Error(dad.ErrorMsg, dad.SelectText, "16", "")
		End If

		dad = Nothing


	End Sub

#End Region

#Region "Update"

	Public Sub Update_SysRegistre(ByRef ds As ReflexClient.Common.dsSysRegistre0)
		Dim dad As claDataAdapter

		f_Raz_Result()

		' A Nothing dataset is skipped silently, with no error raised.
		If ds IsNot Nothing Then

			dad = _dadSysRegistre
			If Not dad.Update(ds) Then
				f_Throw_Error(dad.ErrorMsg, "", "17", "")
			End If

			dad = Nothing
		End If

	End Sub

#End Region

#Region "Delete_Chapitre"

	Public Sub Delete_Chapitre(ByVal p_Chapitre As String)
		Dim ddc As claDataCommand

		f_Raz_Result()

		ddc = _ddcDeleteChapitre

		' The shared command's parameter is overwritten on each call before executing.
		ddc.Parameters("@chapitre") = p_Chapitre

		' The Boolean result of ExecuteScalar marks success or failure here.
		If Not ddc.ExecuteScalar Then
			f_Throw_Error(ddc.ErrorMsg, "", "19", "")
		End If

		ddc = Nothing

	End Sub

#End Region

End Class
