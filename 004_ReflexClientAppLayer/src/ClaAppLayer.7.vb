#Region "Imports"
Imports System.Collections.Generic
Imports System.Data.SqlClient
Imports ReflexClient.DataLayer
Imports ReflexClient.Common
Imports CalreVo.Kernel
#End Region

Partial Public Class ClaAppLayer

#Region "Fields"

       Private m_Boite As Common.claBag
       Private m_DataLayerClient As DataLayer.claDataBaseClient
       ' La liste des BDs
       Private m_ReflexServer_Sources As List(Of String)
       Private m_ReflexServer_Sources_Description As List(Of String)

	Private m_ReflexSourceServer As String
	Private m_ReflexSourceBase As String
	Private m_ReflexSourceBaseDescription As String
	Private m_ReflexSourceOrganisation As String
       Private m_ReflexSourceId_Base As Integer
       Private m_ReflexSourceId_Env_Unique As Integer
       Private m_ReflexSourceBaseDescriptionClient As String
	Private m_ReflexSourceOwner As String
       Private m_ReflexSourceOwnerOnly As Boolean
       Private m_ReflexSourceType_Client As String
       Private m_ReflexSourceOption_CRM As Boolean
       Private m_ReflexSourceOption_Consolidation As Boolean
	Private m_ReflexSourceDerniere_Version As String

       Private m_DernierSynchro As DateTime
       Private m_DernierSynchroAgenda As DateTime
       Private m_RetourSynchroAgenda_OK As Boolean
       Private m_DernierSynchroContact As DateTime
       Private m_RetourSynchroContact_OK As Boolean

	Private m_ReflexMessageToPrint As String

#End Region

#Region "Sources - Obtenir la liste des TU et des vues"

       ' Vérifie que le nombre d'enregistrements de la table correspond à celui du registre
       Private Function FillListeTables(x As eSchemaTable) As Boolean
           Dim d = New DataLayer.claDataGenerique(0, m_DataLayerClient)
           Dim nom As String = "g_" & x
           Dim Reflex_Nb_Enr_Tables As Integer = CInt(Val(CType(m_DataLayerClient, DataLayer.claDataBaseReflex).Registre.ReadKey(nom, t.bdy("", 63017))))

           If Not d.Count_NbEnr_Table(CType(m_DataLayerClient, DataLayer.claDataBaseReflex).Schema.Get_NomTable(x)) Then
               Return False
           End If

           Return (d.Result_Count = Reflex_Nb_Enr_Tables)

       End Function

       Public Function Fill_Liste_SQLServer_Bases() As Boolean
           Return m_DataLayerClient.Fill_Liste_Bases_Reflex_SQLServer(m_ReflexServer_Sources, m_ReflexServer_Sources_Description)
       End Function

       ' Retourne la liste de table
       Public Function Fill_Liste_Table(ByRef ds As DataSet) As Boolean
           Return CType(m_DataLayerClient, DataLayer.claDataBaseReflex).Fill_Liste_Table(ds)
       End Function

       ' Retourne la liste des colonnes
       Public Function Fill_Liste_Colonnes(p_nom_table As String) As ArrayList
           Dim Arbre As New ArrayList
           If Not CType(m_DataLayerClient, DataLayer.claDataBaseReflex).Fill_Liste_Colonnes(p_nom_table, Arbre) Then Return New ArrayList
           Return Arbre
       End Function

       ' Retourne les infos de la base
       Public Function Fill_Infos_Base(ByRef ds As DataSet) As Boolean
           Return CType(m_DataLayerClient, DataLayer.claDataBaseReflex).Fill_Infos_Base(ds)
       End Function

       ' Retourne la liste des fichiers
       Public Function Fill_Liste_Fichier(ByRef ds As DataSet) As Boolean
           Return CType(m_DataLayerClient, DataLayer.claDataBaseReflex).Fill_Liste_Fichier(ds)
       End Function

	Public Function Get_Lib_Env_Unique() As String
		Dim Data = New DataLayer.claDataEnv(m_DataLayerClient)
		Dim ds = New dsEnv0
		Dim boRet As Boolean = Data.Fill_Detail_Env(ds, CByte(m_ReflexSourceId_Env_Unique))

		If Not boRet Then
			m_ReflexMessageToPrint = Data.ErrorMsg
			Return CStr(False)
		End If

		If ds.crmp_env.Count = 0 Then
			Return j.aao.GetText(Asy.IdRes, t.bdy("", 58248), t.bdy("", 59351), New String() {})
		End If

		Return CType(ds.crmp_env.Rows(0), dsEnv0.crmp_envRow).lib_env

	End Function

