Public Class claDataConnection

    Protected _DataSourceName As String = ""
    Protected _DataBaseName As String = ""
    Protected _FileName As String = ""
    Protected _DriverName As String = ""
    Protected _UserId As String = ""
    Protected _UserPassword As String = ""
    Protected _TimeOut As Integer = 0
    Protected _HostName As String = ""
    Protected _ProtocolName As String = ""
    Protected _ServiceName As String = ""
    Protected _ServerName As String = ""
    Protected _DataEngine As eDataEngine
    Protected _DataContext As eDataContext = eDataContext.None
    Protected _Id_Base As Integer = -1
    Protected _ErrorMsg As String = ""
    Protected _ErrorCode As Integer = 0
    Protected _StackTrace As String = ""
    Protected _TransactionStarted As Boolean = False

    Public ReadOnly Property DataEngine() As eDataEngine
        ' Moteur de base de données
        Get
            Return _DataEngine
        End Get
    End Property

    Public Property DataContext() As eDataContext
        ' Contexte de la connexion
        Get
            Return _DataContext
        End Get
        Set(ByVal value As eDataContext)
            _DataContext = value
        End Set
    End Property

    Public Property DataSourceName() As String
        ' Source de données
        Get
            Return _DataSourceName
        End Get
        Set(ByVal value As String)
            _DataSourceName = value
        End Set
    End Property

    Public Property DataBaseName() As String
        ' Nom de la base de données
        Get
            Return _DataBaseName
        End Get
        Set(ByVal value As String)
            _DataBaseName = value
        End Set
    End Property

    Public Property FileName() As String
        ' Nom du fichier contenant la base de données
        Get
            Return _FileName
        End Get
        Set(ByVal value As String)
            _FileName = value
        End Set
    End Property

    Public Property TimeOut() As Integer
        ' Valeur de temporisation
        ' Compatibilité ODBC
        Get
            Return _TimeOut
        End Get
        Set(ByVal value As Integer)
            _TimeOut = value
        End Set
    End Property

    Public Property UserId() As String
        ' Login de connexion
        Get
            Return _UserId
        End Get
        Set(ByVal value As String)
            _UserId = value
        End Set
    End Property

    Public Property UserPassword() As String
        ' Mot de passe de connexion
        Get
            Return _UserPassword
        End Get
        Set(ByVal value As String)
            _UserPassword = value
        End Set
    End Property

    Public Property DriverName() As String
        ' Nom du driver (ODBC)
        Get
            Return _DriverName
        End Get
        Set(ByVal value As String)
            _DriverName = value
        End Set
    End Property

    Public Property HostName() As String
        ' Nom de l'hôte (MySql)
        Get
            Return _HostName
        End Get
        Set(ByVal value As String)
            _HostName = value
        End Set
    End Property

    Public Property ProtocolName() As String
        ' Nom du protocole SQL (Informix et Sybase)
        Get
            Return _ProtocolName
        End Get
        Set(ByVal value As String)
            _ProtocolName = value
        End Set
    End Property

    Public Property ServiceName() As String
        ' Nom du service (Informix)
        Get
            Return _ServiceName
        End Get
        Set(ByVal value As String)
            _ServiceName = value
        End Set
    End Property

    Public Property ServerName() As String
        ' Nom du serveur de données
        Get
            Return _ServerName
        End Get
        Set(ByVal value As String)
            _ServerName = value
        End Set
    End Property

    Public Property Id_Base() As Integer
        ' Identifiant interne (BrainBase)
        Get
            Return _Id_Base
        End Get
        Set(ByVal value As Integer)
            _Id_Base = value
        End Set
    End Property

    Public Property ErrorMsg() As String
        ' Message d'erreur
        Get
            Return _ErrorMsg
        End Get
        Set(ByVal value As String)
            _ErrorMsg = value
        End Set
    End Property

    Public Property ErrorCode() As String
        ' Code de l'erreur
        Get
            Return _ErrorCode
        End Get
        Set(ByVal value As String)
            _ErrorCode = value
        End Set
    End Property

    Public ReadOnly Property StackTrace() As String
        ' Trace de la pile d'erreur
        Get
            Return _StackTrace
        End Get
    End Property

    Public ReadOnly Property TransactionStarted() As Boolean
        ' Propriétés de la transaction
        Get
            Return Me._TransactionStarted
        End Get
    End Property

    Public Sub New()

    End Sub

    Public Overridable Function Open() As Boolean

        ' Établie la connexion à la base de données
        _ErrorMsg = "Not implemented"
        Return False
    End Function

    Public Overridable Sub Close()

        ' Ferme la connexion à la base de données
        _ErrorMsg = "Not implemented"

    End Sub

    Public Overridable Function IsReady() As Boolean

        ' Retourne l'état de la connexion
        _ErrorMsg = "Not implemented"
        Return False

    End Function

    Public Overridable Function BeginTransaction() As Boolean

        ' Initialise une transaction
        _ErrorMsg = "Not implemented"
        Return False
    End Function

    Public Overridable Function Commit() As Boolean

        ' Valide une transaction
        _ErrorMsg = "Not implemented"
        Return False
    End Function

    Public Overridable Sub Rollback()

        ' Annule les traitements d'une transaction
        _ErrorMsg = "Not implemented"
    End Sub

    Public Overridable Function CreateDatabase() As Boolean

        ' ** UNIQUEMENT STANDALONE **

        ' Création d'une base de données
        _ErrorMsg = "Not implemented"
        Return False
    End Function

    Public Overridable Function FillBaseList(ByRef al As ArrayList) As Boolean

        ' ** UNIQUEMENT STANDALONE **

        ' Remplis une ArrayList contenant la liste des bases de données de la connexion 
        _ErrorMsg = "Not implemented"
        Return False
    End Function

    Public Overridable Function FillTableList(ByRef ds As DataSet) As Boolean

        ' ** UNIQUEMENT STANDALONE **

        ' Remplis le dataset passé en argument avec la liste des tables de la base de données
        _ErrorMsg = "Not implemented"
        Return False
    End Function

    Public Overridable Function FillInfosBase(ByRef ds As DataSet) As Boolean

        ' ** UNIQUEMENT STANDALONE **

        ' Remplis le dataset passé en argument avec les informations de la base de données
        _ErrorMsg = "Not implemented"
        Return False
    End Function

    Public Overridable Function FillFileList(ByRef ds As DataSet) As Boolean

        ' ** UNIQUEMENT STANDALONE **

        ' Remplis le dataset passé en argument avec la liste des fichiers de la base de données
        _ErrorMsg = "Not implemented"
        Return False
    End Function

    Public Overridable Function FillColumnList(ByVal TableName As String, ByRef al As ArrayList, Optional ByVal LetterCase As eDataLetterCase = eDataLetterCase.ToUpper) As Boolean

        ' ** UNIQUEMENT STANDALONE **

        ' Remplis l'ArrayList passé en argument avec la liste des colonnes contenues dans la table passée en argument
        _ErrorMsg = "Not implemented"
        Return False
    End Function

    Public Overridable Function GetColumnListString(ByVal TableName As String, Optional ByVal TableAlias As String = "", Optional ByVal LetterCase As eDataLetterCase = eDataLetterCase.ToUpper) As String

        ' Retourne la liste des colonnes d'une table dans une chaîne de caractères
        _ErrorMsg = "Not implemented"
        Return False
    End Function

    Public Overridable Function GetDataBaseSizeKo(ByRef p_Size As Long) As Boolean

        ' Retourne la taille de la base de données
        _ErrorMsg = "Not implemented"
        Return False
    End Function

#Region "Méthodes privées ou protégées"

    Protected Sub f_Raz_Result()

        ' Efface les erreurs en mémoire
        _ErrorMsg = String.Empty
        _ErrorCode = 0
        _StackTrace = String.Empty
    End Sub

#End Region

End Class
