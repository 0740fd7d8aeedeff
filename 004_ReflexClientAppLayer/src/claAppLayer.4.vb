Imports CalreVo.Kernel

Imports ReflexClient.Common
Imports ReflexClient.DataLayer
Imports ReflexClient.ClientCommon

Partial Public Class ClaAppLayer

#Region "Membres"

    Private m_DataBaseClient As ClaDataBaseClient
    Private m_CheminsEtFichiersMostBase As dsBase0.crmx_baseRow
    Private m_NomBase As String
    Private m_AppPrefServeur As claAppPrefServeur
    Private m_DataSourceName As String

	Private m_ConnexionDtmPopulate As Boolean
	Private m_ConnexionEstOk As Boolean

	Private m_ConnexionImpossible As Boolean
	Private m_NomParamImpossible As String

#End Region

#Region "Méthodes publiques"

	Public Function ReConnexion_Admin_User_ReflexClient() As Boolean

		Dim bRes As Boolean

		If m_DataBaseClient IsNot Nothing Then
			m_DataBaseClient.Terminate()
		End If
		StartApp()

		m_ConnexionEstOk = False
		m_ConnexionImpossible = False
		m_NomParamImpossible = ""
		m_ConnexionDtmPopulate = True
		m_DataBaseClient = New ClaDataBaseClient()
		g_DataBaseClient = m_DataBaseClient

		If m_DataBaseClient.InitializeAdmin(m_CheminsEtFichiersMostBase) Then GoTo Verif

		If Not SQLServerInfo.ServiceIsRunning() Then GoTo EchecServeur

		If m_CheminsEtFichiersMostBase.password = "<SQL_PASSWORD>" Then
			m_CheminsEtFichiersMostBase.login = ""
			m_CheminsEtFichiersMostBase.password = ""
			If Not (m_DataBaseClient.InitializeAdmin(m_CheminsEtFichiersMostBase)) Then
				m_CheminsEtFichiersMostBase.password = "<SQL_PASSWORD>"
				If Not (m_DataBaseClient.InitializeAdmin(m_CheminsEtFichiersMostBase)) Then
					m_ErrorMsg = g_Traducteur.GetText(Asy.IdRes, "22149", "", m_CheminsEtFichiersMostBase.databasename)
					bRes = False
					If bRes = False Then GoTo Sortie
				End If
				m_DataBaseClient.CreateUserReflexClient()
			Else
				m_DataBaseClient.CreateUserReflexClient()
			End If
			GoTo Verif
		End If

		m_ErrorMsg = g_Traducteur.GetText(Asy.IdRes, "22149", "", m_CheminsEtFichiersMostBase.databasename)
		bRes = False
		If bRes = False Then GoTo Sortie

EchecServeur:
		m_ConnexionDtmPopulate = False
		m_ErrorMsg = g_Traducteur.GetText(Asy.IdRes, "", "")
		bRes = False
		If bRes = False Then GoTo Sortie

Verif:
		m_ConnexionEstOk = True

		m_UserBaseSettings = New ClaUserBaseSettings()
		m_UserBaseSettings.Load_File_Of_Base(m_CheminsEtFichiersMostBase.databasename)

		Charger_Preferences_Base(m_CheminsEtFichiersMostBase.databasename)

		bRes = True

Sortie:

		Return bRes

	End Function

	Public Function Connexion_Admin_User_ReflexClient_Rapide(ByVal p_Nom_Base As String) As Boolean

		Dim bRes As Boolean

		StartApp()

		If p_Nom_Base Is Nothing Then
			m_ErrorMsg = ""
			bRes = False
			If bRes = False Then GoTo Sortie
		End If
		If p_Nom_Base.Length = 0 Then
			m_ErrorMsg = ""
			bRes = False
			If bRes = False Then GoTo Sortie
		End If
		With m_CheminsEtFichiersMostBase
			.type_moteur = ""
			.datasourcename = m_DataSourceName
			.databasename = p_Nom_Base
			.login = ""
			.password = "<SQL_PASSWORD>"
		End With
		If m_DataBaseClient IsNot Nothing Then
			m_DataBaseClient.Terminate()
		End If
		StartApp()

		m_ConnexionEstOk = False
		m_ConnexionImpossible = False
		m_NomParamImpossible = ""
		m_DataBaseClient = New ClaDataBaseClient()
		g_DataBaseClient = m_DataBaseClient

		If Not (m_DataBaseClient.InitializeAdmin(m_CheminsEtFichiersMostBase) = True) Then
			GoTo EchecPreConnexion
		End If

		GoTo Verif

EchecPreConnexion:
		m_ErrorMsg = g_Traducteur.GetText(Asy.IdRes, "22147", "", m_CheminsEtFichiersMostBase.databasename)
		bRes = False
		If bRes = False Then GoTo Sortie

Verif:

		m_ConnexionEstOk = True

		Charger_Preferences_Base(m_CheminsEtFichiersMostBase.databasename)

		bRes = True

Sortie:

		Return bRes

	End Function

	Public Function Create_UserReflexClient() As Boolean
		Dim bRes As Boolean

		If Not (m_DataBaseClient.CreateUserReflexClient()) Then GoTo Sortie

		bRes = True

Sortie:
		Return bRes
	End Function

	Public Sub Recharger_Apres_Synchro()

		m_AppPrefServeur.Charger_AutoSync_Preferences()

		Definir_Options_Cube_Serveur()

	End Sub

	Public Function CreateDataBase(ByVal p_connexion As eConnexion) As Boolean
		Dim bRes As Boolean

		StartApp()

		If Not (m_DataBaseClient.DetermineNomBase(p_connexion)) Then
			bRes = False
			If bRes = False Then GoTo Sortie
		End If

		If Not (m_DataBaseClient.CreateDataBase()) Then
			m_ErrorMsg = m_DataBaseClient.ErrorMsg
			bRes = False
			If bRes = False Then GoTo Sortie
		End If

		m_NomBase = m_DataBaseClient.NomBaseCree

		If Not (m_DataBaseClient.CreateDataBase_Doc(m_DataBaseClient.NomBaseCree)) Then
			m_ErrorMsg = m_DataBaseClient.ErrorMsg
			m_DataBaseClient.DropDataBase(m_DataBaseClient.NomBaseCree)
			bRes = False
			If bRes = False Then GoTo Sortie
		End If

		bRes = True

Sortie:
		Return bRes
	End Function

	Public Function DropDataBase(ByVal p_NomBase As String) As Boolean
		Dim bRes As Boolean
		Dim sNomBaseDoc As String

		StartApp()

		If Not (m_DataBaseClient.DropDataBase(p_NomBase)) Then
			m_ErrorMsg = m_DataBaseClient.ErrorMsg
			bRes = False
			If bRes = False Then GoTo Sortie
		End If

		sNomBaseDoc = "" & p_NomBase

		If m_DataBaseClient.ExisteDataBase(sNomBaseDoc) Then
			If Not (m_DataBaseClient.DropDataBase(sNomBaseDoc)) Then
				m_ErrorMsg = m_DataBaseClient.ErrorMsg
				bRes = False
				If bRes = False Then GoTo Sortie
			End If
		End If

		bRes = True

Sortie:
		Return bRes
	End Function

#End Region

#Region "Evènements"

#End Region

End Class
