Imports ReflexClient.DataLayer
Imports ReflexClient.Common
Imports ReflexClient.Common.ReflexExceptions

Partial Public Class claAppSynchroCRM
    Inherits claAppRoot

#Region "Constantes Privées"

    Private Const cst_libelle_manager As String = "                     "

#End Region 'Constantes Privées

#Region "Membres Privés"

    'Bases de données utilisées
    Private m_oReflexDbClientLocale As DataLayer.claDataBaseClient
    ''' <summary>
    ''' Server database object. Srv_Host, Srv_Base_Description, Srv_Organisation and Id_Session all
    ''' read through it, and the Friend DatabaseServeur property can replace it, so it must not be
    ''' Nothing when those properties are read.
    ''' </summary>
    Private m_oReflexDbServeur As DataLayer.claDataBaseServeur

    Private m_oDataSynchroCRM As DataLayer.claDataSynchroCRM

    Private m_oLockServeur As ReflexClient.AppLayer.claAppLockServeur
    Private m_oAppPJ As ReflexClient.AppLayer.claAppPJ

    ''' <summary>
    ''' String session identifier kept apart from the Id_Session property, which ignores this field
    ''' and returns the server database object's Integer Id_Session.
    ''' </summary>
    Private m_Id_Session As String = ""

    'Debug Synchro
    Private m_PhaseProgression As String = ""
    ''' <summary>
    ''' Backing stores for the public read-write progress properties. The setters store values as
    ''' given, so PourcentageProgression accepts any Integer, including values below 0 or above 100.
    ''' </summary>
    Private m_BasesProgression As String = ""
    Private m_EtatProgression As String = ""
    Private m_PourcentageProgression As Integer = 0
    Private m_ChaineCompteurProgressionSynchro As String = ""

    Private m_Collection_Globale As ArrayList

    ''' <summary>
    ''' Copied once by the main constructor from the client database's Id_Base. Because it is an
    ''' Integer copy, it does not follow later changes to that object.
    ''' </summary>
    Private m_Id_Base_Locale As Integer
    Private m_Id_Base_Serveur As Integer = -1
    ''' <summary>
    ''' Starts at -1 and is exposed read-only by ID_Base_Attribue, so callers read -1 as long as
    ''' nothing has assigned this field.
    ''' </summary>
    Private m_ID_Base_Attribue As Integer = -1
    Private m_TypeClient As String = ""

    ''' <summary>
    ''' Defaults to False; the Base_Cliente_est_Base_ERP property reads and writes it with no side
    ''' effects.
    ''' </summary>
    Private m_Flag_Base_Cliente_est_Base_ERP As Boolean = False
    ''' <summary>
    ''' Both option flags start False and are exposed only through read-only properties, so only
    ''' code inside the class can change them.
    ''' </summary>
    Private m_Registry_Srv_Option_CRM As Boolean = False
    Private m_Registry_Srv_Option_Consolidation As Boolean = False
    ''' <summary>
    ''' These Booleans have no initializer and therefore start False, the Visual Basic default for
    ''' fields.
    ''' </summary>
    Private m_Registry_Srv_Verrou_Obligatoire As Boolean
    Private m_Session_Client_CreatePath As Boolean
    Private m_Flag_DocHeader_Client_unique As Boolean
    Private m_Flag_DocHeader_Serveur_unique As Boolean
    Private m_Flag_Synchro_Agenda As Boolean
    Private m_Flag_Synchro_Parametres As Boolean
    ''' <summary>
    ''' InitSession sets these five flags back to False at the start of each session. A value left
    ''' by a previous session is therefore never visible through their read-only properties once a
    ''' new session has been initialised.
    ''' </summary>
    Private m_Flag_SessionCreee As Boolean = False
    Private m_Flag_Generer_Fichier_Log As Boolean = False
    Private m_Flag_Aucune_Maj_enAttente As Boolean = False
    Private m_Flag_Verrou_Serveur_deja_pose As Boolean = False
    Private m_Flag_Version_Serveur_Differente As Boolean = False
    ''' <summary>
    ''' Taken from the constructor argument. The two constructors with an Optional parameter default
    ''' it to True, the one taking a ClaAppLayer requires it, and the Friend one taking only a
    ''' server database forces True.
    ''' </summary>
    Private m_Flag_Synchro_avec_CRM As Boolean
    ''' <summary>
    ''' Reset to False by InitSession together with the session flags above.
    ''' </summary>
    Private m_Flag_Debug_Circulaire As Boolean
    ''' <summary>
    ''' Set to True by the main constructor for every instance and not reset by InitSession.
    ''' </summary>
    Private m_Flag_Traitement_Synchro_Client_uniquement As Boolean
    Private m_Flag_Arret_Demande As Boolean

    Private m_oVerrouClient As Object
    Private m_oVerrouServeur As Object
    Private m_oVerrouJournal As Object

    ''' <summary>
    ''' Reset to 0 by InitIndicateursSession along with the import counters below.
    ''' </summary>
    Private m_Nb_Enr_Traites As Integer

    ''' <summary>
    ''' Detection flags for document headers. Their public properties read and write them directly,
    ''' and neither InitSession nor InitIndicateursSession clears them, so they keep their value
    ''' across sessions until a caller resets them.
    ''' </summary>
    Private m_Flag_DocHeader_Creation_Client As Boolean = False
    Private m_Flag_DocHeader_Creation_Serveur As Boolean = False
    Private m_Flag_DocHeader_Annulation_Client As Boolean = False
    Private m_Flag_DocHeader_Annulation_Serveur As Boolean = False

    ''' <summary>
    ''' Unlike m_Nb_Enr_OUT and its neighbours, these two counters are not reset by
    ''' InitIndicateursSession.
    ''' </summary>
    Private m_Nb_Enr_Sync_Client As Integer = 0
    Private m_Nb_Enr_Sync_Serveur As Integer = 0

    Private m_Registry_Srv_Gestion_Sync As Long = 0L
    ''' <summary>
    ''' Starts at 5 and is not reset by either initialisation routine.
    ''' </summary>
    Private m_Nb_Tentatives_Max As Integer = 5

    'Nb enregistrements importés (pour info client)
    Private m_Nb_Enr_OUT As Integer = 0
    ''' <summary>
    ''' InitIndicateursSession zeroes all five counters; of these, only m_Nb_Enr_OUT has a property,
    ''' Nb_enr_out.
    ''' </summary>
    Private m_Nb_Enr_In As Integer = 0
    Private m_Nb_Enr_Error As Integer = 0
    Private m_Nb_Enr_Ignore As Integer = 0
    Private m_Nb_Enr_Doublon As Integer = 0

    'Session Client
    Private m_Origine_Session As String = ""
    ''' <summary>
    ''' InitIndicateursSession clears the messages and the report to empty strings but resets
    ''' m_Duree_Session to the text "0". InitSession rebuilds m_Entete_Journal and sets
    ''' m_Origine_Session.
    ''' </summary>
    Private m_Message_Erreur As String = ""
    Private m_Message_Avertissement As String = ""
    Private m_Message_Info As String = ""
    Private m_MessageJournal_session As String = ""
    Private m_CompteRendu_Session As String = ""
    Private m_Duree_Session As String = ""
    Private m_Entete_Journal As String = ""

    ''' <summary>
    ''' Table catalogue reloaded by InitSession from a new claTables instance each time.
    ''' m_ListeTables is a separate list that starts empty and InitSession does not touch.
    ''' </summary>
    Private m_NbTables As Short
    Private m_NbTablesParametre As Short
    Private m_Tables() As String
    Private m_ListeTables As New List(Of eSchemaTable)

    ' Table des Cubes Serveur
    Private m_Liste_Cube_Serveur As New List(Of eTypeCube)

    ''' <summary>
    ''' Licence cube list. Its public setter swaps the list reference, so code still holding the
    ''' previous list no longer shares it with this object.
    ''' </summary>
    Private m_Liste_Cube_Licence As New List(Of eTypeCube)


    'DataSets
    Private m_DataSet_Sync_Client As DataSet
    Private m_DataSet_Sync_Serveur As DataSet

    Private m_ds_Session As dsSession0
    Private m_ds_Base As dsBase0
    ''' <summary>
    ''' Exposed read-only through dsListeEnv.
    ''' </summary>
    Private m_ds_Env As dsEnv0

    ''' <summary>
    ''' From here on, each CRM entity has four members: a current typed dataset, an "Old" dataset of
    ''' the same type, and a matching data-layer object for each of the two.
    ''' </summary>
    Private m_ds_Societe As dsSociete0
    Private m_ds_Old_Societe As dsSociete0
    Private m_data_Societe As DataLayer.claDataSociete
    Private m_data_Old_Societe As DataLayer.claDataSociete

    Private m_ds_Contact As dsContact0
    Private m_ds_Old_Contact As dsContact0
    Private m_data_Contact As DataLayer.claDataContact
    Private m_data_Old_Contact As DataLayer.claDataContact

    Private m_ds_Etablissement As dsEtablissement0
    Private m_ds_Old_Etablissement As dsEtablissement0
    Private m_data_Etablissement As DataLayer.claDataEtablis
    Private m_data_Old_Etablissement As DataLayer.claDataEtablis

    Private m_ds_Groupe As dsGroupe0
    Private m_ds_Old_Groupe As dsGroupe0
    Private m_data_Groupe As DataLayer.claDataGroupe
    Private m_data_Old_Groupe As DataLayer.claDataGroupe

    Private m_ds_Filiale As dsFiliale0
    Private m_ds_Old_Filiale As dsFiliale0
    Private m_data_Filiale As DataLayer.claDataFiliale
    Private m_data_Old_Filiale As DataLayer.claDataFiliale

    Private m_ds_Opport As dsOpport0
    Private m_ds_Old_Opport As dsOpport0
    Private m_data_Opport As DataLayer.claDataOpport
    Private m_data_Old_Opport As DataLayer.claDataOpport

    Private m_ds_OpportEtape As dsOpportEtape0
    Private m_ds_Old_OpportEtape As dsOpportEtape0
    Private m_data_OpportEtape As DataLayer.claDataOpportEtape
    Private m_data_Old_OpportEtape As DataLayer.claDataOpportEtape

    Private m_ds_OpportProd As dsOpportProd0
    Private m_ds_Old_OpportProd As dsOpportProd0
    Private m_data_OpportProd As DataLayer.claDataOpportProd
    Private m_data_Old_OpportProd As DataLayer.claDataOpportProd

    Private m_ds_OpportPart As dsOpportPart0
    Private m_ds_Old_OpportPart As dsOpportPart0
    Private m_data_OpportPart As DataLayer.claDataOpportPart
    Private m_data_Old_OpportPart As DataLayer.claDataOpportPart

    Private m_ds_OpportConc As dsOpportConc0
    Private m_ds_Old_OpportConc As dsOpportConc0
    Private m_data_OpportConc As DataLayer.claDataOpportConc
    Private m_data_Old_OpportConc As DataLayer.claDataOpportConc

    Private m_ds_Memo As dsMemo0
    Private m_ds_Old_Memo As dsMemo0
    Private m_data_Memo As DataLayer.claDataMemo
    Private m_data_Old_Memo As DataLayer.claDataMemo

    Private m_ds_MetaData As dsMetaData0
    Private m_ds_Old_MetaData As dsMetaData0
    Private m_data_MetaData As DataLayer.claDataMeta
    Private m_data_Old_MetaData As DataLayer.claDataMeta

    Private m_ds_Doc As dsDocHeader0
    Private m_ds_Old_Doc As dsDocHeader0
    Private m_data_Doc As DataLayer.claDataDoc
    Private m_data_Old_Doc As DataLayer.claDataDoc

    Private m_ds_Projet As dsProjet0
    Private m_ds_Old_Projet As dsProjet0
    Private m_data_Projet As DataLayer.claDataProjet
    Private m_data_Old_Projet As DataLayer.claDataProjet

    Private m_ds_XMLDoc As dsXmldoc0
    Private m_ds_Old_XMLDoc As dsXmldoc0
    Private m_data_XMLDoc As DataLayer.claDataXmldoc
    Private m_data_Old_XMLDoc As DataLayer.claDataXmldoc

    Private m_ds_Agenda As dsRdv0
    Private m_ds_Old_Agenda As dsRdv0
    Private m_data_Agenda As DataLayer.claDataRdv
    Private m_data_Old_Agenda As DataLayer.claDataRdv

    Private m_ds_Absence As dsAbsence0
    Private m_ds_Old_Absence As dsAbsence0
    Private m_data_Absence As DataLayer.claDataAbsence
    Private m_data_Old_Absence As DataLayer.claDataAbsence

    Private m_ds_Annonce As dsAnnonce0
    Private m_ds_Old_Annonce As dsAnnonce0
    Private m_data_Annonce As DataLayer.claDataAnnonce
    Private m_data_Old_Annonce As DataLayer.claDataAnnonce

    Private m_ds_Tache As dsTache0
    Private m_ds_Old_Tache As dsTache0
    Private m_data_Tache As DataLayer.claDataTache
    Private m_data_Old_Tache As DataLayer.claDataTache

