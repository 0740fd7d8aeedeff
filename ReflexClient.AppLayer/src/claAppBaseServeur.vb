Imports ReflexClient.Common
Imports ReflexClient.CommonLayer
Imports ReflexClient.DataLayer
Imports ReflexClient.Common.dsBase0
Imports ReflexClient.Common.dsSession1
Imports ReflexClient.Common.dsTraitement0
Imports ReflexClient.Common.dsModifHisto2

Public Class claAppBaseServeur
    Private mo_Bag As claBag
    Private mo_DB As claDataBaseServeur
    Private ms_SQLServer_Instance As String = ""
    Private mi_SQLServer_Version As Integer = 0
    Private mb_SQLServer_Express_Edition As Boolean = False

    Private marTraceERP() As claElement

    Private ms_ErrorMsg As String = ""

    ''' <summary>
    ''' Constructeur de la classe
    ''' </summary>
    ''' <param name="p_oBag">Pointeur sur le bag contenant les paramètres</param>
    ''' <remarks></remarks>
    Sub New(ByVal p_oBag As ReflexClient.Common.claBag)
        Me.mo_Bag = p_oBag
        Me.mo_DB = New claDataBaseServeur
        Me.ms_SQLServer_Instance = Me.mo_Bag.GlobalInfo.SQLServer_Instance
    End Sub

    Friend ReadOnly Property DB() As claDataBaseServeur
        Get
            DB = Me.mo_DB
        End Get
    End Property

    Public ReadOnly Property SQLServer_Instance() As String
        Get
            SQLServer_Instance = Me.ms_SQLServer_Instance
        End Get
    End Property

    Public ReadOnly Property SQLServer_Version() As Integer
        Get
            SQLServer_Version = Me.mi_SQLServer_Version
        End Get
    End Property

    Public ReadOnly Property SQLServer_Express_Edition() As Boolean
        Get
            SQLServer_Express_Edition = Me.mb_SQLServer_Express_Edition
        End Get
    End Property

    ''' <summary>
    ''' Retourne la derniere erreur survenue à l'initialisation de la base serveur Reflex
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public ReadOnly Property ErrorMsg() As String
        Get
            ErrorMsg = ms_ErrorMsg
        End Get
    End Property

    Public ReadOnly Property Result_Limit() As Integer
        Get
            Result_Limit = Me.mo_DB.Result_Limit
        End Get
    End Property

    Public ReadOnly Property Srv_Host() As String
        Get
            Srv_Host = Me.mo_DB.Srv_Host
        End Get
    End Property

    Public ReadOnly Property Srv_DataBaseName() As String
        Get
            Srv_DataBaseName = Me.mo_DB.Srv_DataBaseName
        End Get
    End Property

    Public ReadOnly Property Srv_Organisation() As String
        Get
            Srv_Organisation = Me.mo_DB.Srv_Organisation
        End Get
    End Property

    Public ReadOnly Property Version_Base() As String
        Get
            Version_Base = Me.mo_DB.Version_Base
        End Get
    End Property

    Public ReadOnly Property Srv_Base_Description() As String
        Get
            Srv_Base_Description = Me.mo_DB.Srv_Base_Description
        End Get
    End Property

    Public ReadOnly Property Srv_Enabled() As Boolean
        Get
            Srv_Enabled = Me.mo_DB.Srv_Enabled
        End Get
    End Property

    Public ReadOnly Property Srv_Sauvegarde_Dossier() As String
        Get
            Srv_Sauvegarde_Dossier = Me.mo_DB.Srv_Sauvegarde_Dossier
        End Get
    End Property

    Public Property Tracabilite_ERP_Table() As claElement()
        Get
            Tracabilite_ERP_Table = Me.marTraceERP
        End Get
        Set(ByVal value() As claElement)
            Me.marTraceERP = value
        End Set
    End Property

    ''' <summary>
    ''' Cette fonction permet d'initialiser le service de connexion à la base de données multi-clients
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Initialize_Depuis_ClientDistant(Optional ByVal p_Muet As Boolean = False) As Boolean
        Dim l_ErrorMsg As String = ""

        If Me.Initialiser_Depuis_Registre() Then
            GoTo Initialize_Continue02
        End If

Initialize_Continue01:
        Initialize_Depuis_ClientDistant = False
        Exit Function

Initialize_Continue02:
        Me.mo_DB.Srv_Connection_TimeOut = Me.mo_Bag.GlobalInfo.SQLServer_TimeOut_Server

        'InitializeServeur_Instance
        If Me.mo_DB.Initialize() = False Then
            'Msg
            If p_Muet = False Then
                l_ErrorMsg = Loc.GetText(Asy.IdRes, "msgTit_0023", "Connexion à la base de données Reflex impossible !") 'Connexion impossible.
                MsgBox(Loc.GetText(Asy.IdRes, "msg_0024", "La connexion à la base de données Reflex à échoué.") & vbCrLf & Me.mo_DB.ErrorMsg, MsgBoxStyle.Critical, l_ErrorMsg)
            End If
            GoTo Initialize_Continue01
        End If

        Initialize_Depuis_ClientDistant = True

    End Function

    ''' <summary>
    ''' Permet l'initialisation du conteneur Serveur de bases Reflex sur l'instance SQL Server locale
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Initialize_ServeurLocal(ByVal p_NomBase_ServeurLocal As String) As Boolean
        Dim l_ErrorMsg As String
        Dim l_ErrorMsgTitle As String

        mo_DB.Srv_Host = ms_SQLServer_Instance
        mo_DB.Srv_DataBaseName = p_NomBase_ServeurLocal
        mo_DB.Srv_Login = g_ksDBL_ServeurReflex_Login
        mo_DB.Srv_Password = g_ksDBL_ServeurReflex_Password
        mo_DB.Srv_Connection_TimeOut = Me.mo_Bag.GlobalInfo.SQLServer_TimeOut_Server

        If mo_DB.Initialize() = False Then
            l_ErrorMsg = Loc.GetText(Asy.IdRes, "msgTit_0022", "L'initialisation du conteneur de bases Reflex a échoué.")
            l_ErrorMsg = l_ErrorMsg & vbCrLf & mo_DB.ErrorMsg
            l_ErrorMsgTitle = Loc.GetText(Asy.IdRes, "msgTit_0055", "Connexion Reflex")
            MsgBox(l_ErrorMsg, MsgBoxStyle.Critical, l_ErrorMsgTitle)
            GoTo Initialize_ServeurLocal_Continue02
        End If

        Initialize_ServeurLocal = True
        Exit Function

Initialize_ServeurLocal_Continue02:
        Initialize_ServeurLocal = False
    End Function

    ''' <summary>
    ''' Cette fonction permet d'initiliser la connexion à la base de contrôle par rapport aux paramètres enregistrés en base de registre.
    ''' On distingue trois phases d'intialisation : 
    ''' 1 : Entrée du HostName : On recherche le Hostname dans le registre, 
    ''' 2 : Entrée du DataBaseName : On recherche le DataBaseName dans le registre, 
    ''' 3 : Entrée du Login / PassWord :
    ''' </summary>
    ''' <returns>Boolean : Retourne True si l'initialisation est reussie.</returns>
    ''' <remarks></remarks>
    Private Function Initialiser_Depuis_Registre() As Boolean
        Me.mo_DB.Srv_Host = oDataBase.Registre.ReadKey(g_ksDBL_ServeurReflex_Liste_Base_Host, "")

        If Me.mo_DB.Srv_Host = "" Then
            MsgBox("Le registre ne contient pas de référence à un hostname. Merci de contacter votre administrateur système.", MsgBoxStyle.Critical, "Configuration Reflex")
            GoTo Initialize_Continue0E
        End If

