Option Strict Off
Option Explicit On

Imports ReflexClient.ClientLayer
Imports ReflexClient.DataLayer
Imports System.Math
Imports ClosedXML.Excel
Imports j.aao

Partial Public Class claAppSynchroCRM
    Inherits claAppRoot


    'Début de module
    Public Function Debute_DeclarationBaseCliente() As Boolean
        ' Runs the checks in a fixed order: session indicators, local connection, server
        ' connection, server entry enabled, no other session running, and then the synchronisation
        ' lock. Each step runs only if the previous one passed. Once the server connection is
        ' open, a later failure closes it. Returns True only when no step failed.
        Dim l_top_all_ok As Boolean
        Dim l_has_error As Boolean
        l_top_all_ok = False
        'On initialise les variables de synchro.
        Call InitIndicateursSession()
        l_has_error = Not Init_ConnexionBase_Serveur()
        If l_has_error Then
            m_CompteRendu_Session = Loc.GetText(Asy.IdRes,
                          "Erreur",
                          "Erreur d'accès à Reflex.",
                          {}) + "   " + _ErrorMsg + "   "
        Else
            'On teste la connexion au serveur requis par la synchro CRM.
            l_has_error = Not Connecter_Serveur()
            If l_has_error Then
                m_CompteRendu_Session = Loc.GetText(Asy.IdRes,
                             "Erreur",
                             "Erreur d'accès à Reflex.",
                             {}) + "   " +
                     Loc.GetText(Asy.IdRes,
                             "Problème de connexion",
                             "Le logiciel CRM est disponible mais n'est pas à jour au regard de la dernière livraison effectuée par REFLEX.",
                             {})
            Else
                'On vérifie qu'il existe bien côté serveur une base d'entreprise.
                l_has_error = Not m_oReflexDbServeur.Srv_Enabled
                If l_has_error Then
                    m_CompteRendu_Session = Loc.GetText(Asy.IdRes,
                                "Erreur",
                                "Erreur d'accès à Reflex.",
                                {}) + "   " +
                        Loc.GetText(Asy.IdRes,
                                "",
                                "Aucune base entreprise avec le code utilisateur Windows choisi n'est définie côté Serveur.",
                                {})
                    ' From here on the server connection is open, so every failure path closes it
                    ' before returning.
                    Call Terminate_SynchroCRM()
                Else
                    'On vérifie qu'il n'y a pas de synchro Web en cours.
                    l_has_error = Not Get_Sessions_Précédentes()
                    If l_has_error Then
                        m_CompteRendu_Session = Loc.GetText(Asy.IdRes,
                                "Erreur",
                                "Erreur d'accès à Reflex.",
                                {}) + "   " +
                        Loc.GetText(Asy.IdRes,
                                "",
                                "Une synchronisation Web {0} est en cours. Aucune autre synchronisation n'est autorisée.",
                                {m_oReflexDbServeur.Srv_DataBaseName, m_oReflexDbServeur.Srv_Machine})
                        Call Terminate_SynchroCRM()
                    Else
                        'on priorise les droits et la dimension avant la synchro
                        Call Init_VerifierLockSynchronisation()
                        'On met à jour la connexion SQL.
                        Call Init_ListeTypeCubeAExporter()
                        'On pose le lock de synchronisation.
                        l_has_error = Not Poser_Lock_Synchronisation()
                        If l_has_error Then
                            ' The existing contents of m_CompteRendu_Session are kept after the
                            ' generic prefix.
                            m_CompteRendu_Session = Loc.GetText(Asy.IdRes,
                                "Erreur",
                                "Erreur d'accès à Reflex.",
                                {}) + "   " + m_CompteRendu_Session
                            Call Terminate_SynchroCRM()
                            l_top_all_ok = False
                        End If
                    End If
                End If
            End If
        End If
        If Not l_has_error Then
            l_top_all_ok = True
        End If
        'On retourne le top du résultat.
        Debute_DeclarationBaseCliente = l_top_all_ok
    End Function

    'Effectue Déclaration de base cliente
    Public Function Effectue_DeclarationBaseCliente(p_nom_base As String,
                                                    p_nom_machine As String,
                                                    p_nom_proprietaire As String) As Boolean
        ' Wraps Set_New_Id_Base. On failure the report gets the localized heading and _ErrorMsg on
        ' a new line; on success the report is replaced and True is returned.
        Dim l_top_all_ok As Boolean
        Dim l_has_error As Boolean
        l_top_all_ok = False
        'Exécution de la phase de déclaration de la base cliente
        l_has_error = Not Set_New_Id_Base(p_nom_base, p_nom_machine, p_nom_proprietaire)
        If l_has_error Then
            m_CompteRendu_Session = Loc.GetText(Asy.IdRes,
                          "Déclaration",
                          "Problème avec la déclaration de la base cliente.",
                          {})
            m_CompteRendu_Session = m_CompteRendu_Session + Environment.NewLine + _ErrorMsg
        End If
        If Not l_has_error Then
            m_CompteRendu_Session = Loc.GetText(Asy.IdRes, "", "", {})
            l_top_all_ok = True
        End If
        'On retourne le top du résultat
        Effectue_DeclarationBaseCliente = l_top_all_ok
    End Function

    'Effectue Déclaration de base cliente
    Public Function Effectue_DeclarationBaseClienteERP(p_nom_base As String,
                                                       p_nom_machine As String,
                                                       p_datasourcename As String,
                                                       p_nom_erp As String) As Boolean
        ' ERP variant: on success, it writes two base registry entries on the server for
        ' m_ID_Base_Attribue before reporting success; on failure it writes nothing.
        Dim l_top_all_ok As Boolean
        Dim l_has_error As Boolean
        l_top_all_ok = False
        'Exécution de la phase de déclaration de la base cliente
        l_has_error = Not Pas_Effectue_Config(p_nom_base, p_nom_machine, p_datasourcename, p_nom_erp)
        If l_has_error Then
            m_CompteRendu_Session = Loc.GetText(Asy.IdRes,
                          "Déclaration",
                          "Problème avec la déclaration de la base cliente.",
                          {})
            m_CompteRendu_Session = m_CompteRendu_Session + Environment.NewLine + _ErrorMsg
        Else
            Call m_oReflexDbServeur.WriteBaseRegistry(m_ID_Base_Attribue, "Synchro ERP", True)
            Call m_oReflexDbServeur.WriteBaseRegistry(m_ID_Base_Attribue, "", True)
            m_CompteRendu_Session = Loc.GetText(Asy.IdRes, "", "", {})
            l_top_all_ok = True
        End If
        'On retourne le top du résultat
        Effectue_DeclarationBaseClienteERP = l_top_all_ok
    End Function

    'Termine Déclaration de base cliente
    Public Sub Termine_DeclarationBaseCliente()
        'On supprime le lock de synchronisation.
        Call Supprimer_Lock_Synchronisation()
        ' The lock is removed first, while the server connection that Terminate_SynchroCRM closes
        ' is still open.
        Call Terminate_SynchroCRM()
    End Sub

    'Script de modification de la base serveur
    Private Function Recuperer_Tables_Parametres_Serveur() As Boolean
        ' Runs four steps in order: version coherence, server connection, opening a session, and
        ' rebuilding tables with mode 2. Each failure adds one to Nb_Erreurs and fills the report.
        ' Only a failed rebuild closes the session it opened; earlier failures have no session to
        ' close.
        Dim l_top_all_ok As Boolean
        Dim l_has_error As Boolean
        l_top_all_ok = False
        l_has_error = Not Verifier_Cohérence_Version()
        If l_has_error Then
            Nb_Erreurs += 1
            m_CompteRendu_Session = _ErrorMsg
            l_top_all_ok = False
        Else
            ' Verifier_Connexion_Serveur may reconnect here, which can change the login on
            ' m_oReflexDbServeur through Connecter_Serveur.
            l_has_error = Not Verifier_Connexion_Serveur()
            If l_has_error Then
                Nb_Erreurs += 1
                m_CompteRendu_Session = _ErrorMsg
                l_top_all_ok = False
            Else
                Call riseProgress(5, Loc.GetText(Asy.IdRes, "Déclaration de la base", "", {}))
                m_Message_Erreur = ""
                l_has_error = Not f_Ouvrir_session()
                If l_has_error Then
                    Nb_Erreurs += 1
                    m_CompteRendu_Session = Loc.GetText(Asy.IdRes, "", "", {})
                    m_CompteRendu_Session = m_CompteRendu_Session + Environment.NewLine + _ErrorMsg
                    l_top_all_ok = False
                Else
                    l_has_error = Not Reconstruction_Recuperation_Tables_Base(2)
                    If l_has_error Then
                        Nb_Erreurs += 1
                        m_CompteRendu_Session = Loc.GetText(Asy.IdRes, "", "", {})
                        m_CompteRendu_Session = m_CompteRendu_Session + Environment.NewLine + _ErrorMsg
                        m_Message_Erreur = ""
                        Call f_Fermer_session()
                        l_top_all_ok = False
                    Else
                        l_top_all_ok = True
                    End If
                End If
            End If
        End If
        Recuperer_Tables_Parametres_Serveur = l_top_all_ok
    End Function

End Class
