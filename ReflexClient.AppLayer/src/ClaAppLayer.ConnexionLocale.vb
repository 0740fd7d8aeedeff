Imports CalreVo.Kernel
Imports ReflexClient.Common
Imports ReflexClient.DataLayer

Partial Public Class ClaAppLayer

#Region "Déclaration des variables"


    '----- Connexion
    Private Connexion_Base_Locale_OK As Boolean

    '----- Messages

#End Region

#Region "Connexion"

#Region "Base Locale"


    ''' <summary>
    ''' Runs the whole local startup in order: journal, connection with retries, identifiers,
    ''' Id_Base check and SQL Server version. It then loads preferences and settings, selects the
    ''' dossier, loads the sync configurations and creates the lock object. It returns True only
    ''' when every step is done; the version check is a separate call afterwards.
    ''' </summary>
    Public Function Connexion_Base_Locale() As Boolean

        Dim MaBase As DataLayer.claDataBaseClient = m_DataBase

        If MaBase IsNot Nothing Then
            MaBase.Terminate()
        End If

        Init_Info_Synchro_Agenda_Contact()

        ' These are reset first so that an early failure leaves them False. m_Proposer_MAJ_base is
        ' set again only by Controler_Version_Base_Locale.
        Connexion_Base_Locale_OK = False
        m_Base_ERP_Connectee = False
        m_ErrorMsg = ""
        m_Proposer_MAJ_base = False

        ' The journal is opened before Initialiser_Connexion because that method writes each
        ' failed attempt to it.
        Ouvrir_Fichier_Journal()

        m_DataBase = New DataLayer.claDataBaseClient
        ' oDataBase shares the new client with m_DataBase.
        oDataBase = m_DataBase

        ' The driver error is appended after " : ". The failed client is not terminated here.
        If Not Initialiser_Connexion() Then
            m_ErrorMsg = Loc.GetText(Asy.IdRes, "Connexion_Echec", "Impossible de se connecter à la base locale.")
            m_ErrorMsg &= " : " & m_DataBase.ErrorMsg
            Return False
        End If

        ' This stays True even when a later check below fails.
        Connexion_Base_Locale_OK = True

        If Not m_DataBase.Lire_Identifiants_Registre() Then
            m_ErrorMsg = Loc.GetText(Asy.IdRes, "Identifiants_Absents", "Impossible de lire les identifiants de connexion.")
            m_oBag.AddTrace(m_ErrorMsg, 1)
            m_DataBase.Terminate()
            Return False
        End If

        ' An unidentified base (-1) is always rejected on the local path.
        If m_DataBase.Id_Base = -1 Then
            m_ErrorMsg = Loc.GetText(Asy.IdRes, "Base_Inconnue", "La base de données n'est pas identifiée.")
            m_oBag.AddTrace(m_ErrorMsg, 1)
            m_DataBase.Terminate()
            Return False
        End If

        ' The result of this call is not checked.
        m_DataBase.Lire_Version_SQLServer()

        'Vérifier si un synchro agenda est entrain de s'exécuter en mode auto. Nettoyer au besoin
        Me.m_Pref_Serveur = New claAppPrefServeur()
        Me.m_Pref_Serveur.Charger_AutoSync_Preferences()

        Me.m_UserBaseSettings = New ReflexClient.Common.claUserBaseSettings()
        ' The settings must be loaded before Selectionner_Dossier, which may read
        ' Pref_Synchronisation_ERP from them.
        Me.m_UserBaseSettings.Load_File_Of_Base(m_RowBase.databasename)

        ' This also fills m_Liste_Cube_Serveur when consolidation is locked.
        ' Controler_Version_Base_Locale relies on that list, so it must run after this method.
        Selectionner_Dossier(m_RowBase.databasename)

        'Charger les préférences.
        Me.m_Config_Synchro_Agenda = New claAppConfigSynchroAgenda(Me)
        ' Each synchronisation configuration receives this instance and loads its preferences from
        ' the base.
        Me.m_Config_Synchro_Agenda.Charger_Preferences_Base()
        Me.m_Config_Synchro_Contacts = New claAppConfigSynchroContacts(Me)
        Me.m_Config_Synchro_Contacts.Charger_Preferences_Base()

        '-------- Dans un modèle multi-utilisateur, détecter et gérer les locks.
        Me.m_Lock = New claAppLockLocal(Me.m_oBag, Me.m_DataBase)

        Return True

    End Function

    ''' <summary>
    ''' Reads the versions straight from the registry, not from m_Version_Base. It checks the base
    ''' version first, then the cube version only when server cubes exist. On a mismatch it sets the
    ''' message, may propose an update, closes the connection and returns False. It needs a
    ''' connection already opened by Connexion_Base_Locale.
    ''' </summary>
    Public Function Controler_Version_Base_Locale() As Boolean

        Dim VersionBase_Cube As String = Nothing

        Dim VersionBase As String = m_DataBase.Registre.ReadKey("Version", "Base")

        '===================================================================
        '== CONTROLE DE LA VERSION
        '===================================================================
        If StringTools.Comparer_Versions(VersionBase, claDataBaseScripts.VersionBaseActuelle, 0) <> 0 Then

            ' A result of 1 proposes an update; any other non-zero result asks for a reinstall.
            If StringTools.Comparer_Versions(VersionBase, claDataBaseScripts.VersionBaseActuelle, 0) = 1 Then
                Me.m_ErrorMsg = Loc.GetText(Asy.IdRes, "T003309", "Version de base attendue {0}, version trouvée {1}.",
                    claDataBaseScripts.VersionBaseActuelle, VersionBase) &
                    vbCrLf & Loc.GetText(Asy.IdRes, "T004878", "Mise à jour de la base en cours...")
                Me.m_Proposer_MAJ_base = True
            Else
                Me.m_ErrorMsg = Loc.GetText(Asy.IdRes, "T003309", "Version de base attendue {0}, version trouvée {1}.",
                    claDataBaseScripts.VersionBaseActuelle, VersionBase) &
                    vbCrLf & Loc.GetText(Asy.IdRes, "T001470", "Réinstallez le produit")
            End If

            m_oBag.AddTrace(Me.m_ErrorMsg, 1)

            m_DataBase.Terminate()
            Return False
        End If

        '===================================================================
        '== CONTROLE DE LA VERSION CUBE
        '===================================================================
        If m_Liste_Cube_Serveur.Count > 0 Then

            '--- Connexion BASE CUBE si besoin
            VersionBase_Cube = m_DataBase.Registre.ReadKey("Cube", "Base")

            ' The cube versions are compared as plain strings, not through Comparer_Versions. A
            ' found value that sorts lower proposes an update, and one that sorts higher asks for
            ' a reinstall.
            If VersionBase_Cube <> claDataBaseScripts.VersionBaseCubeActuelle Then

                If VersionBase_Cube < claDataBaseScripts.VersionBaseCubeActuelle Then
                    Me.m_ErrorMsg = Loc.GetText(Asy.IdRes, "T003362", "Version de cube attendue {0}, version trouvée {1}.",
                        claDataBaseScripts.VersionBaseCubeActuelle, VersionBase_Cube) &
                        vbCrLf & Loc.GetText(Asy.IdRes, "T004878", "Mise à jour de la base en cours...")
                    Me.m_Proposer_MAJ_base = True
                Else
                    Me.m_ErrorMsg = Loc.GetText(Asy.IdRes, "T003362", "Version de cube attendue {0}, version trouvée {1}.",
                        claDataBaseScripts.VersionBaseCubeActuelle, VersionBase_Cube) &
                        vbCrLf & Loc.GetText(Asy.IdRes, "T001470", "Réinstallez le produit")
                End If

                m_oBag.AddTrace(Me.m_ErrorMsg, 1)

                m_DataBase.Terminate()
                Return False
            End If

        End If

        ' Patches are applied only when both checks passed and the engine type is "F"; their
        ' result is not checked.
        If m_RowBase.type_moteur = "F" Then
            'faire mise à jour si type cube et version base actuelle
            Me.m_DataBase.MiseAJourDataBase_Patches()
        End If

        Return True

    End Function

    ''' <summary>
    ''' Retries Initialize until it succeeds or the attempt limit is reached. Batch mode allows 20
    ''' attempts with a 60 s timeout and a 120 s pause; interactive mode allows 5 attempts with a 10
    ''' s timeout and a 5 s pause. Interactively, five failures therefore take about 5 × (10 + 5) =
    ''' 75 s.
    ''' </summary>
    Private Function Initialiser_Connexion() As Boolean

        Dim Nb_Max_Tentatives As Integer = 0
        Dim Delai_Attente As Integer = 0
        Dim Connecte As Boolean = False
        Dim Tentative As Integer = 0
        Dim Delai_Connexion As Integer
        Dim Msg As String

        If m_oBag.GlobalInfo.ModeBatch Then
            Delai_Connexion = 60
            Nb_Max_Tentatives = 20
            Delai_Attente = 120
        Else
            Delai_Connexion = 10
            Nb_Max_Tentatives = 5
            Delai_Attente = 5
        End If

        m_oBag.AddTrace(String.Format("Connexion au serveur {0}, base {1}, utilisateur {2}",
                                     m_RowBase.datasourcename, m_RowBase.databasename, m_RowBase.login), 1)

        ' Stops at the first success or once Tentative reaches Nb_Max_Tentatives. The counter is
        ' incremented before each attempt, so the messages read "1 sur 5" through "5 sur 5".
        Do Until Connecte OrElse Tentative >= Nb_Max_Tentatives

            Tentative += 1

            m_oBag.AddTrace(String.Format("Ouverture de la base {0}", m_RowBase.nom_base), 1)

            Connecte = m_DataBase.Initialize(m_RowBase, Delai_Connexion)

            If Not Connecte Then
                Msg = String.Format("Échec de connexion à la base {0} (tentative {1} sur {2})",
                                    m_RowBase.nom_base, Tentative, Nb_Max_Tentatives)
                f_Add_Msg_Journal(Msg)
                f_Add_Msg_Journal(m_DataBase.ErrorMsg)
                m_oBag.AddTrace(Msg, 1)
                m_oBag.AddTrace(m_DataBase.ErrorMsg, 1)
                ' The pause also runs after the last failed attempt, so an overall failure returns
                ' only after one more wait.
                System.Threading.Thread.Sleep(Delai_Attente * 1000)
            End If

        Loop

        If Connecte Then
            m_oBag.AddTrace("Connexion établie", 1)
        End If

        Return Connecte

    End Function

#End Region

#Region "Connexion ERP"

    ''' <summary>
    ''' Runs the full ERP connection and then always calls Terminer, so only the Boolean result and
    ''' m_ErrorMsg remain; the connection is closed either way.
    ''' </summary>
    Public Function Tester_connexion_ERP(ByVal p_row_BaseERP As Common.dsBase0.crmx_baseRow,
                                        Optional ByVal p_Declaration As Boolean = False,
                                        Optional ByVal p_Mode_Test As Boolean = False) As Boolean

        Init_Info_Synchro_Agenda_Contact()

        Dim b As Boolean = Connexion_Base_ERP(p_row_BaseERP, p_Declaration, p_Mode_Test)

        ' Runs whether the connection succeeded or failed, which also clears m_Base_ERP_Connectee.
        Terminer()

        Return b

    End Function

#End Region

#End Region

End Class
