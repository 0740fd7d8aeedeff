Option Strict On
Option Explicit On

Imports ReflexClient.Common
Imports CalreVo.Data


Partial Public Class claDataBaseServeur
    Inherits claDataBaseReflex

#Region "Variables privées"

    Private _dataAdapter As claDataAdapter
    Private _mainCommand As claDataCommand
    Private _lastSessionCommand As claDataCommand
    Private _nextIdCommand As claDataCommand
    Private _registryReadCommand As claDataCommand ' Command SQL de lecture du registre de base
    Private _registryWriteCommand As claDataCommand ' Command SQL d'écriture d'une clé existante du registre de base
    Private _registryDeleteCommand As claDataCommand ' Command SQL d'écriture d'une clé absente du registre de base
    Private _dataAdapter2 As claDataAdapter
    Private _detailAdapter As claDataAdapter
    Private _histoCommand As claDataCommand
    Private _baseAdapter As claDataAdapter
    Private _detailAdapter2 As claDataAdapter
    Private _dataAdapter3 As claDataAdapter
    Private _customerAdapter As claDataAdapter
    Private _resultLimit As Integer = 0 ' nb max de ligne à retourner lors d'une recherche
    Private _dataSourceName As String ' Nom du serveur de base de données
    Private _machineName As String
    Private _databaseName As String '  Nom de la base de données
    Private _baseDescription As String ' Description de la base
    Private _organisation As String ' Nom de l'organisation utilisant la base
    Private _baseVersion As String ' Version de la stucture de la base
    Private _login As String ' Login utilisé pour se connecter lors d'une connexion SQL serveur
    Private _password As String ' Password de connexion SQL 
    Private _enabled As Boolean ' Indique si la base SQL est active
    Private _backupFolder As String ' Nom du dossier de sauvegarde de la base SQL
    Private _connectionTimeOut As Integer ' Delais de connexion à la base de données
    Private _nextSessionId As Integer ' Numéro unique de la session pour cette base
    Private _previousSessionCount As Integer ' Dernière session précédente
    Private _lastServerUpdateSessionId As Integer ' Identifiant de la dernière session où la base a été mise à jour depuis le serveur
    Private _historyModifId As Integer ' Identifiant de la dernière modification d'histo traité par la synchronisation
    Private _oldestSessionId As Integer ' Identifiant de la dernière session de synchronisation ayant traitée cette base
    Private _assignedBaseId As Integer ' Identifiant de la base sur le serveur de base de données
    Private _creationText As String
#End Region