Initialize_Continue01:
        Me.mo_DB.Srv_DataBaseName = oDataBase.Registre.ReadKey(g_ksDBL_ServeurReflex_NomBase, "")

        If Me.mo_DB.Srv_DataBaseName = "" Then
            MsgBox("Le registre ne contient pas de référence à un DataBaseName. Merci de contacter votre administrateur système.", MsgBoxStyle.Critical, "Configuration Reflex")
            GoTo Initialize_Continue0E
        End If

Initialize_Continue02:
        Me.mo_DB.Srv_Login = g_ksDBL_ServeurReflex_Login
        Me.mo_DB.Srv_Password = g_ksDBL_ServeurReflex_Password
        Me.mo_DB.Srv_Connection_TimeOut = Me.mo_Bag.GlobalInfo.SQLServer_TimeOut_Server

Initialize_Continue03:
        Initialiser_Depuis_Registre = True
        Exit Function

Initialize_Continue0E:
        Initialiser_Depuis_Registre = False
    End Function

    ''' <summary>
    ''' Termine la sessison avec la base de données.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Terminate()
        mo_DB.Terminate()
    End Sub

#Region " Traitement Base "

    ''' <summary>
    ''' Cette procédure permet de créer le dataset pour la creation d'une nouvelle base.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New_Detail_Base(ByVal ds As dsBase0)
        Dim drCurrent As crmx_baseRow

        Call ds.Clear()

        'Nouvelle ligne
        drCurrent = ds.crmx_base.Newcrmx_baseRow()

        Call mo_DB.Init_Row_Base(drCurrent)

        ds.crmx_base.Addcrmx_baseRow(drCurrent)
    End Sub

    ''' <summary>
    ''' Remplissage du Detail des bases suivant la clé primaire
    ''' </summary>
    ''' <param name="ds">Dataset de base </param>
    ''' <param name="p_id_base">Identifiant de la base </param>
    ''' <remarks>Uniquement des informations propres au serveur de bases</remarks>
    Public Sub Fill_Detail_Base(ByVal ds As dsBase0, ByVal p_id_base As Integer)
        ds.Clear()
        mo_DB.Fill_Detail_Base(ds, p_id_base)
    End Sub

    Public Function Add_Detail_base_ERP(ByVal ds As dsBase0, ByVal p_oBaseCliente_ERP As ClaAppLayer) As Boolean
        Dim l_oAppSynchroCRM As AppLayer.claAppSynchroCRM
        Dim l_bLockOK As Boolean
        Dim l_bCreationOK As Boolean

        Dim l_msg As String

        l_oAppSynchroCRM = New AppLayer.claAppSynchroCRM(Me.mo_Bag, p_oBaseCliente_ERP.DataBaseClient, mo_DB, True)

        l_bLockOK = l_oAppSynchroCRM.Poser_Lock_Synchronisation()
Add_Detail_base_ERP_Continu01:
        If Not l_bLockOK Then
            l_msg = l_oAppSynchroCRM.ErrorMsg
            MsgBox(l_msg, MsgBoxStyle.Critical, "")
            Add_Detail_base_ERP = False
            Exit Function
        End If

Add_Detail_base_ERP_Continu04:
        'Creation nouvelle base 
        l_bCreationOK = Me.AddBaseClienteERP(ds)

        If l_bCreationOK = False Then
            GoTo Add_Detail_base_ERP_Continu20
        End If

Add_Detail_base_ERP_Continu10:
        l_msg = Loc.GetText(Asy.IdRes, "msg_0059", "Voulez vous vraiment créer cette base ?")
        MsgBox(l_msg, MsgBoxStyle.Information, "")
        GoTo Add_Detail_base_ERP_Continu99

Add_Detail_base_ERP_Continu20:
        l_msg = Loc.GetText(Asy.IdRes, "msg_0054", "La création de la base de données a échoué !")
        MsgBox(l_msg, MsgBoxStyle.Critical, "")

