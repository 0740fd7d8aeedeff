Imports System.IO
Imports System.Xml
Imports System.Data.SqlClient

''' <summary>
''' Classe de base de la gestion des paches
''' </summary>
''' <remarks>Sous-classée pour chaque version de base de données</remarks>
Partial Public MustInherit Class claDataScript

#Region "Variables"

    Private _directoryPath As String ' Dossier des fichiers modèles
    Private _modelFile As String ' Nom du fichier modèle
    Private _importFile As String ' Nom du fichier que l'on veut import
    Protected _strJournal As String
    Protected _strJournalWarning As String
    Private _description As String ' Noms du SI 
    Protected _oDataConnection As claDataConnection
    Private _sqlConnection As SqlConnection
    Protected _strLastError As String
    Private _programCode As String ' Nom de la base a créer
    Private _programVersionNumber As String 'Numero de version du programme
    Private _fileVersionNumber As String ' Numero de version du fichier
    Private _dependencyFileVersion As String ' Version du fichier dépendant
    Private _scriptCount As Integer
    Private _stepCount As Integer
    Private _isMultiPass As Boolean
    Private _warningCount As Integer
    Private Lines As List(Of String) ' Tableau des commandes SQL
    Private _updateRequired As Boolean
    Private Const DefaultRevision As String = "1"
    Private UserName As String = String.Empty
    Private Password As String = String.Empty
    Private Scripts As List(Of stInformationScript)

#End Region