#End Region 'Membres Privés

#Region "Constructeurs"

    ' Constructeur
    Public Sub New(ByVal p_oBag As claBag, Optional ByVal p_SynchroAvecCRM As Boolean = True)
        ' Every constructor delegates to the Friend constructor that takes both databases. This
        ' one uses oDataBase as the client side and creates a new server database object.
        Me.New(p_oBag, oDataBase, New DataLayer.claDataBaseServeur, p_SynchroAvecCRM)
    End Sub

    ' Constructeur
    Public Sub New(ByVal p_oBag As claBag, ByVal p_oBaseCliente As ClaAppLayer, ByVal p_SynchroAvecCRM As Boolean)
        ' Takes the client side from p_oBaseCliente.DataBaseClient and a new server database
        ' object. The CRM flag has no default in this overload.
        Me.New(p_oBag, p_oBaseCliente.DataBaseClient, New DataLayer.claDataBaseServeur, p_SynchroAvecCRM)
    End Sub

    ''' <summary>
    ''' Lets a caller supply a server database object it has already built; CRM synchronisation is
    ''' forced to True.
    ''' </summary>
    Friend Sub New(ByVal p_oBag As claBag, ByVal oDb_Serveur As DataLayer.claDataBaseServeur)
        Me.New(p_oBag, oDataBase, oDb_Serveur, True)
    End Sub

    ' Constructeur
    Friend Sub New(ByVal p_oBag As claBag, ByVal oDb_Cliente As DataLayer.claDataBaseClient, ByVal oDb_Serveur As DataLayer.claDataBaseServeur, Optional ByVal p_SynchroAvecCRM As Boolean = True)

        ' Appel du constructeur de la class mère
        MyBase.New(p_oBag)
        ' Initialisation des DataLayers
        m_oReflexDbClientLocale = oDb_Cliente
        m_oReflexDbServeur = oDb_Serveur
        ' Id_Base is read immediately, so a Nothing oDb_Cliente raises NullReferenceException
        ' during construction rather than later.
        m_Id_Base_Locale = m_oReflexDbClientLocale.Id_Base
        m_Flag_Synchro_avec_CRM = p_SynchroAvecCRM
        m_Flag_Traitement_Synchro_Client_uniquement = True
    End Sub

