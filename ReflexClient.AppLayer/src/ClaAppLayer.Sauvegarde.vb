#Region "Imports"
Imports System.Collections.Generic
Imports System.Data.SqlClient
Imports ReflexClient.DataLayer
Imports ReflexClient.Common
Imports CalreVo.Kernel
#End Region

Partial Public Class ClaAppLayer

#Region "Fields"

       ' La liste des BDs




#End Region

#Region "Sources - Obtenir la liste des TU et des vues"

       ' Vérifie que le nombre d'enregistrements de la table correspond à celui du registre
       Private Function FillListeTables(x As eSchemaTable) As Boolean
           ' Counts the rows of the table that Schema.Get_NomTable maps from x, then compares the
           ' count with the number stored under "g_" & x. Concatenating an enum gives its
           ' underlying number, so a member with value 5 reads key "g_5". Val turns non-numeric
           ' text into 0.
           Dim d = New DataLayer.claDataGenerique(0, m_DataBase)
           Dim nom As String = "g_" & x
           Dim Reflex_Nb_Enr_Tables As Integer = CInt(Val(m_DataBase.Registre.ReadKey(nom, t.bdy("", 63017))))

           ' A failed count query returns False; otherwise the result is True only when the two
           ' counts are equal.
           If Not d.Count_NbEnr_Table(m_DataBase.Schema.Get_NomTable(x)) Then
               Return False
           End If

           Return (d.Result_Count = Reflex_Nb_Enr_Tables)

       End Function

       ''' <summary>
       ''' One call fills both the client list and the server list.
       ''' </summary>
       Public Function Fill_Liste_SQLServer_Bases() As Boolean
           Return m_DataBase.Fill_Liste_Bases_Reflex_SQLServer(m_ListeBasesClient, m_ListeBasesServeur)
       End Function

       ' Retourne la liste de table
       Public Function Fill_Liste_Table(ByRef ds As DataSet) As Boolean
           Return m_DataBase.Fill_Liste_Table(ds)
       End Function

       ' Retourne la liste des colonnes
       Public Function Fill_Liste_Colonnes(p_nom_table As String) As ArrayList
           Dim Arbre As New ArrayList
           ' A failed fill returns an empty list, so callers cannot tell a failure from a table
           ' that has no columns.
           If Not m_DataBase.Fill_Liste_Colonnes(p_nom_table, Arbre) Then Return New ArrayList
           Return Arbre
       End Function

       ' Retourne les infos de la base
       Public Function Fill_Infos_Base(ByRef ds As DataSet) As Boolean
           Return m_DataBase.Fill_Infos_Base(ds)
       End Function

       ' Retourne la liste des fichiers
       Public Function Fill_Liste_Fichier(ByRef ds As DataSet) As Boolean
           Return m_DataBase.Fill_Liste_Fichier(ds)
       End Function

	''' <summary>
	''' Loads the detail of environment m_Id_Env_Unique. CByte throws OverflowException for ids
	''' outside 0 to 255.
	''' </summary>
	Public Function Get_Lib_Env_Unique() As String
		Dim Data = New DataLayer.claDataEnv(m_DataBase)
		Dim ds = New dsEnv0
		Dim boRet As Boolean = Data.Fill_Detail_Env(ds, CByte(m_Id_Env_Unique))

		' On failure the error is stored and the text "False" is returned, so callers have to
		' check m_ErrorMsg rather than the returned string.
		If Not boRet Then
			m_ErrorMsg = Data.ErrorMsg
			Return CStr(False)
		End If

		' When no row comes back, a localised text is returned instead of a label; otherwise the
		' label of the first row is returned.
		If ds.crmp_env.Count = 0 Then
			Return Loc.GetText(Asy.IdRes, t.bdy("", 58248), t.bdy("", 59351), New String() {})
		End If

		Return CType(ds.crmp_env.Rows(0), dsEnv0.crmp_envRow).lib_env

	End Function

#End Region

#Region "Sources - Proprietes - Sauvegarder"

       Public Sub Sauvegarder_date_derniere_synchro_CRM()
           ' The field and the registry get the same minute-rounded value, so reading either gives
           ' the same date.
           m_Date_Synchro_CRM = DateTimeTools.NowInMinutes()
           m_DataBase.Registre.WriteKey(t.bdy("", 60876), DateTimeTools.DateTimeToISO(m_Date_Synchro_CRM))
       End Sub

       ''' <summary>
       ''' Stores the time and outcome of the last agenda sync. The outcome is written as the text
       ''' that CStr gives for a Boolean.
       ''' </summary>
       Public Sub Sauvegarder_date_derniere_synchro_Agenda(p_Retour_Synchro_OK As Boolean)
           m_Date_Synchro_Agenda = DateTimeTools.NowInMinutes()
           m_Retour_Synchro_Agenda = p_Retour_Synchro_OK
           m_DataBase.Registre.WriteKey(t.bdy("", 63150), DateTimeTools.DateTimeToISO(m_Date_Synchro_Agenda))
           m_DataBase.Registre.WriteKey(t.bdy("", 59717), CStr(m_Retour_Synchro_Agenda))
       End Sub

       Public Sub Sauvegarder_date_derniere_synchro_Contact(p_Retour_Synchro_OK As Boolean)
           m_Date_Synchro_Contact = DateTimeTools.NowInMinutes()
           m_Retour_Synchro_Contact = p_Retour_Synchro_OK
           m_DataBase.Registre.WriteKey(t.bdy("", 59909), DateTimeTools.DateTimeToISO(m_Date_Synchro_Contact))
           m_DataBase.Registre.WriteKey(t.bdy("", 57541), CStr(m_Retour_Synchro_Contact))
       End Sub

       ''' <summary>
       ''' Writes the current data and cube versions. MiseAJourDataBase calls it after the
       ''' transactional update succeeds and before Commit.
       ''' </summary>
       Public Sub Sauvegarder_Version_Base()
           m_DataBase.Registre.WriteKey(t.bdy("", 62478), claDataBaseScripts.VersionBaseActuelle)
           m_DataBase.Registre.WriteKey(t.bdy("", 58613), claDataBaseScripts.VersionBaseCubeActuelle)
       End Sub

       Public Sub Sauvegarder_Infos_CreationBase()
           m_DataBase.Registre.WriteKey(t.bdy("", 62057), DateTimeTools.DateTimeToISO(Now))
       End Sub

       ''' <summary>
       ''' Stores the connection and client settings in the registry and then mirrors them into the
       ''' fields. The description is written as an empty value when it matches the server
       ''' description, ignoring case. For example, with a server description "Sales" and an
       ''' argument "SALES", the registry gets "" while m_Cli_Base_Description becomes "SALES". An
       ''' empty argument falls back to "Sales" in memory.
       ''' </summary>
       Public Sub SauvegarderInfoBase(p_Registry_Srv_Host As String, p_Registry_Srv_Base As String, p_Registry_Cli_Owner As String, p_Registry_Cli_OwnerOnly As Boolean, p_Registry_Cli_Base_Description As String, p_Registry_Cli_Sync_ERP As Boolean)

           Dim boRetour As Boolean
           Dim l_Registry_Srv_Host_Ancienne_Valeur As String

           ' When the host starts with the prefix given by t.bdy, its first character is dropped
           ' and the machine name is put in its place. The Do block runs at most once.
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
           m_DataBase.Registre.WriteKey(t.bdy("", 63388), p_Registry_Srv_Host)
           m_DataBase.Registre.WriteKey(t.bdy("", 63575), p_Registry_Srv_Base)
           m_DataBase.Registre.WriteKey(t.bdy("", 63083), p_Registry_Cli_Owner)
           m_DataBase.Registre.WriteKey(t.bdy("", 59499), CStr(p_Registry_Cli_OwnerOnly))
           m_DataBase.Registre.WriteKey(t.bdy("", 61605), CStr(p_Registry_Cli_Sync_ERP))

           ' Storing empty here lets a later change of the server description show through,
           ' because only a real override is kept.
           If String.Compare(p_Registry_Cli_Base_Description, m_Srv_Base_Description, True) = 0 Then
               m_DataBase.Registre.WriteKey(t.bdy("", 59153), "")
           Else
               m_DataBase.Registre.WriteKey(t.bdy("", 59153), p_Registry_Cli_Base_Description)
           End If

           m_Srv_Host = p_Registry_Srv_Host
           m_Srv_Base = p_Registry_Srv_Base
           m_Cli_Owner = p_Registry_Cli_Owner
           m_Cli_OwnerOnly = p_Registry_Cli_OwnerOnly
           m_Cli_Base_Description = p_Registry_Cli_Base_Description

           ' Fallback to the server description whenever the client one is empty, including when
           ' the argument was Nothing.
           If String.IsNullOrEmpty(m_Cli_Base_Description) Then
               m_Cli_Base_Description = m_Srv_Base_Description
           End If

       End Sub

       ' Sauvegarder - Derniere version soft Reflex
       Public Sub SauvegarderDerniereVersionApp()
           m_DataBase.Registre.WriteKey(t.bdy("", 59887), claGlobalInfo.Version_Produit)
           m_Version_App = claGlobalInfo.Version_Produit
       End Sub

       ' Sauvegarder - Type Client
       Public Sub SauvegarderTypeClient(p_Registry_Cli_Type As String)
           m_DataBase.Registre.WriteKey(t.bdy("", 63043), p_Registry_Cli_Type)
           m_Cli_Type = p_Registry_Cli_Type
       End Sub

       ' Sauvegarder - Id Base
       Public Sub SauvegarderIDBase(p_Registry_id_Base As Integer)
           m_DataBase.Registre.WriteKey(t.bdy("", 58818), CStr(p_Registry_id_Base))
           m_Id_base = p_Registry_id_Base
       End Sub

       ' Sauvegarder - Id Env Unique
       Public Sub SauvegarderIDEnvUnique(p_Registry_id_Env_Unique As Integer)
           ' The id is converted with CShort, which throws OverflowException outside the Int16
           ' range. The field is then read back from m_DataBase rather than taken from the
           ' argument.
           m_DataBase.Update_Id_Env(CShort(p_Registry_id_Env_Unique))
           m_Id_Env_Unique = m_DataBase.Id_Env_Unique
       End Sub

       ' Sauvegarder - Description Base
       Public Sub SauvegarderBaseDescription(p_Registry_Srv_Base_Description As String)
           m_DataBase.Registre.WriteKey(t.bdy("", 61400), p_Registry_Srv_Base_Description)
           m_Srv_Base_Description = p_Registry_Srv_Base_Description
       End Sub

       ' Sauvegarder - Organisation de la base
       Public Sub SauvegarderOrganisation(p_Registry_Srv_Organisation As String)
           m_DataBase.Registre.WriteKey(t.bdy("", 58809), p_Registry_Srv_Organisation)
           m_Srv_Organisation = p_Registry_Srv_Organisation
       End Sub

       ' Sauvegarder - Option CRM
       Public Sub SauvegarderOptionCRM(p_Registry_Srv_Option_CRM As Boolean)
           m_DataBase.Registre.WriteKey(t.bdy("", 63071), CStr(p_Registry_Srv_Option_CRM))
           m_Srv_Option_CRM = p_Registry_Srv_Option_CRM
       End Sub

       ' Sauvegarder - Option Consolidation
       Public Sub SauvegarderOptionConsolidation(p_Registry_Srv_Option_Consolidation As Boolean)
           m_DataBase.Registre.WriteKey(t.bdy("", 61102), CStr(p_Registry_Srv_Option_Consolidation))
           m_Srv_Option_Consolidation = p_Registry_Srv_Option_Consolidation
           ' Runs after the field is updated, so detection sees the new option value.
           Detecter_Base_Consolidee()
       End Sub

       ' Sauvegarder - base passerelle de la consolidation (sous la clé que Selectionner_Dossier relit)
       Public Sub SauvegarderPasserelleConsolidation(p_Passerelle As Boolean)
           m_DataBase.Registre.WriteKey(Utf8ToStr(59395), CStr(p_Passerelle))
           m_PasserelleConsolidation = p_Passerelle
           ' Same order as for the consolidation option: update the field, then detect.
           Detecter_Base_Consolidee()
       End Sub