#Region "Propriétés"

    Public Event RazProgression As RazProgressionEventHandler
    Public Event Progression As ProgressionEventHandler
    Public Event SetMaxValue As SetMaxValueEventHandler
    Public Event SetDescription As SetDescriptionEventHandler

    ''' <summary>
    ''' Variable contenant le dernier message d'erreur
    ''' </summary>
    ''' <value>Message d'erreur</value>
    ''' <returns>Message d'erreur</returns>
    Public Property LastError() As String
        Get
            Return _strLastError
        End Get
        Set(ByVal p_Value As String)
            _strLastError = p_Value
        End Set
    End Property

    ''' <summary>
    ''' Le nom du fichier modèle XML à lire pour créer le fichier batch.
    ''' Le chemin d'accès est celui de l'application.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Fichier_Modele() As String
        Get
            Return _modelFile
        End Get
        Set(ByVal p_strValue As String)
            If _directoryPath <> String.Empty Then
                If Not File.Exists(_directoryPath & gc_strSeparateurDossier & p_strValue) Then
                    Throw New Exception("The folder " & _directoryPath & " does not include file " & p_strValue & ".")
                End If
                _modelFile = p_strValue
            End If
        End Set
    End Property


    ''' <summary>
    ''' Fichier que l'on veut importer vers sql server via un fichier batch contenant un fichier sql
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Public Property Fichier_Import() As String
        Get
            Return _importFile
        End Get
        Set(ByVal p_strValue As String)
            _importFile = p_strValue
        End Set
    End Property


    ''' <summary>
    ''' Le nom du patch en cours de traitement
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Description() As String
        Get
            Return _description
        End Get
    End Property


    ''' <summary>
    ''' Numéro de version du programme accepté pour l'application du patch
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Numero_Version_Programme() As String
        Get
            Return _programVersionNumber
        End Get
    End Property


    ''' <summary>
    ''' Numéro de version du patch en cours de traitement
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Numero_Version_Fichier() As String
        Get
            Return _fileVersionNumber
        End Get
    End Property


    ''' <summary>
    ''' Numéro de version du patch dont le patch en cours est dépendant
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Version_Fichier_Dependance() As String
        Get
            Return _dependencyFileVersion
        End Get
    End Property


    ''' <summary>
    ''' Code du programme, l'indice de style CodeBase
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Code_Programme() As String
        Get
            Return _programCode
        End Get
    End Property


    ''' <summary>
    ''' Indique que le patch doit exécuter deux fois les instructions qu'il contient
    ''' </summary>
    ''' <value>Boolean</value>
    ''' <returns>Boolean</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property EstMultiPasse() As Boolean
        Get
            Return _isMultiPass
        End Get
    End Property

    ''' <summary>
    ''' Objet de connexion aux données
    ''' </summary>
    ''' <value>claDataConnection</value>
    ''' <returns>claDataConnection</returns>
    ''' <remarks></remarks>
    Public Property DataConnection() As claDataConnection
        Get
            Return _oDataConnection
        End Get
        Set(ByVal p_oValue As claDataConnection)
            _oDataConnection = p_oValue
        End Set
    End Property

    ''' <summary>
    ''' Retourne le nombre d'avertissements
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property NbWarnings() As Integer
        Get
            Return _warningCount
        End Get
    End Property

    ''' <summary>
    ''' Journal uniquement contenant la liste des erreurs
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property JournalWarning() As String
        Get
            Return _strJournalWarning
        End Get
    End Property

    ''' <summary>
    ''' Indique que la base de données a déjà été créée
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property MAJVersion() As Boolean
        Get
            Return _updateRequired
        End Get
    End Property

    Public ReadOnly Property ListScript() As List(Of stInformationScript)
        Get
            Return Scripts
        End Get
    End Property

#End Region


#Region "Constructeur"


    ''' <summary>
    ''' Récupère les paramètres de base
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        _directoryPath = My.Application.Info.DirectoryPath
        _warningCount = 0
    End Sub


#End Region

#Region "Méthodes"

    ''' <summary>
    ''' Permet d'affecter les nom et mot de passe que SQL 2008 et supérieur demande pour la connection. Ne rien renseigner
    ''' si vous avez l'option Windows Integrated.
    ''' </summary>
    ''' <param name="p_strNom">Nom de l'utilisateur</param>
    ''' <param name="p_strPwd">Mot de passe de l'utiliateur</param>
    ''' <remarks>SQL 2012 demande par défaut un nom et mot de passe, alors qu'il n'a pas besoin de le demander. Quel progrés...</remarks>
    Public Sub setNomUtilisateur(p_strNom As String, p_strPwd As String)
        UserName = p_strNom
        Password = p_strPwd
    End Sub

    ''' <summary>
    ''' En mode script uniquement, fonction publique qui retourne le nom de la base qui sera créée avec ce patch
    ''' </summary>
    ''' <returns>Nom de la base en cours de mise à jour.</returns>
    ''' <remarks></remarks>
    Public Function Get_Nom_Prochaine_Base() As String
        Return NextDatabaseName("")
    End Function

    ''' <summary>
    ''' En mode script, fonction publique qui retourne le nom de la base qui sera créée avec ce patch
    ''' </summary>
    ''' <returns>Nom de la base en cours de mise à jour.</returns>
    ''' <remarks></remarks>
    Public Function Get_Nom_Prochaine_Base(p_NomServeur As String) As String
        Return NextDatabaseName(p_NomServeur)
    End Function


    ''' <summary>
    ''' En mode script, fonction qui traite les commandes SQL du patch
    ''' </summary>
    ''' <param name="p_ExecuteCommandes">Valeur <c>True</c> par défaut : le code SQL généré est exécuté.
    ''' Valeur <c>False</c> : aucune commande n'est exécutée, le code SQL généré sert uniquement à des fins de diagnostic.
    ''' </param>
    ''' <returns>Résultat du traitement</returns>
    Public Function Creation_Structure(Optional p_ExecuteCommandes As Boolean = True) As Boolean
        Return ValidateScriptXml(p_ExecuteCommandes)
    End Function


    Public Overridable Function Creation_Base(p_strNomBase As String) As Boolean
        _strLastError = "creation de base à partir de script non prévu."

        Return False
    End Function

    ''' <summary>
    ''' Retourne les informations liés au fichier en paramètre
    ''' </summary>
    ''' <param name="p_strFichier">Fichier Xml à lire</param>
    ''' <returns>infos</returns>
    ''' <remarks></remarks>
    Public Function Informations_Fichier(ByVal p_strFichier As String) As stInformationScript
        Dim xdoXml As XmlDocument
        Dim infos As stInformationScript

        xdoXml = New XmlDocument()
        xdoXml.XmlResolver = Nothing

        infos = New stInformationScript()

        ' Informations du fichier : chemin complet
        infos.strChemin = p_strFichier

        ' Ok_Base, pour détecter une erreur dans la fonction
        _strLastError = String.Empty

        If Not File.Exists(p_strFichier) Then
            _strLastError = "Le fichier spécifié n'existe pas."
            Informations_Fichier = Nothing
            Exit Function
        End If

        xdoXml.Load(p_strFichier)
        If xdoXml.ChildNodes(1).Name <> gc_strBalisePatch Then
            _strLastError = "Le fichier n'est pas une patch valide."
            Informations_Fichier = Nothing
            Exit Function
        End If

        ' Chargement des attributs du fichier
        If LireEnTetePatch(xdoXml, infos) = False Then
            Informations_Fichier = Nothing
            Exit Function
        End If

        ' Informations sur le fichier
        xdoXml = Nothing

        Informations_Fichier = infos
    End Function


    Public Overridable Function Lancer_Mise_A_Jour(p_NomBase As String, p_Fichier As String) As Boolean
        Return False
    End Function


#End Region


End Class
