Imports CalreVo.Kernel
Imports ReflexClient.Common
Imports ReflexClient.DataLayer
Imports ReflexClient

Partial Public Class ClaAppLayer

#Region "DONNEES"

    Private _Bag As claBag
    Private _Db As claDataBaseClient

    Private _rowBaseERP As dsBase0.crmx_baseRow

    'Variables contenant la version de la base actuelle, composee de Version_Maitre.Version_Suivi.Version_Intercalaire, et la version attendue par le programme
    Private _Version_Base_Actuelle As String
    Private _Params_User As claUserBaseSettings
    Private _NomBaseReflex As String

    Private _Ok As Boolean
    Private _DBActive As Boolean
    Private _Type_Client_Actuel As String
    Private _ErrorMsg_Version As String
    Private _ErrorMsg_Action As String
#End Region

#Region "REFLEX - Connexion / Deconnexion"

    Public Function Connexion_Base_ERP(p_row_BaseERP As dsBase0.crmx_baseRow, Optional p_Declaration As Boolean = False, Optional p_Mode_test As Boolean = False) As Boolean

        Dim NomBaseReflex As String = ""

TraitementEnregistrement:
        If _Db Is Nothing = False Then
            _Db.Terminate()
        End If

        Reinitialiser_Erreurs()

TraitementSortie:
        Me._Ok = False
        Me._DBActive = False
        Me._Type_Client_Actuel = ""

TraitementInitialisation:

        Dim Timeout As Integer
        If _Bag.GlobalInfo.ModeBatch = True Then
            Timeout = 60
        Else
            Timeout = 10
        End If

        _Db = New claDataBaseClient

        _Bag.AddTrace(String.Format(t.bdy("Connexion sur la source ""{0}""  -  Base ""{1}""  -  Login ""{2}"".", 63664), p_row_BaseERP.datasourcename, p_row_BaseERP.databasename, p_row_BaseERP.login), 1)

        If Not _Db.Initialize(p_row_BaseERP, Timeout) Then

            _ErrorMsg_Version = j.aao.GetText(Asy.IdRes, t.bdy("Connexion à votre base.", 59992), t.bdy("Une erreur s'est produite lors de la connexion à la base de données.", 62508))
            _Bag.AddTrace(String.Format(t.bdy("Connexion impossible : {0}", 60770), _Db.ErrorMsg), 1)
            If p_Mode_test Then
                Dim strErr As String = _Db.ErrorMsg

                If p_row_BaseERP.type_moteur = t.bdy("Oracle", 58141) Then
                    Dim strOracleVersion As String = (New claOracleInfo).Controler_Installation(p_row_BaseERP.drivername)
                    If Not String.IsNullOrWhiteSpace(strOracleVersion) Then
                        _ErrorMsg_Version &= t.bdy(vbCrLf, 62951) & strOracleVersion
                    End If
                End If

                _ErrorMsg_Version &= t.bdy(vbCrLf, 62951) & strErr

            End If
GereErreur:
            Return False
        End If

TraitementConnexion:

        _DBActive = True
        _Type_Client_Actuel = p_row_BaseERP.type_client

TraitementProprietes_et_Parametres:

        _Bag.AddTrace(t.bdy("Lecture des paramètres du client...", 57551), 1)
        If Not _Db.Lire_Identifiants_Registre() Then

            _ErrorMsg_Version = j.aao.GetText(Asy.IdRes, t.bdy("Lecture des paramètres de votre base.", 63156), t.bdy("Une erreur s'est produite lors de la lecture des paramètres de la base de données.", 61213))
            _Bag.AddTrace(_ErrorMsg_Version, 1)

            If p_Mode_test Then
                _ErrorMsg_Version &= t.bdy(vbCrLf, 62951) & _Db.ErrorMsg
            End If

            _Db.Terminate()
            Return False
        End If

