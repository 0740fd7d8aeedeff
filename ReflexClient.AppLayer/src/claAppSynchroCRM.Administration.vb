Imports ReflexClient.Common
Imports ReflexClient.DataLayer

Partial Public Class claAppSynchroCRM
    Inherits claAppRoot

#Region "Propriétés privées"
    ''' <summary>
    ''' Client database name; Reconstruction_Recuperation_Tables_Base appends it to the server
    ''' database name to build _DataBaseName_Server.
    ''' </summary>
    Private _DataBaseName_Client As String
    Private _DataBaseName_Server As String
    ''' <summary>
    ''' When True, the progress text in Reconstruction_Recuperation_Tables_Base includes the service
    ''' message and the table name; when False, the text is empty.
    ''' </summary>
    Private _Flag_Service_Active As Boolean
    ''' <summary>
    ''' Set only by Reconstruction_Complete_du_Client, before the full synchronization runs.
    ''' </summary>
    Private _Flag_Ignorer_Commune_FR As Boolean
#End Region

#Region "Reconstruction complète du client"
    ''' <summary>
    ''' Runs a full client synchronization under the synchronization lock and returns True only when
    ''' Nb_Erreurs is still zero afterward.
    ''' </summary>
    Public Function Reconstruction_Complete_du_Client(p_Flag_Ignorer_commune_fr As Boolean) As Boolean
        InitSession("")
        ' If initialization fails or SynchroCRM connections are disabled, the function returns at
        ' once, without Fin_Process.
        If Pb_init("") = False Then Return False
        If Is_Connexion_SynchroCRM_Enabled() = False Then Return False
        _Flag_Ignorer_Commune_FR = p_Flag_Ignorer_commune_fr
        ' The synchronization runs only if the lock could be posed, and the lock is removed right
        ' after it. Fin_Process is called whether or not the lock was obtained.
        If Poser_Lock_Synchronisation() Then
            Executer_Synchro_Complete()
            Supprimer_Lock_Synchronisation()
        End If
        Fin_Process(Loc.GetText(Asy.IdRes, "", "", New String() {}))
        Return Nb_Erreurs = 0
    End Function
#End Region

#Region "Début des administrations"
    ' L'administration se fait sur le serveur, dans une session d'administration, sous verrou :
    ' la connexion reste ouverte jusqu'au Termine_Administration_ correspondant
    Public Function Debute_Administration_Users() As Boolean
        Return Debuter_Administration("Administration des utilisateurs")
    End Function

    Public Function Debute_Administration_Parametres() As Boolean
        Return Debuter_Administration("Administration des paramètres")
    End Function

    Public Function Debute_Administration_Profils() As Boolean
        Return Debuter_Administration("Administration des profils")
    End Function

    Public Function Debute_Administration_Restrictions() As Boolean
        Return Debuter_Administration("Administration des restrictions")
    End Function

    Public Function Debute_Changement_Password() As Boolean
        Return Debuter_Administration("Changement de mot de passe")
    End Function

    ' Le mot de passe est dans la table des utilisateurs
    Public Function Termine_Changement_Password() As Boolean
        Return Termine_Administration_Users()
    End Function

    ''' <summary>
    ''' Shared start for all administration sessions: it initializes an administration session,
    ''' takes the lock, then opens the server session. On success the lock stays held until the
    ''' matching Termine_ method removes it.
    ''' </summary>
    Private Function Debuter_Administration(ByVal p_Message As String) As Boolean
        InitSession(c_Type_Session_Administration)
        If Pb_init("") = False Then Return False
        ' OrElse stops at the first failed check, so the lock is attempted only when connections
        ' are enabled.
        If Is_Connexion_SynchroCRM_Enabled() = False OrElse Poser_Lock_Synchronisation() = False Then
            Fin_Process("")
            Return False
        End If
        ' If the server session cannot be created, the lock just taken is released before
        ' returning, so it does not stay held.
        If Creation_Session_Administration_Serveur(p_Message) = False Then
            Supprimer_Lock_Synchronisation()
            Fin_Process("")
            Return False
        End If
        Return True
    End Function
#End Region