Add_Detail_base_ERP_Continu99:
        l_oAppSynchroCRM.Supprimer_Lock_Synchronisation()

        Add_Detail_base_ERP = l_bCreationOK
    End Function

    Public Function Creation_Session_Administration_Serveur() As Boolean
        Dim l_oAppSynchroCRM As New AppLayer.claAppSynchroCRM(Me.mo_Bag, Me.mo_DB)

        Creation_Session_Administration_Serveur = l_oAppSynchroCRM.Creation_Session_Administration_Serveur("")
    End Function

    ''' <summary>
    ''' Cette fonction permet d'ajouter une base pour un client ERP
    ''' </summary>
    ''' <returns>Boolean : Retourne True si la nouvelle base est créée.</returns>
    ''' <remarks>
    ''' Cette foncion est utilisée dans la console d'administration Reflex pour la création de bases de données pour les clients ERP.
    ''' </remarks>
    Private Function AddBaseClienteERP(ByVal ds As dsBase0) As Boolean

        'Attribution du numero de base
        If Me.mo_DB.Set_New_Id_Base() = False Then GoTo AddBaseClienteERP_Exit

        'Mise à jour du detail [crmx_base] 
        CType(ds.crmx_base.Rows(0), crmx_baseRow).id_base = CShort(Me.mo_DB.ID_Base_Attribue)

AddBaseClienteERP_UpdateBase:
        AddBaseClienteERP = Me.mo_DB.Update_Detail_Base(ds)

        Exit Function

AddBaseClienteERP_Exit:
        AddBaseClienteERP = False
        Exit Function
    End Function


    ''' <summary>
    ''' Cette fonction permet de mettre à jour les informations sur le détail d'une base cliente.
    ''' </summary>
    ''' <param name="ds">Nom du dataSet contenant les informations du détail de la base cliente.</param>
    ''' <returns>Boolean : Retourne True si la mise à jour s'est bien passée.</returns>
    ''' <remarks>
    ''' Cette fonction est utilisée dans la console d'administration Reflex lors de la mise à jour des informations.
    ''' </remarks>
    Public Function Update_Detail_base(ByVal ds As dsBase0) As Boolean
        Return Me.mo_DB.Update_Detail_Base(ds)
    End Function


#End Region

#Region " Traitement Liste Bases Client "

    ''' <summary>
    ''' Remplissage du dataset avec la liste des bases
    ''' </summary>
    ''' <param name="ds">Dataset de base </param>
    ''' <remarks></remarks>
    Public Sub Fill_Liste_Base(ByVal ds As dsBase0)
        ds.Clear()
        mo_DB.Fill_Liste_Base(ds)
    End Sub
    Public Sub Fill_Liste_Base_ERP(ByVal p_ds_ListeBaseERP As dsBase0)
        p_ds_ListeBaseERP.Clear()
        mo_DB.Fill_Liste_Base_ERP(p_ds_ListeBaseERP)
    End Sub

#End Region

#Region " Traitement Liste Session "

    ''' <summary>
    ''' Remplissage du dataset avec une liste de session serveur
    ''' </summary>
    ''' <param name="ds">Dataset de liste de base </param>
    ''' <param name="p_Id_Session">Identifiant de session </param>
    ''' <param name="p_Id_Base">Indentifiant de base (-1=aucune base) </param>
    ''' <param name="p_date_debut">filtrage des meta sessions crées après cette date</param>
    ''' <param name="p_limite">Limite du nombre de Resultat retournés </param>
    ''' <remarks></remarks>
    Public Sub Fill_Liste_Session(ByVal ds As dsSession1, ByVal p_Id_Session As Integer, ByVal p_Id_Base As Integer, ByVal p_date_debut As Date, ByVal p_date_fin As Date, ByVal p_limite As Integer)
        'Chargement des sessions du client cible
        ds.Clear()
        mo_DB.Fill_Liste_Session(ds, p_Id_Session, p_Id_Base, p_date_debut, p_date_fin, p_limite)

        'Mise en forme 
        For Each drCurrent As crmx_sessionRow In ds.crmx_session.Rows
            Select Case drCurrent.type_session
                Case g_ksSessionLibelleReplication
                    drCurrent.lib_type_session = "Synchronisation bases vers ERP"
                Case g_ksSessionLibelleActionMasse
                    drCurrent.lib_type_session = "Traitement actions de masses"
                Case g_ksSessionLibelleSynchroAgenda
                    drCurrent.lib_type_session = "Synchronisation des agendas"
                Case g_ksSessionLibelleReplicationDocs
                    drCurrent.lib_type_session = "Synchronisation bases vers documents"
                Case g_ksSessionLibelleSynchroContact
                    drCurrent.lib_type_session = "Synchronisation des contacts"
                Case g_ksSessionLibelleImportCube
                    drCurrent.lib_type_session = "Import des cube d'analyse"
                Case g_ksSessionSimulation_Libelle
                    drCurrent.lib_type_session = "Simulation"
                Case "Session_08"
                    drCurrent.lib_type_session = "Session 08"
                Case "Session_09"
                    drCurrent.lib_type_session = "Session 09"
                Case "Session_10"
                    drCurrent.lib_type_session = "Session 10"
                Case Else
                    'gestion du cas ou cette info n'est pas disponible
                    drCurrent.lib_type_session = ""
            End Select

            'Ajout des infos du serveur de bases si necessaire
            If drCurrent.id_base = -1 Then '16/02/2010 j'ajoute tout de suite l'info si c'est la connexion sql server locale
                drCurrent.id_base = 0
                drCurrent.nom_machine = ""
                drCurrent.nom_base = Me.mo_DB.Srv_DataBaseName
            End If
        Next
    End Sub

#End Region



#Region " Traitement Liste Modifs Historiques "

    ''' <summary>
    ''' Retourne l'id de la dernière session ayant traitée les modifs
    ''' </summary>
    Public Function Get_Session_la_plus_recente_avec_modifs_serveur() As Integer

        If Me.mo_DB.Get_Session_la_plus_recente_avec_modifs_serveur() = False Then
            GoTo Get_Session_la_plus_recente_avec_modifs_serveur_Continu01
        End If

        Get_Session_la_plus_recente_avec_modifs_serveur = Me.mo_DB.Id_Session_Sync_Bases
        Exit Function