TraitementParametres:

        If p_Declaration Then
            If _Db.Id_Base <> -1 Then
                _ErrorMsg_Version = j.aao.GetText(Asy.IdRes, t.bdy("Connexion à votre base n°{0}.", 57921), t.bdy("Base de données liée contenant une base du sous-système et une base ERP.", 63007), _Db.Id_Base)
                _ErrorMsg_Version &= t.bdy("", 57372) & j.aao.GetText(Asy.IdRes, t.bdy("", 57948), t.bdy("", 59473))
                _Bag.AddTrace(_ErrorMsg_Version, 1)
                _Db.Terminate()
                Return False
            End If
        Else
            If _Db.Id_Base = -1 Then
                _ErrorMsg_Version = j.aao.GetText(Asy.IdRes, t.bdy("", 62774), t.bdy("", 61226))
                _Bag.AddTrace(_ErrorMsg_Version, 1)
                _Db.Terminate()
                Return False
            End If
        End If

TraitementInitParamsUtilisateur:
        _Params_User = New claUserBaseSettings

TraitementDetectionVersion:
        Lire_Version_Base(p_row_BaseERP.databasename)

TraitementVerificationBaseVersion:
        If StringTools.Comparer_Versions(_Version_Base_Actuelle, claDataBaseScripts.VersionBaseActuelle, 0) <> 0 Then

            If StringTools.Comparer_Versions(_Version_Base_Actuelle, claDataBaseScripts.VersionBaseActuelle, 0) = 1 Then
                _ErrorMsg_Version = j.aao.GetText(Asy.IdRes, t.bdy("", 58445), t.bdy("", 59062), claDataBaseScripts.VersionBaseActuelle, _Version_Base_Actuelle) & t.bdy("", 63395) & j.aao.GetText(Asy.IdRes, t.bdy("", 62562), t.bdy("", 57750)) & t.bdy("", 63395) & j.aao.GetText(Asy.IdRes, t.bdy("", 63248), t.bdy("", 59996))
            Else
                _ErrorMsg_Version = j.aao.GetText(Asy.IdRes, t.bdy("", 58445), t.bdy("", 59062), claDataBaseScripts.VersionBaseActuelle, _Version_Base_Actuelle) & t.bdy("", 63395) & j.aao.GetText(Asy.IdRes, t.bdy("", 62562), t.bdy("", 57750)) & t.bdy("", 63395) & j.aao.GetText(Asy.IdRes, t.bdy("", 63396), t.bdy("", 58224))
            End If
            _ErrorMsg_Action = j.aao.GetText(Asy.IdRes, t.bdy("", 62562), t.bdy("", 57750))

            _Bag.AddTrace(_ErrorMsg_Version, 1)
            _Db.Terminate()
            Return False
        End If

TraitementDBMaitreEnCours:
        Return True

    End Function

    Public Sub Terminer()

        If Not _Db Is Nothing Then _Db.Terminate()
        _Ok = False
        _DBActive = False
        _Type_Client_Actuel = ""

    End Sub

#End Region

#Region "REFLEX - Parametres (Connexion Admin de base)"

    '    Execute la connexion de base avec l'admin
    Public Function Connexion_Admin_User_ReflexClient(p_Nom_Base As String) As Boolean

        Reinitialiser_Erreurs()

TraitementVerificationDataSourceExists:

        If p_Nom_Base Is Nothing Then
            _ErrorMsg_Version = t.bdy("La base de données Reflex doit être spécifiée.", 61766)
            Connexion_Admin_User_ReflexClient = False
            Exit Function
        End If

        If p_Nom_Base.Length = 0 Then
            _ErrorMsg_Version = t.bdy("La base de données Reflex doit être spécifiée.", 61766)
            Connexion_Admin_User_ReflexClient = False
            Exit Function
        End If

TraitementParametres:
        _rowBaseERP.type_moteur = t.bdy("SQLServer", 62984)
        _rowBaseERP.datasourcename = _NomBaseReflex
        _rowBaseERP.databasename = p_Nom_Base
        _rowBaseERP.login = t.bdy("sa", 57881)
        _rowBaseERP.password = t.bdy("", 58226)

TraitementConnexion_User_ReflexClient:

        Connexion_Admin_User_ReflexClient = ReConnexion_Admin_User_ReflexClient()

TraitementTerminer:

    End Function


#End Region

End Class
