' Event handlers of the administration main form, plus the login and super-user check that guards
' administrative work. Most handlers forward straight to routines in other parts of this partial
' class, passing _eModeExecution.Manuel wherever a mode is taken. SaisiePassword_SuperUser fills
' the global g_AppUser for the current connection kind, shows the login dialog, checks the
' credentials and then the SuperUser role. The flags _FormulaireCharge and _ChargementListeEnCours
' are shared form state that suppress detail refreshes while the form or its lists are still
' loading.
Imports ReflexClient.AppLayer
Imports ReflexClient.Common

Partial Public Class frmMainAdmin
    Inherits System.Windows.Forms.Form

#Region " Modules privées"

    ''' <summary>
    ''' Execution mode handed to the create, declare and initialise routines; every handler in this
    ''' file passes Manuel.
    ''' </summary>
    Private Enum _eModeExecution
        Manuel
        Automatique
    End Enum

#End Region

#Region " Procédures privées Login/Password Admin"

    ''' <summary>
    ''' Returns True only after three gates pass in order: the login dialog is confirmed, the
    ''' credentials are accepted, and the user's roles include SuperUser. Any failure shows a
    ''' message, except a cancelled dialog, which returns False silently.
    ''' </summary>
    Private Function SaisiePassword_SuperUser(ByVal p_Connexion As eConnexion, ByVal p_App_Serveur As ReflexClient.AppLayer.claAppBaseServeur, ByVal p_App_Synchro As ReflexClient.AppLayer.claAppSynchroCRM) As Boolean

        ' g_AppUser must exist before the credentials are read, because the check runs through it.
        ' A Cube connection builds it from the bag alone; otherwise the server application is
        ' preferred and the CRM sync application is used only when no server application was
        ' given.
        If p_Connexion = eConnexion.Cube Then
            'Pour le cube, on utilise l'application personnalisée
            g_AppUser = New ReflexClient.AppLayer.claAppUser(_oBag)
        Else
            If p_App_Serveur IsNot Nothing Then
                'Pour le serveur SQL, on utilise l'application personnalisée
                g_AppUser = New ReflexClient.AppLayer.claAppUser(_oBag, p_App_Serveur)
            Else
                'Pour la synchroCRM, on utilise l'application personnalisée
                g_AppUser = New ReflexClient.AppLayer.claAppUser(_oBag, p_App_Synchro)
            End If
        End If


        Dim oFrmLoginUser As frmLoginUser
        oFrmLoginUser = New frmLoginUser
        oFrmLoginUser.Formulaire_Configurer()

        ' Any result other than OK, such as closing the window, counts as a refusal. DoEvents lets
        ' pending paint messages run so the main window redraws where the dialog was.
        If oFrmLoginUser.ShowDialog() <> DialogResult.OK Then
            oFrmLoginUser.Dispose()
            Application.DoEvents()
            Return False
        End If

        oFrmLoginUser.Dispose()
        Application.DoEvents()

        ' On a False result the message comes from g_AppUser.ErrorMsg.
        If g_AppUser.Lecture_User_ET_Password(oFrmLoginUser.Login, oFrmLoginUser.Password) = False Then
            MsgBox(g_AppUser.ErrorMsg, _
            0 + 0 + MsgBoxStyle.Exclamation, _
            g_Local.GetText(IDRES, "_#0238", "Erreur"))
            Return False
        End If
        oFrmLoginUser = Nothing


        'Il faut vérifier s'il a les droits de faire de l'admin
        If claUserPrivilege.GetFromRole(_oBag.UserInfo.Privilege.Roles, ePrivilege.SuperUser) = False Then
            ' The role test reads _oBag.UserInfo, so it runs only after the credentials were
            ' accepted; a valid login without SuperUser is still refused.
            Dim sTitre As String = g_Local.GetText(IDRES, "_#0147", "Accès refusé")
            MsgBox(g_Local.GetText(IDRES, "_#0148", "Vous devez avoir le privilège 'super-utilisateur' pour effectuer cette opération."), MsgBoxStyle.Critical, sTitre)
            Return False
        End If

        Return True
    End Function

#End Region

#Region " Procédures privées Modèle REFLEX"

    Private Sub btn_CreerBaseDemo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_CreerBaseDemo.Click
        CreerDataBase_Demo()
    End Sub

    ''' <summary>
    ''' Re-lays out the client tab whenever the ERP box is clicked.
    ''' </summary>
    Private Sub chk_BaseERP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_BaseERP.Click
        Formulaire_Agencer_Client_ERP()
    End Sub

    Private Sub chk_Env_Unique_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Formulaire_Agencer_Environnement()
    End Sub

#End Region

