Imports ReflexClient.AppLayer
Imports ReflexClient.Common

''' <summary>
''' Modal dialog that changes the current user's password. Formulaire_Configurer must be called
''' before the dialog is shown, because it reads the old password and starts the password
''' synchronisation.
''' </summary>
Public Class frmDialogPassword

  ' Bag avec les infos localisations 
  Dim _oBag As claBag

  ' Application Layer
  Dim _App_User As AppLayer.claAppUser
  ''' <summary>
  ''' Stays empty until Formulaire_Configurer reads it. Formulaire_Saisie_Valider compares the new
  ''' password against it.
  ''' </summary>
  Dim _Ancien_Password As String = ""

  ' 30/01/10 26136 Confirmation lors de la déconnexion
  Private _Debute_Synchro_OK As Boolean
  Private WithEvents _AppSynchro As AppLayer.claAppSynchroCRM
  Private _frmSynchro As frmSynchro
  Private _FormulaireCharge As Boolean = False
  Private _SaisieEnregistree As Boolean = False
  ''' <summary>
  ''' Lets OnClosing tell a close from OK or Enter apart from Escape, Annuler or the title-bar
  ''' close.
  ''' </summary>
  Private _Btn_OK_clic As Boolean = False
  Private _Btn_Escape_clic As Boolean = False

  Public Sub New()
    ' This call is required by the Windows Form Designer.
    Me.InitializeComponent()
    Me.Formulaire_Initialiser()
  End Sub

  Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
    If e.KeyCode = Keys.Enter Then
      ' KeyPreview is set in the designer, so Enter anywhere on the form goes through the same
      ' path as the OK button.
      btn_OK_Click(Me, New EventArgs)
    ElseIf e.KeyCode = Keys.Escape Then
      ' Escape leaves _Btn_OK_clic False, so OnClosing handles it as a cancel.
      Me.Close()
    End If
  End Sub

  ''' <summary>
  ''' Every way of closing comes through here. Without OK, the started synchronisation is ended and
  ''' the result is Cancel. With OK, the save runs, and a failed save cancels the close so the user
  ''' can correct the entry.
  ''' </summary>
  Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
    ' Le traitement précédent de la pression du bouton OK s'étant terminé en erreur
    ' on annule la fermeture de la fenêtre
    If Not _Btn_OK_clic Then

      ' La synchronisation a été initialisée à l'ouverture du formulaire
      ' Si le Button OK n'a pas été cliqué elle ents donc terminée.
      If (_Debute_Synchro_OK) Then Termine_Synchro_Password()

      Me.DialogResult = Windows.Forms.DialogResult.Cancel
      Return
    End If

    ' Traitement de la fermeture de la fenêtre 
    If Formulaire_Saisie_Enregistrer() Then
      ' Affectation de la valeur de retour de la boîte de dialogue selon 
      '  si les saisies ont été enregistrées ou non
      Me.DialogResult = IIf(_SaisieEnregistree, _
                            Windows.Forms.DialogResult.OK, _
                            Windows.Forms.DialogResult.Abort)

    Else
      ' Le traitement de la pression sur le bouton OK s'est terminé en erreur 
      _Btn_OK_clic = False
      ' The flag is reset so that a later Escape or Annuler takes the cancel path and still ends
      ' the synchronisation.
      e.Cancel = True
    End If
  End Sub

  Private Sub Formulaire_Initialiser()

  End Sub

  ''' <summary>
  ''' Initialise les libellés du formulaire dans la langue du client
  ''' </summary>
  Private Sub Formulaire_Localiser()

    ' Initialisation du titre de la fenêtre
    Me.Text = g_Local.GetText(Asy.IdRes, "_#1362", "Changement du mot de passe")

    ' Initialisation des libellés des champs
    Me.txt_Nouveau_Mot_de_Passe.LabelText = g_Local.GetText(Asy.IdRes, "_#1363", "Nouveau mot de passe")
    Me.txt_Confirmation_Mot_de_Passe.LabelText = g_Local.GetText(Asy.IdRes, "_#1364", "Confirmation du nouveau mot de passe")

    ' Initialisation des libellés des boutons
    ' Pas de traduction pour OK : langue universelle
    Me.btn_OK.Text = "OK"
    Me.btn_Annuler.Text = g_Local.GetText(Asy.IdRes, "_#0426", "Annuler")

  End Sub

  ''' <summary>
  ''' Configure et initialise le formulaire de saisie des informations relatives 
  '''   au changement de mot de passe des groupes Utilisateur de l'Operateur
  ''' </summary>
  ''' <param name="p_Bag">Structure contenant les différentes variables système
  '''   et applicatives</param>
  ''' <returns>Vrai si l'initialisation s'est correctement terminée, Faux sinon</returns>
  ''' <remarks>Modif 20/07/2011 : Ajout contrôle mot de passe à changer</remarks>
  Public Function Formulaire_Configurer(ByVal p_Bag As claBag) As Boolean

    ' Rafraîchissement de la variable de sessin avec la structure émise
    _oBag = p_Bag

    ' Initialise par défaut le flag Saisie Enregistrée a faux
    _SaisieEnregistree = False

    ' Set before the start so that it is only True once the start has succeeded. OnClosing and
    ' Formulaire_Saisie_Enregistrer rely on it to call Termine_Synchro_Password only after a
    ' successful start.
    _Debute_Synchro_OK = True

    ' Localisation des libellés du formulaire
    Me.Formulaire_Localiser()

    ' Instanciation des différentes Applayers
    _App_User = New AppLayer.claAppUser(_oBag)

    ' Récupération du password de l'utilisateur
    _Ancien_Password = _App_User.Get_Password_User(g_WinUser.Id_User)

    ' Déclenche la synchronisation de la modification du password
    If Not Me.Debute_Synchro_Password() Then

      ' La synchronisation n'a pas pu démarrer, on annule les traitements
      _Debute_Synchro_OK = False

      ' When the start fails, the caller gets False and should not show the dialog.
      If Me.Visible Then Me.Hide()
      Return False
    End If


    ' Chargement des valeurs par défaut des différents champs
    Me.txt_Nouveau_Mot_de_Passe.BoxText = ""
    Me.txt_Confirmation_Mot_de_Passe.BoxText = ""

    Return True
  End Function

  ''' <summary>
  '''  Cette fonction permet de valider la saisie des contrôles du formulaire.
  ''' </summary>
  ''' <returns>Retourne True si la saisie est correcte, False sinon</returns>
  Private Function Formulaire_Saisie_Valider() As Boolean

    ' Contrôle du nouveau mot de passe (nombre de caractères)
    If Me.txt_Nouveau_Mot_de_Passe.Text.Length < 3 OrElse txt_Nouveau_Mot_de_Passe.Text.Length > 10 Then
      MsgBox(g_Local.GetText(Asy.IdRes, "_#0320", "Le mot de passe doit être renseigné et comporter de 3 à 10 caractères."), _
             vbExclamation, g_Local.GetText(Asy.IdRes, "_#0321", "Erreur de saisie"))
      Me.txt_Nouveau_Mot_de_Passe.Select()
      Me.txt_Nouveau_Mot_de_Passe.Focus()
      Return False
    End If

    ' Contrôle que la confirmation ait été saisie
    If Me.txt_Confirmation_Mot_de_Passe.Text.Length = 0 Then
      MsgBox(g_Local.GetText(Asy.IdRes, "_#0322", "Vous devez confirmer le mot de passe saisi."), _
      vbExclamation, g_Local.GetText(Asy.IdRes, "_#0321", "Erreur de saisie"))
      Me.txt_Nouveau_Mot_de_Passe.Select()
      Me.txt_Nouveau_Mot_de_Passe.Focus()
      Return False
    End If

    ' Contrôle que la confirmation soit identique au champ mot de passe
    If Me.txt_Nouveau_Mot_de_Passe.Text <> Me.txt_Confirmation_Mot_de_Passe.Text Then
      MsgBox(g_Local.GetText(Asy.IdRes, "_#0323", "Erreur dans la confirmation du mot de passe."), _
             vbExclamation, g_Local.GetText(Asy.IdRes, "_#0321", "Erreur de saisie"))
      Me.txt_Nouveau_Mot_de_Passe.Select()
      Me.txt_Nouveau_Mot_de_Passe.Focus()
      Return False
    End If

    ' This check depends on _Ancien_Password, which is loaded in Formulaire_Configurer.
    If Me.txt_Nouveau_Mot_de_Passe.BoxText = _Ancien_Password Then
      MsgBox(g_Local.GetText(Asy.IdRes, "_#1383", "Le nouveau mot de passe doit être différent de l'ancien."), _
             vbExclamation, Me.Text)
      Me.txt_Nouveau_Mot_de_Passe.Select()
      Me.txt_Nouveau_Mot_de_Passe.Focus()
      Return False
    End If

    Return True
  End Function

  ''' <summary>
  ''' Sauvegarde dans la base de données de la nouvelle valeur du mot de passe
  '''   de l'utilisateur
  ''' </summary>
  ''' <returns>Vrai si toutes les sauvegardes ont été correctement réalisées,
  ''' <para>Faux si une erreur est intervenue durant la sauvegarde du mot de passae</para></returns>
  Private Function Formulaire_Saisie_Enregistrer() As Boolean

    ' Vérifie les saisies de l'utilisateur avant enregistrement
    If Not Me.Formulaire_Saisie_Valider Then Return False

    ' Modification du mot de passe de l'utilisateur en local et sur le serveur
    If _App_User.Update_Password(g_WinUser.Id_User, txt_Nouveau_Mot_de_Passe.BoxText) Then
      ' Le password a été modifié dans la base sur le device
      ' Supression du password dans les settings pour obliger l'utilisateur à se
      ' reconnecter à l'application avec le nouvelle password
      g_AppLayer.UserBaseSettings.Clear_Login()

      ' Terminer la synchronisation de la modification du mot de passe
      ' (Seulement si le débute a été déclenchée avec succès)
      If _Debute_Synchro_OK Then Me.Termine_Synchro_Password()

      ' 26173 : Le serveur a bien été mis à jour 
      MsgBox(g_Local.GetText(Asy.IdRes, "_#1365", "Votre mot de passe a été changé."), _
             MsgBoxStyle.Information, Me.Text)

      ' La saisie a été correctement enregistrée
      _SaisieEnregistree = True

      Return True
    Else
      ' On failure, the stored login is kept and the synchronisation is not ended. The dialog
      ' stays open because OnClosing cancels the close.
      MsgBox(g_Local.GetText(Asy.IdRes, "_#0059", "Modification impossible") & _
             " : " & _App_User.ErrorMsg, _
             MsgBoxStyle.Critical, Me.Text)
      Return False
    End If
  End Function

#Region "Gestion de la synchronisation"

  ''' <summary>
  ''' Déclenche la synchronisation de la modification du password
  ''' </summary>
  ''' <returns>Vrai si la synchronisation s'est bien déclenchée
  ''' <para>Faux si une erreur est apparue</para></returns>
  ''' <remarks>Création le 30/07/09</remarks>
  Private Function Debute_Synchro_Password() As Boolean

    ' 02/09/2009 : Mise en conformité du comportement de la synchronisation du 
    '              password avec celui de la synchro de mise à jour
    _AppSynchro = New AppLayer.claAppSynchroCRM(_oBag, _oBag.UserInfo.Profil_CRM_Acceder)
    ' The handler is attached only around Debute_Changement_Password. Progress raised during
    ' Termine_Changement_Password does not refresh the window.
    AddHandler _AppSynchro.ev_RafraichirFenetreProgression, AddressOf f_Rafraichir_Fenetre_Progression

    ' Fenêtre de progression de la synchro
    _frmSynchro = New frmSynchro
    With _frmSynchro
      .Text = g_Local.GetText(Asy.IdRes, _
                                   "_#0418", _
                                   "Progression de la synchronisation")
      .Formulaire_Configurer()
      .StartPosition = FormStartPosition.CenterScreen

      ' The progress window is created here and reused later by Termine_Synchro_Password, which
      ' closes and disposes it.
      .Show()
    End With

    ' Lets the progress window paint before the blocking synchronisation call.
    Application.DoEvents()

    ' Synchronisation 
    Dim _Synchro_Debute_Ok = _AppSynchro.Debute_Changement_Password

    RemoveHandler _AppSynchro.ev_RafraichirFenetreProgression, AddressOf f_Rafraichir_Fenetre_Progression

    ' Rafraichir l'affichage
    Me.Refresh()

    ' En cas d'erreur
    If Not _Synchro_Debute_Ok Then
      _frmSynchro.Close()
      _frmSynchro.Dispose()
      MsgBox(g_Local.GetText(Asy.IdRes, "_#2125", "L'initialisation du changement de mot de passe s'est terminée en erreur !") & _
             System.Environment.NewLine & _AppSynchro.CompteRendu_Session, _
             MsgBoxStyle.Exclamation, "")
    End If

    Return _Synchro_Debute_Ok
  End Function

  ''' <summary>
  ''' Termine la synchronisation de la modification du password
  ''' </summary>
  ''' <remarks>Création le 30/07/09</remarks>
  Private Sub Termine_Synchro_Password()

    ' Contrôle
    If _AppSynchro Is Nothing Then
      MsgBox("Internal error : _AppSynchro n'est pas initialisé.")
      Return
    End If

    ' Fenêtre de progression de la synchro
    _frmSynchro.Show()

    ' Lets the progress window paint again before the closing synchronisation call.
    Application.DoEvents()

    ' Synchronisation 
    Dim _Synchro_Termine_OK = _AppSynchro.Termine_Changement_Password

    ' Terminer la synchro
    _frmSynchro.Close()
    ' After this point, _frmSynchro cannot be shown again. Termine_Synchro_Password must run at
    ' most once for each Debute_Synchro_Password.
    _frmSynchro.Dispose()

    ' Rafraichir l'affichage
    Me.Refresh()

    ' En cas d'erreur
    If Not _Synchro_Termine_OK Then
      MsgBox(g_Local.GetText(Asy.IdRes, "_#2126", "La sauvegarde du mot de passe sur le serveur s'est terminée en erreur !") & _
             System.Environment.NewLine & _AppSynchro.CompteRendu_Session, _
             MsgBoxStyle.Exclamation, "")
    End If

    ' Clearing the reference makes a second call stop at the check above instead of using the
    ' disposed progress window.
    _AppSynchro = Nothing
  End Sub

  ''' <summary>
  ''' Called while Debute_Changement_Password runs, to copy the synchronisation progress into the
  ''' progress window.
  ''' </summary>
  Private Sub f_Rafraichir_Fenetre_Progression()
    If Not _AppSynchro Is Nothing Then
      With _frmSynchro
        .TitreProgression = _AppSynchro.BasesProgression
        .PourcentageProgression = _AppSynchro.PourcentageProgression
        .EtatProgression = _AppSynchro.EtatProgression
        .ModifieEtatProgression()
      End With
    End If
  End Sub

#End Region

#Region "Gestion des évènements"
  ''' <summary>
  ''' Pression du bouton OK
  ''' </summary>
  Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click

    _Btn_OK_clic = True
    ' Fermeture de la boîte de dialogue
    Me.Close()
  End Sub

  ''' <summary>
  ''' Pression du bouton Annuler
  ''' </summary>
  Private Sub btn_Annuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Annuler.Click
    ' Fermeture de la boîte de dialogue
    Me.Close()
  End Sub

#End Region

End Class
