Imports ReflexClient.DataLayer
Imports ReflexClient.DialogLayer
Imports ReflexClient.Common

Partial Public Class claAppSynchroCRM
    Inherits claAppRoot


    ''' <summary>
    ''' Cleared by Pb_init at the start of each initialisation.
    ''' </summary>
    Private Str_Exception As String

    ''' <summary>
    ''' When True, Pb_init checks the SQL Server version right after reading it from the server.
    ''' </summary>
    Private bVerifier_Version As Boolean

    ''' <summary>
    ''' Counts failed steps across the session: Pb_init, Is_Connexion_SynchroCRM_Enabled and
    ''' Recuperer_Tables_Parametres_Serveur add to it, and nothing here resets it.
    ''' </summary>
    Private Nb_Erreurs As Integer
    ''' <summary>
    ''' Extra text that goes after the initialisation report only in interactive mode; batch runs
    ''' get the short report.
    ''' </summary>
    Private Str_Complement_Message As String


    ''' <summary>
    ''' Opens the local client base first and then the server base, and stops at the first failure.
    ''' On failure it adds one to Nb_Erreurs, calls riseProgress(-1, ""), puts a localized report in
    ''' m_CompteRendu_Session and returns False. If strMessage has zero length, the localized
    ''' default label is shown at progress 3.
    ''' </summary>
    Private Function Pb_init(ByVal strMessage As String) As Boolean
        Str_Exception = String.Empty

        If strMessage.Length = 0 Then
            strMessage = Loc.GetText(Asy.IdRes, "Msg_6358", "Connexion_en_cours")
        End If

        riseProgress(3, strMessage)

        'Init connection base client 
        If Not Me.Init_ConnexionBase_Serveur() Then
            Nb_Erreurs += 1
            riseProgress(-1, "")
            ' _ErrorMsg still holds the text that Init_ConnexionBase_Serveur left, so the report
            ' names the real cause.
            m_CompteRendu_Session = Loc.GetText(Asy.IdRes, "Msg_Erreur_Initialisation", "Erreur lors de l'initialisation") & " : " & _ErrorMsg & "."
            If Not _oBag.GlobalInfo.ModeBatch Then
                m_CompteRendu_Session &= Str_Complement_Message
            End If
            Return False
        End If

        'Init connection base CRM
        If Not Me.Connecter_Serveur() Then
            Nb_Erreurs += 1
            riseProgress(-1, "")
            ' The report names the server machine rather than the SQL detail, which
            ' Connecter_Serveur has already written to the trace.
            m_CompteRendu_Session = Loc.GetText(Asy.IdRes, "Msg_Erreur_Initialisation", "Erreur lors de l'initialisation") & " : " & Loc.GetText(Asy.IdRes, "Msg_Connexion_Serveur_Impossible", "Connexion au serveur {0} impossible", m_oReflexDbServeur.Srv_Machine)
            If Not _oBag.GlobalInfo.ModeBatch Then
                m_CompteRendu_Session &= Str_Complement_Message
            End If
            Return False
        End If

        'Lecture de la version de SQL Server
        m_oReflexDbServeur.Lire_Version_SQLServer()

        If bVerifier_Version Then
            Me.Verifier_Version_SQLServer()
        End If

        ' The data helper is built only after both connections succeed, since it is given both of
        ' them.
        Me.m_oDataSynchroCRM = New claDataSynchroCRM(m_oReflexDbClientLocale, Me.m_oReflexDbServeur)

        Return True
    End Function


    ''' <summary>
    ''' Shows 100% only when a closing message is given, then closes the server connection and calls
    ''' riseProgress(-1, "") last, the same call Pb_init makes on failure.
    ''' </summary>
    Private Sub Fin_Process(ByVal strMessage As String)

        If strMessage.Length > 0 Then
            riseProgress(100, strMessage)
        End If
        Me.Terminate_SynchroCRM()
        riseProgress(-1, "")

    End Sub

    ''' <summary>
    ''' Tries the server connection up to three times. The first try uses the configured login, the
    ''' second uses the fallback user with the first fallback password, and the third uses the same
    ''' user with the second password. Each SQL error is appended to _ErrorMsg, so after three
    ''' failures it holds all three. A changed login stays on m_oReflexDbServeur after the call.
    ''' </summary>
    Private Function Connecter_Serveur() As Boolean

        Dim StrTimeOutCnx As String
        ' A timeout of 0 is written to the trace as a label meaning no timeout, not as the number.
        If Me.m_oReflexDbServeur.Srv_Connection_TimeOut = 0 Then
            StrTimeOutCnx = "Connexion au serveur sans TimeOut"
        Else
            StrTimeOutCnx = Me.m_oReflexDbServeur.Srv_Connection_TimeOut.ToString()
        End If

        _oBag.AddTrace(String.Format("Serveur : {0} Base : {1} User : {2} Time Out : {3}", Me.m_oReflexDbServeur.Srv_Host, Me.m_oReflexDbServeur.Srv_DataBaseName, Me.m_oReflexDbServeur.Srv_Login, StrTimeOutCnx), 1)

        If Not Me.m_oReflexDbServeur.Initialize() Then
            _ErrorMsg = Me.m_oReflexDbServeur.ErrorMsg
            _oBag.AddTrace(String.Format("ERREUR SQL : {0}", Me.m_oReflexDbServeur.ErrorMsg), 1)
            Me.m_oReflexDbServeur.Srv_Login = My.Settings.ServerFallbackUserId
            Me.m_oReflexDbServeur.Srv_Password = My.Settings.ServerFallbackPassword
            _oBag.AddTrace(String.Format("Connexion au serveur SQL {0} base {1} avec l'utilisateur {2} : Echec {3}", Me.m_oReflexDbServeur.Srv_Host, Me.m_oReflexDbServeur.Srv_DataBaseName, Me.m_oReflexDbServeur.Srv_Login, StrTimeOutCnx), 1)

            If Not Me.m_oReflexDbServeur.Initialize() Then
                _ErrorMsg &= "ERREUR SQL : " & Me.m_oReflexDbServeur.ErrorMsg
                _oBag.AddTrace(String.Format("ERREUR SQL : {0}", Me.m_oReflexDbServeur.ErrorMsg), 1)
                Me.m_oReflexDbServeur.Srv_Login = My.Settings.ServerFallbackUserId
                Me.m_oReflexDbServeur.Srv_Password = My.Settings.ServerFallbackPassword2
                _oBag.AddTrace(String.Format("Connexion au serveur SQL {0} base {1} avec l'utilisateur {2} : Echec {3}", Me.m_oReflexDbServeur.Srv_Host, Me.m_oReflexDbServeur.Srv_DataBaseName, Me.m_oReflexDbServeur.Srv_Login, StrTimeOutCnx), 1)

                If Not Me.m_oReflexDbServeur.Initialize() Then
                    _ErrorMsg &= "ERREUR SQL : " & Me.m_oReflexDbServeur.ErrorMsg
                    _oBag.AddTrace(String.Format("ERREUR SQL : {0}", Me.m_oReflexDbServeur.ErrorMsg), 1)
                    Return False
                End If
            End If
        End If

        ' Registry options are read only once a connection is open, because they come from the
        ' server.
        Me.Init_Session_Serveur()
        _oBag.AddTrace("Connexion au serveur SQL établie", 1)
        Return True
    End Function

    ' Options du serveur lues dans son registre une fois la connexion établie (mêmes clés cachées
    ' que celles sous lesquelles ClaAppLayer les garde côté client)
    Private Sub Init_Session_Serveur()
        ' Only a value equal to "True", in any letter case, turns an option on; a missing key
        ' falls back to "False" and any other text also gives False.
        m_Registry_Srv_Option_CRM = String.Equals(m_oReflexDbServeur.Registre.ReadKey(t.bdy("", 63071), "False"), "True", StringComparison.OrdinalIgnoreCase)
        m_Registry_Srv_Option_Consolidation = String.Equals(m_oReflexDbServeur.Registre.ReadKey(t.bdy("", 61102), "False"), "True", StringComparison.OrdinalIgnoreCase)
        Init_VerifierLockSynchronisation()
    End Sub

    ''' <summary>
    ''' Closes the server connection only; the local client connection is left open.
    ''' </summary>
    Private Sub Terminate_SynchroCRM()
        Me.m_oReflexDbServeur.Terminate()
        _oBag.AddTrace("Fermeture de la connexion à la base SERVEUR ", 1)
    End Sub

    ''' <summary>
    ''' A server entry that is not enabled counts as an error in Nb_Erreurs before returning False.
    ''' </summary>
    Private Function Is_Connexion_SynchroCRM_Enabled() As Boolean

        If Not Me.m_oReflexDbServeur.Srv_Enabled Then
            Nb_Erreurs += 1
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Reconnects only when the server base is not connected. On failure it replaces the
    ''' accumulated SQL detail in _ErrorMsg with a short localized message naming the machine.
    ''' </summary>
    Private Function Verifier_Connexion_Serveur() As Boolean

        If Not Me.m_oReflexDbServeur.Base_est_connectee Then
            If Not Me.Connecter_Serveur() Then
                _ErrorMsg = Loc.GetText(Asy.IdRes, "Msg_6781", "Connexion_au_serveur") & " " & Loc.GetText(Asy.IdRes, "Msg_2609", "impossible") & " " & Loc.GetText(Asy.IdRes, "msg_1812", "Serveur : {0}", Me.m_oReflexDbServeur.Srv_Machine)
                Return False
            End If
        End If

        Return True
    End Function

End Class
