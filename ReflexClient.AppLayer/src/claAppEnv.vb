' Forwards environment list fills, existence checks and label updates to a data-layer object built
' over the inherited database connection. Each fill method clears the target dataset before the
' data layer fills it. Init_Consolidation relabels environment 1, then saves two new environment
' rows in one call.
Option Explicit On
Option Strict On

Public Class claAppEnv : Inherits claAppRoot
	Private _oDalEnv As DataLayer.claDataEnv

	Public Sub New(p_Bag As Common.claBag)
		MyBase.New(p_Bag)
		_oDalEnv = New DataLayer.claDataEnv(oDataBase)
	End Sub

	Public Sub New(p_Bag As Common.claBag, p_Base As ClaAppLayer)
		MyBase.New(p_Bag)
		_oDalEnv = New DataLayer.claDataEnv(oDataBase)
	End Sub

	Public Sub Fill_Liste_Env(ds As Common.dsEnv0, p_Avec_Env_0 As Boolean)
		ds.Clear()
		_oDalEnv.Fill_Liste_Env(ds, p_Avec_Env_0, True)
	End Sub

	Public Sub Fill_Liste_Env_Source(ds As Common.dsEnv0)
		ds.Clear()
		_oDalEnv.Fill_Liste_Env(ds, False, False)
	End Sub

	Public Sub Fill_Liste_Env_Consolide(ds As Common.dsEnv0)
		ds.Clear()
		_oDalEnv.Fill_Liste_Env_Consolide(ds)
	End Sub

	Public Sub Update_Lib_Env_1(p_Lib As String)
		_oDalEnv.Update_Lib_Env_1(p_Lib)
	End Sub

	Public Function Exists_1_User(p_Id_Env As Integer) As Boolean
		Return _oDalEnv.Exists_1_User(p_Id_Env)
	End Function

	Public Function Exists_Env(p_Id_Env As Integer) As Boolean
		Return _oDalEnv.Exists_Env(p_Id_Env)
	End Function

	Public Function Exists_Cod_Env_Consolidation(p_Cod_Env_Consolidation As String, p_Id_Env_Tabou As Integer) As Boolean
		Return _oDalEnv.Exists_Cod_Env_Consolidation(p_Cod_Env_Consolidation, p_Id_Env_Tabou)
	End Function

	Public Function Get_Lib_Env(p_Id_Env As Short) As String
		' Returns an empty string when the data layer reports failure; otherwise returns the label
		' that the data layer left in Result_Libelle.
		Dim ret As Boolean = _oDalEnv.Get_Lib_Env(p_Id_Env)
		If Not ret Then Return String.Empty
		Return _oDalEnv.Result_Libelle
	End Function

	Public Sub Init_Consolidation()
		Dim oDs As New Common.dsEnv0
		_oDalEnv.Update_Lib_Env_1(Loc.GetText(Asy.IdRes, "", "", New String() {}))       '1 Seul environnement existe à ce stade
		For idx As Byte = 1 To 2
			Dim oRow = oDs.crmp_env.Newcrmp_envRow
			With oRow
				' idx 1 and 2 give ids 2 and 3 with orders 1 and 2, so id 1 stays with the
				' existing environment.
				.id_env = CByte(idx + 1)
				.num_ordre = idx
				.lib_env = Loc.GetText(Asy.IdRes, "", "", New String() {CStr(idx)})
				.cod_env_consolidation = idx.ToString("")
				.Setcod_erpNull()
				.annule = False
			End With
			oDs.crmp_env.Addcrmp_envRow(oRow)
		Next
		_oDalEnv.Update_Detail_Env(oDs)
	End Sub

End Class