Get_Session_la_plus_recente_avec_modifs_serveur_Continu01:
        Get_Session_la_plus_recente_avec_modifs_serveur = 0
        Exit Function
    End Function

    ''' <summary>
    ''' Cette fonction permet de remplir le tableau des modifications.
    ''' </summary>
    ''' <param name="ds">Dataset qui va contenir les informations concernant la session</param>
    ''' <param name="p_id_session"></param>
    ''' <param name="p_id_base"></param>
    ''' <param name="p_id_table"></param>
    ''' <param name="p_id_cle_table"></param>
    ''' <remarks></remarks>
    Public Sub Fill_Liste_Modif_Histo(ByRef ds As dsModifHisto2, _
                                      ByVal p_id_session As Integer, _
                                      ByVal p_id_base As Integer, _
                                      ByVal p_id_table As Integer, _
                                      ByVal p_id_colonne As Integer, _
                                      ByVal p_id_cle_table As Integer)

        Dim l_oAppModif As claAppModif
        Dim l_drCurrent_e As crmx_modif_histo_eRow
        Dim l_drCurrent_d As crmx_modif_histo_dRow

        l_oAppModif = New claAppModif(Me.mo_DB)

        ds.Clear()
        Me.mo_DB.Text_Creation = Loc.GetText(Asy.IdRes, "msgTit_0061", "Traitement")
        Me.mo_DB.Fill_Liste_Modif_Histo(ds, p_id_session, p_id_base, p_id_table, p_id_colonne, p_id_cle_table)

        'Récupération du nom de la table
        For Each l_drCurrent_e In ds.crmx_modif_histo_e.Rows()
            l_drCurrent_e.lib_table = oDataBase.Schema.Get_NomTable(l_drCurrent_e.id_table)
            l_drCurrent_e.lib_Table_ID = l_oAppModif.Get_TableIdValue(l_drCurrent_e.id_cle_table, l_drCurrent_e.id_table)
        Next

        'Récupération du nom des colonnes
        For Each l_drCurrent_d In ds.crmx_modif_histo_d.Rows
            If l_drCurrent_d.id_colonne < 250 Then
                l_drCurrent_d.lib_colonne = l_oAppModif.IdColumn_2_ColumnName(l_drCurrent_d.id_table, l_drCurrent_d.id_colonne)
            End If
        Next

        ds.AcceptChanges()
    End Sub

    Public Function Purge_Modif_Histo(ByVal p_date_purge As Date) As Integer
        Dim l_bResult As Boolean

        l_bResult = Me.mo_DB.Purge_Modif_Histo(p_date_purge)

        If l_bResult = False Then
            GoTo Purge_Modif_Histo_Continue01
        End If
        Purge_Modif_Histo = Me.mo_DB.Result_Count
        ShrinkBase_and_Reorganize_Or_rebuild_All_Indexes(Me.mo_DB.Srv_DataBaseName)

        Exit Function

Purge_Modif_Histo_Continue01:
        Purge_Modif_Histo = 0
        Exit Function
    End Function

#End Region

#Region " Traitement Liste des Traitements "
    ''' <summary>
    ''' Cette fonction est utilisée pour remplir le dataset avec l'état des traitements.
    ''' </summary>
    ''' <param name="ds">dataset qui va contenir les informations des traitements lancés en fonction de la base.</param>
    ''' <returns>Boolean : Retourne True si le remplissage s'est bien passé.</returns>
    ''' <remarks></remarks>
    Public Function Fill_Liste_Traitement(ByRef ds As dsTraitement0) As Boolean
        Return Me.mo_DB.Fill_Liste_Traitement_Complete(ds)
    End Function
#End Region

#Region " Tables Bases Clients "
    Public Function Fill_Liste_Table(ByRef ds As System.Data.DataSet) As Boolean
        Return Me.mo_DB.Fill_Liste_Table(ds)
    End Function
#End Region

    Public Function Fill_Infos_Base(ByRef ds As System.Data.DataSet) As Boolean
        Return Me.mo_DB.Fill_Infos_Base(ds)
    End Function

#Region " Fichiers Bases Clients "
    Public Function Fill_Liste_Fichier(ByRef ds As System.Data.DataSet) As Boolean
        Return Me.mo_DB.Fill_Liste_Fichier(ds)
    End Function
#End Region

    ''' <summary>
    ''' Initialisation de la liste des tables accessibles depuis l'ERP
    ''' </summary>
    Public Sub Init_Table_Tracabilite_ERP()

        ReDim Me.marTraceERP(3)

        Me.marTraceERP(0) = New Common.claElement(1, oDataBase.Schema.Get_NomTable(CType(1, eSchemaTable)), False)

        Me.marTraceERP(1) = New Common.claElement(3, oDataBase.Schema.Get_NomTable(CType(3, eSchemaTable)), False)

        Me.marTraceERP(2) = New Common.claElement(2, oDataBase.Schema.Get_NomTable(CType(2, eSchemaTable)), False)

        Me.marTraceERP(3) = New Common.claElement(4, oDataBase.Schema.Get_NomTable(CType(4, eSchemaTable)), False)

    End Sub

    ''' <summary>
    ''' Lecture des options de tracabilite d'une base cliente : la liste des tables, chacune cochée comme
    ''' Update_Table_Tracabilite_ERP l'a enregistrée
    ''' </summary>
    ''' <param name="p_id_base">identifiant d'une base client</param>
    Public Sub Fill_Table_Tracabilite_ERP(ByVal p_id_base As Integer)
        Init_Table_Tracabilite_ERP()
        With Me.mo_DB
            Me.Tracabilite_ERP_Table(0).Checked = CBool(.ReadBaseRegistry(p_id_base, g_ksCle_Trace_Table_Traitement, "False"))
            Me.Tracabilite_ERP_Table(1).Checked = CBool(.ReadBaseRegistry(p_id_base, g_ksCle_Trace_Table_Contact, "False"))
            Me.Tracabilite_ERP_Table(2).Checked = CBool(.ReadBaseRegistry(p_id_base, g_ksCle_Trace_Table_Utilisateurs, "False"))
            Me.Tracabilite_ERP_Table(3).Checked = CBool(.ReadBaseRegistry(p_id_base, g_ksCle_Trace_Table_Adresses, "False"))
        End With
    End Sub

    ''' <summary>
    ''' Enregistrement des options de tracabilite d'une base cliente
    ''' </summary>
    ''' <param name="p_id_base">identifiant d'une base client</param>
    ''' <remarks></remarks>
    Public Sub Update_Table_Tracabilite_ERP(ByVal p_id_base As Integer)
        With Me.mo_DB
            .WriteBaseRegistry(p_id_base, g_ksCle_Trace_Table_Traitement, Me.Tracabilite_ERP_Table(0).Checked)
            .WriteBaseRegistry(p_id_base, g_ksCle_Trace_Table_Contact, Me.Tracabilite_ERP_Table(1).Checked)
            .WriteBaseRegistry(p_id_base, g_ksCle_Trace_Table_Utilisateurs, Me.Tracabilite_ERP_Table(2).Checked)
            .WriteBaseRegistry(p_id_base, g_ksCle_Trace_Table_Adresses, Me.Tracabilite_ERP_Table(3).Checked)
        End With
    End Sub