#Region "Accesseurs sur les propriétés d'instance"

    Public Property Text_Creation() As String
        Get
            Return _creationText
        End Get
        Set(value As String)
            _creationText = value
        End Set
    End Property

    Public Property Srv_Host() As String
        Get
            Return _dataSourceName
        End Get
        Set(value As String)
            _dataSourceName = value
        End Set
    End Property

    Public ReadOnly Property Srv_Machine() As String
        Get
            Dim strSplit As String() = _dataSourceName.Split("\"c)
            Return strSplit(0)
        End Get
    End Property

    Public Property Srv_DataBaseName() As String
        Get
            Return _databaseName
        End Get
        Set(value As String)
            _databaseName = value
        End Set
    End Property

    Public ReadOnly Property Srv_Base_Description() As String
        Get
            Return _baseDescription
        End Get
    End Property

    Public ReadOnly Property Srv_Organisation() As String
        Get
            Return _organisation
        End Get
    End Property

    Public ReadOnly Property Version_Base() As String
        Get
            Return _baseVersion
        End Get
    End Property

    Public Property Srv_Login() As String
        Get
            Return _login
        End Get
        Set(value As String)
            _login = value
        End Set
    End Property

    Public Property Srv_Password() As String
        Get
            Return _password
        End Get
        Set(value As String)
            _password = value
        End Set
    End Property

    Public Property Srv_Connection_TimeOut() As Integer
        Get
            Return _connectionTimeOut
        End Get
        Set(value As Integer)
            _connectionTimeOut = value
        End Set
    End Property

    Public Property Srv_Enabled() As Boolean
        Get
            Return _enabled
        End Get
        Set(value As Boolean)
            _enabled = value
        End Set
    End Property

    Public Property Srv_Sauvegarde_Dossier() As String
        Get
            Return _backupFolder
        End Get
        Set(value As String)
            _backupFolder = value
        End Set
    End Property

    Public ReadOnly Property Id_Session() As Integer
        Get
            Return _nextSessionId
        End Get
    End Property

    Public ReadOnly Property Id_Session_Precedente() As Integer
        Get
            Return _previousSessionCount
        End Get
    End Property

    Public ReadOnly Property Id_Session_Derniere_Maj_Serveur() As Integer
        Get
            Return _lastServerUpdateSessionId
        End Get
    End Property

    Public ReadOnly Property Id_Modif_Histo() As Integer
        Get
            Return _historyModifId
        End Get
    End Property

    Public ReadOnly Property Id_Session_Sync_Bases() As Integer
        Get
            Return _oldestSessionId
        End Get
    End Property

    Public ReadOnly Property ID_Base_Attribue() As Integer
        Get
            Return _assignedBaseId
        End Get
    End Property

    Public ReadOnly Property Result_Limit() As Integer
        Get
            Return _resultLimit
        End Get
    End Property

#End Region

#Region "Constructeur"

    Public Sub New()
        MyBase.new()

        _dataSourceName = ""
        _machineName = ""
        _databaseName = ""
        _baseDescription = ""
        _organisation = ""
        _baseVersion = ""
        _login = ""
        _password = ""
        _enabled = True
        _backupFolder = ""
        _connectionTimeOut = 0
        _creationText = ""
        _nextSessionId = 0
        _previousSessionCount = 0
        _lastServerUpdateSessionId = 0
        _historyModifId = 0

    End Sub

#End Region

#Region "Méthodes Privées"

    Private Sub ConfigureSession()

        Call Raz_Result()

        _Result_Count = 0
        _resultLimit = 0

    End Sub

    ' Adaptateurs des tables de références et du détail de l'historique des modifications
    Private Sub InitializeTables()

        _baseAdapter = _oDataObjectProvider.NewGenericDataAdapter(New dsReference0.crmx_referenceDataTable)

        _detailAdapter = _oDataObjectProvider.NewGenericDataAdapter(New dsModifHisto0.crmx_modif_histoDataTable)
        _detailAdapter.AddSelectParameter(csWHE_SELECT_MODIF_HISTO_ID, "id_modif_histo", eDataType.Integer, False)

    End Sub

    ' obtenir les commandes SQL du registre niveau base serveur
    Private Sub CreateRegistryCommands()

        ' obtenir les commandes SQL 
        _registryReadCommand = _oDataObjectProvider.NewDataCommand
        _registryWriteCommand = _oDataObjectProvider.NewDataCommand
        _registryDeleteCommand = _oDataObjectProvider.NewDataCommand

        ' @p1 Id_base
        ' @p2 Cle
        With _registryReadCommand
            .CommandText = "exec sp_base_registre @p1, @p2"
            .AddParameter("@p1", "@p2", eDataType.Integer, False)
            .AddParameter("@p2", "@p3", eDataType.String, False)
        End With

        ' @p1 Id_base
        ' @p2 Cle
        ' @p3 Valeur
        With _registryWriteCommand
            .CommandText = "exec sp_base_registrew @p1, @p2, @p3"
            .AddParameter("@p1", "@p2", eDataType.Integer, False)
            .AddParameter("@p2", "@p3", eDataType.String, False)
            .AddParameter("@p3", "@p4", eDataType.String, False)
        End With

        ' @p1 Id_base
        ' @p2 Cle
        ' @p3 Valeur
        With _registryDeleteCommand
            .CommandText = "exec sp_base_registredel @p1, @p2, @p3"
            .AddParameter("@p1", "@p2", eDataType.Integer, False)
            .AddParameter("@p2", "@p3", eDataType.String, False)
            .AddParameter("@p3", "@p4", eDataType.String, False)
        End With

    End Sub

#End Region

#Region "Méthodes Publiques"

    Public Function Initialize() As Boolean
        ' Initialisation
        Dim oEx As System.Exception

        ' Appeler la méthode anscetre
        Call ConfigureSession()

        ' réinitialiser la connexion
        _connection = Nothing

        ' instancier l'objet _InfoBase()
        _InfoBase = New claDataBaseInfo

        '  récupération des infos de connexion enregistrée
        With _InfoBase
            .DataSourceName = _dataSourceName
            .DataBaseName = _databaseName
            .Login = _login
            .Password = _password
            .Moteur = CST_Moteur_SQLSERVER
            .ConnectionTimeOut = _connectionTimeOut
        End With

        ' récupérer les paramètres de connexion pour la base serveur
        If Not fb_Initialiser_Infos_Connexion() Then
            Return False
        End If

        ' ouvrir la connexion à la base 
        Try
            If Not _connection.Open Then
                _ErrorMsg = _connection.ErrorMsg
                Return False
            End If
        Catch oEx

            _ErrorMsg = oEx.Message
            Return False

        End Try

        If _databaseName <> "SYNTHESE" Then

            InitializeDataAdapter()
            InitializeCommands()
            InitializeAdapter()
            InitializeTables()
            InitializeCommand()
            InitDetailAdapter()
            CreateRegistryCommands()
            InitTreatmentAdapter()

            ' créer l'object _oRegistre
            _oRegistre = New claDataRegistre(_connection)

            If Not _oRegistre.TestRegistry() Then
                _ErrorMsg = "Le registre de la base est introuvable"
                Return False
            End If

            ' récupérer les infos complémentaires
            ' lire le registre sys_registre
            _baseDescription = _oRegistre.ReadKey("Name", "")
            _organisation = _oRegistre.ReadKey("Organisation", "")
            _baseVersion = _oRegistre.ReadKey("DB_Version", "")
            _enabled = CBool(_oRegistre.ReadKey("Enabled", "1"))
            _backupFolder = _oRegistre.ReadKey("Sauvegarde_Dossier", "")

        Else
            ' Réinitilisser les propriétés de synthèse !
            _baseDescription = ""
            _organisation = ""
            _enabled = False
            _backupFolder = ""
            _baseVersion = ""
        End If


        Return True

    End Function

    Public Sub Terminate()

        ' Fermer la connexion
        Call fb_Close()

    End Sub

    Public Sub UseBaseDoc()

        ' Se placer sur la base de travail
        Call Executer_Commande("use " & _connection.DataBaseName)

    End Sub

    Public Sub UseBaseCRM()

        ' Se placer sur la base de travail
        Call Executer_Commande("use " & _connection.DataBaseName)

    End Sub

    ' tester si une base est installée à cet endroit
    Public Function TestBaseRegistry() As Boolean

        ' Mise à jours de la clé de registre de base 
        With _registryReadCommand
            .Parameters("@p1") = "DATA_BASE"
            .Parameters("@p2") = "Name"

            ' Retourne True/False
            Return .ExecuteScalar

        End With

    End Function

    ' Lire une clé dans le registre de base
    Public Function ReadBaseRegistry(p_id_base As Integer, ByVal Key As String, ByVal DefaultValue As String) As String

        ' lire la clé
        With _registryReadCommand
            .Parameters("@p1") = p_id_base
            .Parameters("@p2") = Key.ToLower

            ' lire la valeur
            If Not .ExecuteScalar() Then
                f_Throw_Error(.ErrorMsg, .CommandText, "ReadBaseRegistry @p1:" & CStr(p_id_base) & " @p2:" & Key & ")", "")
                Return DefaultValue
            End If

            ' lire la valeur avec NotFound
            If Not .NotFound Then
                Return CType(.Result, String)
            Else
                Return DefaultValue
            End If
        End With

    End Function

    ' Ecrire une clé dans le registre de base
    Public Sub WriteBaseRegistry(p_id_base As Integer, ByVal Key As String, ByVal Value As String)

        ' tester l'existence de la clé
        With _registryReadCommand
            .Parameters("@p1") = p_id_base
            .Parameters("@p2") = Key.ToLower

            ' l'existence de la clé
            If Not .ExecuteScalar() Then
                f_Throw_Error(.ErrorMsg, .CommandText, " WriteBaseRegistry @p1:" & CStr(p_id_base) & " @p2:" & Key & ")", "")
                Return
            End If
        End With

        ' Mise à jours de la clé existante
        If Not _registryReadCommand.NotFound Then
            With _registryWriteCommand
                .Parameters("@p1") = p_id_base
                .Parameters("@p2") = Key.ToLower
                .Parameters("@p3") = Value


                ' mettre à jour la clé
                If Not .ExecuteNonQuery Then
                    f_Throw_Error(.ErrorMsg, .CommandText, ".WriteBaseRegistry @p1:" & CStr(p_id_base) & " @p2:" & Key & " @p3:" & Value & ")", "")
                    Return
                End If
            End With
            Return
        End If

        ' traiter la création de la clé absente
        With _registryDeleteCommand

            ' Mise à jours de la valeur de la clé
            .Parameters("@p1") = p_id_base
            .Parameters("@p2") = Key.ToLower
            .Parameters("@p3") = Value

            ' mettre à jour la clé
            If Not .ExecuteNonQuery Then
                f_Throw_Error(.ErrorMsg, .CommandText, ".WriteBaseRegistry @p1:" & CStr(p_id_base) & " @p2:" & Key & " @p3:" & Value & ")", "")
            End If
        End With
    End Sub


#End Region

End Class
