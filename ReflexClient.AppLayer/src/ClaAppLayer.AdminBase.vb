Imports CalreVo.Kernel

Imports ReflexClient.Common
Imports ReflexClient.DataLayer
Imports ReflexClient.ClientCommon

Partial Public Class ClaAppLayer

#Region "Membres"


	''' <summary>
	''' Set to True at the start of each admin reconnection and cleared only on the branch where the
	''' SQL Server service is found stopped.
	''' </summary>
	Private m_ConnexionDtmPopulate As Boolean
	''' <summary>
	''' Reset to False at the start of every connection attempt and set to True only when an attempt
	''' reaches its Verif label.
	''' </summary>
	Private m_ConnexionEstOk As Boolean

	''' <summary>
	''' Both this flag and the name below are reset at the start of each connection attempt.
	''' </summary>
	Private m_ConnexionImpossible As Boolean
	Private m_NomParamImpossible As String

#End Region

#Region "Méthodes publiques"

	''' <summary>
	''' Closes any open connection and opens a new admin connection with m_RowBase as the caller
	''' left it. If that fails and the SQL Server service is running, it retries with other
	''' credentials. On success it loads the user settings for the base and selects its dossier; it
	''' returns True only by way of Verif.
	''' </summary>
	Public Function ReConnexion_Admin_User_ReflexClient() As Boolean

		Dim bRes As Boolean

		If m_DataBase IsNot Nothing Then
			m_DataBase.Terminate()
		End If
		Init_Info_Synchro_Agenda_Contact()

		m_ConnexionEstOk = False
		m_ConnexionImpossible = False
		m_NomParamImpossible = ""
		m_ConnexionDtmPopulate = True
		m_DataBase = New ClaDataBaseClient()
		' oDataBase and m_DataBase now refer to the same new client, so both see this connection.
		oDataBase = m_DataBase

		If m_DataBase.InitializeAdmin(m_RowBase) Then GoTo Verif

		' A stopped service ends the attempt with no credential retries.
		If Not SQLServerInfo.ServiceIsRunning() Then GoTo EchecServeur

		' Fallback retries run only when the row carries this exact password; any other password
		' ends with message 22149.
		If m_RowBase.password = "<SQL_PASSWORD>" Then
			' First retry: empty login and empty password.
			m_RowBase.login = ""
			m_RowBase.password = ""
			If Not (m_DataBase.InitializeAdmin(m_RowBase)) Then
				' Second retry: the login stays empty and only the password is put back.
				m_RowBase.password = "<SQL_PASSWORD>"
				If Not (m_DataBase.InitializeAdmin(m_RowBase)) Then
					m_ErrorMsg = Loc.GetText(Asy.IdRes, "22149", "", m_RowBase.databasename)
					bRes = False
					If bRes = False Then GoTo Sortie
				End If
				' The ReflexClient user is created after whichever retry succeeds, and its Boolean
				' result is not checked.
				m_DataBase.CreateUserReflexClient()
			Else
				m_DataBase.CreateUserReflexClient()
			End If
			GoTo Verif
		End If

		' Reached when the first attempt fails, the service is running and the password differs.
		m_ErrorMsg = Loc.GetText(Asy.IdRes, "22149", "", m_RowBase.databasename)
		bRes = False
		If bRes = False Then GoTo Sortie

EchecServeur:
		m_ConnexionDtmPopulate = False
		m_ErrorMsg = Loc.GetText(Asy.IdRes, "", "")
		bRes = False
		If bRes = False Then GoTo Sortie

Verif:
		m_ConnexionEstOk = True

		m_UserBaseSettings = New ClaUserBaseSettings()
		' The settings are loaded before Selectionner_Dossier because that method reads
		' Pref_Synchronisation_ERP from m_UserBaseSettings when the CRM option is on.
		m_UserBaseSettings.Load_File_Of_Base(m_RowBase.databasename)

		Selectionner_Dossier(m_RowBase.databasename)

		bRes = True

Sortie:

		Return bRes

	End Function

	''' <summary>
	''' Fills m_RowBase with the instance, the given base name, an empty login and a fixed password,
	''' then makes one admin attempt with no fallback. Unlike ReConnexion_Admin_User_ReflexClient,
	''' it does not reload m_UserBaseSettings.
	''' </summary>
	Public Function Connexion_Admin_User_ReflexClient_Rapide(ByVal p_Nom_Base As String) As Boolean

		Dim bRes As Boolean

		Init_Info_Synchro_Agenda_Contact()

		' A null or empty name returns False and leaves m_ErrorMsg empty.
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
		With m_RowBase
			.type_moteur = ""
			.datasourcename = m_SQLServer_Instance
			.databasename = p_Nom_Base
			.login = ""
			.password = "<SQL_PASSWORD>"
		End With
		If m_DataBase IsNot Nothing Then
			m_DataBase.Terminate()
		End If
		Init_Info_Synchro_Agenda_Contact()

		m_ConnexionEstOk = False
		m_ConnexionImpossible = False
		m_NomParamImpossible = ""
		m_DataBase = New ClaDataBaseClient()
		oDataBase = m_DataBase

		' On failure the error is message 22147, built with the base name.
		If Not (m_DataBase.InitializeAdmin(m_RowBase) = True) Then
			GoTo EchecPreConnexion
		End If

		GoTo Verif

