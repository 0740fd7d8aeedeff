Option Explicit On

Imports ReflexClient.Common
Imports ReflexClient.AppLayer
Imports ReflexClient.DataLayer
Imports CalreVo.Kernel

Partial Public Class claAppCubeProvider

	''' <summary> Assembly definissant les types d'objets lies au cube ex: eCubeTables </summary>
	Private Shared _Asm_Cube_Types As Reflection.Assembly = Nothing

	''' <summary> Ensemble des types d'objets definis dans l'assembly </summary>
	Private Shared _Types As Type()

	''' <summary> Nom du type des tables de cube </summary>
	Private Shared _Str_TypeNameCubes As String = ""

	Private Shared _Str_ExternalPushKey As String = ""

	''' <summary>Liste de tous les cubes definis sous ReflexCube </summary>
	Private Shared _Liste_Cube_Tous As List(Of eTypeCube) = New List(Of eTypeCube)

	''' <summary>Liste de tous les cubes definis et payés par le client</summary>
	Private Shared _Liste_Cube_Licence As List(Of eTypeCube) = New List(Of eTypeCube)

	''' <summary> Liste des cubes à proposer au tri et dont le client active le tri</summary>
	Private Shared _Liste_Cube_Actives As List(Of eTypeCube) = New List(Of eTypeCube)

	''' <summary>Liste de tous les cubes definis et payés par le client</summary>
	Private Shared _dt_CubeInfo_Licence As dsCubeSchema.dtCubeInfoDataTable = New dsCubeSchema.dtCubeInfoDataTable

	''' <summary> Liste des cubes pour lesquels le client dispose d'un abonnement à l'outil de synchronisation de données </summary>
	Private Shared _Liste_Cube_Licence_Synchronisable As List(Of eTypeCube) = New List(Of eTypeCube)

	Public Shared ReadOnly Property Liste_Cube_Dispo() As List(Of eTypeCube)
		Get
			Return _Liste_Cube_Tous
		End Get
	End Property

	Public Shared ReadOnly Property Liste_Cube_CA() As List(Of eTypeCube)
		Get
			Return _Liste_Cube_Actives
		End Get
	End Property

	Public Shared ReadOnly Property Liste_Cube_Licence() As List(Of eTypeCube)
		Get
			Return _Liste_Cube_Licence
		End Get
	End Property

	Public Shared ReadOnly Property dt_CubeInfoLicence() As dsCubeSchema.dtCubeInfoDataTable
		Get
			Return _dt_CubeInfo_Licence
		End Get
	End Property

	''' <summary>Liste des cube pour lesquels le client dispose d'un abonnement à l'outil de synchronisation de données</summary>
	Public Shared ReadOnly Property Liste_Cube_Licence_Synchronisable As List(Of eTypeCube)
		Get
			Return _Liste_Cube_Licence_Synchronisable
		End Get
	End Property

#Region "Construction des cubes"

	''' <summary> Creer une nouvelle instance de cube </summary>
	Public Shared Function NewCube_Lite(ByVal p_oBag As claBag, ByVal p_TypeCube As eTypeCube) As claAppCubeAbstract
		Return _NewCube(p_oBag, p_oBag.UserInfo.Id_Env, p_TypeCube, False, False, True)
	End Function

	Public Shared Function NewCube(ByVal p_oBag As claBag, ByVal p_TypeCube As eTypeCube, ByVal p_DepuisSynchro As Boolean, ByVal p_DepuisFicheSociete As Boolean) As claAppCubeAbstract
		Return _NewCube(p_oBag, p_oBag.UserInfo.Id_Env, p_TypeCube, p_DepuisSynchro, p_DepuisFicheSociete, False)
	End Function

	Public Shared Function NewCube(ByVal p_oBag As claBag, ByVal p_Id_Env As Integer, ByVal p_TypeCube As eTypeCube, ByVal p_DepuisSynchro As Boolean, ByVal p_DepuisFicheSociete As Boolean) As claAppCubeAbstract
		Return _NewCube(p_oBag, p_Id_Env, p_TypeCube, p_DepuisSynchro, p_DepuisFicheSociete, False)
	End Function

	Private Shared Function _NewCube( _
			ByVal p_oBag As claBag, _
			ByVal p_Id_Env As Integer, _
			ByVal p_TypeCube As eTypeCube, _
			ByVal p_DepuisSynchro As Boolean, _
			ByVal p_DepuisFicheSociete As Boolean, _
			ByVal p_Lite As Boolean _
		) As claAppCubeAbstract
		Dim l_Cube As claAppCubeAbstract = Nothing
		Select Case p_TypeCube

			Case eTypeCube.cubeDevis
				l_Cube = New claAppCubedevis(p_oBag, p_Id_Env, p_DepuisSynchro, p_DepuisFicheSociete, p_Lite)
			Case eTypeCube.cubecommande
				l_Cube = New ClaAppCubeCommande(p_oBag, p_Id_Env, p_DepuisSynchro, p_DepuisFicheSociete, p_Lite)
			Case eTypeCube.cubeFacture
				l_Cube = New ClaAppCubeFacture(p_oBag, p_Id_Env, p_DepuisSynchro, p_DepuisFicheSociete, p_Lite)
			Case eTypeCube.cubeAchat
				l_Cube = New claAppCubeAchat(p_oBag, p_Id_Env, p_DepuisSynchro, p_DepuisFicheSociete, p_Lite)
			Case eTypeCube.cubeMarge
				l_Cube = New ClaAppCubePrixrevient(p_oBag, p_Id_Env, p_DepuisSynchro, p_DepuisFicheSociete, p_Lite)
			Case eTypeCube.cubeStacomfac
				l_Cube = New ClaAppCubeStacomfac(p_oBag, p_Id_Env, p_DepuisSynchro, p_DepuisFicheSociete, p_Lite)
			Case eTypeCube.cubeOpport
				l_Cube = New ClaAppCubeOpport(p_oBag, p_Id_Env, p_DepuisSynchro, p_DepuisFicheSociete, p_Lite)
			Case eTypeCube.cubeProduction
				l_Cube = New ClaAppCubeProduction(p_oBag, p_Id_Env, p_DepuisSynchro, p_DepuisFicheSociete, p_Lite)
			Case eTypeCube.cubeLivraison
				l_Cube = New claAppCubeLivraison(p_oBag, p_Id_Env, p_DepuisSynchro, p_DepuisFicheSociete, p_Lite)
			Case eTypeCube.cubeAffretement
				l_Cube = New claAppCubeAffretement(p_oBag, p_Id_Env, p_DepuisSynchro, p_DepuisFicheSociete, p_Lite)
		End Select

		If l_Cube Is Nothing OrElse Not l_Cube.IsReady Then
			Return Nothing
		Else
			Return l_Cube
		End If
	End Function

