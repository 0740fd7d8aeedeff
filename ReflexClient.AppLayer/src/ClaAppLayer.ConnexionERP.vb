Imports CalreVo.Kernel
Imports ReflexClient.Common
Imports ReflexClient.DataLayer
Imports ReflexClient

Partial Public Class ClaAppLayer

#Region "DONNEES"



    'Variables contenant la version de la base actuelle, composee de Version_Maitre.Version_Suivi.Version_Intercalaire, et la version attendue par le programme

    Private _Ok As Boolean
    ''' <summary>
    ''' Holds type_client from the connected ERP row. It is cleared on every new attempt and in
    ''' Terminer.
    ''' </summary>
    Private _Type_Client_Actuel As String
#End Region

#Region "REFLEX - Connexion / Deconnexion"

    ''' <summary>
    ''' Closes the current connection and resets the state, then opens the ERP base. It reads the
    ''' registry identifiers, checks Id_Base against p_Declaration, selects the dossier and compares
    ''' the base version. Each failure sets m_ErrorMsg and returns False. p_Mode_test appends the
    ''' raw driver errors to the message shown to the user.
    ''' </summary>
    Public Function Connexion_Base_ERP(p_row_BaseERP As dsBase0.crmx_baseRow, Optional p_Declaration As Boolean = False, Optional p_Mode_test As Boolean = False) As Boolean

        Dim NomBaseReflex As String = ""

TraitementEnregistrement:
        ' This parses as (m_DataBase Is Nothing) = False, meaning a connection object already
        ' exists.
        If m_DataBase Is Nothing = False Then
            m_DataBase.Terminate()
        End If

        Init_Info_Synchro_Agenda_Contact()

TraitementSortie:
        Me._Ok = False
        Me.m_Base_ERP_Connectee = False
        Me._Type_Client_Actuel = ""

TraitementInitialisation:

        ' The timeout in seconds is passed to Initialize: 60 in batch mode and 10 otherwise.
        Dim Timeout As Integer
        If m_oBag.GlobalInfo.ModeBatch = True Then
            Timeout = 60
        Else
            Timeout = 10
        End If

        m_DataBase = New claDataBaseClient

        ' The trace records the source, the base and the login, but not the password.
        m_oBag.AddTrace(String.Format(t.bdy("Connexion sur la source ""{0}""  -  Base ""{1}""  -  Login ""{2}"".", 63664), p_row_BaseERP.datasourcename, p_row_BaseERP.databasename, p_row_BaseERP.login), 1)

        ' On this first failure the new client is not terminated; the flags were already reset
        ' above.
        If Not m_DataBase.Initialize(p_row_BaseERP, Timeout) Then

            m_ErrorMsg = Loc.GetText(Asy.IdRes, t.bdy("Connexion à votre base.", 59992), t.bdy("Une erreur s'est produite lors de la connexion à la base de données.", 62508))
            m_oBag.AddTrace(String.Format(t.bdy("Connexion impossible : {0}", 60770), m_DataBase.ErrorMsg), 1)
            ' In test mode, an Oracle engine first appends the result of the driver installation
            ' check, and then the raw driver error is appended.
            If p_Mode_test Then
                Dim strErr As String = m_DataBase.ErrorMsg

                If p_row_BaseERP.type_moteur = t.bdy("Oracle", 58141) Then
                    Dim strOracleVersion As String = (New claOracleInfo).Controler_Installation(p_row_BaseERP.drivername)
                    If Not String.IsNullOrWhiteSpace(strOracleVersion) Then
                        m_ErrorMsg &= t.bdy(vbCrLf, 62951) & strOracleVersion
                    End If
                End If

                m_ErrorMsg &= t.bdy(vbCrLf, 62951) & strErr

            End If
GereErreur:
            Return False
        End If

TraitementConnexion:

        ' This is set before the parameter and version checks, and the later failure returns leave
        ' it True.
        m_Base_ERP_Connectee = True
        _Type_Client_Actuel = p_row_BaseERP.type_client

TraitementProprietes_et_Parametres:

        m_oBag.AddTrace(t.bdy("Lecture des paramètres du client...", 57551), 1)
        ' The registry identifiers must be read first, because the Id_Base test below depends on
        ' them.
        If Not m_DataBase.Lire_Identifiants_Registre() Then

            m_ErrorMsg = Loc.GetText(Asy.IdRes, t.bdy("Lecture des paramètres de votre base.", 63156), t.bdy("Une erreur s'est produite lors de la lecture des paramètres de la base de données.", 61213))
            m_oBag.AddTrace(m_ErrorMsg, 1)

            If p_Mode_test Then
                m_ErrorMsg &= t.bdy(vbCrLf, 62951) & m_DataBase.ErrorMsg
            End If

            m_DataBase.Terminate()
            Return False
        End If

