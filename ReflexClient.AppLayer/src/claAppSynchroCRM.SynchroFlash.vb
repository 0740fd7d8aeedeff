Imports ReflexClient.AppLayer.AppSynchroCRM.dic
Imports ReflexClient.Common
Imports CalreVo.Kernel
Imports d = ReflexClient.DataLayer

Partial Public Class claAppSynchroCRM
    Inherits claAppRoot

#Region "Attributes"

    ''' <summary>
    ''' When True, Debute_Synchro_Client_Serveur assigns the literal session label instead of the
    ''' localized one.
    ''' </summary>
    Private _bolServeurSiege As Boolean

#End Region

#Region "Methodes"

#Region "Public"

    ''' <summary>
    ''' Runs a quick synchronization: it checks network reachability, initializes, checks that
    ''' SynchroCRM is enabled and loads previous sessions. It skips the pass when a server lock of
    ''' certain session types already exists; otherwise it delegates to
    ''' Effectue_Session_Synchro_Client_Serveur and returns that result.
    ''' </summary>
    Public Function Effectue_Session_Synchro_Flash() As Boolean

        Dim bag = _oBag
        Const TraceSection As String = "f901ba2b-9c86-46e1-946a-d02d0725732a" '"Effectue_Session_Synchro_Flash"

        bag.AddTraceIn(TraceSection)
        Dim bolok As Boolean

        InitSession("")

        ' The network test is skipped when the server host name starts with this computer's name,
        ' compared case-insensitively, so a server on this workstation does not depend on network
        ' availability.
        If Not Srv_Host.ToLower().StartsWith(My.Computer.Name.ToLower()) AndAlso Not SystemTools.IsNetworkAvailable() Then

            Me.m_CompteRendu_Session = Loc.GetText(Asy.IdRes, "981f234a-48a4-4fac-a4c0-aee05dff11a6", "La connexion Internet ne semble pas disponible, vérifiez vos paramètres réseau et internet", New String() {})
            bag.AddTrace(String.Format("", ""), 1)
            bag.AddTraceOut("f901ba2b-9c86-46e1-946a-d02d0725732a") '"Effectue_Session_Synchro_Flash")
            Effectue_Session_Synchro_Flash = False
            Exit Function
        End If

        ' A Pb_init failure returns without calling Fin_Process, as does the network failure
        ' above; every later exit calls it.
        If Not Pb_init("") Then

            bag.AddTraceOut("f901ba2b-9c86-46e1-946a-d02d0725732a") '"Effectue_Session_Synchro_Flash")
            Effectue_Session_Synchro_Flash = False
            Exit Function
        End If

        If Not Is_Connexion_SynchroCRM_Enabled() Then

            bag.AddTraceOut("f901ba2b-9c86-46e1-946a-d02d0725732a") '"Effectue_Session_Synchro_Flash")
            Fin_Process("")
            Effectue_Session_Synchro_Flash = False
            Exit Function
        End If

        If Not Get_Sessions_Précédentes() Then

            Me.m_CompteRendu_Session = _ErrorMsg
            bag.AddTraceOut("f901ba2b-9c86-46e1-946a-d02d0725732a") '"Effectue_Session_Synchro_Flash")
            Fin_Process("")
            Effectue_Session_Synchro_Flash = False
            Exit Function
        End If

        ' A new lock reader is bound to the current server connection. It is set back to Nothing
        ' only on the path that runs the synchronization.
        Me.m_oLockServeur = New claAppLockServeur(_oBag, Me.m_oReflexDbServeur)

        If Me.m_oLockServeur.Read_Lock_Synchronisation_Serveur() Then

            ' An existing lock of one of the listed session types ends the run without
            ' synchronizing. The method still returns True with a localized report, so callers see
            ' no failure.
            If Me.m_oLockServeur.Lock_Serveur_Type_Session = "" OrElse
               Me.m_oLockServeur.Lock_Serveur_Type_Session = "" OrElse
               Me.m_oLockServeur.Lock_Serveur_Type_Session = "" Then

                Me.m_CompteRendu_Session = Loc.GetText(Asy.IdRes, "", "", New String() {})
                bag.AddTraceOut("f901ba2b-9c86-46e1-946a-d02d0725732a") '"Effectue_Session_Synchro_Flash")
                Fin_Process("")
                Effectue_Session_Synchro_Flash = True
                Exit Function
            End If

        End If

        'Synchronise une table ou toutes les tables
        bolok = Effectue_Session_Synchro_Client_Serveur()
        ' Fin_Process runs whatever the result of the pass, and that result is returned unchanged.
        Fin_Process("")
        Me.m_oLockServeur = Nothing
        bag.AddTraceOut("f901ba2b-9c86-46e1-946a-d02d0725732a") '"Effectue_Session_Synchro_Flash")
        Effectue_Session_Synchro_Flash = bolok

    End Function

    ''' <summary>
    ''' Prepares a client/server synchronization and ends by taking the synchronization lock. It
    ''' returns False at the first failed check; m_CompteRendu_Session is set for the
    ''' previous-session, version and pending-change checks.
    ''' </summary>
    Public Function Debute_Synchro_Client_Serveur(ByVal p_verifier_maj_en_attente As Boolean,
          ByVal p_Type_Session As String) As Boolean

        Dim bag = _oBag
        Const TraceSection As String = "ec5c20bb-c20e-40f8-80d9-67e3b3ac278c" '"Debute_Synchro_Client_Serveur"
        bag.AddTraceIn(TraceSection)

        Dim bolok As Boolean

        InitSession(p_Type_Session)

        ' The label chosen here later appears in the report header built by f_Fermer_session.
        If Me._bolServeurSiege Then

            Me.m_Id_Session = ""

        Else

            Me.m_Id_Session = Loc.GetText(Asy.IdRes, "05fc4a0b-80ee-406a-8513-5d1b81a01a05", "Synchronisation", New String() {})

        End If

        If Not Pb_init("") Then

            bag.AddTraceOut("ec5c20bb-c20e-40f8-80d9-67e3b3ac278c") '"Debute_Synchro_Client_Serveur")
            Debute_Synchro_Client_Serveur = False
            Exit Function

        End If

        If Not Is_Connexion_SynchroCRM_Enabled() Then

            bag.AddTraceOut("ec5c20bb-c20e-40f8-80d9-67e3b3ac278c") '"Debute_Synchro_Client_Serveur")
            Debute_Synchro_Client_Serveur = False
            Exit Function

        End If

        If Not Get_Sessions_Précédentes() Then

            Me.m_CompteRendu_Session = _ErrorMsg
            bag.AddTraceOut("")
            Debute_Synchro_Client_Serveur = False
            Exit Function

        End If

        If Not Verifier_Version_Base() Then

            Me.m_CompteRendu_Session = _ErrorMsg
            bag.AddTraceOut("ec5c20bb-c20e-40f8-80d9-67e3b3ac278c") '"Debute_Synchro_Client_Serveur")
            Debute_Synchro_Client_Serveur = False
            Exit Function

        End If

        ' Vérifier si une synchro n'est pas déjà en cours
        If p_verifier_maj_en_attente Then

            ' A False result from the pending-change check is treated as a synchronization already
            ' in progress. m_Flag_Aucune_Maj_enAttente is set, and the run stops before any lock
            ' is taken.
            If Verifier_Modifications_Non_Récupérées() = False Then

                Me.m_Flag_Aucune_Maj_enAttente = True
                Me.m_CompteRendu_Session = Loc.GetText(Asy.IdRes, "6b6462c1-c803-4629-a291-630e2faa35ed", "Vous avez déjà une synchronisation en cours. Si vous pensez qu'il n'y a pas de synchronisation en cours, vous pouvez sélectionner dans le menu Gestion >> Synchronisation >> Annuler Synchronisation en cours", New String() {})
                bag.AddTraceOut("ec5c20bb-c20e-40f8-80d9-67e3b3ac278c") '"Debute_Synchro_Client_Serveur")
                Debute_Synchro_Client_Serveur = False
                Exit Function

            End If

        End If

        ' Toujours mettre un lock
        bolok = Poser_Lock_Synchronisation()
        bag.AddTraceOut("ec5c20bb-c20e-40f8-80d9-67e3b3ac278c") '"Debute_Synchro_Client_Serveur")
        ' The lock result alone decides the return value. Supprimer_Lock_Synchronisation, called
        ' from Termine_Synchro_Client_Serveur, releases the lock.
        Debute_Synchro_Client_Serveur = bolok

    End Function

#End Region

#End Region
End Class
