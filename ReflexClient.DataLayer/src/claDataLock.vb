Partial Public Class claDataLock
    Inherits claDataAccess

#Region " Déclarations des variables "

    ''' <summary>
    ''' Each member's name, obtained by ToString, is the type_lock key sent to the database, so
    ''' renaming a member changes which lock row is read or written.
    ''' </summary>
    Public Enum eTypeLock As Short
        SYNC
        ACCES_CRM
    End Enum

    ''' <summary>
    ''' The numeric values 0 to 3 are what the local lock row stores as id_application. The lock
    ''' reads map them back here, and Inconnue (0) is also the field's starting value.
    ''' </summary>
    Public Enum eApplicationLock As Short
        Inconnue
        ReflexClient
        Volume_Data_Sync
        ReflexClient_Batch
    End Enum

    ''' <summary>
    ''' One reader and three commands are built once in the constructor and reused by every call.
    ''' Each call overwrites their parameters, so calls on the same instance must not overlap.
    ''' </summary>
    Private _odrvVerifierLock As CalreVo.Data.claDataReader
    Private _ocmdBaseLocalAppliquerLock As CalreVo.Data.claDataCommand
    Private _ocmdBaseLocalDeleteLock As CalreVo.Data.claDataCommand
    ''' <summary>
    ''' Only Initialisation_Base_Local creates this command, so on a server instance it stays
    ''' Nothing.
    ''' </summary>
    Private _ocmdBaseLocalUpdate_Date_Lock As CalreVo.Data.claDataCommand

    ''' <summary>
    ''' Nothing here means Date.MinValue. It stays at that value until a lock is created or read.
    ''' </summary>
    Private _Date_Lock As Date = Nothing

    ''' <summary>
    ''' These fields describe the last lock created or read. Reset_Serveur clears the dates and
    ''' names, but not _Id_Application or _Nom_Machine, which keep the value from an earlier read
    ''' until they are overwritten.
    ''' </summary>
    Private _Id_Application As eApplicationLock = eApplicationLock.Inconnue
    Private _Nom_Application As String = ""
    Private _Nom_User_Windows As String = ""
    Private _Nom_Machine As String = ""
    Private _Type_Session As String = ""
    Private _Nom_User_ReflexClient As String = ""

#End Region

#Region " Constructeurs "

    ''' <summary>
    ''' The database name decides the mode. A name starting with "Reflex" (case-sensitive) uses SQL
    ''' text on crmx_lock, and any other name uses the local stored procedures. Each mode defines
    ''' different parameter names, so only the matching family of methods, *_Local or *_Serveur, can
    ''' be called on an instance.
    ''' </summary>
    Public Sub New(ByVal p_Id_env As Integer, ByVal p_Base As ReflexClient.DataLayer.claDataBase)

        MyBase.New(p_Id_env, p_Base)

        If Not p_Base.Info.DataBaseName.StartsWith("Reflex") Then
            Initialisation_Base_Local()
        Else
            Initialisation_Base_Serveur()
        End If

    End Sub

#End Region

#Region " Propriétés "

    Public ReadOnly Property Date_Lock() As Date
        Get
            Return _Date_Lock
        End Get
    End Property

    Public ReadOnly Property Id_Application() As eApplicationLock
        Get
            Return _Id_Application
        End Get
    End Property

    Public ReadOnly Property Nom_Application() As String
        Get
            Return _Nom_Application
        End Get
    End Property

    Public ReadOnly Property Nom_User_ReflexClient() As String
        Get
            Return _Nom_User_ReflexClient
        End Get
    End Property

    Public ReadOnly Property Nom_User_Windows() As String
        Get
            Return _Nom_User_Windows
        End Get
    End Property

    Public ReadOnly Property Nom_Machine() As String
        Get
            Return _Nom_Machine
        End Get
    End Property

    Public ReadOnly Property Type_Session() As String
        Get
            Return _Type_Session
        End Get
    End Property


#End Region

#Region "Procédures partagées Base LOCAL"