TraitementParametres:

        ' In declaration mode the base must still be unidentified (Id_Base = -1). Otherwise it
        ' must already be identified. For example, Id_Base 5 with p_Declaration True is rejected.
        If p_Declaration Then
            If m_DataBase.Id_Base <> -1 Then
                m_ErrorMsg = Loc.GetText(Asy.IdRes, t.bdy("Connexion à votre base n°{0}.", 57921), t.bdy("Base de données liée contenant une base du sous-système et une base ERP.", 63007), m_DataBase.Id_Base)
                m_ErrorMsg &= t.bdy("", 57372) & Loc.GetText(Asy.IdRes, t.bdy("", 57948), t.bdy("", 59473))
                m_oBag.AddTrace(m_ErrorMsg, 1)
                m_DataBase.Terminate()
                Return False
            End If
        Else
            If m_DataBase.Id_Base = -1 Then
                m_ErrorMsg = Loc.GetText(Asy.IdRes, t.bdy("", 62774), t.bdy("", 61226))
                m_oBag.AddTrace(m_ErrorMsg, 1)
                m_DataBase.Terminate()
                Return False
            End If
        End If

TraitementInitParamsUtilisateur:
        ' A fresh settings object is created here and, unlike the admin path, is not loaded from
        ' file.
        m_UserBaseSettings = New claUserBaseSettings

TraitementDetectionVersion:
        ' Selectionner_Dossier fills m_Version_Base from the registry, and the version check below
        ' reads it.
        Selectionner_Dossier(p_row_BaseERP.databasename)

TraitementVerificationBaseVersion:
        ' A result of 0 means the versions match. A result of 1 selects one closing message and
        ' any other non-zero result selects the other; every mismatch fails. m_ShortErrorMsg keeps
        ' only the middle message.
        If StringTools.Comparer_Versions(m_Version_Base, claDataBaseScripts.VersionBaseActuelle, 0) <> 0 Then

            If StringTools.Comparer_Versions(m_Version_Base, claDataBaseScripts.VersionBaseActuelle, 0) = 1 Then
                m_ErrorMsg = Loc.GetText(Asy.IdRes, t.bdy("", 58445), t.bdy("", 59062), claDataBaseScripts.VersionBaseActuelle, m_Version_Base) & t.bdy("", 63395) & Loc.GetText(Asy.IdRes, t.bdy("", 62562), t.bdy("", 57750)) & t.bdy("", 63395) & Loc.GetText(Asy.IdRes, t.bdy("", 63248), t.bdy("", 59996))
            Else
                m_ErrorMsg = Loc.GetText(Asy.IdRes, t.bdy("", 58445), t.bdy("", 59062), claDataBaseScripts.VersionBaseActuelle, m_Version_Base) & t.bdy("", 63395) & Loc.GetText(Asy.IdRes, t.bdy("", 62562), t.bdy("", 57750)) & t.bdy("", 63395) & Loc.GetText(Asy.IdRes, t.bdy("", 63396), t.bdy("", 58224))
            End If
            m_ShortErrorMsg = Loc.GetText(Asy.IdRes, t.bdy("", 62562), t.bdy("", 57750))

            m_oBag.AddTrace(m_ErrorMsg, 1)
            m_DataBase.Terminate()
            Return False
        End If

TraitementDBMaitreEnCours:
        Return True

    End Function

    ''' <summary>
    ''' Closes the connection when one exists and clears the connection state; m_ErrorMsg is kept.
    ''' </summary>
    Public Sub Terminer()

        If Not m_DataBase Is Nothing Then m_DataBase.Terminate()
        _Ok = False
        m_Base_ERP_Connectee = False
        _Type_Client_Actuel = ""

    End Sub

#End Region

#Region "REFLEX - Parametres (Connexion Admin de base)"

    '    Execute la connexion de base avec l'admin
    Public Function Connexion_Admin_User_ReflexClient(p_Nom_Base As String) As Boolean

        ' Checks the base name, fills m_RowBase with the client engine type, the local instance,
        ' the name and the sa login, then hands off to ReConnexion_Admin_User_ReflexClient and
        ' returns its result.
        Init_Info_Synchro_Agenda_Contact()

TraitementVerificationDataSourceExists:

        ' A null or empty name sets the same message and returns False before m_RowBase is
        ' touched.
        If p_Nom_Base Is Nothing Then
            m_ErrorMsg = t.bdy("La base de données Reflex doit être spécifiée.", 61766)
            Connexion_Admin_User_ReflexClient = False
            Exit Function
        End If

        If p_Nom_Base.Length = 0 Then
            m_ErrorMsg = t.bdy("La base de données Reflex doit être spécifiée.", 61766)
            Connexion_Admin_User_ReflexClient = False
            Exit Function
        End If

TraitementParametres:
        m_RowBase.type_moteur = ct.ENGINE_TYPE_CLIENT
        m_RowBase.datasourcename = m_SQLServer_Instance
        m_RowBase.databasename = p_Nom_Base
        m_RowBase.login = t.bdy("sa", 57881)
        m_RowBase.password = t.bdy("", 58226)

TraitementConnexion_User_ReflexClient:

        ' All of ReConnexion_Admin_User_ReflexClient's fallback retries apply to the credentials
        ' set above.
        Connexion_Admin_User_ReflexClient = ReConnexion_Admin_User_ReflexClient()

TraitementTerminer:

    End Function


#End Region

End Class