#End Region

#Region "Sources - Proprietes - Sauvegarder"

       Public Sub Sauvegarder_date_derniere_synchro_CRM()
           m_DernierSynchro = DateTimeTools.NowInMinutes()
           m_DataLayerClient.Registre.WriteKey(t.bdy("", 60876), DateTimeTools.DateTimeToISO(m_DernierSynchro))
       End Sub

       Public Sub Sauvegarder_date_derniere_synchro_Agenda(p_Retour_Synchro_OK As Boolean)
           m_DernierSynchroAgenda = DateTimeTools.NowInMinutes()
           m_RetourSynchroAgenda_OK = p_Retour_Synchro_OK
           m_DataLayerClient.Registre.WriteKey(t.bdy("", 63150), DateTimeTools.DateTimeToISO(m_DernierSynchroAgenda))
           m_DataLayerClient.Registre.WriteKey(t.bdy("", 59717), CStr(m_RetourSynchroAgenda_OK))
       End Sub

       Public Sub Sauvegarder_date_derniere_synchro_Contact(p_Retour_Synchro_OK As Boolean)
           m_DernierSynchroContact = DateTimeTools.NowInMinutes()
           m_RetourSynchroContact_OK = p_Retour_Synchro_OK
           m_DataLayerClient.Registre.WriteKey(t.bdy("", 59909), DateTimeTools.DateTimeToISO(m_DernierSynchroContact))
           m_DataLayerClient.Registre.WriteKey(t.bdy("", 57541), CStr(m_RetourSynchroContact_OK))
       End Sub

       Public Sub Sauvegarder_Version_Base()
           m_DataLayerClient.Registre.WriteKey(t.bdy("", 62478), claDataBaseScripts.VersionBaseActuelle)
           m_DataLayerClient.Registre.WriteKey(t.bdy("", 58613), claDataBaseScripts.VersionBaseCubeActuelle)
       End Sub

       Public Sub Sauvegarder_Infos_CreationBase()
           m_DataLayerClient.Registre.WriteKey(t.bdy("", 62057), DateTimeTools.DateTimeToISO(Now))
       End Sub

       Public Sub SauvegarderInfoBase(p_Registry_Srv_Host As String, p_Registry_Srv_Base As String, p_Registry_Cli_Owner As String, p_Registry_Cli_OwnerOnly As Boolean, p_Registry_Cli_Base_Description As String, p_Registry_Cli_Sync_ERP As Boolean)

           Dim boRetour As Boolean
           Dim l_Registry_Srv_Host_Ancienne_Valeur As String

           boRetour = p_Registry_Srv_Host.StartsWith(t.bdy("", 59347))
           l_Registry_Srv_Host_Ancienne_Valeur = ""
           Do
               Select Case boRetour
                   Case True
                       l_Registry_Srv_Host_Ancienne_Valeur = My.Computer.Name & p_Registry_Srv_Host.Substring(1)
                   Case False
                       Exit Do
               End Select
               Exit Do
           Loop

           If boRetour = True Then
               p_Registry_Srv_Host = l_Registry_Srv_Host_Ancienne_Valeur
           End If
           m_DataLayerClient.Registre.WriteKey(t.bdy("", 63388), p_Registry_Srv_Host)
           m_DataLayerClient.Registre.WriteKey(t.bdy("", 63575), p_Registry_Srv_Base)
           m_DataLayerClient.Registre.WriteKey(t.bdy("", 63083), p_Registry_Cli_Owner)
           m_DataLayerClient.Registre.WriteKey(t.bdy("", 59499), CStr(p_Registry_Cli_OwnerOnly))
           m_DataLayerClient.Registre.WriteKey(t.bdy("", 61605), CStr(p_Registry_Cli_Sync_ERP))

           If String.Compare(p_Registry_Cli_Base_Description, m_ReflexSourceBaseDescription, True) = 0 Then
               m_DataLayerClient.Registre.WriteKey(t.bdy("", 59153), "")
           Else
               m_DataLayerClient.Registre.WriteKey(t.bdy("", 59153), p_Registry_Cli_Base_Description)
           End If

           m_ReflexSourceServer = p_Registry_Srv_Host
           m_ReflexSourceBase = p_Registry_Srv_Base
           m_ReflexSourceOwner = p_Registry_Cli_Owner
           m_ReflexSourceOwnerOnly = p_Registry_Cli_OwnerOnly
           m_ReflexSourceBaseDescriptionClient = p_Registry_Cli_Base_Description

           If String.IsNullOrEmpty(m_ReflexSourceBaseDescriptionClient) Then
               m_ReflexSourceBaseDescriptionClient = m_ReflexSourceBaseDescription
           End If

       End Sub

       ' Sauvegarder - Derniere version soft Reflex
       Public Sub SauvegarderDerniereVersionApp()
           m_DataLayerClient.Registre.WriteKey(t.bdy("", 59887), claGlobalInfo.Version_Produit)
           m_ReflexSourceDerniere_Version = claGlobalInfo.Version_Produit
       End Sub

       ' Sauvegarder - Type Client
       Public Sub SauvegarderTypeClient(p_Registry_Cli_Type As String)
           m_DataLayerClient.Registre.WriteKey(t.bdy("", 63043), p_Registry_Cli_Type)
           m_ReflexSourceType_Client = p_Registry_Cli_Type
       End Sub

       ' Sauvegarder - Id Base
       Public Sub SauvegarderIDBase(p_Registry_id_Base As Integer)
           m_DataLayerClient.Registre.WriteKey(t.bdy("", 58818), CStr(p_Registry_id_Base))
           m_ReflexSourceId_Base = p_Registry_id_Base
       End Sub

       ' Sauvegarder - Id Env Unique
       Public Sub SauvegarderIDEnvUnique(p_Registry_id_Env_Unique As Integer)
           m_DataLayerClient.Update_Id_Env(CShort(p_Registry_id_Env_Unique))
           m_ReflexSourceId_Env_Unique = m_DataLayerClient.Id_Env_Unique
       End Sub

       ' Sauvegarder - Description Base
       Public Sub SauvegarderBaseDescription(p_Registry_Srv_Base_Description As String)
           m_DataLayerClient.Registre.WriteKey(t.bdy("", 61400), p_Registry_Srv_Base_Description)
           m_ReflexSourceBaseDescription = p_Registry_Srv_Base_Description
       End Sub

       ' Sauvegarder - Organisation de la base
       Public Sub SauvegarderOrganisation(p_Registry_Srv_Organisation As String)
           m_DataLayerClient.Registre.WriteKey(t.bdy("", 58809), p_Registry_Srv_Organisation)
           m_ReflexSourceOrganisation = p_Registry_Srv_Organisation
       End Sub

       ' Sauvegarder - Option CRM
       Public Sub SauvegarderOptionCRM(p_Registry_Srv_Option_CRM As Boolean)
           m_DataLayerClient.Registre.WriteKey(t.bdy("", 63071), CStr(p_Registry_Srv_Option_CRM))
           m_ReflexSourceOption_CRM = p_Registry_Srv_Option_CRM
       End Sub

       ' Sauvegarder - Option Consolidation
       Public Sub SauvegarderOptionConsolidation(p_Registry_Srv_Option_Consolidation As Boolean)
           m_DataLayerClient.Registre.WriteKey(t.bdy("", 61102), CStr(p_Registry_Srv_Option_Consolidation))
           m_ReflexSourceOption_Consolidation = p_Registry_Srv_Option_Consolidation
           Detecter_Base_Consolidee()
       End Sub