#End Region ' Constructeurs

#Region "Proprietes Partagees"

    ReadOnly Property Flag_SessionCreee() As Boolean
        Get
            Flag_SessionCreee = m_Flag_SessionCreee
        End Get
    End Property

    ReadOnly Property Flag_Generer_Fichier_Log() As Boolean
        Get
            Flag_Generer_Fichier_Log = m_Flag_Generer_Fichier_Log
        End Get
    End Property

    ReadOnly Property Flag_Aucune_Maj_enAttente() As Boolean
        Get
            Flag_Aucune_Maj_enAttente = m_Flag_Aucune_Maj_enAttente
        End Get
    End Property

    ReadOnly Property Flag_Verrou_Serveur_deja_pose() As Boolean
        Get
            Flag_Verrou_Serveur_deja_pose = m_Flag_Verrou_Serveur_deja_pose
        End Get
    End Property

    ReadOnly Property Flag_Version_Serveur_Differente() As Boolean
        Get
            Flag_Version_Serveur_Differente = m_Flag_Version_Serveur_Differente
        End Get
    End Property

    Public Property Base_Cliente_est_Base_ERP() As Boolean
        Get
            Base_Cliente_est_Base_ERP = m_Flag_Base_Cliente_est_Base_ERP
        End Get
        Set(ByVal p_Flag As Boolean)
            m_Flag_Base_Cliente_est_Base_ERP = p_Flag
        End Set
    End Property

    Public Property DocHeader_Creation_Client_Detectee() As Boolean
        Get
            DocHeader_Creation_Client_Detectee = m_Flag_DocHeader_Creation_Client
        End Get
        Set(ByVal p_Flag As Boolean)
            m_Flag_DocHeader_Creation_Client = p_Flag
        End Set
    End Property

    Public Property DocHeader_Creation_Serveur_Detectee() As Boolean
        Get
            DocHeader_Creation_Serveur_Detectee = m_Flag_DocHeader_Creation_Serveur
        End Get
        Set(ByVal p_Flag As Boolean)
            m_Flag_DocHeader_Creation_Serveur = p_Flag
        End Set
    End Property

    Public Property DocHeader_Annulation_Client_Detectee() As Boolean
        Get
            DocHeader_Annulation_Client_Detectee = m_Flag_DocHeader_Annulation_Client
        End Get
        Set(ByVal p_Flag As Boolean)
            m_Flag_DocHeader_Annulation_Client = p_Flag
        End Set
    End Property

    Public Property DocHeader_Annulation_Serveur_Detectee() As Boolean
        Get
            DocHeader_Annulation_Serveur_Detectee = m_Flag_DocHeader_Annulation_Serveur
        End Get
        Set(ByVal p_Flag As Boolean)
            m_Flag_DocHeader_Annulation_Serveur = p_Flag
        End Set
    End Property

    Public Property PhaseProgression() As String
        Get
            PhaseProgression = m_PhaseProgression
        End Get
        Set(ByVal Value As String)
            m_PhaseProgression = Value
        End Set
    End Property

    Public Property BasesProgression() As String
        Get
            BasesProgression = m_BasesProgression
        End Get
        Set(ByVal Value As String)
            m_BasesProgression = Value
        End Set
    End Property

    Public Property EtatProgression() As String
        Get
            EtatProgression = m_EtatProgression
        End Get
        Set(ByVal Value As String)
            m_EtatProgression = Value
        End Set
    End Property

    Public Property PourcentageProgression() As Integer
        Get
            PourcentageProgression = m_PourcentageProgression
        End Get
        Set(ByVal p_PourcentageProgression As Integer)
            m_PourcentageProgression = p_PourcentageProgression
        End Set
    End Property

    Public Property ChaineCompteurProgressionSynchro() As String
        Get
            ChaineCompteurProgressionSynchro = m_ChaineCompteurProgressionSynchro
        End Get
        Set(ByVal p_ChaineCompteurProgressionSynchro As String)
            m_ChaineCompteurProgressionSynchro = p_ChaineCompteurProgressionSynchro
        End Set
    End Property

    ReadOnly Property ID_Base_Attribue() As Integer
        Get
            ID_Base_Attribue = m_ID_Base_Attribue
        End Get
    End Property

    ''' <summary>
    ''' These three read-only properties forward to the current server database object on each read,
    ''' so they reflect any replacement made through DatabaseServeur.
    ''' </summary>
    ReadOnly Property Srv_Host() As String
        Get
            Srv_Host = m_oReflexDbServeur.Srv_Host
        End Get
    End Property

    ReadOnly Property Srv_Base_Description() As String
        Get
            Srv_Base_Description = m_oReflexDbServeur.Srv_Base_Description
        End Get
    End Property

    ReadOnly Property Srv_Organisation() As String
        Get
            Srv_Organisation = m_oReflexDbServeur.Srv_Organisation
        End Get
    End Property

    ReadOnly Property CompteRendu_Session() As String
        Get
            CompteRendu_Session = m_CompteRendu_Session
        End Get
    End Property

    ReadOnly Property Duree_Session() As String
        Get
            Duree_Session = m_Duree_Session
        End Get
    End Property

    Public Property TypeClient() As String
        Get
            TypeClient = m_TypeClient
        End Get
        Set(ByVal Value As String)
            m_TypeClient = Value
        End Set
    End Property

    ReadOnly Property Nb_enr_out() As Integer
        Get
            Nb_enr_out = m_Nb_Enr_OUT
        End Get
    End Property

    ReadOnly Property Registry_Srv_Option_CRM() As Boolean
        Get
            Registry_Srv_Option_CRM = m_Registry_Srv_Option_CRM
        End Get
    End Property

    ReadOnly Property Registry_Srv_Option_Consolidation() As Boolean
        Get
            Registry_Srv_Option_Consolidation = m_Registry_Srv_Option_Consolidation
        End Get
    End Property

    ''' <summary>
    ''' Returns the live list, not a copy, so callers can add or remove cubes in this object's own
    ''' list.
    ''' </summary>
    ReadOnly Property Liste_Cube_Serveur() As List(Of eTypeCube)
        Get
            Liste_Cube_Serveur = m_Liste_Cube_Serveur
        End Get
    End Property

    ReadOnly Property Id_Session() As Integer
        Get
            Id_Session = m_oReflexDbServeur.Id_Session
        End Get
    End Property

    Public Property Liste_Cube_Licence() As List(Of eTypeCube)
        Get
            Liste_Cube_Licence = m_Liste_Cube_Licence
        End Get
        Set(ByVal Value As List(Of eTypeCube))
            m_Liste_Cube_Licence = Value
        End Set
    End Property

    ReadOnly Property dsListeEnv() As ReflexClient.Common.dsEnv0
        Get
            dsListeEnv = m_ds_Env
        End Get
    End Property

    ''' <summary>
    ''' Friend access lets other classes in the assembly, such as a claAppUser constructor, reach
    ''' the server database. The setter replaces it for every property that forwards to it.
    ''' </summary>
    Friend Property DatabaseServeur() As DataLayer.claDataBaseServeur
        Get
            DatabaseServeur = m_oReflexDbServeur
        End Get
        Set(ByVal Value As DataLayer.claDataBaseServeur)
            m_oReflexDbServeur = Value
        End Set
    End Property

    ReadOnly Property MessageJournal_session() As String
        Get
            MessageJournal_session = m_MessageJournal_session
        End Get
    End Property

