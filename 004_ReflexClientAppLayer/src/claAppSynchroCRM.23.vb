Option Strict Off
Option Explicit On

Imports ReflexClient.ClientLayer
Imports ReflexClient.DataLayer
Imports System.Math
Imports ClosedXML.Excel
Imports j.aao

Partial Public Class claAppSynchroCRM
    Inherits claAppRoot

    Private arv As Integer

    'Début de module
    Public Function Debute_DeclarationBaseCliente() As Boolean
        Dim l_top_all_ok As Boolean
        Dim l_has_error As Boolean
        l_top_all_ok = False
        'On initialise les variables de synchro.
        Call axo()
        l_has_error = Not axv()
        If l_has_error Then
            atl = Loc.GetText(Asy.IdRes,
                          "Erreur",
                          "Erreur d'accès à Reflex.",
                          {}) + "   " + _ErrorMsg + "   "
        Else
            'On teste la connexion au serveur requis par la synchro CRM.
            l_has_error = Not axr()
            If l_has_error Then
                atl = Loc.GetText(Asy.IdRes,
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
                    atl = Loc.GetText(Asy.IdRes,
                                "Erreur",
                                "Erreur d'accès à Reflex.",
                                {}) + "   " +
                        Loc.GetText(Asy.IdRes,
                                "",
                                "Aucune base entreprise avec le code utilisateur Windows choisi n'est définie côté Serveur.",
                                {})
                    Call axs()
                Else
                    'On vérifie qu'il n'y a pas de synchro Web en cours.
                    l_has_error = Not ayc()
                    If l_has_error Then
                        atl = Loc.GetText(Asy.IdRes,
                                "Erreur",
                                "Erreur d'accès à Reflex.",
                                {}) + "   " +
                        Loc.GetText(Asy.IdRes,
                                "",
                                "Une synchronisation Web {0} est en cours. Aucune autre synchronisation n'est autorisée.",
                                {m_oReflexDbServeur.Srv_DataBaseName, m_oReflexDbServeur.Srv_Machine})
                        Call axs()
                    Else
                        'on priorise les droits et la dimension avant la synchro
                        Call axw()
                        'On met à jour la connexion SQL.
                        Call axx()
                        'On pose le lock de synchronisation.
                        l_has_error = Not Poser_Lock_Synchronisation()
                        If l_has_error Then
                            atl = Loc.GetText(Asy.IdRes,
                                "Erreur",
                                "Erreur d'accès à Reflex.",
                                {}) + "   " + atl
                            Call axs()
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
        Dim l_top_all_ok As Boolean
        Dim l_has_error As Boolean
        l_top_all_ok = False
        'Exécution de la phase de déclaration de la base cliente
        l_has_error = Not bbf(p_nom_base, p_nom_machine, p_nom_proprietaire)
        If l_has_error Then
            atl = Loc.GetText(Asy.IdRes,
                          "Déclaration",
                          "Problème avec la déclaration de la base cliente.",
                          {})
            atl = atl + Environment.NewLine + _ErrorMsg
        End If
        If Not l_has_error Then
            atl = Loc.GetText(Asy.IdRes, "", "", {})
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
        Dim l_top_all_ok As Boolean
        Dim l_has_error As Boolean
        l_top_all_ok = False
        'Exécution de la phase de déclaration de la base cliente
        l_has_error = Not Pas_Effectue_Config(p_nom_base, p_nom_machine, p_datasourcename, p_nom_erp)
        If l_has_error Then
            atl = Loc.GetText(Asy.IdRes,
                          "Déclaration",
                          "Problème avec la déclaration de la base cliente.",
                          {})
            atl = atl + Environment.NewLine + _ErrorMsg
        Else
            Call m_oReflexDbServeur.WriteBaseRegistry(arv, "Synchro ERP", True)
            Call m_oReflexDbServeur.WriteBaseRegistry(arv, "", True)
            atl = Loc.GetText(Asy.IdRes, "", "", {})
            l_top_all_ok = True
        End If
        'On retourne le top du résultat
        Effectue_DeclarationBaseClienteERP = l_top_all_ok
    End Function

    'Termine Déclaration de base cliente
    Public Sub Termine_DeclarationBaseCliente()
        'On supprime le lock de synchronisation.
        Call Supprimer_Lock_Synchronisation()
        Call axs()
    End Sub

    'Script de modification de la base serveur
    Private Function bac() As Boolean
        Dim l_top_all_ok As Boolean
        Dim l_has_error As Boolean
        l_top_all_ok = False
        l_has_error = Not ayb()
        If l_has_error Then
            atf += 1
            atl = _ErrorMsg
            l_top_all_ok = False
        Else
            l_has_error = Not ayf()
            If l_has_error Then
                atf += 1
                atl = _ErrorMsg
                l_top_all_ok = False
            Else
                Call riseProgress(5, Loc.GetText(Asy.IdRes, "Déclaration de la base", "", {}))
                ath = ""
                l_has_error = Not f_Ouvrir_session()
                If l_has_error Then
                    atf += 1
                    atl = Loc.GetText(Asy.IdRes, "", "", {})
                    atl = atl + Environment.NewLine + _ErrorMsg
                    l_top_all_ok = False
                Else
                    l_has_error = Not ayj(2)
                    If l_has_error Then
                        atf += 1
                        atl = Loc.GetText(Asy.IdRes, "", "", {})
                        atl = atl + Environment.NewLine + _ErrorMsg
                        ath = ""
                        Call f_Fermer_session()
                        l_top_all_ok = False
                    Else
                        l_top_all_ok = True
                    End If
                End If
            End If
        End If
        bac = l_top_all_ok
    End Function

End Class
