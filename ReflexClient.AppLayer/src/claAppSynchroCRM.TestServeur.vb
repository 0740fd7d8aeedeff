Imports ReflexClient.Common
Imports ReflexClient.Common.dsAgenda
Imports ReflexClient.Common.dsAgenda.tt_agendaDataTable
Imports ReflexClient.Common.dsAgenda.tt_agendaRow
Imports ReflexClient.DataLayer
Imports CalreVo.Kernel
Imports ReflexClient.Common.dsCRM
Imports System.Net.Mail
Imports System.Data.SqlClient
Imports ClosedXML
Imports ReflexClient.Common.dsBase
Imports ReflexClient.Common.dsPaiementFacture
Imports ReflexClient.Common.dsSynchroCRM


Partial Public Class claAppSynchroCRM
    Inherits claAppRoot



    ''' <summary>
    ''' Checks that the exchange server can be used. It initializes the server connection, tests the
    ''' network when the server is remote, connects, confirms the server base is initialised and, if
    ''' requested, enabled by its administrator. It then reads the SQL Server versions, loads the
    ''' cube types to export and optionally the environment list, and disconnects. Each failure sets
    ''' a localized m_CompteRendu_Session and returns False.
    ''' </summary>
    Public Function Tester_Connexion_Serveur(ByVal p_Tester_Disponibilite As Boolean, ByVal p_Charger_Environnements As Boolean) As Boolean 'RRR

        ' The session indicators are reset before each test.
        InitIndicateursSession()

        ' The While True block runs once; its only exits are Exit While after the last step and
        ' Exit Function on a failure.
        While True

            'Connexion au serveur
            _oBag.AddTraceIn(HstrClsMembrName)

            Dim vMessage As String = Loc.GetText(Asy.IdRes, "", "La tentative de connexion au serveur SQL contenant la base de données CRM a échouée. Impossible de synchroniser avec ce serveur.", New String() {})

            'Test connexion au serveur
            If Init_ConnexionBase_Serveur() = False Then
                m_CompteRendu_Session = Loc.GetText(Asy.IdRes, "", "Accès à la base d'échange", New String() {}) & vbLf & _ErrorMsg & vbLf
                _oBag.AddTrace(String.Format("Erreur : {0}", _ErrorMsg), 0)
                _oBag.AddTraceOut(HstrClsMembrName)
                Tester_Connexion_Serveur = False
                If Tester_Connexion_Serveur = False Then Exit Function
            End If

            ' Same rule as in Effectue_Session_Synchro_Flash: a host name starting with this
            ' computer's name skips the network test.
            If Srv_Host.ToLower.StartsWith(My.Computer.Name.ToLower) = False Then

                'Test connexion au serveur
                If CalreVo.Kernel.SystemTools.IsNetworkAvailable() = False Then

                    m_CompteRendu_Session = Loc.GetText(Asy.IdRes, "", "Le réseau n'est pas accessible depuis votre poste, votre connexion au serveur SQL contenant la base de données CRM a échouée. Impossible de synchroniser avec ce serveur.", New String() {})
                    _oBag.AddTrace(String.Format("Erreur : {0}", "Pas de réseau"), 0)
                    _oBag.AddTraceOut(HstrClsMembrName)
                    Tester_Connexion_Serveur = False
                    If Tester_Connexion_Serveur = False Then Exit Function

                End If

            End If

            'Test connexion au Serveur => OK
            If Connecter_Serveur() = False Then
                m_CompteRendu_Session = Loc.GetText(Asy.IdRes, "", "Accès à la base d'échange", New String() {}) & vbLf & Loc.GetText(Asy.IdRes, "", "La tentative de connexion au serveur {0} a échouée. Impossible de synchroniser avec ce serveur.", New String() {m_oReflexDbServeur.Srv_Machine})
                _oBag.AddTraceOut(HstrClsMembrName)
                Tester_Connexion_Serveur = False
                If Tester_Connexion_Serveur = False Then Exit Function
            End If

            'Connexion à la base distante
            If m_oReflexDbServeur.DetermineBaseServeurInitialisee() = False Then
                m_CompteRendu_Session = Loc.GetText(Asy.IdRes, "", "La tentative de connexion à la base SQL a échouée. Impossible de synchroniser avec cette base.", New String() {})
                Terminate_SynchroCRM()
                _oBag.AddTrace(String.Format("Erreur : {0}", "Echec connexion" & m_oReflexDbServeur.ErrorMsg), 0)
                _oBag.AddTraceOut(HstrClsMembrName)
                Tester_Connexion_Serveur = False
                If Tester_Connexion_Serveur = False Then Exit Function
            End If

            ' Availability is checked only when p_Tester_Disponibilite is True; otherwise a base
            ' disabled by its administrator still passes.
            If p_Tester_Disponibilite AndAlso m_oReflexDbServeur.Srv_Enabled = False Then
                m_CompteRendu_Session = Loc.GetText(Asy.IdRes, "", "Accès à la base d'échange", New String() {}) & vbLf & Loc.GetText(Asy.IdRes, "", "Cette base SQL en cours de synchronisation a été rendue non disponible par son administrateur, veuillez contacter votre administrateur informatique.", New String() {})
                Terminate_SynchroCRM()
                _oBag.AddTrace(String.Format("Erreur : {0}", "Datase non disponible"), 0)
                _oBag.AddTraceOut(HstrClsMembrName)
                Tester_Connexion_Serveur = False
                If Tester_Connexion_Serveur = False Then Exit Function
            End If

            'Contrôle des versions SQL
            Verifier_Version_SQLServer()
            ' The version call above refreshes both SQLServer_Version values without affecting the
            ' result. The cube type list is loaded while the connection is still open.
            Init_ListeTypeCubeAExporter()

            ' Environments are loaded before the disconnect below, while the connection is still
            ' open.
            If p_Charger_Environnements Then ChargerListeEnv()

            'Déconnexion de la base
            Terminate_SynchroCRM()

            Exit While
        End While

        _oBag.AddTraceOut(HstrClsMembrName)

        'Test retour critère bon fonctionnement
        Return True

    End Function

    ''' <summary>
    ''' Runs three checks in order: base version, coherence of the current base, then SQL Server
    ''' version. The first failure gets context added in front of _ErrorMsg and returns False; on
    ''' success the method disconnects and returns True.
    ''' </summary>
    Public Function Controler_Version_Serveur() As Boolean

        InitIndicateursSession()

        While True

            If Verifier_Version_Base() = False Then
                _ErrorMsg = Loc.GetText(Asy.IdRes, "", "La base SQL sur le serveur", New String() {}) & vbLf & _ErrorMsg
                Controler_Version_Serveur = False
                If Controler_Version_Serveur = False Then Exit Function
            End If

            If Verifier_Cohérence_Base_En_Cours() = False Then
                _ErrorMsg = Loc.GetText(Asy.IdRes, "", "ReflexMSC PocketPC ou une librairie système externe", New String() {}) & vbLf & _ErrorMsg
                Controler_Version_Serveur = False
                If Controler_Version_Serveur = False Then Exit Function
            End If

            If Verifier_Version_SQLServer() = False Then
                ' The message depends on whether the server machine is this workstation, compared
                ' case-insensitively with Environment.MachineName. Both variants then get the
                ' advice about other users' accessibility declarations.
                If m_oReflexDbServeur.Srv_Machine.ToLower <> Environment.MachineName.ToLower Then
                    _ErrorMsg = Loc.GetText(Asy.IdRes, "", "Cette base {0} est sur un serveur {1} dont la version est plus récente que la votre, et que vous avez déclarée accessible.", New String() {m_oReflexDbServeur.Srv_DataBaseName, m_oReflexDbServeur.Srv_Machine})
                Else
                    _ErrorMsg = Loc.GetText(Asy.IdRes, "", "La base de données SQL {0} est sur ce poste local, et la version détectée est plus récente que la votre, et que vous avez déclarée accessible", New String() {m_oReflexDbServeur.Srv_DataBaseName})
                End If
                _ErrorMsg &= Environment.NewLine & Loc.GetText(Asy.IdRes, "", "Pour mettre à jour il faut changer la déclaration d'accessibilité de vos bases SQL sur les postes des autres utilisateurs.", New String() {})
                Terminate_SynchroCRM()
                Controler_Version_Serveur = False
                If Controler_Version_Serveur = False Then Exit Function
            End If

            Exit While
        End While

        'Quitte scans fichiers
        Terminate_SynchroCRM()

        'Test retour critère bon fonctionnement
        Return True

    End Function


    ''' <summary>
    ''' Returns True as soon as one active base in the server's base list has a client type other
    ''' than the standard type. An empty list, or one with only standard or inactive bases, gives
    ''' False.
    ''' </summary>
    Public Function Existe_Base_ERP() As Boolean

        Existe_Base_ERP = False

        Dim ldst_base0 As New dsBase0
        Call m_oReflexDbServeur.Fill_Liste_Base(ldst_base0)

        For Each l_row_base As dsBase0.crmx_baseRow In ldst_base0.crmx_base.Rows
            ' And evaluates both operands, so actif is read even for standard bases.
            If l_row_base.type_client <> cst_type_client_standard And l_row_base.actif Then
                Existe_Base_ERP = True
                Exit For
            End If
        Next

    End Function

    ' Type client des bases ordinaires : les autres types sont des bases ERP
    Private Const cst_type_client_standard As String = "standard"

    ' Nom de la méthode appelante, pour les traces d'entrée et de sortie
    Private ReadOnly Property HstrClsMembrName() As String
        Get
            ' Frame 0 is this getter, so frame 1 is the method that read the property. Combined
            ' with the runtime type name, this gives e.g.
            ' claAppSynchroCRM.Tester_Connexion_Serveur.
            Return Me.GetType.Name & "." & New StackFrame(1).GetMethod.Name
        End Get
    End Property

    ' La version SQL Server du serveur ne doit pas être plus récente que celle du poste
    Private Function Verifier_Version_SQLServer() As Boolean
        ' Both versions are read again before the comparison, so each call reflects the current
        ' connections.
        m_oReflexDbServeur.Lire_Version_SQLServer()
        m_oReflexDbClientLocale.Lire_Version_SQLServer()
        Return CalreVo.Kernel.StringTools.Comparer_Versions(m_oReflexDbServeur.SQLServer_Version, m_oReflexDbClientLocale.SQLServer_Version, 0) <= 0
    End Function

    ' La base serveur doit être dans la version de l'application
    Private Function Verifier_Version_Base() As Boolean
        ' m_Flag_Version_Serveur_Differente is set on a mismatch and is not cleared by this method
        ' when the versions match. The message shows the server base version and
        ' claDataBaseScripts.VersionBaseActuelle.
        If Verifier_Cohérence_Version() Then Return True
        m_Flag_Version_Serveur_Differente = True
        _ErrorMsg = Loc.GetText(Asy.IdRes, "", "La version {0} de la base serveur diffère de celle de l'application ({1}).", m_oReflexDbServeur.Version_Base, claDataBaseScripts.VersionBaseActuelle)
        Return False
    End Function

End Class