#Region "Fin des administrations"
    ''' <summary>
    ''' Ends a user administration session: it checks the server connection, copies the administered
    ''' user table back to the client, releases the lock and closes the process.
    ''' </summary>
    Public Function Termine_Administration_Users() As Boolean
        riseProgress(3, Loc.GetText(Asy.IdRes, "", "", New String() {}))
        ' If the connection check fails, the error is recorded and False is returned before
        ' Supprimer_Lock_Synchronisation and Fin_Process are reached.
        If Verifier_Connexion_Serveur() = False Then
            m_CompteRendu_Session = _ErrorMsg
            Nb_Erreurs += 1
            Return False
        End If
        ' Copy failures are counted in Nb_Erreurs instead of stopping the method, so the lock is
        ' still released and the result comes from the error count.
        Synchroniser_Users()
        Supprimer_Lock_Synchronisation()
        Fin_Process(Loc.GetText(Asy.IdRes, "", "", New String() {}))
        Return Nb_Erreurs = 0
    End Function

    Public Function Termine_Administration_Parametres(p_Flag_Modif As Boolean) As Boolean
        riseProgress(3, Loc.GetText(Asy.IdRes, "", "", New String() {}))
        If Verifier_Connexion_Serveur() = False Then
            m_CompteRendu_Session = _ErrorMsg
            Nb_Erreurs += 1
            Return False
        End If
        ' When p_Flag_Modif is False, no parameter table is copied, but the lock is still released
        ' and the process is still closed.
        Synchroniser_Parametres(p_Flag_Modif)
        Supprimer_Lock_Synchronisation()
        Fin_Process(Loc.GetText(Asy.IdRes, "", "", New String() {}))
        Return Nb_Erreurs = 0
    End Function

    Public Function Termine_Administration_Profils() As Boolean
        riseProgress(3, Loc.GetText(Asy.IdRes, "", "", New String() {}))
        If Verifier_Connexion_Serveur() = False Then
            m_CompteRendu_Session = _ErrorMsg
            Nb_Erreurs += 1
            Return False
        End If
        Synchroniser_Profils()
        Supprimer_Lock_Synchronisation()
        Fin_Process(Loc.GetText(Asy.IdRes, "", "", New String() {}))
        Return Nb_Erreurs = 0
    End Function

    Public Function Termine_Administration_Restrictions() As Boolean
        riseProgress(3, Loc.GetText(Asy.IdRes, "", "", New String() {}))
        If Verifier_Connexion_Serveur() = False Then
            m_CompteRendu_Session = _ErrorMsg
            Nb_Erreurs += 1
            Return False
        End If
        Synchroniser_Restrictions()
        Supprimer_Lock_Synchronisation()
        Fin_Process(Loc.GetText(Asy.IdRes, "", "", New String() {}))
        Return Nb_Erreurs = 0
    End Function
#End Region

#Region "methodes"
    ''' <summary>
    ''' Copies the parameter tables m_Tables(1..m_NbTablesParametre) from the server to the client
    ''' and stops with False at the first table that fails.
    ''' </summary>
    Private Function Reconstruction_Recuperation_Tables_Base(x_TypeEcran As Byte) As Boolean

        Dim i As Short
        Dim wVersion_Client As String
        Dim wVersion_Serveur As String

        ' The server name is qualified with the client database name. For example, server SRV and
        ' client CLI give "SRV.dbo.CLI".
        _DataBaseName_Server = m_oReflexDbServeur.Srv_DataBaseName & ".dbo." & _DataBaseName_Client
        For i = 1 To m_NbTablesParametre
            ' x_TypeEcran scales the progress steps. Synchroniser_Parametres passes 2, so table 1
            ' reports 11 and table 3 reports 15.
            riseProgress(9 + i * x_TypeEcran, IIf(_Flag_Service_Active = True, Loc.GetText(Asy.IdRes, "ID_DM_APPLI_SYNCHRONISATION_SRV_EN_FONCTION", "", New String() {}) & "" & m_Tables(i), ""))
            ' TTxt is copied only when the client and server version values differ. The server
            ' value is then written to the client, so the next run skips the copy until the server
            ' version changes.
            If m_Tables(i) = "TTxt" Then
                wVersion_Client = m_oReflexDbClientLocale.Registre.ReadKey("", "")
                wVersion_Serveur = m_oReflexDbServeur.Registre.ReadKey("", "")
                If wVersion_Client <> wVersion_Serveur Then
                    If Copy_DataTableFromCRM_ToClient(m_Tables(i)) = False Then Return False
                    m_oReflexDbClientLocale.Registre.WriteKey("", wVersion_Serveur)
                End If
            Else
                If Copy_DataTableFromCRM_ToClient(m_Tables(i)) = False Then Return False
            End If
        Next
        Return True
    End Function

#End Region