#Region " Traitement Clé Base de registre HKEY_LOCAL_MACHINE "


#Region "Base Serveur de base"
    ''' <summary>
    ''' Cette fonction est utilisée pour enregistrer la description de la base.
    ''' </summary>
    ''' <param name="p_Srv_Base_Description">Description de la base.</param>
    ''' <remarks></remarks>
    Public Sub Enregistrer_BaseDescription(ByVal p_Srv_Base_Description As String)
        Me.mo_DB.Registre.WriteKey(g_ksDBL_ConteneurBases_BaseDescription, p_Srv_Base_Description)
    End Sub

    Public Sub Enregistrer_Organisation(ByVal p_Srv_Organisation As String)
        Me.mo_DB.Registre.WriteKey(g_ksDBL_ConteneurBases_Organisation, p_Srv_Organisation)
    End Sub

    ''' <summary>
    ''' Cette fonction permet d'enregistrer le dossier de sauvegarde de la base de données.
    ''' </summary>
    ''' <param name="p_Srv_Sauvegarde_Dossier">Chemin d'accès au dossier de sauvegarde de la base.</param>
    ''' <remarks></remarks>
    Public Sub Enregistrer_SauvegardeDossier(ByVal p_Srv_Sauvegarde_Dossier As String)
        Me.mo_DB.Registre.WriteKey(g_ksDBL_ConteneurBases_Sauvegarde_Dossier, p_Srv_Sauvegarde_Dossier)
        Me.mo_DB.Srv_Sauvegarde_Dossier = p_Srv_Sauvegarde_Dossier
    End Sub

    Public Sub Basculer_FlagBaseEnabled()
        Me.mo_DB.Srv_Enabled = Not (Me.mo_DB.Srv_Enabled)
        Me.mo_DB.Registre.WriteKey(g_ksCleServeur_Application_ConteneurBases_Enabled_Mode, IIf(Me.mo_DB.Srv_Enabled, g_ksCleServeur_Application_ConteneurBases_Enabled_On, g_ksCleServeur_Application_ConteneurBases_Enabled_Off))
    End Sub

#End Region

#End Region


#Region " Traitement Base Cliente "
    Public Sub Desactiver_BaseCliente(ByVal p_id_base As Integer)
        Me.mo_DB.Desactiver_BaseCliente(p_id_base)
    End Sub
    ''' <summary>
    ''' Cette fonction permet de supprimer une base cliente si elle est la dernière créée, sinon de la désactiver.
    ''' </summary>
    ''' <param name="p_id_base"></param>
    ''' <remarks></remarks>
    Public Sub Supprimer_BaseCliente(ByVal p_id_base As Integer)

        If Me.mo_DB.Set_New_Id_Base() = False Then
            GoTo Supprimer_BaseCliente_Exit
        End If

Supprimer_BaseCliente_Continu02:
        'controle
        If p_id_base <> Me.mo_DB.ID_Base_Attribue - 1 Then
            'La base n'est pas la dernière créée : elle est seulement désactivée.
            Call Me.mo_DB.Desactiver_BaseCliente(p_id_base)
            GoTo Supprimer_BaseCliente_Exit
        End If

Supprimer_BaseCliente_Continu04:
        Call Me.mo_DB.Supprimer_BaseCliente(p_id_base)

Supprimer_BaseCliente_Exit:
        Exit Sub
    End Sub


    ''' <summary>
    ''' Cette fonction permet de lire une cle de la base de registre.
    ''' </summary>
    ''' <param name="p_cle">Cle à lire dans la base de registre.</param>
    ''' <param name="p_valeur_par_defaut">Valeur par defaut que l'on donne au registre</param>
    ''' <returns>String : Retourne la valeur lue dans la base de registre.</returns>
    ''' <remarks></remarks>
    Public Function LireRegistre(ByVal p_cle As String, ByVal p_valeur_par_defaut As String) As String
        Return Me.mo_DB.Registre.ReadKey(p_cle, p_valeur_par_defaut)
    End Function

    Public Sub Enregistrer_Registre(ByVal p_cle As String, ByVal p_valeur As String)
        Me.mo_DB.Registre.WriteKey(p_cle, p_valeur)
    End Sub

    ''' <summary>
    ''' Cette fonction permet de lire la valeur du Cube d'analyse dans le registre.
    ''' </summary>
    ''' <param name="p_TypeCube">Type du cube à lire dans le registre.</param>
    ''' <returns>Boolean : Retourne la valeur du cube lue dans le registre.</returns>
    ''' <remarks></remarks>
    Public Function LireOptionCube(ByVal p_TypeCube As eTypeCube) As Boolean
        Return mo_DB.Registre.ReadKey(ksCle_Cube & p_TypeCube.ToString, ksCubeDefaultValue)
    End Function

    ''' <summary>
    ''' Cette procedure permet d'enregistrer sur le registre un cube.
    ''' </summary>
    ''' <param name="p_TypeCube">Type du cube à sauvegarder</param>
    ''' <param name="p_Valeur">Valeur du cube à sauvegarder</param>
    ''' <remarks></remarks>
    Public Sub SauvegarderOptionCube(ByVal p_TypeCube As eTypeCube, ByVal p_Valeur As Boolean)
        mo_DB.Registre.WriteKey(ksCle_Cube & p_TypeCube.ToString, p_Valeur)
    End Sub

