Imports ReflexClient.DataLayer

Partial Public Class claAppSynchroCRM
    Inherits claAppRoot

#Region "Propriétés privées"
    Private _DataBaseName_Client As String
    Private _DataBaseName_Server As String
    Private _Flag_Service_Active As Boolean
    Private _Flag_Ignorer_Commune_FR As Boolean
    Private _Nombre_Erreur_Recuperation As Integer
    Private _UltimateErrorMsg As String
    Private _Level_Recuperation As Short
    Private _ListeTableRecuperation As String()
#End Region

#Region "Reconstruction complète du client"
    Public Function Reconstruction_Complete_du_Client(p_Flag_Ignorer_commune_fr As Boolean) As Boolean
        Initialiser_Traitement("")
        If Ouvrir_Connexions("") = False Then Return False
        If Controler_Connexions() = False Then Return False
        _Flag_Ignorer_Commune_FR = p_Flag_Ignorer_commune_fr
        If Poser_Lock_Synchronisation() Then
            Executer_Reconstruction_Complete()
            Supprimer_Lock_Synchronisation()
        End If
        Terminer_Traitement(Loc.GetText(Asy.IdRes, "", "", New String() {}))
        Return _Nombre_Erreur_Recuperation = 0
    End Function
#End Region

#Region "Fin des administrations"
    Public Function Termine_Administration_Users() As Boolean
        Afficher_Etape(3, Loc.GetText(Asy.IdRes, "", "", New String() {}))
        If Verifier_Connexion_Serveur() = False Then
            _UltimateErrorMsg = _ErrorMsg
            _Nombre_Erreur_Recuperation += 1
            Return False
        End If
        Synchroniser_Users()
        Supprimer_Lock_Synchronisation()
        Terminer_Traitement(Loc.GetText(Asy.IdRes, "", "", New String() {}))
        Return _Nombre_Erreur_Recuperation = 0
    End Function

    Public Function Termine_Administration_Parametres(p_Flag_Modif As Boolean) As Boolean
        Afficher_Etape(3, Loc.GetText(Asy.IdRes, "", "", New String() {}))
        If Verifier_Connexion_Serveur() = False Then
            _UltimateErrorMsg = _ErrorMsg
            _Nombre_Erreur_Recuperation += 1
            Return False
        End If
        Synchroniser_Parametres(p_Flag_Modif)
        Supprimer_Lock_Synchronisation()
        Terminer_Traitement(Loc.GetText(Asy.IdRes, "", "", New String() {}))
        Return _Nombre_Erreur_Recuperation = 0
    End Function

    Public Function Termine_Administration_Profils() As Boolean
        Afficher_Etape(3, Loc.GetText(Asy.IdRes, "", "", New String() {}))
        If Verifier_Connexion_Serveur() = False Then
            _UltimateErrorMsg = _ErrorMsg
            _Nombre_Erreur_Recuperation += 1
            Return False
        End If
        Synchroniser_Profils()
        Supprimer_Lock_Synchronisation()
        Terminer_Traitement(Loc.GetText(Asy.IdRes, "", "", New String() {}))
        Return _Nombre_Erreur_Recuperation = 0
    End Function

    Public Function Termine_Administration_Restrictions() As Boolean
        Afficher_Etape(3, Loc.GetText(Asy.IdRes, "", "", New String() {}))
        If Verifier_Connexion_Serveur() = False Then
            _UltimateErrorMsg = _ErrorMsg
            _Nombre_Erreur_Recuperation += 1
            Return False
        End If
        Synchroniser_Restrictions()
        Supprimer_Lock_Synchronisation()
        Terminer_Traitement(Loc.GetText(Asy.IdRes, "", "", New String() {}))
        Return _Nombre_Erreur_Recuperation = 0
    End Function
#End Region

#Region "methodes"
    Private Function Reconstruction_Recuperation_Tables_Base(x_TypeEcran As Byte) As Boolean

        Dim i As Short
        Dim wVersion_Client As String
        Dim wVersion_Serveur As String

        _DataBaseName_Server = m_oReflexDbServeur.Srv_DataBaseName & ".dbo." & _DataBaseName_Client
        For i = 1 To _Level_Recuperation
            Afficher_Etape(9 + i * x_TypeEcran, IIf(_Flag_Service_Active = True, Loc.GetText(Asy.IdRes, "ID_DM_APPLI_SYNCHRONISATION_SRV_EN_FONCTION", "", New String() {}) & "" & _ListeTableRecuperation(i), ""))
            If _ListeTableRecuperation(i) = "TTxt" Then
                wVersion_Client = m_oReflexDbClientLocale.Registre.ReadKey("", "")
                wVersion_Serveur = m_oReflexDbServeur.Registre.ReadKey("", "")
                If wVersion_Client <> wVersion_Serveur Then
                    If Recuperer_Table_Serveur(_ListeTableRecuperation(i)) = False Then Return False
                    m_oReflexDbClientLocale.Registre.WriteKey("", wVersion_Serveur)
                End If
            Else
                If Recuperer_Table_Serveur(_ListeTableRecuperation(i)) = False Then Return False
            End If
        Next
        Return True
    End Function

#End Region

#Region "Existe_Modifs_Attente_Client"
    Public Function Existe_Modifs_Attente_Client() As Boolean
        m_oDataSynchroCRM = New claDataSynchroCRM(m_oReflexDbClientLocale, m_oReflexDbServeur)
        Return m_oDataSynchroCRM.Existe_Modifs_Attente_Client()
    End Function
#End Region

#Region "Liste de sélection des bases 'connues' (possibles à synchroniser)"
    Public Sub Fill_Liste_Base_ERP_sync_a_distance(p_ds_ListeBaseERP As Common.dsBase0)
        p_ds_ListeBaseERP.Clear()
        m_oReflexDbServeur.Fill_Liste_Base_ERP_sync_a_distance(p_ds_ListeBaseERP)
    End Sub


#End Region

#Region "Gestion des tables de Recuperation"

    Private Function Envoyer_Tables_Client_Vers_Serveur() As Boolean

        Dim i As Short

        _DataBaseName_Server = _DataBaseName_Client & "" & m_oReflexDbServeur.Srv_DataBaseName
        For i = 1 To _Level_Recuperation
            Afficher_Etape(9 + 2 * i, Loc.GetText(Asy.IdRes, "", "", New String() {}) & "" & _ListeTableRecuperation(i))
            If _ListeTableRecuperation(i) = "" Then
                If Envoyer_Tables_Specifiques() = False Then Return False
            Else
                If Envoyer_Table_Serveur(_ListeTableRecuperation(i)) = False Then Return False
            End If
        Next

        Return True
    End Function

#End Region

End Class