#Region " Procédures privées BaseClient"

    Private Sub btn_CreerBase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_CreerBase.Click
        CreerDataBase_Client(_eModeExecution.Manuel)
    End Sub

    Private Sub btn_Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Fermer.Click
        Close()
    End Sub

    ''' <summary>
    ''' While a list is being filled, each inserted item can raise SelectedIndexChanged; the flag
    ''' skips those intermediate refreshes.
    ''' </summary>
    Private Sub lst_BasesLocales_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lst_BasesLocales.SelectedIndexChanged 'LISTE BASES LOKAL
        If _ChargementListeEnCours Then Exit Sub
        AfficherInfoBase()
    End Sub

    ''' <summary>
    ''' Initialisation runs only when the declaration on the server reports success; the selected
    ''' list item is passed through unchanged.
    ''' </summary>
    Private Sub btn_DeclarerBase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_DeclarerBase.Click
        If DeclarerBaseSurServeur(_eModeExecution.Manuel, lst_BasesLocales.SelectedItem) Then
            InitialiserBaseLocale(_eModeExecution.Manuel)
        End If
    End Sub

    Private Sub btn_InitialiserBaseClient_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_InitialiserBaseClient.Click
        InitialiserBaseLocale(_eModeExecution.Manuel)
    End Sub

    Private Sub btn_SupprimerBase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_SupprimerBase.Click
        SupprimerBase_Cliente()
    End Sub

    ''' <summary>
    ''' Cancelling a creation and deleting a base both go through the same deletion routine.
    ''' </summary>
    Private Sub btn_AnnulerCreationBase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_AnnulerCreationBase.Click
        SupprimerBase_Cliente()
    End Sub

    Private Sub btn_MajBaseClient_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_MajBaseClient.Click
        MettreAJourBaseLocale()
    End Sub

    Private Sub btn_TesterConnexionServeur_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_TesterConnexionServeur.Click
        TesterConnexionServeur()
    End Sub

    Private Sub btn_AdminClient_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_AdminClient.Click
        AdministrationClient()
    End Sub

    Private Sub btn_CompacterClient_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_CompacterClient.Click
        Compacter_BaseLocale_Cliente()
    End Sub

#End Region

#Region " Procédures privées Server"

    ''' <summary>
    ''' Both server-admin buttons share AdministrationServeur and differ only in the Boolean: False
    ''' here, True from the server tab button.
    ''' </summary>
    Private Sub btn_AdminServeur_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_AdminServeur.Click
        AdministrationServeur(False)
    End Sub

    Private Sub lst_Serveur_BasesLocales_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lst_Serveur_BasesLocales.SelectedIndexChanged
        If _ChargementListeEnCours Then Exit Sub
        AfficherInfoBase_Serveur()
    End Sub

    ''' <summary>
    ''' Keeps the CRM and consolidation options mutually exclusive. Unchecking the other box raises
    ''' its own CheckedChanged, but that handler sees Checked = False and does nothing, so the two
    ''' never loop.
    ''' </summary>
    Private Sub chk_Serveur_OptionCRM_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_Serveur_OptionCRM.CheckedChanged
        If chk_Serveur_OptionCRM.Checked = True Then
            chk_Serveur_OptionConsolidation.Checked = False
        End If
    End Sub

    Private Sub chk_Serveur_OptionConsolidation_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_Serveur_OptionConsolidation.CheckedChanged
        If chk_Serveur_OptionConsolidation.Checked = True Then
            chk_Serveur_OptionCRM.Checked = False
        End If
    End Sub

    Private Sub btn_Serveur_CreerBase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Serveur_CreerBase.Click
        CreerDataBase_Serveur(_eModeExecution.Manuel)
    End Sub

    Private Sub btn_Serveur_AnnulerCreationBase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Serveur_AnnulerCreationBase.Click
        SupprimerBase_Serveur()
    End Sub

    Private Sub btn_Serveur_SupprimerBase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Serveur_SupprimerBase.Click
        SupprimerBase_Serveur()
    End Sub

    Private Sub btn_Serveur_RestauBase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Serveur_RestauBase.Click
        RestaurerDataBase_Serveur()
    End Sub

    Private Sub btn_Serveur_EnregistrerInfoBase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Serveur_EnregistrerInfoBase.Click
        EnregistrerInfoBase_Serveur()
    End Sub

    Private Sub btn_Serveur_UserPrincipal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Serveur_UserPrincipal.Click
        CreerUserPrincipal_Serveur()
    End Sub

    Private Sub btn_Serveur_MajBase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Serveur_MajBase.Click
        MettreAJourBaseLocale_Serveur()
    End Sub

    Private Sub btn_Serveur_InitialiserBase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Serveur_InitialiserBase.Click
        InitialiserContenu_BaseServeurLocale()
    End Sub

    Private Sub btn_Serveur_AdminServeur_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Serveur_AdminServeur.Click
        AdministrationServeur(True)
    End Sub

    Private Sub btn_CompacterServeur_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_CompacterServeur.Click
        Compacter_BaseLocale_Serveur()
    End Sub

#End Region


#Region " Procédures privées HOME"

    ''' <summary>
    ''' Refreshes only the tab that became visible, and only once the form has loaded and no list is
    ''' loading. Other tabs trigger no refresh.
    ''' </summary>
    Private Sub ongr_Admin_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ongr_Admin.SelectedIndexChanged

        If _FormulaireCharge = False Then Exit Sub
        If _ChargementListeEnCours Then Exit Sub

        If ongr_Admin.SelectedTab Is ong_AdminBaseClient Then
            AfficherInfoBase()
            Exit Sub
        End If

        If ongr_Admin.SelectedTab Is ong_AdminBaseServeur Then
            AfficherInfoBase_Serveur()
            Exit Sub
        End If

    End Sub

    Private Sub btn_APropos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_APropos.Click
        'On affiche la fenêtre 
        g_WinLayer.Licence.Afficher_Fenetre_Apropos(False)
        ' A licence changed from the About window closes the whole admin form.
        If g_WinLayer.Licence.Licence_Modifiee = True Then Me.Close()
    End Sub

#End Region

End Class