#End Region


#Region "Sauvegarde des tables Reflex dans des fichiers XML"

    ''' <summary>
    ''' Export des données de la base vers des fichiers.
    ''' </summary>
    Public Sub ExportXML()
        'Variables
        Dim l_sDossier As String
        Dim l_iIdx As Short
        Dim l_iNb As Short
        Dim l_sTable As String
        Dim l_oHashTable As New claTables

        'Traitement
        l_sDossier = mo_DB.Srv_Sauvegarde_Dossier & "\DonneesReflex_" & mo_DB.Srv_DataBaseName & "_" & Now.ToString("yyyyMMdd")
        If IO.Directory.Exists(l_sDossier) = False Then
            Call IO.Directory.CreateDirectory(l_sDossier)
        End If

        With l_oHashTable
            'TABLES CRM
            l_iNb = .NbTables
            For l_iIdx = 1 To l_iNb
                Call claAppBaseServeur_ExportXML(.Tables(l_iIdx), l_sDossier)
            Next

            'TABLES SYSTEMES
            .InitTablesSysteme()
            l_iNb = .NbTablesSysteme
            For l_iIdx = 1 To l_iNb
                Call claAppBaseServeur_ExportXML(.TablesSysteme(l_iIdx), l_sDossier)
            Next

            'TABLES DOCUMENTAIRES
            mo_DB.UseBaseDoc()
            .InitTablesDoc()
            For Each l_sTable In .TablesDoc
                claAppBaseServeur_ExportXML(l_sTable, l_sDossier)
            Next

            mo_DB.UseBaseCRM()
        End With

        MsgBox(Loc.GetText(Asy.IdRes, "msg_0070", "Dump in") & " " & Loc.GetText(Asy.IdRes, "msg_0071", "dossier") & vbCrLf & l_sDossier, MsgBoxStyle.Information, "")
    End Sub

    ''' <summary>
    ''' Permet l'export d'une table donnée dans un fichier au format XML.
    ''' </summary>
    ''' <param name="p_NomTable">Table à exporter.</param>
    ''' <param name="p_NomDossier">Dossier ou ranger le fichier XML.</param>
    ''' <returns>Vrai si OK.</returns>
    Private Function claAppBaseServeur_ExportXML(ByVal p_NomTable As String, ByVal p_NomDossier As String) As Boolean
        Dim l_sFichier As String

        l_sFichier = p_NomDossier & "\" & p_NomTable & ".xml"

        claAppBaseServeur_ExportXML = mo_DB.ExportDataTableServer_versXML(p_NomTable, l_sFichier)
    End Function


#End Region

#Region "BackupBase"

    Public Sub BackupBase(ByVal p_NomBase As String)
        Dim l_sNomFichier_Backup As String
        l_sNomFichier_Backup = p_NomBase & "_Backup_" & Now.ToString("yyyyMMdd_HHmmss") & ".bak"

        If mo_DB.BackupBase(p_NomBase, l_sNomFichier_Backup) = False Then
            MsgBox(Loc.GetText(Asy.IdRes, "msg_0009", "Une erreur est survenue lors de la sauvegarde de la base. Le service de sauvegarde SQL ne fonctionne pas correctement"), MsgBoxStyle.Critical, "Backup")
            Exit Sub
        End If

        'Verification du Backup
        If mo_DB.VerifBackupBase(l_sNomFichier_Backup) = False Then
            MsgBox(Loc.GetText(Asy.IdRes, "msg_0008", "Un problème est survenu lors de la vérification du backup. Le service de sauvegarde SQL ne fonctionne pas correctement"), MsgBoxStyle.Exclamation, "Backup")
            Exit Sub
        End If

        MsgBox(Loc.GetText(Asy.IdRes, "msg_0006", "Base de données sauvegardée dans le fichier : {0}", l_sNomFichier_Backup), MsgBoxStyle.Information)

    End Sub

    Public Sub VerifBackupBase(ByVal p_FichierBackup As String)
        Dim l_ImportBool As Boolean
        l_ImportBool = mo_DB.VerifBackupBase(p_FichierBackup)

        If l_ImportBool = False Then
            MsgBox(Loc.GetText(Asy.IdRes, "msg_0013", "Une erreur est survenue. Merci d'envoyer un mail d'alerte au service technique."), MsgBoxStyle.Exclamation, "Verification du backup")
            Exit Sub
        End If

        MsgBox(Loc.GetText(Asy.IdRes, "msg_0018", "Le fichier de sauvegarde ne présente aucune erreur de lecture."), MsgBoxStyle.Information)
    End Sub

    Public Sub RestoreBase(ByVal p_NomBase As String, _
                            ByVal p_DossierBackup As String, _
                            ByVal p_FichierBackup As String)
        Dim l_BooleanFichierBackup As Boolean
        Dim l_BInt As Boolean

        l_BooleanFichierBackup = mo_DB.VerifBackupBase(p_DossierBackup, p_FichierBackup)

        If l_BooleanFichierBackup = False Then
            MsgBox(Loc.GetText(Asy.IdRes, "msg_0015", "Le fichier de sauvegarde ne peux pas être lu correctement. Veuillez changer de fichier de sauvegarde."), MsgBoxStyle.Exclamation, "Restore de la sauvegarde")
            Exit Sub
        End If

        l_BInt = mo_DB.RestoreBase(p_NomBase, p_DossierBackup, p_FichierBackup)

        If l_BInt = False Then
            MsgBox(Loc.GetText(Asy.IdRes, "msg_0020", "Erreur interne lors de la restauration de la base de données. Veuillez réessayer."), MsgBoxStyle.Critical, "Restore de la sauvegarde")
            Exit Sub
        End If

        MsgBox(Loc.GetText(Asy.IdRes, "msg_0014", "Restauration à partir du fichier {0}", p_FichierBackup), MsgBoxStyle.Information)
    End Sub

#End Region

#Region " Sauvegarde SQL Server "
    ''' <summary>
    ''' Cette fonction est utilisée pour afficher la liste des travaux planifiés d'une base.
    ''' </summary>
    ''' <param name="p_ds">Dataset qui va retourner les informations. Le dataset doit être vide.</param>
    ''' <param name="p_NomBase">Nom de la base de données pour lequel on va vérifier s'il existe un travaux planifié.</param>
    ''' <remarks></remarks>
    Public Sub Fill_Liste_Jobs(ByRef p_ds As DataSet, ByVal p_NomBase As String)
        'Initialisation de variables
        Dim l_drCurrent As DataRow 'Cet objet représente une ligne dans un table Dataset 
        Dim l_sIDState As String = "Etat"
        Dim l_sIDTitre As String = "Nom du travaux"

        Me.mo_DB.Fill_Liste_Jobs(p_ds, p_NomBase)

        'Mise en forme
        For Each l_drCurrent In p_ds.Tables(0).Rows
            'Etat du traitement
            If IsDBNull(l_drCurrent.Item(g_ksJobs_Etat)) = True Then
                'statut inconnu
            Else
                Select Case CInt(l_drCurrent.Item(g_ksJobs_Etat))
                    Case 0
                        l_drCurrent.Item(l_sIDState) = "{" & Loc.GetText(Asy.IdRes, "msgTit_0010", "Cours d'exécution") & "}"
                    Case 1
                        l_drCurrent.Item(l_sIDState) = Loc.GetText(Asy.IdRes, "msgTit_0011", "Succès")
                    Case 3
                        l_drCurrent.Item(l_sIDState) = "{" & Loc.GetText(Asy.IdRes, "msg_0047", "à re-essayer ") & "}"
                    Case Else
                        l_drCurrent.Item(l_sIDState) = "{" & Loc.GetText(Asy.IdRes, "msgTit_0012", "Erreur ") & "}"
                End Select
            End If

            'Date du dernier traitement
            If IsDBNull(l_drCurrent.Item(g_ksJobs_DateDernierTraitement)) Then
                'date inconnue car pas de lancement de traitement depuis que le JOB est actif.
            Else
                Dim l_datdebut As Date = CDate(l_drCurrent.Item(g_ksJobs_DateDernierTraitement))
                Select Case l_datdebut.DayOfWeek
                    Case DayOfWeek.Monday
                        l_drCurrent.Item(l_sIDTitre) = Loc.GetText(Asy.IdRes, "msgTit_0009", "lundi")
                    Case DayOfWeek.Tuesday
                        l_drCurrent.Item(l_sIDTitre) = Loc.GetText(Asy.IdRes, "msgTit_0013", "mardi")
                    Case DayOfWeek.Wednesday
                        l_drCurrent.Item(l_sIDTitre) = Loc.GetText(Asy.IdRes, "msgTit_0014", "mercredi")
                    Case DayOfWeek.Thursday
                        l_drCurrent.Item(l_sIDTitre) = Loc.GetText(Asy.IdRes, "msgTit_0015", "jeudi")
                    Case DayOfWeek.Friday
                        l_drCurrent.Item(l_sIDTitre) = Loc.GetText(Asy.IdRes, "msgTit_0016", "vendredi")
                    Case DayOfWeek.Saturday
                        l_drCurrent.Item(l_sIDTitre) = Loc.GetText(Asy.IdRes, "msgTit_0017", "samedi")
                    Case DayOfWeek.Sunday
                        l_drCurrent.Item(l_sIDTitre) = Loc.GetText(Asy.IdRes, "msgTit_0018", "dimanche")
                End Select
            End If
        Next
    End Sub

    ''' <summary>
    ''' Cette fonction est utilisée pour supprimer tous les travaux planifiés d'une base.
    ''' </summary>
    ''' <param name="p_NomBase">Nom de la base de données pour laquelle on souhaite supprimer tous les travaux planifiés.</param>
    ''' <remarks></remarks>
    Public Sub Delete_Liste_Jobs(ByVal p_NomBase As String)
        Dim l_DrCurrent As DataRow
        Dim l_Ds As New DataSet 'DataSet qui va contenir les travaux à supprimer.

        Me.mo_DB.Fill_Liste_Jobs(l_Ds, p_NomBase) 'Récupère les informations dans l_Ds, pour la suppression.

        For Each l_DrCurrent In l_Ds.Tables(0).Rows
            If Not Me.mo_DB.DeleteJob_BackupBase(p_NomBase, l_DrCurrent.Item(g_ksJobs_Nom)) Then
                MsgBox(Loc.GetText(Asy.IdRes, "msg_0001", "Erreur lors de la suppression de la sauvegarde planifiée."), MsgBoxStyle.Exclamation, "Renommer")
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Cette fonction est utilisée pour créer un travaux planifiés avec sauvegarde sql SQL Server.
    ''' </summary>
    ''' <param name="p_NomBase">Nom de la base de données à sauvegarder</param>
    ''' <param name="p_DayOfWeek">
    ''' Jour de la semaine
    ''' </param>
    ''' <param name="p_Heure">Heure de la sauvegarde.</param>
    ''' <param name="p_Minute">Minute de la sauvegarde.</param>
    ''' <returns>Boolean : Retourne True si l'opération a réussi.</returns>
    ''' <remarks></remarks>
    Public Function CreateJob_BackupBase(ByVal p_NomBase As String, _
                                         ByVal p_DayOfWeek As System.DayOfWeek, _
                                         ByVal p_Heure As Byte, _
                                         ByVal p_Minute As Byte _
                                        ) As Boolean
        'Décriture des variables
        Dim l_sNomBackupJob As String = p_NomBase & "_BackupBase" & "_" & p_DayOfWeek.ToString & ")"
        Dim l_sOldNomBackupJob As String = p_NomBase & "_BackupBase" & "_" & p_DayOfWeek.ToString & ")"

        'On supprime la sauvegarde planifiée s'il existe une sauvegarde pour le même jour.
        If Me.mo_DB.Exists_Job(p_NomBase, p_DayOfWeek) = True Then
            If Me.mo_DB.DeleteJob_BackupBase(p_NomBase, p_DayOfWeek) = False Then
                MsgBox(Loc.GetText(Asy.IdRes, "msg_0003", "Erreur lors de la suppression de l'ancienne sauvegarde planifiée."), MsgBoxStyle.Critical, "Backup")
                GoTo CreateJob_BackupBaseSQLServer_Continu08
            End If
        End If

        'Création d'une nouvelle sauvegarde planifiée
        If Me.mo_DB.CreateJob_BackupBase(p_NomBase, l_sNomBackupJob, l_sOldNomBackupJob, p_DayOfWeek, p_Heure, p_Minute) = True Then
            GoTo CreateJob_BackupBaseSQLServer_Continu06
        End If

CreateJob_BackupBaseSQLServer_Continu05:
        MsgBox(Loc.GetText(Asy.IdRes, "msg_0004", "Erreur lors de la programmation automatique de la sauvegarde de la base "), MsgBoxStyle.Critical, "Backup")
        GoTo CreateJob_BackupBaseSQLServer_Continu08

CreateJob_BackupBaseSQLServer_Continu06:
        MsgBox(Loc.GetText(Asy.IdRes, "msg_0005", "Base de données programmée pour être sauvegardée automatiquement."), MsgBoxStyle.Information)
        CreateJob_BackupBase = True
        Exit Function

CreateJob_BackupBaseSQLServer_Continu08:
        CreateJob_BackupBase = False
        Exit Function
    End Function

    ''' <summary>
    ''' Cette fonction est utilisée pour supprimer une sauvegarde planifiée SQL Server.
    ''' </summary>
    ''' <param name="p_NomBase">Nom de la base de données pour la sauvegarde planifiée.</param>
    ''' <param name="p_JobName">Nom du JOB à supprimer.</param>
    ''' <returns>Boolean : Retourne True si l'opération de suppression est reussie.</returns>
    ''' <remarks></remarks>
    Public Function DeleteJob_BackupBase(ByVal p_NomBase As String, _
                                         ByVal p_JobName As String _
                                        ) As Boolean
        'Décriture des variables
        Dim l_bFunctionSupprimerOK As Boolean

        l_bFunctionSupprimerOK = Me.mo_DB.DeleteJob_BackupBase(p_NomBase, p_JobName)

        If l_bFunctionSupprimerOK = False Then
            'Si l'opération de suppression du JOB n'est pas reussie
            MsgBox(Loc.GetText(Asy.IdRes, "msg_0002", "Impossible de supprimer la sauvegarde planifié automatiquement."), MsgBoxStyle.Critical, "Suppression")
            GoTo DeleteJob_BackupBase_Continu06
        End If

        MsgBox(Loc.GetText(Asy.IdRes, "msg_0075", "Sauvegarde automatique supprimée"), MsgBoxStyle.Information)

