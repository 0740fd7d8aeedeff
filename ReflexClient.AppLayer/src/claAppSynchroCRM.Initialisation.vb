Imports ReflexClient.Common
Imports ReflexClient.DataLayer
Imports CalreVo.Kernel

Partial Public Class claAppSynchroCRM
    Inherits claAppRoot



    ''' <summary>
    ''' Read from the server registry by Init_VerifierLockSynchronisation. CBool turns the stored
    ''' text into a Boolean and throws if the text cannot be converted.
    ''' </summary>
    Private _Verifier_Lock_Synchronisation As Boolean
    Private _Exclusivite_Zone_RefX_To_CRM As Boolean
    ''' <summary>
    ''' Set to True by Verifier_Cohérence_Base_En_Cours when the two registries name different
    ''' connected databases; nothing in this class part sets it back to False.
    ''' </summary>
    Private _Bases_Differentes As Boolean

    ''' <summary>
    ''' Counts refused calls to Poser_Lock_Synchronisation over the object's life; it is only ever
    ''' incremented.
    ''' </summary>
    Private _Nombre_De_Lock_Synchronisation As Integer
    ''' <summary>
    ''' Appended after "Fermé par" in the session report when a lock is refused outside batch mode;
    ''' it is read there but not assigned in this class part.
    ''' </summary>
    Private _Verification_Lock_Synchronisation As String

    ''' <summary>
    ''' Init_ListeTypeCubeCreationPossible appends one schema table per creation option enabled for
    ''' this base. It never creates the list, so the list must exist before that call.
    ''' </summary>
    Private _ListeSchTblCreationPossible As List(Of eSchemaTable)

    ' Clés de registre : celles de la connexion au serveur sont les clés cachées sous lesquelles
    ' ClaAppLayer.SauvegarderInfoBase les écrit ; les autres portent le nom que donnent les
    ' commentaires ci-dessous ; leurs valeurs par défaut ne sont pas dans le dépôt.
    Private Shared ReadOnly c_key_CRM_Server_Host As String = t.bdy("", 63388)
    Private Shared ReadOnly c_key_CRM_Server_DataBaseName As String = t.bdy("", 63575)
    ''' <summary>
    ''' Each c_SVR_ constant is the default passed to ReadKey or ReadBaseRegistry with the key
    ''' before it, so an absent key reads as that text.
    ''' </summary>
    Private Const c_key_CRM_Verifier_Lock_Synchronisation As String = "Verifier_Lock_Synchronisation"
    Private Const c_SVR_CRM_Verifier_Lock_Synchronisation As String = "False"
    Private Const c_key_CRM_Exclusivite_Zone_A_Sync As String = "Exclusivite_Zone_A_Sync"
    Private Const c_SVR_CRM_Exclusivite_Zone_A_Sync As String = "False"
    ''' <summary>
    ''' One default is shared by every per-cube key built by eTypeCubeExt, so a cube is exported
    ''' only when its own key holds a true value.
    ''' </summary>
    Private Const c_SVR_CRM_TypeCube_A_Exporter As String = "False"
    Private Const c_key_creation_possible_ent_imp As String = "CREATION_POSSIBLE_ENTREPRISE_IMPORTEE"
    Private Const c_key_creation_possible_ent_refx As String = "CREATION_POSSIBLE_ENTREPRISE_REFX"
    Private Const c_key_creation_possible_contact As String = "CREATION_POSSIBLE_CONTACT"
    Private Const c_key_creation_possible_contact_imp As String = "CREATION_POSSIBLE_CONTACT_IMPORTE"
    ''' <summary>
    ''' This is also the default for the three other creation keys, so each creation option stays
    ''' off unless it is set for the base.
    ''' </summary>
    Private Const c_SVR_CRM_Creation_Possible_Entreprise As String = "False"
    Private Const c_key_CRM_Type_Base_Connectee As String = "Type_Base_Connectee"
    Private Const c_SVR_CRM_Type_Base_Connectee As String = ""
    Private Const c_key_Version_Base As String = "DB_Version"
    Private Const c_SVR_Version_Base As String = ""
    ' Type de session, comme claDataMigration.f_Creation_Session_Administration_Serveur le note
    Private Const c_Type_Session_Administration As String = "Administration_Serveur"
    ''' <summary>
    ''' These resource ids and texts go to Loc.GetText in Verifier_Cohérence_Base_En_Cours; the
    ''' mismatch text takes the client and server database names as {0} and {1}.
    ''' </summary>
    Private Const c_idres_ConnexionBd As String = "ConnexionBd"
    Private Const c_idres_ReflexClient As String = "La base de données connectée [{0}] diffère de la base de données cible [{1}]"
    Private Const c_idres_synchro_crm As String = "synchro_crm"
    Private Const c_idres_Synchronisation_Impossible As String = "Synchronisation impossible"

    ' Clé de registre serveur d'un type de cube à exporter
    Private NotInheritable Class eTypeCubeExt
        ''' <summary>
        ''' Builds the per-cube key by appending the enum member's ToString name to a fixed prefix,
        ''' so renaming an eTypeCube member changes the key that is read.
        ''' </summary>
        Public Shared Function CRM_To_REFX_Key_TypeCube(ByVal p_TypeCube As eTypeCube) As String
            Return "TypeCube_A_Exporter_" & p_TypeCube.ToString()
        End Function
    End Class


    ''' <summary>
    ''' Fills the server connection parameters from the local registry and returns False with
    ''' _ErrorMsg set when the host or database name is missing. It opens nothing. The other Init_
    ''' and Verifier_ methods read m_oReflexDbServeur, so this must run before them.
    ''' </summary>
    Private Function Init_ConnexionBase_Serveur() As Boolean

        Init_ConnexionBase_Serveur = False

        ' Each call replaces any previous server object, even when the checks below then fail.
        m_oReflexDbServeur = New claDataBaseServeur


        With m_oReflexDbServeur

            .Srv_Host = m_oReflexDbClientLocale.Registre.ReadKey(c_key_CRM_Server_Host, "")

            ' The key is read with the same text it is compared with, so a missing key and a blank
            ' value both stop here.
            If .Srv_Host = "" Then

                _ErrorMsg = "ConnexionBd Serveur, Host non renseigné."

                Exit Function

            End If


            .Srv_DataBaseName = m_oReflexDbClientLocale.Registre.ReadKey(c_key_CRM_Server_DataBaseName, "")

            If .Srv_DataBaseName = "" Then

                _ErrorMsg = "ConnexionBd Serveur, DataBaseName non renseigné."

                Exit Function

            End If


            ' The credentials come from global values, not from the registry.
            .Srv_Login = g_ksDBL_ServeurReflex_Login

            .Srv_Password = g_ksDBL_ServeurReflex_Password


            ' The timeout is the SQL Server value held in the bag's global info.
            .Srv_Connection_TimeOut = _oBag.GlobalInfo.SQLServer_TimeOut_Server

        End With

        Init_ConnexionBase_Serveur = True

    End Function


    ''' <summary>
    ''' Both flags come from the server registry, not the local one, so m_oReflexDbServeur must
    ''' already be set up.
    ''' </summary>
    Private Sub Init_VerifierLockSynchronisation()

        ' KEY_VERIFIER_LOCK_SYNCHRONISATION = Verifier_Lock_Synchronisation
        ' Autoriser synchronisation ?
        Me._Verifier_Lock_Synchronisation = CBool(m_oReflexDbServeur.Registre.ReadKey(c_key_CRM_Verifier_Lock_Synchronisation, c_SVR_CRM_Verifier_Lock_Synchronisation))


        'KEY_EXCLUSIVITE_ZONE_A_SYNC = Exclusivite_Zone_A_Sync
        ' Seules les lignes du relevé SYNC_LIGNE sont synchronisées 
        Me._Exclusivite_Zone_RefX_To_CRM = CBool(m_oReflexDbServeur.Registre.ReadKey(c_key_CRM_Exclusivite_Zone_A_Sync, c_SVR_CRM_Exclusivite_Zone_A_Sync))

    End Sub


    ''' <summary>
    ''' Keeps, in licence order, each cube of m_Liste_Cube_Licence whose server key is true. Each
    ''' call replaces the old list with a fresh one.
    ''' </summary>
    Private Sub Init_ListeTypeCubeAExporter()

        m_Liste_Cube_Serveur = New List(Of eTypeCube)

        For Each eTypeCube_CRM_To_REFX In m_Liste_Cube_Licence

            Dim keyName As String = eTypeCubeExt.CRM_To_REFX_Key_TypeCube(eTypeCube_CRM_To_REFX)

            ' The text returned by ReadKey is used directly as the If condition, so the stored
            ' value must convert to a Boolean, such as "True" or "False".
            If m_oReflexDbServeur.Registre.ReadKey(keyName, c_SVR_CRM_TypeCube_A_Exporter) Then

                m_Liste_Cube_Serveur.Add(eTypeCube_CRM_To_REFX)

            End If

        Next

    End Sub


    ''' <summary>
    ''' Each option is read for the local base id, so two client bases can allow different
    ''' creations. Each enabled option appends one table, in the order imported company, Reflex
    ''' company, contact, imported contact. A second call appends duplicates.
    ''' </summary>
    Private Sub Init_ListeTypeCubeCreationPossible()

        'CREATION_POSSIBLE_ENTREPRISE_IMPORTEE
        '  Création possible d'entreprises qui sont importées 
        Dim CREATION_POSSIBLE_ENTREPRISE_IMPORTEE As Boolean = m_oReflexDbServeur.ReadBaseRegistry(m_oReflexDbClientLocale.Id_Base, c_key_creation_possible_ent_imp, c_SVR_CRM_Creation_Possible_Entreprise)

        If CREATION_POSSIBLE_ENTREPRISE_IMPORTEE Then

            _ListeSchTblCreationPossible.Add(eSchemaTable.ENT0_ORGANISME)

        End If


        'CREATION_POSSIBLE_ENTREPRISE_REFX
        '  Création possible d'entreprises qui ne proviennent pas de l'import Reflex --> Le CRM
        Dim _CREATION_POSSIBLE_ENTREPRISE_REFX As Boolean = m_oReflexDbServeur.ReadBaseRegistry(m_oReflexDbClientLocale.Id_Base, c_key_creation_possible_ent_refx, c_SVR_CRM_Creation_Possible_Entreprise)

        If _CREATION_POSSIBLE_ENTREPRISE_REFX Then

            _ListeSchTblCreationPossible.Add(eSchemaTable.REF_ENTITE)

        End If


        'CREATION_POSSIBLE_CONTACT
        '  Creation possible de contacts
        Dim _CREATION_POSSIBLE_CONTACT As Boolean = m_oReflexDbServeur.ReadBaseRegistry(m_oReflexDbClientLocale.Id_Base, c_key_creation_possible_contact, c_SVR_CRM_Creation_Possible_Entreprise)

        If _CREATION_POSSIBLE_CONTACT Then

            _ListeSchTblCreationPossible.Add(eSchemaTable.REF_INDIVIDU)

        End If


        'CREATION_POSSIBLE_CONTACT_IMPORTE
        '  Creation possible de contacts importés
        Dim _CREATION_POSSIBLE_CONTACT_IMPORTE As Boolean = m_oReflexDbServeur.ReadBaseRegistry(m_oReflexDbClientLocale.Id_Base, c_key_creation_possible_contact_imp, c_SVR_CRM_Creation_Possible_Entreprise)

        If _CREATION_POSSIBLE_CONTACT_IMPORTE Then

            _ListeSchTblCreationPossible.Add(eSchemaTable.REF0_CONTACT)

        End If

    End Sub


    ''' <summary>
    ''' Replaces m_ds_Env with a new dataset filled from the server, so rows loaded by an earlier
    ''' call are dropped.
    ''' </summary>
    Private Sub ChargerListeEnv()

        m_ds_Env = New dsEnv0

        Dim oDataEnv As New claDataEnv(m_oReflexDbServeur)

        oDataEnv.Fill_Liste_Env(m_ds_Env, True, True)

    End Sub


    ''' <summary>
    ''' Compares the connected-database type stored in the local registry with the one stored on the
    ''' server. A key missing on both sides reads as the same default and passes.
    ''' </summary>
    Private Function Verifier_Cohérence_Base_En_Cours() As Boolean
        Dim NOM_DE_BASE_CLIENT As String
        Dim NOM_DE_BASE_SERVEUR As String

        Verifier_Cohérence_Base_En_Cours = False


        NOM_DE_BASE_CLIENT = m_oReflexDbClientLocale.Registre.ReadKey(c_key_CRM_Type_Base_Connectee, c_SVR_CRM_Type_Base_Connectee)

        NOM_DE_BASE_SERVEUR = m_oReflexDbServeur.Registre.ReadKey(c_key_CRM_Type_Base_Connectee, c_SVR_CRM_Type_Base_Connectee)


        ' On a mismatch the flag is set and False is returned; Valider_Reparation then counts one
        ' error and copies _ErrorMsg into the report.
        If NOM_DE_BASE_CLIENT <> NOM_DE_BASE_SERVEUR Then

            _Bases_Differentes = True

            _ErrorMsg += Environment.NewLine + Loc.GetText(Asy.IdRes, c_idres_ConnexionBd, c_idres_ReflexClient, NOM_DE_BASE_CLIENT, NOM_DE_BASE_SERVEUR)
            'La base de données connectée [{0}] diffère de la base de données cible [{1}]

            _ErrorMsg = Loc.GetText(Asy.IdRes, c_idres_synchro_crm, c_idres_Synchronisation_Impossible)

            Return False

        End If


        Verifier_Cohérence_Base_En_Cours = True

    End Function


    ' KEY_VERSION_BASE (Verifier que la version de la base serveur est correcte)
    Private Function Verifier_Cohérence_Version() As Boolean
        Dim _VersionBase_Serveur As String

        ' Only a comparison result of 0 against claDataBaseScripts.VersionBaseActuelle passes; any
        ' other result returns False.
        _VersionBase_Serveur = m_oReflexDbServeur.Registre.ReadKey(c_key_Version_Base, c_SVR_Version_Base)

        ' VersionBaseActuelle de claDataBaseScripts 
        Return (StringTools.Comparer_Versions(_VersionBase_Serveur, claDataBaseScripts.VersionBaseActuelle, 0) = 0)

    End Function


    Private Function Get_Sessions_Précédentes() As Boolean

        Get_Sessions_Précédentes = False


        ' CShort throws an overflow error if the local base id lies outside the Short range; on a
        ' False result the server's message is prefixed and False is returned.
        If Not m_oReflexDbServeur.Get_Sessions_Precedentes(CShort(m_oReflexDbClientLocale.Id_Base)) Then

            _ErrorMsg = "Recherche de sessions précédentes sur le serveur " + m_oReflexDbServeur.ErrorMsg

            Exit Function

        End If


        Return True

    End Function


    ''' <summary>
    ''' Returns True when the client has changes waiting, when either session id is 0, or when the
    ''' server's last update session is later than the previous session. For example, previous 12
    ''' and last update 15 give True, while previous 15 and last update 12 give False.
    ''' </summary>
    Private Function Verifier_Modifications_Non_Récupérées() As Boolean
        Dim Resultat_Modif_REFX As Boolean

        Verifier_Modifications_Non_Récupérées = False


        'Recherche de modifications non récupérées
        Resultat_Modif_REFX = m_oDataSynchroCRM.Existe_Modifs_Attente_Client()

        If Resultat_Modif_REFX Then

            Return True

        End If


        'Aucune session précédente ou aucune mise à jour serveur
        If m_oReflexDbServeur.Id_Session_Precedente = 0 OrElse m_oReflexDbServeur.Id_Session_Derniere_Maj_Serveur = 0 Then

            Return True

        End If


        Return (m_oReflexDbServeur.Id_Session_Derniere_Maj_Serveur > m_oReflexDbServeur.Id_Session_Precedente)

    End Function


    Public Function Poser_Lock_Synchronisation() As Boolean

        ' Each call creates a new lock object, so Supprimer_Lock_Synchronisation later releases
        ' through the latest one only.
        m_oLockServeur = New claAppLockServeur(_oBag, m_oReflexDbServeur)


        Poser_Lock_Synchronisation = m_oLockServeur.Poser_Lock_Synchronisation_Serveur(m_Origine_Session, m_oReflexDbClientLocale.Id_Base)

        ' A refusal is recorded by the flag and the counter, and the lock's message goes into both
        ' _ErrorMsg and the session report.
        If Not Poser_Lock_Synchronisation Then

            m_Flag_Verrou_Serveur_deja_pose = True

            Me._Nombre_De_Lock_Synchronisation += 1

            _ErrorMsg = m_oLockServeur.ErrorMsg

            m_CompteRendu_Session = m_oLockServeur.ErrorMsg + vbCrLf + "Fermé par"

            ' In batch mode the report stops at "Fermé par"; otherwise
            ' _Verification_Lock_Synchronisation is appended.
            If Not _oBag.GlobalInfo.ModeBatch Then

                m_CompteRendu_Session += _Verification_Lock_Synchronisation

            End If

            Return False

        End If

        Return True

    End Function


    ''' <summary>
    ''' Uses the object created by Poser_Lock_Synchronisation, so calling this before any lock
    ''' attempt dereferences Nothing.
    ''' </summary>
    Public Sub Supprimer_Lock_Synchronisation()

        '.. Supprimer Lock_Synchronisation sur le serveur 
        m_oLockServeur.Supprimer_Lock_Synchronisation_Serveur()


    End Sub


    ''' <summary>
    ''' Records a closed administration session on the server: it resets the session state, takes
    ''' the next session id, builds one row and writes it. Any failure puts the message into both
    ''' _ErrorMsg and the report and returns False.
    ''' </summary>
    Public Function Creation_Session_Administration_Serveur(Optional ByVal p_Message As String = "") As Boolean
        Dim oRowSession As dsSession0.crmx_sessionRow


        InitSession("")

        Me.m_Origine_Session = c_Type_Session_Administration


        ' A null, empty or blank message is replaced by the default text.
        If String.IsNullOrWhiteSpace(p_Message) Then

            p_Message = "Session d'administration"

        End If


        'Sélectionner le prochain identifiant de session disponible
        If Not m_oReflexDbServeur.Get_Next_Id_Session() Then

            _ErrorMsg = m_oReflexDbServeur.ErrorMsg
            'Init_Sessions: Erreur récupération du prochain id. d'export.

            m_CompteRendu_Session = _ErrorMsg

            Return False

        End If


        'Créer une nouvelle session d'export
        m_ds_Session = New dsSession0

        ' The row takes the id obtained just above, so Get_Next_Id_Session must succeed before
        ' this step.
        oRowSession = m_ds_Session.crmx_session.Newcrmx_sessionRow


        ' The base id is set to -1 and the user id to 0 rather than to the current base and user.
        With oRowSession

            '.. Identifiant de session 
            .id_session = m_oReflexDbServeur.Id_Session

            'Identifiant de la base
            .id_base = CShort(-1)

            'Id.User Reflex
            .id_user = CShort(0)


            '---------------------------------------------------------------------
            '--- Paramétrage de session -------
            '---------------------------------------------------------------------

            .type_session = m_Origine_Session

            ' The row is already closed when created: marked finished, with zero duration and an
            ' end date equal to its start date.
            .session_terminee = True

            .date_debut = m_oReflexDbServeur.Get_Date_Actuelle_Base()

            .date_fin = .date_debut

            'Compte système
            .user_windows = Environment.UserName

            .duree = 0

            .nb_modifs_in = 0

            .nb_modifs_out = 0

            .message = p_Message

            .nb_erreurs = 0

            .message_erreur = ""

        End With


        ' The row goes into the dataset before the update call, which receives the whole dataset.
        m_ds_Session.crmx_session.Addcrmx_sessionRow(oRowSession)


        'Créer une nouvelle session sur le serveur
        If Not m_oReflexDbServeur.Update_Detail_Session(m_ds_Session) Then

            _ErrorMsg = m_oReflexDbServeur.ErrorMsg

            m_CompteRendu_Session = _ErrorMsg

            Return False

        End If


        Creation_Session_Administration_Serveur = True


    End Function


End Class