#End Region

#Region "Update"

       Public Sub Update_Dataset_Generique(ds As DataSet)
           m_DataLayerClient.Update_Dataset_Generique(ds)
       End Sub

#End Region

#Region "Registre"

       Public Sub Registre_DeleteKeysLike(p_Racine As String)
           CType(m_DataLayerClient, DataLayer.claDataBaseReflex).Registre.DeleteKeysLike(p_Racine)
       End Sub

       Public Function Registre_Lire_Date_Derniere_Reorg() As DateTime
           Dim l_ValeurStocke As String

           l_ValeurStocke = CType(m_DataLayerClient, DataLayer.claDataBaseReflex).Registre.ReadKey(t.bdy("", 63446), CalreVo.Kernel.DateTimeTools.DateTimeToISO(System.DateTime.MinValue))
           Return CDate(l_ValeurStocke)
       End Function

	Public Function Registre_Lire_Cle(p_Key As String, p_ValeurDefaut As String) As String

		Return CType(m_DataLayerClient, DataLayer.claDataBaseReflex).Registre.ReadKey(p_Key, p_ValeurDefaut)

	End Function

	Public Function Registre_Lire_Cle_ENV(p_Key As String, p_ValeurDefaut As String) As String
		Dim l_Key As String
		l_Key = t.bdy("", 57440) & CStr(Me.m_Boite.UserInfo.Id_Env) & t.bdy("", 61590) & p_Key
		Return CType(m_DataLayerClient, DataLayer.claDataBaseReflex).Registre.ReadKey(l_Key, p_ValeurDefaut)
	End Function

#End Region

End Class