DeleteJob_BackupBase_Continu07:
        Return True

DeleteJob_BackupBase_Continu06:
        Return False
    End Function

#End Region

#Region "Reorganisation de BD"

    ''' <summary>
    ''' Cette fonction permet de compacter la base de données sur le serveur, ainsi que sa base documentaire si elle existe.
    ''' </summary>
    ''' <param name="p_NomBase"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ShrinkBase_and_Reorganize_Or_rebuild_All_Indexes(ByVal p_NomBase As String) As Boolean
        Dim l_sNomBaseDoc As String

        Me.ms_ErrorMsg = ""
        Try

            If Me.mo_DB.ShrinkBase(p_NomBase) = False Then
                ms_ErrorMsg = p_NomBase & "Compactage impossible : " & Me.mo_DB.ErrorMsg
                GoTo ShrinkBase_and_Reorganize_Or_rebuild_All_Indexes_Continu02
            End If

ShrinkBase_and_Reorganize_Or_rebuild_All_Indexes_Continu01:
            If Me.mo_DB.Reorganize_Or_rebuild_All_Indexes(p_NomBase) = False Then
                ms_ErrorMsg = p_NomBase & "Compactage impossible : " & Me.mo_DB.ErrorMsg
                GoTo ShrinkBase_and_Reorganize_Or_rebuild_All_Indexes_Continu02
            End If

            'reorganisation de la base documentaire
            l_sNomBaseDoc = "Doc_" & p_NomBase
            If CType(oDataBase.Connection, CalreVo.Data.claSQLConnection).ExisteDataBase(l_sNomBaseDoc) Then
                If Me.mo_DB.ShrinkBase(l_sNomBaseDoc) = False Then
                    ms_ErrorMsg = l_sNomBaseDoc & "Compactage impossible : " & Me.mo_DB.ErrorMsg
                    Me.mo_DB.UseBase(p_NomBase)
                    GoTo ShrinkBase_and_Reorganize_Or_rebuild_All_Indexes_Continu02
                End If

                If Me.mo_DB.Reorganize_Or_rebuild_All_Indexes(l_sNomBaseDoc) = False Then
                    ms_ErrorMsg = l_sNomBaseDoc & "Compactage impossible : " & Me.mo_DB.ErrorMsg
                    Me.mo_DB.UseBase(p_NomBase)
                    GoTo ShrinkBase_and_Reorganize_Or_rebuild_All_Indexes_Continu02
                End If

                Me.mo_DB.UseBase(p_NomBase)
            End If

        Catch ex As Exception
            ms_ErrorMsg = p_NomBase & "Compactage impossible : " & ex.Message
            GoTo ShrinkBase_and_Reorganize_Or_rebuild_All_Indexes_Continu02
        End Try

        ShrinkBase_and_Reorganize_Or_rebuild_All_Indexes = True

        Exit Function

ShrinkBase_and_Reorganize_Or_rebuild_All_Indexes_Continu02:
        ShrinkBase_and_Reorganize_Or_rebuild_All_Indexes = False

        Exit Function
    End Function

#End Region

End Class