#End Region 'Proprietes

#Region "Events"

    Public Event ev_RafraichirFenetreProgression As ProcessingStepEventHandler

#End Region

#Region "Methodes et fonctions INTERNES"

    ''' <summary>
    ''' Prepares a new session. Counters and messages are cleared first through
    ''' InitIndicateursSession, then the origin is stored, the session flags are reset, the journal
    ''' header is rebuilt and the table catalogue is reloaded.
    ''' </summary>
    Private Sub InitSession(ByVal p_Origine_Session As String)

        Dim oTables As ReflexClient.Common.claTables

        InitIndicateursSession()

        m_Origine_Session = p_Origine_Session
        m_Flag_SessionCreee = False
        m_Flag_Aucune_Maj_enAttente = False
        m_Flag_Verrou_Serveur_deja_pose = False
        m_Flag_Version_Serveur_Differente = False
        m_Flag_Generer_Fichier_Log = False
        m_Flag_Debug_Circulaire = False
        ' StrDup(60, "-"c) yields a run of 60 hyphens; appending "" leaves it unchanged.
        m_Entete_Journal = StrDup(60, "-"c) & ""

        ' A fresh claTables is created for each session, so the counts and table names reflect
        ' that instance at the moment InitSession runs.
        oTables = New ReflexClient.Common.claTables
        m_NbTables = oTables.NbTables
        m_NbTablesParametre = oTables.NbTablesParametre
        m_Tables = oTables.Tables

    End Sub ' InitSession

    ''' <summary>
    ''' Calls the inherited f_Raz_indicateurs first, then zeroes this class's own counters and
    ''' clears its messages. It leaves the session flags alone; InitSession resets those.
    ''' </summary>
    Private Sub InitIndicateursSession()

        f_Raz_indicateurs()

        m_CompteRendu_Session = ""
        m_Nb_Enr_OUT = 0
        m_Nb_Enr_In = 0
        m_Nb_Enr_Error = 0
        m_Nb_Enr_Ignore = 0
        m_Nb_Enr_Doublon = 0
        m_Nb_Enr_Traites = 0
        m_Message_Erreur = ""
        m_Message_Avertissement = ""
        m_Message_Info = ""
        m_MessageJournal_session = ""
        ' CStr(0) gives "0", so Duree_Session reads "0" rather than an empty string after a reset.
        m_Duree_Session = CStr(0)

    End Sub ' InitIndicateursSession

#End Region ' OFF Methodes et fonctions INTERNES

End Class ' claAppSynchroCRM