#End Region

#Region "Update"

       Public Sub Update_Dataset_Generique(ds As DataSet)
           m_DataBase.Update_Dataset_Generique(ds)
       End Sub

#End Region

#Region "Registre"

       Public Sub Registre_DeleteKeysLike(p_Racine As String)
           m_DataBase.Registre.DeleteKeysLike(p_Racine)
       End Sub

       Public Function Registre_Lire_Date_Derniere_Reorg() As DateTime
           Dim l_ValeurStocke As String

           ' The default is DateTime.MinValue in ISO form, so a missing key yields that date.
           ' CDate throws InvalidCastException if the stored text is not a date.
           l_ValeurStocke = m_DataBase.Registre.ReadKey(t.bdy("", 63446), CalreVo.Kernel.DateTimeTools.DateTimeToISO(System.DateTime.MinValue))
           Return CDate(l_ValeurStocke)
       End Function

	Public Function Registre_Lire_Cle(p_Key As String, p_ValeurDefaut As String) As String

		Return m_DataBase.Registre.ReadKey(p_Key, p_ValeurDefaut)

	End Function

	Public Function Registre_Lire_Cle_ENV(p_Key As String, p_ValeurDefaut As String) As String
		Dim l_Key As String
		' Builds a key per environment from a prefix, the current user's environment id, a
		' separator and p_Key, so the same p_Key can hold a different value in each environment.
		l_Key = t.bdy("", 57440) & CStr(Me.m_oBag.UserInfo.Id_Env) & t.bdy("", 61590) & p_Key
		Return m_DataBase.Registre.ReadKey(l_Key, p_ValeurDefaut)
	End Function

#End Region

End Class
