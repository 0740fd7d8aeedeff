' Pushes a DataSet of client contacts into an external contact source, either Google Contacts or a
' local Outlook store behind ISourceSyncContact, and records each step in a claJournal. A session
' runs in a fixed order. Debuter_Synchro_Contact starts the journal, validates the configuration,
' connects the source and makes the configured contact group current. Effectuer_Synchro_Contact
' then deletes, creates and updates contacts, and Terminer_Synchro_Contact computes the duration
' and releases the source and the journal. m_oJournal and m_oSourceSync are set during the first
' call and used by all later helpers, so the calls must come in that order. Each row's UID_SYNC
' column holds the Id of its contact in the source, and empty means the row has not been pushed
' yet.
Imports ReflexClient.Common
Imports ReflexClient.DataLayer
Imports CalreVo.Sync.General
Imports CalreVo.Sync
Imports CalreVo.Kernel


Partial Public Class claAppSynchroContact
    Inherits claAppRoot

    ''' <summary>
    ''' Gives access to the synchronisation configuration and the client base name. The constructor
    ''' also caches the same configuration in m_oConfig, and the code reads the configuration
    ''' through both.
    ''' </summary>
    Private m_oBaseCliente As ClaAppLayer
    ''' <summary>
    ''' Set only when VerifierConfig manages to initialise the source, and cleared by
    ''' Terminer_Synchro_Contact. Every source helper dereferences it, so each of them needs a
    ''' successful Debuter_Synchro_Contact first.
    ''' </summary>
    Private m_oSourceSync As ISourceSyncContact
    ''' <summary>
    ''' Writes results back to the client database. It stores UID_SYNC after a creation, records the
    ''' sync after an update and resets the UID after a deletion.
    ''' </summary>
    Private m_oDataContact As claDataContact
    Private m_oConfig As claAppConfigSynchroContacts

    ''' <summary>
    ''' Only the four-argument constructor fills this field. With the two-argument constructor it
    ''' stays Nothing, VerifierDataSet rejects it and Effectuer_Synchro_Contact returns False. Only
    ''' Tables(0) is ever read.
    ''' </summary>
    Private m_dsContacts As DataSet
    Private m_nomListe As String
    Private m_nomSource As String

    ''' <summary>
    ''' True whenever Debuter_Synchro_Contact returns False, because each failing branch there sets
    ''' it. InitialiserJournal clears it at the start of each session.
    ''' </summary>
    Private m_echecConnexion As Boolean = False

    Private m_oJournal As claJournal
    ''' <summary>
    ''' Text shown to the user. AjouterInfo_Journal appends a line to it, whereas the group and
    ''' contact-list helpers replace it entirely with their own failure message.
    ''' </summary>
    Private m_compteRendu As String
    ''' <summary>
    ''' Set by InitialiserJournal. Terminer_Synchro_Contact subtracts it from the current time to
    ''' build m_dureeSession.
    ''' </summary>
    Private m_debutSession As DateTime
    Private m_dureeSession As String

    ' Journal
    Private Const LONGUEUR_MAX_ID As Integer = 2000
    Private Const PREFIXE_ALERTE As String = "******[!] "
    Private Const INDENTATION As String = "      "

    ' Compteurs de session
    Private m_nbCrees As Integer
    ''' <summary>
    ''' Per-session counters. They are incremented only by AjouterContact_Source,
    ''' ModifierContact_Source and SupprimerContact_Source on success. Recreations also go through
    ''' AjouterContact_Source, so they are counted as creations.
    ''' </summary>
    Private m_nbModifies As Integer
    Private m_nbSupprimes As Integer

    ' --------------------------------------------------
    ' Constructeur
    ' --------------------------------------------------
    ''' <summary>
    ''' Source de données pour lecture contacts
    ''' </summary>
    ''' <param name="p_oBag"></param>
    ''' <param name="p_oBaseCliente"></param>
    ''' <param name="p_dsContactsListParam">
    ''' Table = liste de contacts
    ''' Dataview = liste des clés
    ''' </param>
    ''' <param name="p_nomListParam">Nom de l'objet (à renseigner dans journal)</param>
    Public Sub New(p_oBag As claBag, p_oBaseCliente As ClaAppLayer, ByRef p_dsContactsListParam As DataSet, p_nomListParam As String)
        ' Runs the two-argument constructor first, so the configuration, data layer and source
        ' name are ready before the dataset and list name are stored.
        Me.New(p_oBag, p_oBaseCliente)
        ' The field keeps the caller's DataSet instance itself. Changes the caller makes to it
        ' afterwards are therefore seen by Effectuer_Synchro_Contact.
        m_dsContacts = p_dsContactsListParam
        m_nomListe = p_nomListParam
    End Sub
    ''' <summary>
    ''' Source de données pour enregistrement contacts
    ''' </summary>
    ''' <param name="p_oBag"></param>
    ''' <param name="p_oBaseCliente"></param>
    Public Sub New(p_oBag As claBag, p_oBaseCliente As ClaAppLayer)
        MyBase.New(p_oBag)
        m_oBaseCliente = p_oBaseCliente
        m_oConfig = m_oBaseCliente.Config_Synchro_Contacts
        m_oDataContact = New claDataContact(_Id_env, _oBag.UserInfo, oDataBase)
        m_dureeSession = ""
        m_compteRendu = ""
        ' The source name written throughout the journal is the enum member name of the configured
        ' source, for example OUTLOOK_LOCAL.
        m_nomSource = m_oConfig.Source.ToString
        Call f_Raz_indicateurs()
    End Sub

    ' -------------------------------------------------------
    ' Initialiser le journal
    ' -------------------------------------------------------
    Private Sub InitialiserJournal(p_ModeSynchro As eModeSynchro)
        Dim nomJournal As String

        Call f_Raz_indicateurs()
        m_echecConnexion = False
        m_compteRendu = ""
        ' Starting time for the duration computed in Terminer_Synchro_Contact. It is reset on
        ' every call, so the duration covers one session only.
        m_debutSession = Now()
        m_dureeSession = 0

        ' Drops the first 14 characters, the length of Reflex_Client_, so a base named
        ' Reflex_Client_Paris gives the journal name "Base Paris - ". A base name shorter than 14
        ' characters makes Substring throw before any journal exists.
        nomJournal = "Base " & m_oBaseCliente.Nom_BaseClient.Substring("Reflex_Client_".Length) & " - "
        m_oJournal = New claJournal(nomJournal, True)

        ' Purger Journal
        m_oJournal.PurgerJournal(5000)

        ' An 80-dash separator line marks the start of each session in the journal.
        m_oJournal.AjouterInfo(New String("-"c, 80))
        m_oJournal.AjouterInfo("Début de synchronisation " & claGlobalInfo.Version_Produit & " pour le client " & m_nomSource & " - " & CalreVo.Wpf.EnumHelper.GetDescription(p_ModeSynchro))
        m_oJournal.AjouterInfo("Utilisateur : " + _oBag.UserInfo.Nom_Prenom + " / " & _oBag.UserInfo.Id_User)

        ' Première synchronisation
        If m_oBaseCliente.Config_Synchro_Contacts.Est_Premiere Then
            m_oJournal.AjouterInfo("")
            m_oJournal.AjouterInfo("Première synchronisation des contacts.")
            m_oJournal.AjouterInfo("")
        End If
    End Sub
    ''' <summary>
    ''' Renvoie indicateur si connexion a échoué
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property Retour_Echec_Connexion As Boolean
        Get
            ' Read after Debuter_Synchro_Contact to distinguish a failed start from a successful
            ' one.
            Return m_echecConnexion
        End Get
    End Property

    ''' <summary>
    ''' Renvoie le compte rendu de session de synchronisation
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property CompteRendu_Session As String
        Get
            Return m_compteRendu
        End Get
    End Property
    ''' <summary>
    ''' Renvoie la durée de la session de synchronisation
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property Duree_Session As String
        Get
            ' Filled in hh:mm:ss form by Terminer_Synchro_Contact.
            Return m_dureeSession
        End Get
    End Property
    ''' <summary>
    ''' Renvoie la liste de colonnes obligatoires dans le dataset du document.
    ''' </summary>
    ''' <returns></returns>
    Public Shared ReadOnly Property ColsObligatoiresDsContact As String()
        Get
            ' Returns the same array instance that VerifierDataSet checks, so callers building the
            ' DataSet can read the expected column names from it.
            Return s_colsObligatoires
        End Get
    End Property


    ''' <summary>
    ''' Ouvrir la connexion avec la source de synchronisation des contacts
    ''' </summary>
    ''' <param name="p_ModeSynchro"></param>
    ''' <returns></returns>
    Public Function Debuter_Synchro_Contact(p_ModeSynchro As eModeSynchro) As Boolean
        Call _oBag.AddTraceIn("claAppSynchroContact.Debuter_Synchro_Contact")

        ' The result stays False on each path that sets m_echecConnexion. A False result therefore
        ' always comes with Retour_Echec_Connexion True.
        Debuter_Synchro_Contact = False

        ' The journal must exist before VerifierConfig runs, because VerifierConfig writes to it
        ' through AjouterInfo_Journal.
        Call InitialiserJournal(p_ModeSynchro)

        ' Vérif config opérationnelle
        If Not VerifierConfig() Then
            m_echecConnexion = True
            Call _oBag.AddTraceOut("claAppSynchroContact.Debuter_Synchro_Contact")
            Exit Function
        End If

        ' First attempt: the group stored in the configuration, with both Id and name filled, is
        ' made current. If that succeeds the session is ready. Errors from this attempt go to the
        ' journal and to the user report.
        If DefinirGroupeCourant(True) Then
            m_oJournal.AjouterInfo(String.Format("Pour la première synchronisation, le groupe de {0} doit d'abord avoir été créé.", m_nomSource, m_oConfig.Nom_Groupe))
            Debuter_Synchro_Contact = True
        Else
            ' récupérer l'info compte + groupe à utiliser
            If Not VerifierGroupeContact() Then
                m_echecConnexion = True
            ElseIf DefinirGroupeCourant(False) Then
                m_oJournal.AjouterInfo(String.Format("Attention, le groupe d'agenda défini ({0}) n'existe pas dans le calendrier Outlook.", m_oConfig.Nom_Groupe))
                Debuter_Synchro_Contact = True
            Else
                m_echecConnexion = True
            End If
        End If
        Call _oBag.AddTraceOut("claAppSynchroContact.Debuter_Synchro_Contact")
    End Function

    ' ------------------------------------------------------
    ' Effectuer la synchronisation d'un DataSet
    ' ------------------------------------------------------
    ''' <summary>
    ''' Effectuer la synchronisation des contacts
    ''' </summary>
    ''' <returns></returns>
    Public Function Effectuer_Synchro_Contact() As Boolean
        ' The result stays False on each Exit Function path. Only the end of the Try block or the
        ' empty-dataset case returns True.
        Effectuer_Synchro_Contact = False
        Dim list_contact = New List(Of claContact)
        Dim nbElements As Integer = -1
        Dim nbElem As Integer = -1
        Call f_Raz_indicateurs()
        Call _oBag.AddTraceIn("claAppSynchroContact.Effectuer_Synchro_Contact")
        Try
            ' Vérifier ds 
            If Not VerifierDataSet() Then
                Exit Function
            End If

            nbElements = m_dsContacts.Tables(0).Rows.Count
            ' An empty table ends the session successfully before the source is read. No deletion
            ' happens, even if the source group still holds contacts.
            If nbElements = 0 Then
                m_oJournal.AjouterInfo("Aucun contact à enregistrer dans le client")
                Return True
            End If

            m_oJournal.AjouterInfo(String.Format("Enregistrement des contacts à créer ou à modifier dans {0} ...", m_nomSource))

            ' Récupérer liste contact du client
            ' récupère la liste des contacts avec leur id obligatoire pour le lien
            If Not RecupererListeContacts(list_contact) Then
                Exit Function
            End If

            nbElem = list_contact.Count

            m_oJournal.AjouterInfo(String.Format("Liste de contacts : {0} (document {1}).", m_nomListe, m_oConfig.Id_XmlDoc))
            m_oJournal.AjouterInfo(String.Format("{1} contact(s) du client {0} ont été récupéré(s) et {2} contact(s) ont été enregistrés.", m_nomSource, nbElem, nbElements))

            ' Deletion runs first and removes each deleted contact from list_contact. The list
            ' later passed to ModifierContacts therefore holds only contacts still present in the
            ' source.
            If nbElem > 0 Then
                ' Supprimer les contacts absents de la liste
                m_oJournal.AjouterInfo(String.Format("Suppression des contacts absents de la liste dans {0} ...", m_nomSource))
                If Not SupprimerContacts(m_dsContacts, list_contact) Then
                    Exit Function
                End If
            Else
                m_oJournal.AjouterInfo(String.Format("Aucun contact présent dans {0}, aucune suppression à effectuer.", m_nomSource))
            End If

            ' Créer les nouveaux contacts
            m_oJournal.AjouterInfo(String.Format("Fin d'enregistrement des contacts créés dans {0}.", m_nomSource))
            ' Rows with an empty UID_SYNC are pushed as new contacts. A failure on one contact is
            ' journaled and does not stop the loop, so False comes only from an exception in the
            ' loop itself.
            If Not CreerContacts(m_dsContacts) Then
                Exit Function
            End If

            ' Modifier ou recréer les contacts déjà synchronisés
            m_oJournal.AjouterInfo(String.Format("Début de suppression des contacts un à un dans {0}", m_nomSource))
            ' Rows that already carry a UID_SYNC are updated if they were edited since their last
            ' sync. They are recreated if their contact is no longer in the source.
            If Not ModifierContacts(m_dsContacts, list_contact) Then
                Exit Function
            End If

            Effectuer_Synchro_Contact = True

            m_oJournal.AjouterInfo(String.Format("{0} contact(s) créés, {1} contact(s) modifiés et {2} contacts(s) ont été supprimés.", m_nbCrees, m_nbModifies, m_nbSupprimes))

        Catch ex As Exception
            Dim msg = "Une erreur inattendue s'est produite lors de la synchronisation du document. " & ex.Message
            m_oJournal.AjouterInfo("[Erreur] " & msg)
            m_oJournal.AjouterInfo(ex.StackTrace)
            Throw New Exception(msg)
        Finally
            Call _oBag.AddTraceOut("claAppSynchroContact.Effectuer_Synchro_Contact")
        End Try
    End Function

    ''' <summary>
    ''' Générer le nom du groupe de contacts de l'environnement
    ''' </summary>
    ''' <param name="p_bag"></param>
    ''' <returns></returns>
    Public Shared Function GenererNomGroupeContact(p_bag As claBag) As String
        ' Example: an environment labelled Production gives the group name "Contacts Production".
        ' VerifierGroupeContact uses this name whenever it has to create the group.
        Return "Contacts " & p_bag.UserInfo.Lib_Env
    End Function

    ' ------------------------------------------------------
    ' Initialiser la source de sync des contacts
    ' ------------------------------------------------------
    ''' <summary>
    ''' Initialiser la source de synchronisation en fonction du type de source
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function Initialiser_Source_Syncronisation_Contact(p_typeSource As eContactSource, p_configContact As claAppConfigSynchroContacts, ByRef p_ret_sourceSync As ISourceSyncContact, ByRef p_ret_msgErr As String) As Boolean
        ' Returns the source through p_ret_sourceSync and a reason through p_ret_msgErr. Both are
        ' reset first, so a False result never leaves an earlier source behind. Any type other
        ' than the two handled ones falls to Case Else and returns False with an empty message.
        Dim x_Retour As Boolean = False

        Dim def_voidSource As ISourceSyncContact = Nothing
        p_ret_sourceSync = def_voidSource
        p_ret_msgErr = ""
        Try
            Select Case p_typeSource
                Case eContactSource.GOOGLE_CONTACTS
                    ' Google needs the email as the account key. An empty or whitespace-only value
                    ' stops here with a message meant for the user.
                    If String.IsNullOrWhiteSpace(p_configContact.Email) Then
                        p_ret_msgErr = "Le champ Email est obligatoire car il est la clé unique d'identification de l'utilisateur sur Google pendant l'authentification. Aller sur 'Editer utilisateur' pour renseigner cette information."
                        Return False
                    End If

                    Dim sourceGoogle = New CalreVo.Sync.Google.claSourceGoogle(p_configContact.Email, CalreVo.Sync.Google.claSourceGoogle.eGoogleService.Contact)
                    sourceGoogle.NomAppCli = "Reflex Desktop"
                    sourceGoogle.IdAppCli = "<GOOGLE_CLIENT_ID>"
                    sourceGoogle.SecretAppCli = "<GOOGLE_CLIENT_SECRET>"
                    ' 120000 ms, that is two minutes, allowed for the user to complete the
                    ' authentication.
                    sourceGoogle.TimeOutMsAuthUser = 120000
                    sourceGoogle.CheminStockageTokens = claXmlIniManager.Get_UserAppData_Path()
                    p_ret_sourceSync = sourceGoogle
                    x_Retour = True

                Case eContactSource.OUTLOOK_LOCAL
                    Dim sourceSyncLocal As Outlook_Local.claSourceOutlookLocal
                    ' The mailbox-specific account is used only when both the mailbox Id and the
                    ' email are filled. VerifierConfig refuses OUTLOOK_LOCAL without a mailbox Id
                    ' and any source without an email, so calls from it take this branch unless
                    ' one of those values is whitespace only.
                    If Not String.IsNullOrWhiteSpace(p_configContact.Id_Mailbox) AndAlso Not String.IsNullOrWhiteSpace(p_configContact.Email) Then
                        ' Connexion sur une messagerie paramétrée dans Outlook. Nota : paramétrer un autre compte mail pour synchro BAL.
                        Dim compteMail = New Outlook_Local.claCompteMailOutlook(p_configContact.Email, p_configContact.Id_Mailbox)
                        sourceSyncLocal = New Outlook_Local.claSourceOutlookLocal(compteMail)
                    Else
                        ' Connexion sur le compte mail par défaut paramétré dans outlook. Nota : utilise le compte mail du poste client (espace de travail de la synchro).
                        sourceSyncLocal = New Outlook_Local.claSourceOutlookLocal
                    End If
                    p_ret_sourceSync = sourceSyncLocal
                    x_Retour = True

                Case Else
                    p_ret_sourceSync = def_voidSource
                    x_Retour = False
            End Select

        Catch ex As Exception
            x_Retour = False
            p_ret_msgErr = String.Format("Le type de source sync n'est pas valide. {0}", ex.Message)
        End Try

        Return x_Retour
    End Function

#Region "fonctions privées"

    ''' <summary>
    ''' Fermer la session : durée et fin du journal
    ''' </summary>
    Public Sub Terminer_Synchro_Contact()
        ' Only the Hours, Minutes and Seconds components are formatted, and days are not included.
        ' For example, a session of 1 h 2 min 5 s gives 01:02:05.
        Dim duree As TimeSpan = Now.Subtract(m_debutSession)
        ' Releasing the source and the journal ends the session. A new Debuter_Synchro_Contact is
        ' needed before the next Effectuer_Synchro_Contact.
        m_oSourceSync = Nothing
        m_dureeSession = String.Format("{0:00}:{1:00}:{2:00}", duree.Hours, duree.Minutes, duree.Seconds)
        m_oJournal.AjouterInfo("Fin de synchronisation des contacts. Durée : " & m_dureeSession)
        m_oJournal = Nothing
    End Sub

    ''' <summary>
    ''' Motif d'échec remis à l'utilisateur (compte rendu) et journalisé
    ''' </summary>
    Private Sub AjouterInfo_Journal(p_msg As String)
        ' Each message becomes one line of the user report and one journal entry, so every failure
        ' routed here is visible both to the user and in the log.
        m_compteRendu &= p_msg & Environment.NewLine
        m_oJournal.AjouterInfo(p_msg)
    End Sub

    ''' <summary>
    ''' Le groupe créé dans la source devient celui de la configuration
    ''' </summary>
    Private Sub Enregistrer_Groupe_Contact(p_groupe As claGroupeContact)
        ' Stores the group returned by the source as the configured one and saves the preferences,
        ' so the next session finds it through DefinirGroupeCourant.
        m_oConfig.Id_Groupe = p_groupe.Id
        m_oConfig.Nom_Groupe = p_groupe.Nom
        m_oConfig.Sauvegarder_Preferences_Synchro_Contact()
    End Sub

    ''' <summary>
    ''' Vérifier que la config synchro est valide
    ''' </summary>
    ''' <returns></returns>
    Private Function VerifierConfig() As Boolean
        Dim x_Suite As Boolean = False

        Dim x_SourceSynchro As ISourceSyncContact = Nothing
        Dim x_ErrMsg As String = ""

        ' Single-pass Do ... Loop Until True. Each check leaves with Exit Do on failure, so
        ' x_Suite stays False unless every step up to the connection succeeds.
        Do
            ' ___ Vérif Source ___
            If m_oBaseCliente.Config_Synchro_Contacts.Source = eContactSource.BD_CLIENT Then
                AjouterInfo_Journal("Le type de source associé à la config n'est pas actuellement géré par l'application.")
                Exit Do
            End If

            ' ___ Vérif utilisateur ___
            If m_oBaseCliente.Config_Synchro_Contacts.Id_User <> _oBag.UserInfo.Id_User Then
                AjouterInfo_Journal("L'utilisateur associé à la config n'est pas l'utilisateur connecté.")
                Exit Do
            End If

            If String.IsNullOrEmpty(m_oBaseCliente.Config_Synchro_Contacts.Email) Then
                AjouterInfo_Journal("L'Email associé à la config n'est pas renseigné.")
                Exit Do
            End If

            If m_oBaseCliente.Config_Synchro_Contacts.Source = eContactSource.OUTLOOK_LOCAL Then
                If String.IsNullOrEmpty(m_oBaseCliente.Config_Synchro_Contacts.Id_Mailbox) Then
                    AjouterInfo_Journal("La boîte Outlook associée à la config n'est pas renseignée.")
                    Exit Do
                End If
            End If

            ' ___ Ouvrir la source Sync ___
            If Initialiser_Source_Syncronisation_Contact(m_oConfig.Source, m_oConfig, x_SourceSynchro, x_ErrMsg) Then
                m_oSourceSync = x_SourceSynchro
            Else
                AjouterInfo_Journal(x_ErrMsg)
                Exit Do
            End If

            ' ___ Définir le mode trace de la source sync ___
            m_oSourceSync.EnableTraceMode = _oBag.GlobalInfo.ModeTrace_Contact

            ' ___ Vérifier disponibilité du réseau ___
            If m_oSourceSync.LiaisonEstDistante Then
                If Not (SystemTools.IsNetworkAvailable()) Then
                    AjouterInfo_Journal("Erreur la connexion internet a échoué ou n'est pas disponible. Synchronisation abandonnée.")
                    Exit Do
                End If
            End If

            ' ___ Connecter ___
            Try
                ' SeConnecter(False) either reports failure through its result and MsgLog, or
                ' throws. Both cases are logged, with MsgLog included when it is not empty.
                If Not m_oSourceSync.SeConnecter(False) Then
                    AjouterInfo_Journal(m_oSourceSync.MsgLog)
                    Exit Do
                End If
            Catch ex As Exception
                If Not String.IsNullOrEmpty(m_oSourceSync.MsgLog) Then
                    AjouterInfo_Journal(ex.Message & System.Environment.NewLine & m_oSourceSync.MsgLog)
                Else
                    AjouterInfo_Journal(ex.Message)
                End If
                Exit Do
            End Try
            ' Even on success, the source's MsgLog is copied to the journal, but not to the user
            ' report.
            If Not String.IsNullOrWhiteSpace(m_oSourceSync.MsgLog) Then
                m_oJournal.AjouterInfo(m_oSourceSync.MsgLog)
            End If
            m_oJournal.AjouterInfo(String.Format("Connexion à la source de synchronisation {0} effectuée pour le document Contact de l'utilisatuer {1}.", m_nomSource, m_oConfig.Email))

            x_Suite = True
            Exit Do
        Loop Until True

        Return x_Suite
    End Function

    ''' <summary>
    ''' Verifier le groupe de contacts
    ''' </summary>
    ''' <returns></returns>
    Private Function VerifierGroupeContact() As Boolean
        Dim result As Boolean = False

        Dim nomGroupe As String
        Dim List_groupContact As List(Of claGroupeContact)
        Dim grpContDef As claGroupeContact

        nomGroupe = String.Empty
        List_groupContact = New List(Of claGroupeContact)
        grpContDef = Nothing
        nomGroupe = GenererNomGroupeContact(_oBag)

        Do
            ' Aucun groupe défini : le créer
            If String.IsNullOrEmpty(m_oConfig.Id_Groupe) Then
                If CreerGroupeContact(nomGroupe, grpContDef) Then
                    Enregistrer_Groupe_Contact(grpContDef)
                    result = True
                End If
                Exit Do
            End If

            ' A failure to list the groups ends the check with False. RecupererListeGroupes has
            ' already written the report.
            If Not RecupererListeGroupes(List_groupContact) Then
                Exit Do
            End If

            ' Vérif si groupe existe
            If List_groupContact.Exists(Function(value) value.Id = m_oConfig.Id_Groupe) Then
                result = True
                Exit Do
            End If

            If CreerGroupeContact(nomGroupe, grpContDef) Then
                Enregistrer_Groupe_Contact(grpContDef)
                result = True
            End If
        Loop Until True

        Return result

    End Function

    ''' <summary>
    ''' Créer un groupe de contact.
    ''' </summary>
    ''' <param name="p_nomGroupe">nom à donner au groupe</param>
    ''' <returns></returns>
    Private Function CreerGroupeContact(p_nomGroupe As String, ByRef grpContact_cree As claGroupeContact) As Boolean
        Dim result As Boolean = False
        Try
            ' On failure the out parameter is reset to Nothing. m_compteRendu is then replaced,
            ' not appended, by a localized message followed by the source's MsgLog or the
            ' exception message.
            result = m_oSourceSync.AjouterGroupeContact(p_nomGroupe, grpContact_cree)
            If Not result Then
                grpContact_cree = Nothing
                _ErrorMsg = m_oSourceSync.MsgLog
                m_compteRendu = Loc.GetText(Asy.IdRes, "SYNCHRO_CONTACT_ECHEC_CREATION_GROUPE", "La création du groupe de contacts a échoué pour l'utilisateur.", New String() {}) & "--> Message: " & _ErrorMsg & ". Veuillez contacter le support technique pour plus d'informations."
                m_oJournal.AjouterInfo(m_compteRendu)
            End If
        Catch ex As Exception
            grpContact_cree = Nothing
            _ErrorMsg = ex.Message
            m_compteRendu = Loc.GetText(Asy.IdRes, "SYNCHRO_CONTACT_ERREUR_CREATION_GROUPE", "Une erreur inattendue s'est produite lors de la création du groupe de contacts pour l'utilisateur.", New String() {}) & "--> Message: " & _ErrorMsg & ". Veuillez contacter le support technique pour plus d'informations."
            m_oJournal.AjouterInfo(m_compteRendu)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Récupérer la liste des groupes de contacts
    ''' </summary>
    ''' <returns></returns>
    Private Function RecupererListeGroupes(ByRef List_grpCont As List(Of claGroupeContact)) As Boolean
        Dim result As Boolean = False

        Try

            ' On any failure the list is cleared, so callers never work with a partial list. The
            ' report text is replaced in the same way as in CreerGroupeContact.
            result = m_oSourceSync.RecupererListGroupeContact(List_grpCont)
            If Not result Then
                List_grpCont.Clear()
                _ErrorMsg = m_oSourceSync.MsgLog
                m_compteRendu = Loc.GetText(Asy.IdRes, "SYNCHRO_CONTACT_ECHEC_LISTE_GROUPES", "La récupération de la liste des groupes de contacts a échoué pour l'utilisateur.", New String() {}) & "--> Message: " & _ErrorMsg & ". Veuillez contacter le support technique pour plus d'informations."
                m_oJournal.AjouterInfo(m_compteRendu)
            End If

        Catch ex As Exception
            List_grpCont.Clear()
            _ErrorMsg = ex.Message
            m_compteRendu = Loc.GetText(Asy.IdRes, "SYNCHRO_CONTACT_ERREUR_LISTE_GROUPES", "Une erreur inattendue s'est produite lors de la récupération de la liste des groupes de contacts pour l'utilisateur.", New String() {}) & "--> Message: " & _ErrorMsg & ". Veuillez contacter le support technique pour plus d'informations."
            m_oJournal.AjouterInfo(m_compteRendu)
        End Try

        Return result

    End Function

    ''' <summary>
    ''' Récupère la liste de contact du client
    ''' </summary>
    ''' <returns></returns>
    Private Function RecupererListeContacts(ByRef x_Items As List(Of claContact)) As Boolean
        Dim result As Boolean = False

        Try

            ' Every read of the contact list passes True as the second argument. On failure the
            ' list is emptied and the report replaced, and Effectuer_Synchro_Contact then stops
            ' with False.
            result = m_oSourceSync.RecupererListContact(x_Items, True)
            If Not result Then
                x_Items.Clear()
                _ErrorMsg = m_oSourceSync.MsgLog
                m_compteRendu = Loc.GetText(Asy.IdRes, "SYNCHRO_CONTACT_ECHEC_LISTE_CONTACTS", "La récupération de la liste des contacts chez le client a échoué.", New String() {}) & "--> Message: " & _ErrorMsg & ". Veuillez contacter le support technique pour plus d'informations."
                m_oJournal.AjouterInfo(m_compteRendu)
            End If

        Catch ex As Exception
            x_Items.Clear()
            _ErrorMsg = ex.Message
            m_compteRendu = Loc.GetText(Asy.IdRes, "SYNCHRO_CONTACT_ERREUR_LISTE_CONTACTS", "Une erreur inattendue s'est produite lors de la récupération de la liste des contacts chez le client.", New String() {}) & "--> Message: " & _ErrorMsg & ". Veuillez contacter le support technique pour plus d'informations."
            m_oJournal.AjouterInfo(m_compteRendu)
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Définir le groupe de contacts courant de la source sync
    ''' </summary>
    ''' <param name="p_signalerErreur">signaler les erreurs dans le journal</param>
    ''' <returns></returns>
    Private Function DefinirGroupeCourant(p_signalerErreur As Boolean) As Boolean
        Dim result As Boolean = False

        ' groupe des contacts par défaut
        If Not String.IsNullOrWhiteSpace(m_oConfig.Id_Groupe) AndAlso Not String.IsNullOrWhiteSpace(m_oConfig.Nom_Groupe) Then

            Dim grpCont = New claGroupeContact(m_oConfig.Id_Groupe, m_oConfig.Nom_Groupe)
            Try

                ' If the name held by grpCont differs after the call, the configuration takes it.
                ' This change is in memory only and nothing is saved here.
                If m_oSourceSync.SetCurrentGroupeContact(grpCont) Then
                    If m_oConfig.Nom_Groupe <> grpCont.Nom Then
                        m_oConfig.Nom_Groupe = grpCont.Nom
                    End If
                    result = True
                Else
                    ' p_signalerErreur is False for the retry after VerifierGroupeContact. In that
                    ' case failures are silent and only the False result remains.
                    If p_signalerErreur Then AjouterInfo_Journal(m_oSourceSync.MsgLog)
                End If

            Catch ex As Exception
                If p_signalerErreur Then
                    If Not String.IsNullOrEmpty(m_oSourceSync.MsgLog) Then
                        AjouterInfo_Journal(ex.Message & System.Environment.NewLine & m_oSourceSync.MsgLog)
                    Else
                        AjouterInfo_Journal(ex.Message)
                    End If
                End If
            End Try
        End If
        Return result
    End Function

    ''' <summary>
    ''' Vérifier que le dataset des contacts contient les colonnes obligatoires
    ''' </summary>
    ''' <returns></returns>
    Private Function VerifierDataSet() As Boolean
        Dim result As Boolean = False

        ' A missing DataSet, or one with no table, fails before any column check. Only Tables(0)
        ' is checked.
        If m_dsContacts Is Nothing OrElse m_dsContacts.Tables.Count = 0 Then
            m_oJournal.AjouterInfo("Le DataSet des contacts est vide ou invalide.")
            Return result
        End If

        ' Stops at the first column from s_colsObligatoires that is missing and names it in the
        ' journal. Extra columns are allowed.
        For Each nomColonne As String In s_colsObligatoires
            If Not m_dsContacts.Tables(0).Columns.Contains(nomColonne) Then
                m_oJournal.AjouterInfo(String.Format("La colonne obligatoire {0} est absente du DataSet des contacts.", nomColonne))
                Return result
            End If
        Next

        result = True
        Return result
    End Function

    ''' <summary>
    ''' Créer dans la source sync les contacts non encore synchronisés
    ''' </summary>
    ''' <param name="p_ds"></param>
    ''' <returns></returns>
    Private Function CreerContacts(ByRef p_ds As DataSet) As Boolean
        Dim result As Boolean = False
        Try
            ' DataTable filter for rows whose UID_SYNC is null or empty. ModifierContacts uses the
            ' complementary filter, so each row goes to exactly one of the two methods.
            Dim lignes As DataRow() = p_ds.Tables(0).Select("ISNULL(UID_SYNC, '') = ''")
            For i As Integer = 0 To lignes.Length - 1
                Dim contact As New claContact()
                ' A row that cannot be read is skipped. The result of EnregistrerContact is not
                ' checked, so one failed contact does not stop the others.
                If RemplirContact(lignes(i), contact) Then
                    EnregistrerContact(contact, CStr(lignes(i)("ID_CONTACT")), eOperationContact.Creation)
                End If
            Next
            result = True
        Catch ex As Exception
            m_oJournal.AjouterInfo(String.Format("Erreur lors de la création des contacts : {0}", ex.Message))
            result = False
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Modifier dans la source sync les contacts déjà synchronisés, ou les recréer s'ils n'y existent plus
    ''' </summary>
    ''' <param name="p_ds"></param>
    ''' <param name="p_listeSource">contacts présents dans la source sync</param>
    ''' <returns></returns>
    Private Function ModifierContacts(ByRef p_ds As DataSet, ByRef p_listeSource As List(Of claContact)) As Boolean
        Dim result As Boolean = False
        Try
            Dim lignes As DataRow() = p_ds.Tables(0).Select("ISNULL(UID_SYNC, '') <> ''")
            For i As Integer = 0 To lignes.Length - 1
                Dim existe As Boolean = False
                Dim contact As New claContact()
                ' The filter above guarantees a non-empty UID_SYNC for these rows.
                Dim uidSync As String = CStr(lignes(i)("UID_SYNC"))
                ' The row's UID_SYNC is looked up among the Id values of the contacts read from
                ' the source.
                existe = p_listeSource.Exists(Function(c) c.Id = uidSync)

                If RemplirContact(lignes(i), contact) Then
                    If existe Then
                        Dim dateModif As DateTime = CDate(lignes(i)("DATE_MODIF"))
                        Dim dateSync As DateTime = CDate(lignes(i)("DATE_SYNC"))
                        ' Only rows edited after their last sync are pushed. For example,
                        ' DATE_MODIF 10:05 against DATE_SYNC 10:00 gives an update, while equal
                        ' dates skip the row.
                        If DateTime.Compare(dateModif, dateSync) > 0 Then
                            If ModifierContact_Source(contact) Then
                                ' After a successful update, the data layer records the sync for
                                ' the row's ID_CONTACT. A failure there is only journaled, because
                                ' the source already holds the change.
                                If Not m_oDataContact.Update_Contact_Sync_Date_Modif(CInt(lignes(i)("ID_CONTACT"))) Then
                                    m_oJournal.AjouterInfo(m_oDataContact.ErrorMsg)
                                End If
                                m_oJournal.AjouterInfo(LibelleContact(contact, eOperationContact.Modification))
                            End If
                        End If
                    Else
                        ' Contact absent de la source sync : le recréer
                        contact.Id = String.Empty
                        EnregistrerContact(contact, CStr(lignes(i)("ID_CONTACT")), eOperationContact.Recreation)
                    End If
                End If
            Next
            result = True
        Catch ex As Exception
            m_oJournal.AjouterInfo(String.Format("Erreur lors de la modification des contacts : {0}", ex.Message))
            result = False
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Supprimer de la source sync les contacts absents du dataset
    ''' </summary>
    ''' <param name="p_ds"></param>
    ''' <param name="p_listeSource">contacts présents dans la source sync</param>
    ''' <returns></returns>
    Private Function SupprimerContacts(ByRef p_ds As DataSet, ByRef p_listeSource As List(Of claContact)) As Boolean
        Dim result As Boolean = False
        Dim aSupprimer As New List(Of claContact)
        Try
            ' The deletion list is built first, so p_listeSource is not changed while it is
            ' scanned. Removals happen in the second loop.
            Dim listeOk As Boolean = ListerContactsASupprimer(p_ds, p_listeSource, aSupprimer)
            If listeOk Then
                For i As Integer = 0 To aSupprimer.Count - 1
                    ' A contact that fails to delete stays in p_listeSource. After a successful
                    ' deletion, Reset_Contact_UID_Sync is called with the source Id, and a failure
                    ' there is only journaled.
                    If SupprimerContact_Source(aSupprimer(i).Id) Then
                        p_listeSource.Remove(aSupprimer(i))
                        m_oJournal.AjouterInfo(LibelleContact(aSupprimer(i), eOperationContact.Suppression))
                        If Not m_oDataContact.Reset_Contact_UID_Sync(aSupprimer(i).Id) Then
                            m_oJournal.AjouterInfo(m_oDataContact.ErrorMsg)
                        End If
                    End If
                Next
                result = True
            End If
        Catch ex As Exception
            m_oJournal.AjouterInfo(String.Format("Erreur lors de la suppression des contacts : {0}", ex.Message))
            result = False
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Libellé d'un contact pour le journal
    ''' </summary>
    ''' <param name="p_contact"></param>
    ''' <param name="p_operation"></param>
    ''' <returns></returns>
    Private Function LibelleContact(p_contact As claContact, p_operation As eOperationContact) As String
        Dim libelle As String = "Contact "
        Dim avecNom As Boolean = False

        ' Example: with Nom X, Prenom Y, Id abc and a creation in OUTLOOK_LOCAL, the text is
        ' "Contact (X Y ) [Id : abc] créé dans OUTLOOK_LOCAL.". When neither name is present, the
        ' parentheses are left out.
        If Not String.IsNullOrEmpty(p_contact.Nom) OrElse Not String.IsNullOrEmpty(p_contact.Prenom) Then
            avecNom = True
        End If
        If avecNom Then
            libelle &= "("
        End If
        If Not String.IsNullOrEmpty(p_contact.Nom) Then
            libelle = libelle & p_contact.Nom & " "
        End If
        If Not String.IsNullOrEmpty(p_contact.Prenom) Then
            libelle = libelle & p_contact.Prenom & " "
        End If
        If avecNom Then
            libelle &= ")"
        End If
        libelle = libelle & " [Id : " & p_contact.Id & "]"

        Select Case p_operation
            Case eOperationContact.Creation
                libelle = libelle & " créé dans " & m_nomSource & "."
            Case eOperationContact.Modification
                libelle = libelle & " modifié dans " & m_nomSource & "."
            Case eOperationContact.Suppression
                libelle = libelle & " supprimé dans " & m_nomSource & "."
            Case eOperationContact.Recreation
                libelle = libelle & " recréé dans " & m_nomSource & "."
        End Select

        Return libelle
    End Function

    ''' <summary>
    ''' Remplir un contact à partir d'une ligne du dataset
    ''' </summary>
    ''' <param name="p_ligne"></param>
    ''' <param name="p_contact"></param>
    ''' <returns></returns>
    Private Function RemplirContact(ByRef p_ligne As DataRow, ByRef p_contact As claContact) As Boolean
        Dim result As Boolean = False
        Try
            ' The Id is copied only from a non-empty UID_SYNC, so a contact built from a new row
            ' keeps its initial Id.
            If Not String.IsNullOrEmpty(CStr(p_ligne("UID_SYNC"))) Then
                p_contact.Id = CStr(p_ligne("UID_SYNC"))
            End If
            ' A conversion error in any of these columns is caught below and journaled. The result
            ' stays False, so the caller skips the row.
            p_contact.Nom = CStr(p_ligne("NOM"))
            p_contact.Prenom = CStr(p_ligne("PRENOM"))
            p_contact.EmailPersonnel = CStr(p_ligne("EMAIL_PERSO"))
            p_contact.EmailProfessionnel = CStr(p_ligne("EMAIL_PRO"))
            p_contact.Fonction = CStr(p_ligne("FONCTION"))
            p_contact.NumeroTelPrincipal = CStr(p_ligne("TEL_PRINCIPAL"))
            p_contact.NumeroTelBureau = CStr(p_ligne("TEL_PRO"))
            p_contact.NumeroTelDomicile = CStr(p_ligne("TEL_PERSO"))
            p_contact.NumeroTelMobile = CStr(p_ligne("TEL_CELLULAIRE"))
            p_contact.NumeroTelAutre = CStr(p_ligne("TEL_AUTRE"))
            p_contact.NumeroTelTelecopieBureau = CStr(p_ligne("FAX_PRO"))
            p_contact.NomSociete = CStr(p_ligne("SOCIETE"))
            result = True
        Catch ex As Exception
            m_oJournal.AjouterInfo(String.Format("Erreur lors de la lecture du contact : {0}", ex.Message))
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Lister les contacts de la source sync absents du dataset
    ''' </summary>
    ''' <param name="p_ds"></param>
    ''' <param name="p_listeSource"></param>
    ''' <param name="p_aSupprimer"></param>
    ''' <returns></returns>
    Private Function ListerContactsASupprimer(p_ds As DataSet, p_listeSource As List(Of claContact), ByRef p_aSupprimer As List(Of claContact)) As Boolean
        Dim result As Boolean = False
        p_aSupprimer.Clear()
        Try
            For i As Integer = 0 To p_listeSource.Count - 1
                ' A source contact goes on the deletion list when no row has its Id as UID_SYNC.
                ' For example, a source contact abc is deleted when no row's UID_SYNC equals abc.
                If p_ds.Tables(0).Select(String.Format("UID_SYNC = '{0}'", p_listeSource(i).Id)).Length = 0 Then
                    p_aSupprimer.Add(p_listeSource(i))
                End If
            Next
            result = True
        Catch ex As Exception
            m_oJournal.AjouterInfo(String.Format("Erreur lors de la recherche des contacts à supprimer : {0}", ex.Message))
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Créer un contact dans la source sync et enregistrer son identifiant dans la base client
    ''' </summary>
    ''' <param name="p_contact"></param>
    ''' <param name="p_idContact">identifiant du contact dans la base client</param>
    ''' <param name="p_operation"></param>
    ''' <returns></returns>
    Private Function EnregistrerContact(p_contact As claContact, p_idContact As String, Optional p_operation As eOperationContact = eOperationContact.Creation) As Boolean
        Dim result As Boolean = False

        ' A failed addition is already journaled by AjouterContact_Source, and nothing is written
        ' to the database in that case.
        If Not AjouterContact_Source(p_contact) Then
            Return result
        End If

        ' An Id longer than 2000 characters is not stored. The contact then exists in the source
        ' while its row's UID_SYNC is left unchanged, and the function returns False.
        If p_contact.Id.Length > LONGUEUR_MAX_ID Then
            m_oJournal.AjouterInfo(String.Format("{0}{1}Le contact {2} a été créé dans {3} mais son identifiant est trop long pour être enregistré.", "  ", "[Attention] ", p_contact.Nom, m_nomSource))
            m_oJournal.AjouterInfo(String.Format("{0}{1}Longueur maximale : {2}, longueur de l'identifiant : {3}.", "  ", "  ", LONGUEUR_MAX_ID, p_contact.Id.Length))
            Return result
        End If

        m_oJournal.AjouterInfo(LibelleContact(p_contact, p_operation))
        ' p_idContact comes from the ID_CONTACT column as text and is converted back to Integer
        ' for the data layer.
        If m_oDataContact.Update_Contact_UID_Sync(CInt(p_idContact), p_contact.Id) Then
            result = True
        Else
            m_oJournal.AjouterInfo(m_oDataContact.ErrorMsg)
        End If
        Return result
    End Function

    ''' <summary>
    ''' Ajouter contact au groupe de contacts dans la source sync
    ''' </summary>
    ''' <param name="p_contact"></param>
    ''' <returns></returns>
    Private Function AjouterContact_Source(p_contact As claContact) As Boolean
        Dim result As Boolean = False
        Try

            ' Counts toward m_nbCrees only on success. A False result or an exception is journaled
            ' with the source's MsgLog, and the function returns False without rethrowing.
            If Not m_oSourceSync.AjouterContact(p_contact) Then
                ' contact non ajouté
                m_oJournal.AjouterInfo(String.Format(vbTab & vbTab & vbTab & "???[Info] Le contact n'a pas été ajouté. Message émis par Outlook : {0}", m_oSourceSync.MsgLog))
            Else
                result = True
                m_nbCrees += 1
            End If

        Catch ex As Exception
            result = False
            m_oJournal.AjouterInfo(String.Format("Une erreur inattendue s'est produite lors de la création du contact pour l'utilisateur. --> Message: {0}", ex.Message))
            If Not String.IsNullOrEmpty(m_oSourceSync.MsgLog) Then
                m_oJournal.AjouterInfo(String.Format(vbTab & vbTab & vbTab & "Message émis par Outlook : {0}", m_oSourceSync.MsgLog))
            End If
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Changer contact du groupe dans la source sync
    ''' </summary>
    ''' <param name="p_contact">élément associé au contact de la collection de la source sync</param>
    ''' <returns></returns>
    Private Function ModifierContact_Source(p_contact As claContact) As Boolean
        Dim result As Boolean = False
        Try

            ' Counts toward m_nbModifies only on success. Failures and exceptions are journaled
            ' and return False, so ModifierContacts then skips the database update for that row.
            If Not m_oSourceSync.ModifierContact(p_contact) Then
                ' contact non modifié
                m_oJournal.AjouterInfo(String.Format(vbTab & vbTab & vbTab & "???[Info] Le contact n'a pas été modifié. Message émis par Outlook : {0}", m_oSourceSync.MsgLog))
            Else
                result = True
                m_nbModifies += 1
            End If

        Catch ex As Exception
            result = False
            m_oJournal.AjouterInfo(String.Format("Une erreur inattendue s'est produite lors de la modification du contact pour l'utilisateur. --> Message: {0}", ex.Message))
            If Not String.IsNullOrEmpty(m_oSourceSync.MsgLog) Then
                m_oJournal.AjouterInfo(String.Format(vbTab & vbTab & vbTab & "Message émis par Outlook : {0}", m_oSourceSync.MsgLog))
            End If
        End Try
        Return result
    End Function

    ''' <summary>
    ''' supprimer contact du groupe dans la source sync
    ''' </summary>
    ''' <param name="p_idContact">clé unique du contact dans la source sync</param>
    ''' <returns></returns>
    Private Function SupprimerContact_Source(p_idContact As String) As Boolean
        Dim result As Boolean = False
        Try

            ' supprimer element dans la source sync
            If Not m_oSourceSync.SupprimerContact(p_idContact) Then
                ' contact non supprimé
                m_oJournal.AjouterInfo(String.Format(vbTab & vbTab & vbTab & "???[Info] Le contact n'a pas été supprimé. Message émis par Outlook : {0}", m_oSourceSync.MsgLog))
            Else
                ' Counted only when the source confirms the deletion. Any other outcome returns
                ' False, and the contact stays in the caller's list.
                result = True
                m_nbSupprimes += 1
            End If

        Catch ex As Exception
            result = False
            m_oJournal.AjouterInfo(String.Format("Une erreur inattendue s'est produite lors de la suppression du contact pour l'utilisateur. --> Message: {0}", ex.Message))
            If Not String.IsNullOrEmpty(m_oSourceSync.MsgLog) Then
                m_oJournal.AjouterInfo(String.Format(vbTab & vbTab & vbTab & "Message émis par Outlook : {0}", m_oSourceSync.MsgLog))
            End If
        End Try
        Return result
    End Function

#End Region

#Region "constantes privées"

    ''' <summary>
    ''' Liste de colonnes obligatoires dans le dataset lié au document.
    ''' </summary>
    Private Shared s_colsObligatoires As String() = New String() {"ID_CONTACT",
    "UID_SYNC",
    "DATE_MODIF",
    "DATE_SYNC",
    "NOM",
    "PRENOM",
    "EMAIL_PERSO",
    "EMAIL_PRO",
    "FONCTION",
    "TEL_PRINCIPAL",
    "TEL_PRO",
    "TEL_PERSO",
    "TEL_CELLULAIRE",
    "TEL_AUTRE",
    "FAX_PRO",
    "SOCIETE"
    }

    ''' <summary>
    ''' Type d'opération effectuée sur un contact
    ''' </summary>
    Private Enum eOperationContact As Integer
        ''' <summary>
        ''' Chooses the verb in LibelleContact. Recreation marks a row whose UID_SYNC was not found
        ''' among the source contacts.
        ''' </summary>
        Creation = 0
        Modification = 1
        Suppression = 2
        Recreation = 3
    End Enum

#End Region

End Class
