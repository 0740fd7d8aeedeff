Imports System.Reflection

Imports dk = ReflexClient.AppLayer.dicTypeExportFichier.claTypeExportFichier

Partial Public Class ClaAppLayer


#Region "Déclarations du ""CORE"""
    ''' <summary>oBag : contient des informations partagées dans l'application..</summary>
    Private m_oBag As Common.claBag
    ''' <summary>Accès à la "base de données" du client.</summary>
    Private m_DataBase As DataLayer.claDataBaseClient
#End Region

#Region "Déclarations pour gérer la base ""Client courante"""
    ''' <summary>DataSet contenant les données de la base client courante.</summary>
    Private m_dsBase0 As Common.dsBase0
    ''' <summary>Ligne de la table des base client de "dsBase0.crmx_Base" correspondant à la base client courante.</summary>
    Private m_RowBase As Common.dsBase0.crmx_baseRow
    ''' <summary>Liste des bases clients.</summary>
    Private m_ListeBasesClient As New Generic.List(Of String)
    ''' <summary>Liste des bases serveur.</summary>
    Private m_ListeBasesServeur As New Generic.List(Of String)

    ''' <summary>Nom de la base créée.</summary>
    Private m_Nom_BaseCree As String = ""

    ''' <summary>Nom de la base courante de la Licence (c'est le nom "virtuel"; pas forcément le nom physique).</summary>
    Private m_Nom_BaseClient As String = ""
#End Region

#Region "Déclarations pour les threads Agenda et Contact (qui gèrent les synchros synchro base client)"
    ' Cache de l'application.
    Private m_Cache As claAppCache
    ' Lock local de l'Application.
    Private m_Lock As claAppLockLocal
    Private m_Srv_Host As String = ""
    Private m_Srv_Base As String = ""
    Private m_Srv_Base_Description As String = ""
    Private m_Srv_Organisation As String = ""
    Private m_Id_base As Integer = CInt("0")
    Private m_Id_Env_Unique As Integer = CInt("0")
    Private m_Cli_Base_Description As String = ""
    Private m_Cli_Owner As String = ""
    Private m_Cli_OwnerOnly As Boolean = False
    Private m_Cli_Type As String = ""
    Private m_Cli_Sync_ERP As Boolean = False
    Private m_Cli_Option_Sync As Boolean = False
    Private m_Version_Base As String = "0"
    Private m_Version_Base_Cube As String = "0"
    Private m_Srv_Option_CRM As Boolean = False
    Private m_Srv_Option_Consolidation As Boolean = False
    ' Rien concernant l'ERP...
    Private m_ERP_Serveur As String = ""
    Private m_ERP_Base As String = ""
    Private m_Version_App As String = ""
    Private m_Version_App_Avant_Maj As String = ""
    ' Pas de date de derniere synchro....
    Private m_Date_Synchro_CRM As Date = Constantes.ctDATE_MIN
    Private m_Date_Synchro_Agenda As Date = Constantes.ctDATE_MIN
    Private m_Retour_Synchro_Agenda As Boolean = True
    Private m_Date_Synchro_Contact As Date = Constantes.ctDATE_MIN
    Private m_Retour_Synchro_Contact As Boolean = True
    Private m_Pref_Serveur As claAppPrefServeur
    Private m_Config_Synchro_Agenda As claAppConfigSynchroAgenda
    Private m_Config_Synchro_Contacts As claAppConfigSynchroContacts
    Private m_UserBaseSettings As Common.claUserBaseSettings
    ' Pas de journal pour l'application.
    Private m_Journal As CalreVo.Kernel.claJournal = Nothing
    ''' <summary>Liste complète des cubes du serveur.</summary>
    Private m_Liste_Cube_Serveur As List(Of eTypeCube) = New List(Of eTypeCube)
    ''' <summary>Liste des cubes de l'application.</summary>
    Private m_Liste_Cube_Licence As List(Of eTypeCube)
    ''' <summary>Instance SQL Server.</summary>
    Private m_SQLServer_Instance As String = ""
    ''' <summary>Renseigne si le service SQL Server est démarré.</summary>
    Private m_SQLServer_ServiceIsRunning As Boolean = False
    ''' <summary>Renseigne si la base client est DEMO CRM (False=base DEMO standalone créée par "création base CRM").</summary>
    Private m_Base_DEMO_CRM As Boolean = False
    ''' <summary>Renseigne si la base client est DEMO CUBE (False=base DEMO standalone créée par "création base CRM").</summary>
    Private m_Base_DEMO_CUBE As Boolean = False
    ''' <summary>Renseigne si la base client est initialisée (catégories, etc.).</summary>
    Private m_Base_Initialisee As Boolean = False
    ''' <summary>Renseigne si la base client est connectée au serveur.</summary>
    Private m_Base_Client_Connectee As Boolean = False
    ''' <summary>Renseigne si la base ERP est connectée.</summary>
    Private m_Base_ERP_Connectee As Boolean = False
    ' Il n'a pas de demande à la base serveur en cours.
    Private m_Demande_Serveur As String = ""
    Private m_Type_Base_Consolidation As eTypeBaseConsolidation = eTypeBaseConsolidation.Client
    ''' <summary>Etat en cours de l'enregistrement.</summary>
    Private m_EtatProgression As String = ""
    Private m_PourcentageProgression As String = ""
    ''' <summary>Message retourné par les fonctions de mise à jour.</summary>
    Private m_ErrorMsg As String = ""
    ''' <summary>Message court retourné par les fonctions de mise à jour.</summary>
    Private m_ShortErrorMsg As String = ""
    ''' <summary>Renseigne si les statistiques sont dispos pour la synchronisation.</summary>
    Private m_Stats_Dispo As Boolean = False
    ''' <summary>Renseigne si la base client peut être remise à jour.</summary>
    Private m_Proposer_MAJ_base As Boolean = False

    Friend Const Cle_Interne_1 As String = "Mg6Nd5EvuX2jK7j9Yl30PfM="
    Friend Const Cle_Interne_2 As String = "Op9H6sA="
    Friend Const Cle_Interne_3 As String = "M7e5l1i9s2s7a7c5a8r0t2o="
    Friend Const Cle_Interne_4 As String = "b8E1l4G="
#End Region

#Region "Déclarations pour gérer la fenêtre de progression (via ""claf_progression"")"
    ''' <summary>Evènement qui rafraichit la fenetre de progression.</summary>
    Public Event RafraichirFenetreProgression As RafraichirFenetreProgressionEventHandler
#End Region

#Region "Constructeur de la classe..."
    ''' <summary>Constructeur de la classe (récupération des informations dans le "Main")</summary>
    ''' <param name="p_oBag">Informations diverses nécessaires au fonctionnement du "Noyaux" (à rassembler dans une classe à part).</param>
    Sub New(ByVal p_oBag As Common.claBag)

        ' Recuperation des infos nécessaires au fonctionnement.
        m_oBag = p_oBag

        ' Classe pour accèder aux infos "client" (dans le "contrôleur").
        m_DataBase = Nothing

        ' Classe pour accèder aux tables "dsBase0" (DataSet).
        m_dsBase0 = New Common.dsBase0

        ' On crée une ligne "vide" (qui sera renseignée plus tard) de la base du client.
        m_RowBase = m_dsBase0.crmx_base.Newcrmx_baseRow
        m_RowBase.id_base = 0
        m_RowBase.nom_base = ""
        m_RowBase.nom_machine = ""
        m_RowBase.nom_proprietaire = ""
        m_RowBase.actif = True
        m_RowBase.id_session_sync = 0
        m_RowBase.sync_a_distance = False
        m_RowBase.type_client = ""
        m_RowBase.type_moteur = ""
        m_dsBase0.crmx_base.Addcrmx_baseRow(m_RowBase)

        ' Création de la classe "claLocalisation" pour gérer les ressources.
        Loc = New CalreVo.Kernel.ClaLocalisation
        Loc.ReadLanguage()

        ' On ajoute les ressources des assemblies chargées.
        Dim l_Assemblies As Assembly() = AppDomain.CurrentDomain.GetAssemblies()
        Loc.AddRessource(ClaAppResx.TypeBase.Commun, ct.AssemblyInfo(Assembly.GetExecutingAssembly, ct.eTypeInfo.Title), ct.AssemblyInfo(Assembly.GetExecutingAssembly, ct.eTypeInfo.Description), l_Assemblies)
        Loc.AddRessource(ClaAppResx.TypeBase.Client, ct.AssemblyInfo(Assembly.GetExecutingAssembly, ct.eTypeInfo.Title), ct.AssemblyInfo(Assembly.GetExecutingAssembly, ct.eTypeInfo.Description), l_Assemblies)

        ' Lecture de la clé de registre contenant l'instance SQL à utiliser.
        m_SQLServer_Instance = m_oBag.GlobalInfo.SQLServer_Instance

    End Sub
#End Region

#Region "Déclaration des propriétés..."
    Friend ReadOnly Property DataBaseClient() As DataLayer.claDataBaseClient
        Get
            Return m_DataBase
        End Get
    End Property

    ''' <summary>
    ''' Retourne le message de retour (erreur) des fonctions de mises à jour.
    ''' </summary>
    Public ReadOnly Property ErrorMsg() As String
        Get
            Return m_ErrorMsg

        End Get
    End Property
    Public ReadOnly Property ShortErrorMsg() As String
        Get
            Dim l_msg As String

            ' Si le message court n'existe pas, alors on utilise le "normal'....
            If String.IsNullOrWhiteSpace(m_ShortErrorMsg) = True Then
                l_msg = m_ErrorMsg
            Else
                l_msg = m_ShortErrorMsg
            End If

            ' Retour.
            Return l_msg

        End Get
    End Property

    ''' <summary>
    ''' Retourne le schéma de la base courante...
    ''' </summary>
    Public ReadOnly Property Schema() As Common.claSchemaBase
        Get
            Return m_DataBase.Schema
        End Get
    End Property

    ''' <summary>
    ''' Cache de l'application.
    ''' </summary>
    Public Property Cache() As claAppCache
        Get
            Return m_Cache
        End Get
        Set(ByVal Value As claAppCache)
            m_Cache = Value
        End Set
    End Property

    ''' <summary>
    ''' Lock de l'application.
    ''' </summary>
    Public Property Lock() As claAppLockLocal
        Get
            Return m_Lock
        End Get
        Set(ByVal Value As claAppLockLocal)
            m_Lock = Value
        End Set
    End Property

    ''' <summary>
    ''' Renseigne si l'on doit proposer la mise à jour de la base.
    ''' </summary>
    Public ReadOnly Property Proposer_MAJ_base() As Boolean
        Get
            Return m_Proposer_MAJ_base
        End Get
    End Property

    Public ReadOnly Property Date_derniere_synchro_CRM() As Date
        Get
            Return m_Date_Synchro_CRM
        End Get
    End Property
    ''' <summary>
    ''' Renseigne la date de dernère synchro d'Agenda (envoi et réception).
    ''' </summary>
    Public ReadOnly Property Date_derniere_synchro_Agenda() As Date
        Get
            Return m_Date_Synchro_Agenda
        End Get
    End Property
    Public ReadOnly Property Retour_derniere_synchro_Agenda() As Boolean
        Get
            Return m_Retour_Synchro_Agenda
        End Get
    End Property
    ''' <summary>
    ''' Renseigne la date de dernère synchro de Contact (envoi et réception).
    ''' </summary>
    Public ReadOnly Property Date_derniere_synchro_Contact() As Date
        Get
            Return m_Date_Synchro_Contact
        End Get
    End Property
    Public ReadOnly Property Retour_derniere_synchro_Contact() As Boolean
        Get
            Return m_Retour_Synchro_Contact
        End Get
    End Property

    ''' <summary>
    ''' Préférence "général" de l'application.
    ''' </summary>
    Public Property Pref_Serveur() As claAppPrefServeur
        Get
            Return m_Pref_Serveur
        End Get
        Set(ByVal Value As claAppPrefServeur)
            m_Pref_Serveur = Value
        End Set
    End Property

    Public Property Config_Synchro_Agenda() As claAppConfigSynchroAgenda
        Get
            Return m_Config_Synchro_Agenda
        End Get
        Set(ByVal Value As claAppConfigSynchroAgenda)
            m_Config_Synchro_Agenda = Value
        End Set
    End Property

    Public Property Config_Synchro_Contacts() As claAppConfigSynchroContacts
        Get
            Return m_Config_Synchro_Contacts
        End Get
        Set(ByVal Value As claAppConfigSynchroContacts)
            m_Config_Synchro_Contacts = Value
        End Set
    End Property
    ''' <summary>
    ''' Paramétres du "user" courant de la base client courante.
    ''' </summary>
    Public Property UserBaseSettings() As Common.claUserBaseSettings
        Get
            Return m_UserBaseSettings
        End Get
        Set(ByVal Value As Common.claUserBaseSettings)
            m_UserBaseSettings = Value
        End Set
    End Property

    ''' <summary>
    ''' Renseigne l'état du traitement en cours pour la fonction threadé.
    ''' </summary>
    Public Property EtatProgression() As String
        Get
            Return m_EtatProgression
        End Get
        Set(ByVal value As String)
            m_EtatProgression = value
        End Set
    End Property
    ''' <summary>
    ''' Renseigne le pourcentage de progression de la fonction.
    ''' </summary>
    Public Property PourcentageProgression() As String
        Get
            Return m_PourcentageProgression
        End Get
        Set(ByVal value As String)
            m_PourcentageProgression = value
        End Set
    End Property

    ''' <summary>
    ''' Retourne la row de la "Base Courante" du client.
    ''' </summary>
    Public Property Row_BaseClient() As Common.dsBase0.crmx_baseRow
        Get
            Return m_RowBase
        End Get
        Set(ByVal Value As Common.dsBase0.crmx_baseRow)
            m_RowBase = Value
        End Set
    End Property

    ''' <summary>
    ''' Retourne le nom de la base "Virtuelle" du client, au moins en lecture seule.....
    ''' </summary>
    Public ReadOnly Property Nom_BaseClient() As String
        Get
            Return m_Nom_BaseClient
        End Get
    End Property

    ''' <summary>
    ''' Retourne l'instance SQL Server.
    ''' </summary>
    Public ReadOnly Property SQLServer_Instance() As String
        Get
            Return m_SQLServer_Instance
        End Get
    End Property
    ''' <summary>
    ''' Renseigne si le moteur client est de type "Express" ou pas....si c'est du serveur, alors cela sera toujours "False"....
    ''' </summary>
    Public ReadOnly Property SQLServer_IsExpress() As Boolean
        Get
            Return m_DataBase.SQLServer_IsExpress
        End Get
    End Property
    Public ReadOnly Property CapaciteMax_Mo() As Integer
        Get
            Return m_DataBase.CapaciteMax_Mo
        End Get
    End Property

    Public ReadOnly Property TailleMaxDoc_Mo() As Integer
        Get
            Return m_DataBase.TailleMaxDoc_Mo
        End Get
    End Property


    Public ReadOnly Property SQLServer_ServiceIsRunning() As Boolean
        Get
            Return m_SQLServer_ServiceIsRunning
        End Get
    End Property

    ''' <summary>
    ''' Retourne la liste des bases "clientes".
    ''' </summary>
    Public ReadOnly Property ListeBasesClient() As Generic.List(Of String)
        Get
            Return m_ListeBasesClient
        End Get
    End Property
    Public ReadOnly Property ListeBasesServeur() As Generic.List(Of String)
        Get
            Return m_ListeBasesServeur
        End Get
    End Property
    Public ReadOnly Property Nom_BaseCree() As String
        Get
            Return m_Nom_BaseCree
        End Get
    End Property

    Public ReadOnly Property Registry_Id_base() As Integer
        Get
            Return m_Id_base
        End Get
    End Property
    Public ReadOnly Property Registry_Id_Env_Unique() As Integer
        Get
            Return m_Id_Env_Unique
        End Get
    End Property

    ''' <summary>
    ''' Retourne la chaine de connexion du serveur.
    ''' </summary>
    Public ReadOnly Property Registry_Srv_Host() As String
        Get
            Return Me.m_Srv_Host
        End Get
    End Property

    Public ReadOnly Property Registry_Srv_Machine() As String
        Get
            Return Me.m_Srv_Host.Split("\"c)(0)
        End Get
    End Property

    Public ReadOnly Property Registry_Srv_Base() As String
        Get
            Return Me.m_Srv_Base
        End Get
    End Property

    Public ReadOnly Property Registry_Srv_Base_Description() As String
        Get
            Return Me.m_Srv_Base_Description
        End Get
    End Property

    Public ReadOnly Property Registry_Srv_Organisation() As String
        Get
            Return Me.m_Srv_Organisation
        End Get
    End Property

    Public ReadOnly Property Registry_Srv_Option_CRM() As Boolean
        Get
            Return m_Srv_Option_CRM
        End Get
    End Property

    Public ReadOnly Property Registry_Srv_Option_Consolidation() As Boolean
        Get
            Return m_Srv_Option_Consolidation
        End Get
    End Property

    ''' <summary>
    ''' Liste des cubes enregistrés pour la base client.
    ''' </summary>
    Public Property Liste_Cube_Licence() As List(Of eTypeCube)
        Get
            Return Me.m_Liste_Cube_Licence
        End Get
        Set(value As List(Of eTypeCube))
            Me.m_Liste_Cube_Licence = value
        End Set
    End Property
    ''' <summary>
    ''' Liste des cubes du serveur....
    ''' </summary>
    Public ReadOnly Property Liste_Cube_Serveur() As List(Of eTypeCube)
        Get
            Return Me.m_Liste_Cube_Serveur
        End Get
    End Property

    Public ReadOnly Property Registry_Cli_Owner() As String
        Get
            Return m_Cli_Owner
        End Get
    End Property

    Public ReadOnly Property Registry_Cli_OwnerOnly() As Boolean
        Get
            Return m_Cli_OwnerOnly
        End Get
    End Property

    Public ReadOnly Property Registry_Cli_Base_Description() As String
        Get
            Return m_Cli_Base_Description
        End Get
    End Property

    Public ReadOnly Property Registry_Cli_Type() As String
        Get
            Return m_Cli_Type
        End Get
    End Property

    Public ReadOnly Property Registry_Cli_Sync_ERP() As Boolean
        Get
            Return m_Cli_Sync_ERP
        End Get
    End Property

    Public ReadOnly Property Registry_Version_Base() As String
        Get
            Return m_Version_Base
        End Get
    End Property

    Public ReadOnly Property Registry_Version_Base_Cube() As String
        Get
            Return m_Version_Base_Cube
        End Get
    End Property
    Public ReadOnly Property Registry_Version_App_Avant_Maj() As String
        Get
            Return m_Version_App_Avant_Maj
        End Get
    End Property

    ''' <summary>
    ''' Retourne le type de build de la base (client ; serveur ; ...) ; cela concerne uniquement le support...
    ''' </summary>
    Public ReadOnly Property Type_Base_Consolidation() As eTypeBaseConsolidation
        Get
            Return m_Type_Base_Consolidation
        End Get
    End Property

    ''' <summary>
    ''' Renseigne si la base client est initialisée....
    ''' </summary>
    Public ReadOnly Property Base_Initialisee() As Boolean
        Get
            Return m_Base_Initialisee
        End Get
    End Property

    ''' <summary>
    ''' Renseigne si la base client est DEMO CRM....
    ''' </summary>
    Public ReadOnly Property Base_DEMO_CRM() As Boolean
        Get
            Return m_Base_DEMO_CRM
        End Get
    End Property

    Public ReadOnly Property Base_DEMO_CUBE() As Boolean
        Get
            Return m_Base_DEMO_CUBE
        End Get
    End Property
    ''' <summary>
    ''' Renseigne si les statistiques sont dispos.
    ''' </summary>
    Public ReadOnly Property Stats_Dispo() As Boolean
        Get
            Return m_Stats_Dispo
        End Get
    End Property

    ''' <summary>
    ''' Renseigne si la base courante client est connectée au serveur.
    ''' </summary>
    Public ReadOnly Property Base_Client_Connectee() As Boolean
        Get
            Return m_Base_Client_Connectee
        End Get
    End Property

    ''' <summary>
    ''' Renseigne si la base courante ERP est connectée au client.
    ''' </summary>
    Public ReadOnly Property Base_ERP_Connectee() As Boolean
        Get
            Return m_Base_ERP_Connectee
        End Get
    End Property
#End Region

#Region "Initialisation....."
    Private Sub Init_Info_Synchro_Agenda_Contact()
        m_ErrorMsg = ""
        m_ShortErrorMsg = ""
    End Sub
#End Region

#Region "Fonction d'exécution"

#Region "Gestion du journal de l'application......"
    Public Sub Ouvrir_Fichier_Journal()

        ' On le libère....
        If m_Journal Is Nothing = False Then
            m_Journal = Nothing
        End If

        ' Mode "Log" ?
        If m_oBag.GlobalInfo.ModeJournal = False Then Exit Sub

        ' Test si le nom de la base est dispo.
        If m_RowBase.databasename.StartsWith(ct.ReflexBaseName) = False Then
            m_Journal = Nothing
            Exit Sub
        End If

        ' Chemin du fichier "LOG"....
        Dim l_Fichier As String
        l_Fichier = dk.ObtenirCheminDossierExportVS2015("LOG") & "\" & m_RowBase.databasename.Substring(ct.ReflexBaseName.Length) & "_Appli.log"

        ' Ouverture du fichier journal (s'il existe, les lignes s'ajoutent à la suite, sinon il est créé).
        m_Journal = New CalreVo.Kernel.claJournal(l_Fichier, True)

        ' On purge le fichier....
        m_Journal.PurgerJournal(5000)

        ' C'est pour démarrer....
        m_Journal.AjouterInfo(StrDup(80, "-"))
        m_Journal.AjouterInfo("Démarrage de l'application.....")

    End Sub

    Public Sub Ajouter_Erreur_Connexion_Journal(ByVal p_Login As String, ByVal p_Msg As String)

        If m_Journal Is Nothing = False Then
            m_Journal.AjouterInfo(String.Format(ct.CTR_ERR_CONNEXION, p_Login, p_Msg))
        End If

    End Sub
    Public Sub Ajouter_Info_Journal(ByVal p_Msg As String)

        If m_Journal Is Nothing = False Then
            m_Journal.AjouterInfo(p_Msg)
        End If

    End Sub
#End Region

    ''' <summary>
    ''' Fonction d'initialisation de l'application pour une base....
    ''' </summary>
    ''' <param name="p_nom_Base">Nom base de données</param>
    Public Function Initialize(ByVal p_nom_Base As String) As Boolean

        Dim l_Bol_Res As Boolean

        ' Initialisation des messages de retour....
        Call Init_Info_Synchro_Agenda_Contact()

        ' Le nom de la base....
        If p_nom_Base Is Nothing = True Then
            m_ErrorMsg = "Vous devez définir le nom de la base......"
            l_Bol_Res = False
            Return l_Bol_Res
        End If

        If p_nom_Base.Length = 0 Then
            m_ErrorMsg = "Vous devez définir le nom de la base......"
            l_Bol_Res = False
            Return l_Bol_Res
        End If

        ' Type de moteur.
        m_RowBase.type_moteur = ct.ENGINE_TYPE_CLIENT

        ' Instance SQL Serveur....
        m_RowBase.datasourcename = m_SQLServer_Instance

        ' Nom de la base client....
        m_RowBase.databasename = p_nom_Base

        ' Login de la base client....
        m_RowBase.login = "acSYNC_CLI_"
        m_RowBase.password = "<PASSWORD>"

        ' Connexion à la base locale....
        l_Bol_Res = Me.Connexion_Base_Locale()

        If l_Bol_Res = False Then

            ' Indiqué "N/A" au Login (pas de login dans ce cas-là...)
            m_RowBase.login = "N/A"
            m_RowBase.password = "<PASSWORD_ALT>"
            l_Bol_Res = Me.Connexion_Base_Locale()

            If l_Bol_Res = False Then
                m_RowBase.password = "<PASSWORD>"

                ' Récupération du "role" du user de l'instance....
                l_Bol_Res = Me.Connexion_Base_Locale()
                If l_Bol_Res = True Then

                    ' Création du "ROLES" clients....
                    m_DataBase.CreateUserReflexClient()

                    ' On sauvegarde que l'on a créé le user....
                    Ajouter_Info_Journal("Le rôle CLIENT a été créé pour la base....")

                End If
            Else

                ' Création du "ROLES" clients....
                m_DataBase.CreateUserReflexClient()

                ' On sauvegarde que l'on a créé le user....
                Ajouter_Info_Journal("Le rôle CLIENT a été créé pour la base....")

            End If

        End If

        ' Controle ensuite de la version de la structure.
        If l_Bol_Res = True Then
            l_Bol_Res = Me.Controler_Version_Base_Locale()
        End If

        ' Si "True" alors on crée les fonctions nécessaires....
        If l_Bol_Res = True Then
            m_DataBase.CreateSQLFunctions()
        End If

        ' Retour....
        Return l_Bol_Res

    End Function

#End Region

End Class
