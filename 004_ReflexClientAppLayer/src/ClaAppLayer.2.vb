Imports CalreVo.Kernel
Imports ReflexClient.Common
Imports ReflexClient.DataLayer

Partial Public Class ClaAppLayer

#Region "Déclaration des variables"

    Private Param As Common.claBag
    Private DBtemp As DataLayer.claDataBaseClient
    Private row_BaseERP As Common.dsBase0.crmx_baseRow
    Private AppLock As claAppLockLocal
    Private PrefServeur As claAppPrefServeur
    Private AppSynchroAgenda As claAppConfigSynchroAgenda
    Private AppSynchroContact As claAppConfigSynchroContacts
    Private mySettings As ReflexClient.Common.claUserBaseSettings
    Private List_Cube_Disponible As List(Of eTypeCube)

    '----- Connexion
    Private Connexion_Base_Locale_OK As Boolean
    Private Connexion_ERP_OK As Boolean

    '----- Messages
    Private Last_Message As String
    Private Maj_Base As Boolean

#End Region

#Region "Connexion"

#Region "Base Locale"


    Public Function Connexion_Base_Locale() As Boolean

        Dim MaBase As DataLayer.claDataBaseClient = DBtemp

        If MaBase IsNot Nothing Then
            MaBase.Terminate()
        End If

        Tout_Initialiser()

        Connexion_Base_Locale_OK = False
        Connexion_ERP_OK = False
        m_ErrorMsg = ""
        Maj_Base = False

        Ouvrir_Fichier_Journal()

        DBtemp = New DataLayer.claDataBaseClient
        Globales.BaseClient = DBtemp

        If Not Initialiser_Connexion() Then
            Last_Message = Globales.Traduction.GetText(Asy.IdRes, "Connexion_Echec", "Impossible de se connecter à la base locale.")
            Last_Message &= " : " & DBtemp.ErrorMsg
            Return False
        End If

        Connexion_Base_Locale_OK = True

        If Not DBtemp.Lire_Identifiants_Registre() Then
            Last_Message = Globales.Traduction.GetText(Asy.IdRes, "Identifiants_Absents", "Impossible de lire les identifiants de connexion.")
            Param.AddTrace(Last_Message, eMultiTrace.eMonoTrace.eCritique)
            DBtemp.Terminate()
            Return False
        End If

        If DBtemp.Id_Base = -1 Then
            Last_Message = Globales.Traduction.GetText(Asy.IdRes, "Base_Inconnue", "La base de données n'est pas identifiée.")
            Param.AddTrace(Last_Message, eMultiTrace.eMonoTrace.eCritique)
            DBtemp.Terminate()
            Return False
        End If

        DBtemp.Lire_Version_SQLServer()

        'Vérifier si un synchro agenda est entrain de s'exécuter en mode auto. Nettoyer au besoin
        Me.PrefServeur = New claAppPrefServeur()
        Me.PrefServeur.Charger_AutoSync_Preferences()

        Me.mySettings = New ReflexClient.Common.claUserBaseSettings()
        Me.mySettings.Load_File_Of_Base(row_BaseERP.databasename)

        Charger_Infos_Base(row_BaseERP.databasename)

        'Charger les préférences.
        Me.AppSynchroAgenda = New claAppConfigSynchroAgenda(Me)
        Me.AppSynchroAgenda.Charger_Preferences_Base()
        Me.AppSynchroContact = New claAppConfigSynchroContacts(Me)
        Me.AppSynchroContact.Charger_Preferences_Base()

        '-------- Dans un modèle multi-utilisateur, détecter et gérer les locks.
        Me.AppLock = New claAppLockLocal(Me.Param, Me.DBtemp)

        Return True

    End Function

    Public Function Controler_Version_Base_Locale() As Boolean

        Dim VersionBase_Cube As String = Nothing

        Dim VersionBase As String = DBtemp.Registre.ReadKey("Version", "Base")

        '===================================================================
        '== CONTROLE DE LA VERSION
        '===================================================================
        If StringTools.Comparer_Versions(VersionBase, claDataBaseScripts.VersionBaseActuelle, 0) <> 0 Then

            If StringTools.Comparer_Versions(VersionBase, claDataBaseScripts.VersionBaseActuelle, 0) = 1 Then
                Me.Last_Message = Globales.Traduction.GetText(Asy.IdRes, "T003309", "Version de base attendue {0}, version trouvée {1}.",
                    claDataBaseScripts.VersionBaseActuelle, VersionBase) &
                    vbCrLf & Globales.Traduction.GetText(Asy.IdRes, "T004878", "Mise à jour de la base en cours...")
                Me.Maj_Base = True
            Else
                Me.Last_Message = Globales.Traduction.GetText(Asy.IdRes, "T003309", "Version de base attendue {0}, version trouvée {1}.",
                    claDataBaseScripts.VersionBaseActuelle, VersionBase) &
                    vbCrLf & Globales.Traduction.GetText(Asy.IdRes, "T001470", "Réinstallez le produit")
            End If

            Param.AddTrace(Me.Last_Message, eMultiTrace.eMonoTrace.eCritique)

            DBtemp.Terminate()
            Return False
        End If

        '===================================================================
        '== CONTROLE DE LA VERSION CUBE
        '===================================================================
        If List_Cube_Disponible.Count > 0 Then

            '--- Connexion BASE CUBE si besoin
            VersionBase_Cube = DBtemp.Registre.ReadKey("Cube", "Base")

            If VersionBase_Cube <> claDataBaseScripts.VersionBaseCubeActuelle Then

                If VersionBase_Cube < claDataBaseScripts.VersionBaseCubeActuelle Then
                    Me.Last_Message = Globales.Traduction.GetText(Asy.IdRes, "T003362", "Version de cube attendue {0}, version trouvée {1}.",
                        claDataBaseScripts.VersionBaseCubeActuelle, VersionBase_Cube) &
                        vbCrLf & Globales.Traduction.GetText(Asy.IdRes, "T004878", "Mise à jour de la base en cours...")
                    Me.Maj_Base = True
                Else
                    Me.Last_Message = Globales.Traduction.GetText(Asy.IdRes, "T003362", "Version de cube attendue {0}, version trouvée {1}.",
                        claDataBaseScripts.VersionBaseCubeActuelle, VersionBase_Cube) &
                        vbCrLf & Globales.Traduction.GetText(Asy.IdRes, "T001470", "Réinstallez le produit")
                End If

                Param.AddTrace(Me.Last_Message, eMultiTrace.eMonoTrace.eCritique)

                DBtemp.Terminate()
                Return False
            End If

        End If

        If row_BaseERP.type_moteur = "F" Then
            'faire mise à jour si type cube et version base actuelle
            Me.DBtemp.MiseAJourDataBase_Patches()
        End If

        Return True

    End Function

    Private Function Initialiser_Connexion() As Boolean

        Dim Nb_Max_Tentatives As Integer = 0
        Dim Delai_Attente As Integer = 0
        Dim Connecte As Boolean = False
        Dim Tentative As Integer = 0
        Dim Delai_Connexion As Integer
        Dim Msg As String

        If Param.GlobalInfo.ModeBatch Then
            Delai_Connexion = 60
            Nb_Max_Tentatives = 20
            Delai_Attente = 120
        Else
            Delai_Connexion = 10
            Nb_Max_Tentatives = 5
            Delai_Attente = 5
        End If

        Param.AddTrace(String.Format("Connexion au serveur {0}, base {1}, utilisateur {2}",
                                     row_BaseERP.datasourcename, row_BaseERP.databasename, row_BaseERP.login),
                       eMultiTrace.eMonoTrace.eCritique)

        Do Until Connecte OrElse Tentative >= Nb_Max_Tentatives

            Tentative += 1

            Param.AddTrace(String.Format("Ouverture de la base {0}", row_BaseERP.nom_base), eMultiTrace.eMonoTrace.eCritique)

            Connecte = DBtemp.Initialize(row_BaseERP, Delai_Connexion)

            If Not Connecte Then
                Msg = String.Format("Échec de connexion à la base {0} (tentative {1} sur {2})",
                                    row_BaseERP.nom_base, Tentative, Nb_Max_Tentatives)
                f_Add_Msg_Journal(Msg)
                f_Add_Msg_Journal(DBtemp.ErrorMsg)
                Param.AddTrace(Msg, eMultiTrace.eMonoTrace.eCritique)
                Param.AddTrace(DBtemp.ErrorMsg, eMultiTrace.eMonoTrace.eCritique)
                System.Threading.Thread.Sleep(Delai_Attente * 1000)
            End If

        Loop

        If Connecte Then
            Param.AddTrace("Connexion établie", eMultiTrace.eMonoTrace.eCritique)
        End If

        Return Connecte

    End Function

#End Region

#Region "Connexion ERP"

    Public Function Tester_connexion_ERP(ByVal p_row_BaseERP As Common.dsBase0.crmx_baseRow,
                                        Optional ByVal p_Declaration As Boolean = False,
                                        Optional ByVal p_Mode_Test As Boolean = False) As Boolean

        Tout_Initialiser()

        Dim b As Boolean = Connexion_Base_ERP(p_row_BaseERP, p_Declaration, p_Mode_Test)

        Terminer()

        Return b

    End Function

#End Region

#End Region

End Class