#Region " Initialisation des commandes "


    Private Sub Initialisation_Base_Local()

        Me._odrvVerifierLock = _oDataObjectProvider.NewDataReader
        Me._ocmdBaseLocalAppliquerLock = _oDataObjectProvider.NewDataCommand
        Me._ocmdBaseLocalDeleteLock = _oDataObjectProvider.NewDataCommand
        Me._ocmdBaseLocalUpdate_Date_Lock = _oDataObjectProvider.NewDataCommand

        ' Lecture du lock
        Me._odrvVerifierLock.CommandText = "faire_ratifier_lecture_lock"
        Me._odrvVerifierLock.AddParameter("@type_param", "type_lock", CalreVo.Data.eDataType.String, False)

        ' Création du lock
        Me._ocmdBaseLocalAppliquerLock.CommandText = "faire_ratifier_creation_lock"
        Me._ocmdBaseLocalAppliquerLock.AddParameter("@type_param", "type_lock", CalreVo.Data.eDataType.String, False)
        Me._ocmdBaseLocalAppliquerLock.AddParameter("@c_id_application", "id_application", CalreVo.Data.eDataType.Integer, False)
        Me._ocmdBaseLocalAppliquerLock.AddParameter("@c_id_user", "id_user", CalreVo.Data.eDataType.Smallint, False)
        Me._ocmdBaseLocalAppliquerLock.AddParameter("@c_nom_user", "nom_user", CalreVo.Data.eDataType.String, False)

        ' Suppression du lock
        Me._ocmdBaseLocalDeleteLock.CommandText = "faire_ratifier_suppression_lock"
        Me._ocmdBaseLocalDeleteLock.AddParameter("@type_param", "type_lock", CalreVo.Data.eDataType.String, False)

        ' Mise à jour de la date du lock
        Me._ocmdBaseLocalUpdate_Date_Lock.CommandText = "faire_ratifier_update_date_lock"
        Me._ocmdBaseLocalUpdate_Date_Lock.AddParameter("@type_param", "type_lock", CalreVo.Data.eDataType.String, False)

    End Sub