#End Region

	Public Shared Sub Definir_Options_Cle_Activation(ByVal p_oBag As claBag, ByVal p_ChaineOptions As claChaineOptions)
		f_RAZ_Listes_Cube()
		f_Charger_Cube_Dispo()
		For Each l_TypeCube As Short In _Liste_Cube_Tous
			Dim l_Id_Jeton As Integer
			l_Id_Jeton = Convertir_TypeCube_NumJeton(CType(l_TypeCube, eTypeCube))
			If p_ChaineOptions.GetOptionJeton(l_Id_Jeton) > 0 Then
				f_Activer_1_Cube(p_oBag, CType(l_TypeCube, eTypeCube))
				_Liste_Cube_Actives.Add(CType(l_TypeCube, eTypeCube))
			End If
		Next

	End Sub

	Public Shared Sub Definir_Options_Cle_Activation(ByVal p_oBag As claBag, ByVal p_oUserLN As claUserLN)
		f_RAZ_Listes_Cube()
		f_Charger_Cube_Dispo()
		For Each l_TypeCube As Short In _Liste_Cube_Tous
			Dim l_Id_Jeton As Integer = Convertir_TypeCube_NumJeton(CType(l_TypeCube, eTypeCube))
			If Not p_oUserLN.Possede_Jeton(CType(l_Id_Jeton, Byte)) Then Continue For

			f_Activer_1_Cube(p_oBag, CType(l_TypeCube, eTypeCube))
			_Liste_Cube_Actives.Add(CType(l_TypeCube, eTypeCube))
		Next
	End Sub

	Public Shared Sub Autoriser_Toutes_Options_Cube(ByVal p_oBag As claBag)
		f_RAZ_Listes_Cube()
		f_Charger_Cube_Dispo()
		For Each l_TypeCube As Short In _Liste_Cube_Tous
			f_Activer_1_Cube(p_oBag, CType(l_TypeCube, eTypeCube))
		Next
	End Sub

	Public Shared Function Convertir_TypeCube_NumJeton(ByVal p_Id_TypeCube As eTypeCube) As Integer
		Return (3 + (2 * CInt(p_Id_TypeCube)))
	End Function

	Public Shared Sub f_Activer_1_Cube(ByVal p_oBag As claBag, ByVal p_Id_TypeCube As eTypeCube)
		Dim l_est_deja_Licence As Boolean = _Liste_Cube_Licence.Contains(p_Id_TypeCube)
		If Not l_est_deja_Licence Then 'Activation du produit dans sa version complete
			Dim l_Cube As claAppCubeAbstract = NewCube_Lite(p_oBag, p_Id_TypeCube)
			If l_Cube IsNot Nothing Then
				_Liste_Cube_Licence.Add(p_Id_TypeCube)
				_dt_CubeInfo_Licence.ImportRow(l_Cube.Info)
				If l_Cube.Info.TypeCubeParent = eTypeCube.cubeNone Then
					_Liste_Cube_Licence_Synchronisable.Add(p_Id_TypeCube)
				End If
			End If
		End If
	End Sub

	''' <summary>Vide les listes de cubes (tous, sous licence, actifs, synchronisables) avant de les recharger.</summary>
	Public Shared Sub f_RAZ_Listes_Cube()
		_Liste_Cube_Tous.Clear()
		_Liste_Cube_Licence.Clear()
		_Liste_Cube_Actives.Clear()
		_Liste_Cube_Licence_Synchronisable.Clear()
		_dt_CubeInfo_Licence.Clear()
	End Sub

	Public Shared Sub f_Charger_Cube_Dispo()
		Dim NameCubes() As String
		_Liste_Cube_Tous.Clear()
		NameCubes = System.Enum.GetNames(GetType(eTypeCube))
		For Index_Cube As Integer = 0 To NameCubes.Length - 1
			Dim l_TypeCubeShort As Short
			Dim l_TypeCube As eTypeCube

			l_TypeCubeShort = System.Enum.Format(GetType(eTypeCube), _
													System.Enum.Parse(GetType(eTypeCube), NameCubes(Index_Cube)), _
													"D")

			If l_TypeCubeShort >= 100 Then Continue For
			If l_TypeCubeShort <= 0 Then Continue For
			l_TypeCube = CType(l_TypeCubeShort, eTypeCube)
			' Several names of eTypeCube share one value: each cube is listed once.
			If _Liste_Cube_Tous.Contains(l_TypeCube) Then Continue For
			_Liste_Cube_Tous.Add(l_TypeCube)
		Next
	End Sub

End Class