#Region "Tables rapatriées du serveur en fin d'administration"
    ''' <summary>
    ''' Each table name is read from the TableName of a new typed DataTable, so the name copied
    ''' always matches the dataset definition.
    ''' </summary>
    Private Sub Synchroniser_Users()
        Synchroniser_Tables_Administrees(New dsUser0.crmp_userDataTable().TableName)
    End Sub

    Private Sub Synchroniser_Profils()
        Synchroniser_Tables_Administrees(New dsProfil1.crmp_profilDataTable().TableName, New dsProfil1.crmp_profil_champDataTable().TableName, New dsProfil1.crmp_profil_regisDataTable().TableName)
    End Sub

    Private Sub Synchroniser_Restrictions()
        Synchroniser_Tables_Administrees(New dsRestriction0.crmp_restrictionDataTable().TableName)
    End Sub

    ' Les tables de paramètres ne sont reprises que si l'administration les a modifiées
    Private Sub Synchroniser_Parametres(ByVal p_Flag_Modif As Boolean)
        ' An error is counted only when changes were made and the reload failed. With no changes,
        ' nothing is reloaded.
        If p_Flag_Modif AndAlso Not Reconstruction_Recuperation_Tables_Base(2) Then
            Nb_Erreurs += 1
            m_CompteRendu_Session = _ErrorMsg
        End If
    End Sub

    ''' <summary>
    ''' Copies each named table from the server to the client in the order given. The first failure
    ''' adds one error, stores _ErrorMsg in the session report and skips the remaining tables.
    ''' </summary>
    Private Sub Synchroniser_Tables_Administrees(ByVal ParamArray p_Tables() As String)
        For Each l_Table As String In p_Tables
            If Not Copy_DataTableFromCRM_ToClient(l_Table) Then
                Nb_Erreurs += 1
                m_CompteRendu_Session = _ErrorMsg
                Exit Sub
            End If
        Next
    End Sub
#End Region

#Region "Existe_Modifs_Attente_Client"
    Public Function Existe_Modifs_Attente_Client() As Boolean
        ' A new claDataSynchroCRM over both databases replaces the previous m_oDataSynchroCRM on
        ' every call.
        m_oDataSynchroCRM = New claDataSynchroCRM(m_oReflexDbClientLocale, m_oReflexDbServeur)
        Return m_oDataSynchroCRM.Existe_Modifs_Attente_Client()
    End Function
#End Region

#Region "Liste de sélection des bases 'connues' (possibles à synchroniser)"
    Public Sub Fill_Liste_Base_ERP_sync_a_distance(p_ds_ListeBaseERP As Common.dsBase0)
        ' The dataset is cleared first so the server fill does not add to rows from an earlier
        ' call.
        p_ds_ListeBaseERP.Clear()
        m_oReflexDbServeur.Fill_Liste_Base_ERP_sync_a_distance(p_ds_ListeBaseERP)
    End Sub


#End Region

#Region "Gestion des tables de Recuperation"

    ''' <summary>
    ''' Sends the parameter tables from the client to the server in list order and returns False at
    ''' the first failure. Progress advances by two steps per table, starting at 11.
    ''' </summary>
    Private Function Envoyer_Tables_Client_Vers_Serveur() As Boolean

        Dim i As Short

        _DataBaseName_Server = _DataBaseName_Client & "" & m_oReflexDbServeur.Srv_DataBaseName
        For i = 1 To m_NbTablesParametre
            riseProgress(9 + 2 * i, Loc.GetText(Asy.IdRes, "", "", New String() {}) & "" & m_Tables(i))
            ' This entry of the list is not copied itself; Envoyer_Tables_Specifiques sends the
            ' system tables in its place.
            If m_Tables(i) = "" Then
                If Envoyer_Tables_Specifiques() = False Then Return False
            Else
                If Copy_DataTableFromClient_ToCRM(m_Tables(i)) = False Then Return False
            End If
        Next

        Return True
    End Function

    ' Les tables système de la base (claTables.TablesSysteme), envoyées une à une
    Private Function Envoyer_Tables_Specifiques() As Boolean
        Dim l_Tables As New claTables
        l_Tables.InitTablesSysteme()
        ' The system table list is 1-based, and the first failed copy stops the loop.
        For i As Integer = 1 To l_Tables.NbTablesSysteme
            If Copy_DataTableFromClient_ToCRM(l_Tables.TablesSysteme(i)) = False Then Return False
        Next
        Return True
    End Function

#End Region

End Class