EchecPreConnexion:
		m_ErrorMsg = Loc.GetText(Asy.IdRes, "22147", "", m_RowBase.databasename)
		bRes = False
		If bRes = False Then GoTo Sortie

Verif:

		m_ConnexionEstOk = True

		Selectionner_Dossier(m_RowBase.databasename)

		bRes = True

Sortie:

		Return bRes

	End Function

	Public Function Create_UserReflexClient() As Boolean
		Dim bRes As Boolean

		' bRes starts as False, so a failed creation returns False.
		If Not (m_DataBase.CreateUserReflexClient()) Then GoTo Sortie

		bRes = True

Sortie:
		Return bRes
	End Function

	''' <summary>
	''' Reloads the auto-sync preferences first, then recomputes the server cube options.
	''' </summary>
	Public Sub Recharger_Apres_Synchro()

		m_Pref_Serveur.Charger_AutoSync_Preferences()

		Definir_Options_Cube_Serveur()

	End Sub

	''' <summary>
	''' Creates the main base and then its document base. If the document base fails, the main base
	''' is dropped again, so the call fails as a whole. A failure in DetermineNomBase leaves
	''' m_ErrorMsg unchanged.
	''' </summary>
	Public Function CreateDataBase(ByVal p_connexion As eConnexion) As Boolean
		Dim bRes As Boolean

		Init_Info_Synchro_Agenda_Contact()

		If Not (m_DataBase.DetermineNomBase(p_connexion)) Then
			bRes = False
			If bRes = False Then GoTo Sortie
		End If

		If Not (m_DataBase.CreateDataBase()) Then
			m_ErrorMsg = m_DataBase.ErrorMsg
			bRes = False
			If bRes = False Then GoTo Sortie
		End If

		' This is recorded before the document base is created, so it keeps the name even when the
		' main base is later dropped.
		m_Nom_BaseCree = m_DataBase.NomBaseCree

		If Not (m_DataBase.CreateDataBase_Doc(m_DataBase.NomBaseCree)) Then
			m_ErrorMsg = m_DataBase.ErrorMsg
			m_DataBase.DropDataBase(m_DataBase.NomBaseCree)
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

		Init_Info_Synchro_Agenda_Contact()

		If Not (m_DataBase.DropDataBase(p_NomBase)) Then
			m_ErrorMsg = m_DataBase.ErrorMsg
			bRes = False
			If bRes = False Then GoTo Sortie
		End If

		sNomBaseDoc = "" & p_NomBase

		' The connection is cast to claSQLConnection, so any other connection type throws
		' InvalidCastException here.
		If CType(m_DataBase.Connection, CalreVo.Data.claSQLConnection).ExisteDataBase(sNomBaseDoc) Then
			If Not (m_DataBase.DropDataBase(sNomBaseDoc)) Then
				m_ErrorMsg = m_DataBase.ErrorMsg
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