#End Region

    ''' <summary>
    ''' Returns 1 when this call created the lock and 0 when another holder has it, in which case
    ''' the holder's details are loaded into the properties. Returns -1 when the lock could not be
    ''' read.
    ''' </summary>
    Public Function Creation_Lock_Local(ByVal p_type_lock As eTypeLock, ByVal p_id_application As eApplicationLock, ByVal p_id_user As Short) As Short

        Dim _lid_application As Short = 0
        Dim _odrv As CalreVo.Data.claDataReader
        Dim _Rapport_Sub_Erreur As Short

        ' Clearing first means that a failed attempt never shows the details of an earlier lock.
        Reset_Serveur()

        With Me._ocmdBaseLocalAppliquerLock
            .Parameters("@type_param") = p_type_lock.ToString
            .Parameters("@c_id_application") = p_id_application
            .Parameters("@c_id_user") = p_id_user
            .Parameters("@c_nom_user") = System.Environment.UserName
        End With

        ' Lock obtenu
        If Me._ocmdBaseLocalAppliquerLock.ExecuteNonQuery() Then
            ' The date comes from the client clock here, whereas the server mode asks the database
            ' for its time.
            Me._Date_Lock = Date.Now
            Return 1
        End If

        ' Sinon, lire le lock existant
        _odrv = Me._odrvVerifierLock
        _odrv.Parameters("@type_param") = p_type_lock.ToString

        ' Any failed creation, including a refusal because the lock already exists, ends up here.
        ' The existing row is then read to find out who holds it.
        If Not _odrv.ExecuteReader Then
            f_Catch_Error(_odrv.ErrorMsg, _odrv.CommandText, "Table lock", p_type_lock.ToString)
            _Rapport_Sub_Erreur = -1 '##Erreur lors de la Lecture de la table
        ElseIf _odrv.HasRows Then
            ' S'il y a des lignes, déja lock : lecture
            _odrv.Read()
            'Date lock
            Me._Date_Lock = _odrv.GetDateTime(0)
            ' Id_application 
            _lid_application = _odrv.GetInt16(1)
            ' Nom user ReflexClient
            Me._Nom_User_ReflexClient = _odrv.GetString(2)
            ' Nom user windows
            Me._Nom_User_Windows = _odrv.GetString(3)

            ' The enum is based on Short, so the Short value can be tested directly. A value of 2
            ' gives Volume_Data_Sync, while an unknown id leaves _Id_Application and
            ' _Nom_Application unchanged.
            If System.Enum.IsDefined(GetType(eApplicationLock), _lid_application) Then
                Me._Id_Application = _lid_application
                Me._Nom_Application = System.Enum.GetName(GetType(eApplicationLock), _lid_application)
            End If
            _Rapport_Sub_Erreur = 0
        Else
            ' Si aucune ligne, #Erreur lors de la procédure
            f_Catch_Error(Me._ocmdBaseLocalAppliquerLock.ErrorMsg, _odrv.CommandText, "Procedure", p_type_lock.ToString)
            _Rapport_Sub_Erreur = -1
        End If

        ' The reader is closed on every path because the same reader object is used again by the
        ' next call.
        _odrv.Close()
        _odrv = Nothing

        Return _Rapport_Sub_Erreur

    End Function


    ''' <summary>
    ''' Returns True only when a lock row exists for this type, and in that case loads its details.
    ''' Both a read error and the absence of a row give False.
    ''' </summary>
    Public Function Lecture_Lock_Local(ByVal p_type_lock As eTypeLock) As Boolean

        ' Déclarations des variables
        Dim _lock As Boolean
        Dim _odrv As CalreVo.Data.claDataReader
        Dim _id_application As Int16 = 0

        Reset_Serveur()

        _odrv = Me._odrvVerifierLock

        ' Changer le paramètre
        _odrv.Parameters("@type_param") = p_type_lock.ToString

        ' Executer reader 
        If Not _odrv.ExecuteReader Then
            f_Catch_Error(_odrv.ErrorMsg, _odrv.CommandText, "Table Base", p_type_lock.ToString)
            ' Erreur lors de la Lecture de la table
            _lock = False
        ElseIf _odrv.HasRows Then
            ' S'il y a des lignes, déja lock : lecture
            _odrv.Read()

            ' Date lock
            Me._Date_Lock = _odrv.GetDateTime(0)

            ' Id_application 
            _id_application = _odrv.GetInt16(1)

            ' Nom user ReflexClient
            Me._Nom_User_ReflexClient = _odrv.GetString(2)

            ' Nom user windows
            Me._Nom_User_Windows = _odrv.GetString(3)

            If System.Enum.IsDefined(GetType(claDataLock.eApplicationLock), _id_application) Then
                Me._Id_Application = _id_application
                Me._Nom_Application = System.Enum.GetName(GetType(claDataLock.eApplicationLock), _id_application)
            End If

            _lock = True
        Else
            _lock = False
        End If

        ' Reader
        _odrv.Close()
        _odrv = Nothing

        Return _lock

    End Function

    ''' <summary>
    ''' The details are cleared only after the delete succeeds, so after a failure the properties
    ''' still describe the last lock seen.
    ''' </summary>
    Public Function Suppression_Lock_Local(ByVal p_type_lock As eTypeLock) As Boolean


        ' Actualisation des parametres
        With Me._ocmdBaseLocalDeleteLock
            .Parameters("@type_param") = p_type_lock.ToString
        End With

        ' Executer le deleteCommand
        If Not Me._ocmdBaseLocalDeleteLock.ExecuteNonQuery() Then
            f_Catch_Error(Me._ocmdBaseLocalDeleteLock.ErrorMsg, Me._ocmdBaseLocalDeleteLock.CommandText, "Suppression Lock", p_type_lock.ToString)
            Return False
        End If

        Reset_Serveur()

        Return True

    End Function

    ''' <summary>
    ''' Only the date stored in the database is refreshed. The Date_Lock property is left unchanged.
    ''' </summary>
    Public Function Update_Date_Lock_Local(ByVal p_type_lock As eTypeLock) As Boolean

        Dim _result As Boolean

        ' Actualisation des parametres
        With Me._ocmdBaseLocalUpdate_Date_Lock
            .Parameters("@type_param") = p_type_lock.ToString
        End With

        ' Executer l'updateCommand
        _result = Me._ocmdBaseLocalUpdate_Date_Lock.ExecuteNonQuery()

        If Not _result Then
            f_Catch_Error(Me._ocmdBaseLocalUpdate_Date_Lock.ErrorMsg, Me._ocmdBaseLocalUpdate_Date_Lock.CommandText, "Update Date Lock", p_type_lock.ToString)
            Return False
        End If

        Return _result

    End Function


#End Region

#Region "Procédures partagées Base SERVEUR"

#Region " Initialisation des commandes "

    ''' <summary>
    ''' The server mode creates no date-update command, so it offers no counterpart to
    ''' Update_Date_Lock_Local.
    ''' </summary>
    Private Sub Initialisation_Base_Serveur()

        Me._odrvVerifierLock = _oDataObjectProvider.NewDataReader
        Me._ocmdBaseLocalAppliquerLock = _oDataObjectProvider.NewDataCommand
        Me._ocmdBaseLocalDeleteLock = _oDataObjectProvider.NewDataCommand

        ' Lecture du lock : date, machine, utilisateur, type de session
        Me._odrvVerifierLock.CommandText = "select date_lock, nom_machine, nom_user, type_session from crmx_lock where type_lock = @c_type_lock"
        Me._odrvVerifierLock.AddParameter("@c_type_lock", "type_lock", CalreVo.Data.eDataType.String, False)

        ' Création du lock : refusée par la clé type_lock si le lock existe déjà
        Me._ocmdBaseLocalAppliquerLock.CommandText = "insert into crmx_lock (type_lock, id_base, id_user, type_session, nom_machine, nom_user, date_lock) values (@c_type_lock, @c_id_base, @c_id_user, @c_Type_Session, host_name(), suser_sname(), getdate())"
        Me._ocmdBaseLocalAppliquerLock.AddParameter("@c_type_lock", "type_lock", CalreVo.Data.eDataType.String, False)
        Me._ocmdBaseLocalAppliquerLock.AddParameter("@c_id_base", "id_base", CalreVo.Data.eDataType.Smallint, False)
        Me._ocmdBaseLocalAppliquerLock.AddParameter("@c_id_user", "id_user", CalreVo.Data.eDataType.Smallint, False)
        Me._ocmdBaseLocalAppliquerLock.AddParameter("@c_Type_Session", "type_session", CalreVo.Data.eDataType.String, False)

        ' Suppression du lock
        Me._ocmdBaseLocalDeleteLock.CommandText = "delete from crmx_lock where type_lock = @type_param"
        Me._ocmdBaseLocalDeleteLock.AddParameter("@type_param", "type_lock", CalreVo.Data.eDataType.String, False)

    End Sub

    ''' <summary>
    ''' This runs at the start of each create and read, and after a successful delete.
    ''' </summary>
    Private Sub Reset_Serveur()

        ' Reset des informations du lock
        Me._Date_Lock = Nothing
        Me._Nom_Application = ""
        Me._Nom_User_ReflexClient = ""
        Me._Nom_User_Windows = ""
        Me._Type_Session = ""

    End Sub
#End Region

    ''' <summary>
    ''' Uses the same return codes as the local version: 1 when the lock is obtained, 0 when another
    ''' holder has it and -1 on error. The base and the session type identify the holder.
    ''' </summary>
    Public Function Creation_Lock_Serveur(ByVal p_type_lock As eTypeLock, ByVal p_id_base As Short, ByVal p_id_user As Short, ByVal p_type_session As String) As Short

        Dim _Rapport_Sub_Erreur As Short
        Dim _odrv As CalreVo.Data.claDataReader

        Reset_Serveur()

        ' Changement des paramètres
        With Me._ocmdBaseLocalAppliquerLock
            .Parameters("@c_type_lock") = p_type_lock.ToString
            .Parameters("@c_id_base") = p_id_base
            .Parameters("@c_id_user") = p_id_user
            .Parameters("@c_Type_Session") = p_type_session
        End With

        ' Lock obtenu
        If Me._ocmdBaseLocalAppliquerLock.ExecuteNonQuery() Then
            ' The database time is read in a separate query after the insert, so it can differ
            ' slightly from the date_lock stored by getdate().
            Me._Date_Lock = Get_Date_Actuelle_Base()
            Return 1
        End If

        ' Sinon, lire le lock existant
        _odrv = Me._odrvVerifierLock
        _odrv.Parameters("@c_type_lock") = p_type_lock.ToString

        If Not _odrv.ExecuteReader Then
            f_Catch_Error(_odrv.ErrorMsg, _odrv.CommandText, "Serveur Lock", p_type_lock.ToString)
            ' Erreur lors de la Lecture de la table
            _Rapport_Sub_Erreur = -1
        ElseIf _odrv.HasRows Then
            'S'il y a des lignes, déja lock : lecture
            _odrv.Read()

            ' Date lock
            Me._Date_Lock = _odrv.GetDateTime(0)

            ' Nom machine
            Me._Nom_Machine = _odrv.GetString(1)

            ' Nom user ReflexClient
            Me._Nom_User_ReflexClient = _odrv.GetString(2)

            ' Type session
            Me._Type_Session = _odrv.GetString(3)

            _Rapport_Sub_Erreur = 0
        Else
            ' Si aucune ligne, #Erreur lors de la procédure
            f_Catch_Error(Me._ocmdBaseLocalAppliquerLock.ErrorMsg, _odrv.CommandText, "Charger Lock", p_type_lock.ToString)
            _Rapport_Sub_Erreur = -1
        End If

        _odrv.Close()
        _odrv = Nothing

        Return _Rapport_Sub_Erreur

    End Function

    ''' <summary>
    ''' Returns True when a lock row exists and loads the holder's machine, user, session and date.
    ''' A read error and a missing row both give False.
    ''' </summary>
    Public Function Lecture_Lock_Serveur(ByVal p_type_lock As eTypeLock) As Boolean
        Dim _result As Boolean
        Dim _odrv As CalreVo.Data.claDataReader

        Reset_Serveur()

        _odrv = Me._odrvVerifierLock

        _odrv.Parameters("@c_type_lock") = p_type_lock.ToString

        If Not _odrv.ExecuteReader Then
            f_Catch_Error(_odrv.ErrorMsg, _odrv.CommandText, "Lecture Lock", p_type_lock.ToString)
            ' Erreur lors de la Lecture de la table
            _result = False
        ElseIf _odrv.HasRows Then
            ' S'il y a des lignes, déja lock : lecture
            _odrv.Read()

            ' Date lock
            Me._Date_Lock = _odrv.GetDateTime(0)

            ' Nom machine
            Me._Nom_Machine = _odrv.GetString(1)

            ' Nom user ReflexClient
            Me._Nom_User_ReflexClient = _odrv.GetString(2)

            ' Type session
            Me._Type_Session = _odrv.GetString(3)

            _result = True
        Else
            _result = False
        End If

        _odrv.Close()
        _odrv = Nothing

        Return _result

    End Function

    Public Function Suppression_Lock_Serveur(ByVal p_type_lock As eTypeLock) As Boolean

        With Me._ocmdBaseLocalDeleteLock
            .Parameters("@type_param") = p_type_lock.ToString
        End With

        If Not Me._ocmdBaseLocalDeleteLock.ExecuteNonQuery() Then
            f_Catch_Error(Me._ocmdBaseLocalDeleteLock.ErrorMsg, Me._ocmdBaseLocalDeleteLock.CommandText, "Suppression Lock", p_type_lock.ToString)
            Return False
        End If

        Reset_Serveur()
        Return True

    End Function

    ''' <summary>
    ''' A new command is built on each call, so this method does not depend on the mode chosen in
    ''' the constructor.
    ''' </summary>
    Public Function Get_Date_Actuelle_Base() As DateTime

        Dim _result As Boolean
        Dim _odrv As CalreVo.Data.claDataCommand
        Dim _DateActuelle As DateTime

        _odrv = _oDataObjectProvider.NewDataCommand

        With _odrv
            .CommandText = "SELECT GETDATE()"
        End With

        With _odrv
            _result = .ExecuteScalar

            ' On failure the error goes to f_Throw_Error. If that call returns, the Return Nothing
            ' that follows yields DateTime.MinValue.
            If _result Then
                _DateActuelle = .Result
            Else ' erreur
                f_Throw_Error(.ErrorMsg, .CommandText, "Lecture Date Base", "")
                Return Nothing
            End If
        End With

        Return _DateActuelle

    End Function


#End Region

End Class
