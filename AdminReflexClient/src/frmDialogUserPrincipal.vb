' Dialog that collects the login, name, first name, e-mail and password of the main user,
' validates them, and creates that user with administrative rights. The constructor creates an
' empty dataset and binds the text boxes to it. The caller must then call Formulaire_Configurer,
' which builds _App_User and fills the dataset's first row. Every Close call, from OK, Cancel,
' Enter or Escape, goes through OnClosing. There _Btn_OK_clic chooses between validating and
' saving or confirming abandonment. The dialog returns OK only once Add_Detail_User has succeeded.
Imports ReflexClient.Common
Imports ReflexClient.AppLayer
Imports CalreVo.Controls

Public Class frmDialogUserPrincipal
#Region "Variables"
    ''' <summary>
    ''' Received in Formulaire_Configurer and handed to the claAppUser that performs the dataset
    ''' creation and save.
    ''' </summary>
    Private _oBag As claBag 'private member for public property
    Private ds_DetailUser As dsUser0
    ''' <summary>
    ''' First row of crmp_user created by New_Detail_User; the password and rights are written to it
    ''' directly rather than through data binding.
    ''' </summary>
    Private row_DetailUser As dsUser0.crmp_userRow
    Private _App_User As claAppUser
    Private _FormulaireCharge As Boolean = False
    Private _ModeSaisie As eModeSaisie
    ''' <summary>
    ''' Set True only after Add_Detail_User succeeds; OnClosing turns it into DialogResult OK,
    ''' otherwise Abort.
    ''' </summary>
    Private _SaisieEnregistree As Boolean = False
    ''' <summary>
    ''' Marks a close requested through validation; reset to False whenever the close is cancelled,
    ''' so a later close is not taken as validated.
    ''' </summary>
    Private _Btn_OK_clic As Boolean = False
    Private _Btn_Escape_clic As Boolean = False

    Private _ToolTip As New ToolTip
    Private _oVSCtlManager As New VSCtlManager
#End Region
#Region "Constructeurs"
    ''' <summary>
    ''' Formulaire_Configurer must still be called before showing the dialog, since _App_User and
    ''' row_DetailUser are only created there.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        Formulaire_Initialiser()
    End Sub
#End Region
#Region "Evènements"
    ''' <summary>
    ''' Enter takes the same path as the OK button; Escape closes without the OK flag, so OnClosing
    ''' asks for confirmation of abandonment.
    ''' </summary>
    Protected Overrides Sub OnKeydown(ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
            btn_OK_Click(Me, New EventArgs)
        ElseIf e.KeyCode = Keys.Escape Then
            _Btn_Escape_clic = True
            Close()
        End If
    End Sub
    ''' <summary>
    ''' Without the OK flag, answering No to the abandon prompt cancels the close and keeps the
    ''' dialog open, while Yes sets Abort. With the flag, a failed validation or save cancels the
    ''' close so the user can correct the input.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        'Traitement sur la fermeture de la dialog
        If Not _Btn_OK_clic Then
            If User_Saisie_Abandonner() Then
                Me.DialogResult = Windows.Forms.DialogResult.Abort
            Else
                _Btn_OK_clic = False
                e.Cancel = True
            End If
            Exit Sub
        End If

        'La dialog a été demandé Validé
        If User_Saisie_Enregistrer() Then
            ' IIf returns Object, hence the CType; when User_Saisie_Enregistrer returns True,
            ' _SaisieEnregistree has been set, so this yields OK.
            Me.DialogResult = CType(IIf(_SaisieEnregistree, Windows.Forms.DialogResult.OK, Windows.Forms.DialogResult.Abort), Windows.Forms.DialogResult)
        Else
            _Btn_OK_clic = False
            e.Cancel = True
        End If
    End Sub
#End Region
#Region "Formulaire"
#Region "Initialisation"
    ''' <summary>
    ''' The dataset must exist before Formulaire_Plug_Champs binds controls to it.
    ''' </summary>
    Private Sub Formulaire_Initialiser()
        ds_DetailUser = New dsUser0
        _ToolTip.AutomaticDelay = 300 'Délai de 300 millisecondes
        _ToolTip.ShowAlways = True

        Formulaire_Localiser()
        Formulaire_Plug_Champs()

    End Sub
    Private Sub Formulaire_Localiser()
        ' Each GetText call takes a resource key and a French fallback text.
        Me.Text = g_Local.GetText(Asy.idres, "_#0217", "Création de l'utilisateur principal")
        Me.txt_Login.LabelText = g_Local.GetText(Asy.idres, "_#0218", "Login")
        Me.txt_Nom.LabelText = g_Local.GetText(Asy.idres, "_#0219", "Nom")
        Me.txt_Prenom.LabelText = g_Local.GetText(Asy.idres, "_#0220", "Prénom")
        Me.txt_email.LabelText = g_Local.GetText(Asy.idres, "_#0233", "e-mail")
        Me.txt_Nouveau_Mot_de_Passe.LabelText = g_Local.GetText(Asy.idres, "_#0143", "Mot de passe")
        Me.txt_Confirmation_Mot_de_Passe.LabelText = g_Local.GetText(Asy.idres, "_#0221", "Confirmation mot de passe")

        Me.btn_OK.Text = g_Local.GetText(Asy.idres, "_#0123", "Valider")
        Me.btn_Annuler.Text = g_Local.GetText(Asy.idres, "_#0124", "Annuler")
    End Sub
    ''' <summary>
    ''' Returns the result of User_Saisie_Initialiser, which returns True whenever it completes.
    ''' </summary>
    Public Function Formulaire_Configurer(ByVal p_Bag As claBag) As Boolean
        _oBag = p_Bag
        _App_User = New claAppUser(_oBag)

        _SaisieEnregistree = False

        Return User_Saisie_Initialiser()
    End Function
    Private Sub Formulaire_Plug_Champs()

        ' Only login, name, first name and e-mail are bound; the password boxes stay unbound and
        ' the password is copied in User_Saisie_Valider.
        Me.txt_Login.BindData(ds_DetailUser, "crmp_user.login")
        Me.txt_Nom.BindData(ds_DetailUser, "crmp_user.nom")
        Me.txt_Prenom.BindData(ds_DetailUser, "crmp_user.prenom")
        Me.txt_email.BindData(ds_DetailUser, "crmp_user.email")

    End Sub
#End Region
#Region "User"
    Private Function User_Saisie_Initialiser() As Boolean

        'Suspend la traduction des changements de donnés entre DS et UI
        _FormulaireCharge = False

        'Initialise la Ds
        _App_User.New_Detail_User(ds_DetailUser)
        ' Relies on New_Detail_User leaving at least one row; an empty table would make Rows(0)
        ' throw.
        row_DetailUser = CType(ds_DetailUser.crmp_user.Rows(0), dsUser0.crmp_userRow)

        _ModeSaisie = eModeSaisie.Creation

        'Initialise les Champs
        'Présaisie
        txt_Login.BoxText = My.User.Name

        'La traduction des champs entre DS et UI est active 
        _FormulaireCharge = True

        'Mets le Datat source à jour
        BindingContext(ds_DetailUser.crmp_user).Position = 0

        'Force le focus sur le controle login
        Me.ActiveControl = txt_Login

        Return True
    End Function
    ''' <summary>
    ''' Checks run in order and stop at the first failure, which shows a message, focuses the faulty
    ''' box and returns False. For example, login "ab" (2 characters) fails the 3 to 15 length rule,
    ''' and "Admin" fails the reserved-name rule.
    ''' </summary>
    Private Function User_Saisie_Valider() As Boolean

        'Vérifie la validité des controles basiques
        If Not _oVSCtlManager.Valider_Saisie_VSTextBox(Me.Controls) Then
            Return False
        End If
        '--------------------------------
        'Vérifie la saisie du Login
        '--------------------------------
        If txt_Login.Text.Length < 3 OrElse txt_Login.Text.Length > 15 Then
            MsgBox(g_Local.GetText(Asy.idres, "_#0225", "Le login doit être renseigné et comporter de 3 à 15 caractères."), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, g_Local.GetText(Asy.idres, "_#0232", "Erreur de saisie"))
            Me.ActiveControl = txt_Login
            Return False
        End If
        ' ToLower makes the reserved-name test ignore case, so "ADMIN" is rejected too.
        If txt_Login.Text.ToLower = "admin" Then
            MsgBox(g_Local.GetText(Asy.idres, "_#0222", "Le login ne peut pas être '%1'.", txt_Login.Text), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, g_Local.GetText(Asy.idres, "_#0232", "Erreur de saisie"))
            Me.ActiveControl = txt_Login
            Return False
        End If

        '--------------------------------
        'Vérifie la saisie du Nom
        '--------------------------------
        If txt_Nom.Text.Length = 0 Then
            MsgBox(g_Local.GetText(Asy.idres, "_#0226", "Le nom doit être renseigné."), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, g_Local.GetText(Asy.idres, "_#0232", "Erreur de saisie"))
            Me.ActiveControl = txt_Nom
            Return False
        End If

        '--------------------------------
        'Vérifie la saisie du Mot de passe
        '--------------------------------
        If txt_Nouveau_Mot_de_Passe.Text.Length < 3 OrElse txt_Nouveau_Mot_de_Passe.Text.Length > 10 Then
            ' The password must be 3 to 10 characters; an 11-character password is rejected here.
            MsgBox(g_Local.getText(Asy.idRes, "_#0227", "Le mot de passe doit être renseigné et comporter de 3 à 10 caractères."), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, g_Local.getText(Asy.idRes, "_#0232", "Erreur de saisie"))
            Me.ActiveControl = txt_Nouveau_Mot_de_Passe
            Return False
        End If
        '--------------------------------
        'Vérifie la confirmation du Mot de passe
        '--------------------------------
        If txt_Confirmation_Mot_de_Passe.Text.Length = 0 Then
            MsgBox(g_Local.getText(Asy.idRes, "_#0228", "Vous devez confirmer le mot de passe saisi."), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, g_Local.getText(Asy.idRes, "_#0232", "Erreur de saisie"))
            Me.ActiveControl = txt_Confirmation_Mot_de_Passe
            Return False
        End If
        If txt_Nouveau_Mot_de_Passe.Text <> txt_Confirmation_Mot_de_Passe.Text Then
            MsgBox(g_Local.getText(Asy.idRes, "_#0229", "Erreur dans la confirmation du mot de passe."), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, g_Local.getText(Asy.idRes, "_#0232", "Erreur de saisie"))
            Me.ActiveControl = txt_Confirmation_Mot_de_Passe
            Return False
        End If
        ' The password reaches the row only after every check has passed.
        row_DetailUser.password = txt_Nouveau_Mot_de_Passe.Text

        Return True
    End Function
    ''' <summary>
    ''' EndCurrentEdit runs after validation to push the bound box values into the row before
    ''' User_Data_Creer fills in the remaining fields and saves it.
    ''' </summary>
    Private Function User_Saisie_Enregistrer() As Boolean

        'Verifie la validité de la saisie
        If Not User_Saisie_Valider() Then Return False

        'Termine la saisie du User courant
        Me.BindingContext(ds_DetailUser.crmp_user).EndCurrentEdit()

        'Enregistre le Data_User
        Return (User_Data_Creer())

    End Function
    ''' <summary>
    ''' Answering No returns False so OnClosing keeps the dialog open; Yes cancels the current edit
    ''' and reverts the dataset.
    ''' </summary>
    Private Function User_Saisie_Abandonner() As Boolean

        Dim sTitre As String = g_Local.getText(Asy.idRes, "_#0231", "Création d'un utilisateur")
        If MsgBox(g_Local.getText(Asy.idRes, "_#0230", "L'utilisateur principal ne sera pas créé.%/Confirmez-vous ?"), MsgBoxStyle.Question + MsgBoxStyle.YesNo, sTitre) = MsgBoxResult.No Then Return False

        'Annule la saisie du User_courant
        Me.BindingContext(ds_DetailUser.crmp_user).CancelCurrentEdit()

        'Supprime les enregistrements
        User_Data_Annuler()

        Return True
    End Function
    ''' <summary>
    ''' Fixes environment, commercial and profile, then builds two Int64 bit masks, starting from 0,
    ''' through successive claUserPrivilege.SetToRole calls, each setting or clearing one access.
    ''' </summary>
    Private Function User_Data_Creer() As Boolean

        row_DetailUser.id_env = eEnvironnement.Production
        row_DetailUser.id_commercial = 0
        row_DetailUser.id_profil = eProfilUser.Administrator

        'les droits sont sur tous les modules, toutes les fércénces, etc...

        Dim iRoles As Int64 = 0
        Dim iRoles_Cube As Int64 = 0

        'Donne  tous les droits sur les cubes
        iRoles = claUserPrivilege.SetToRole(iRoles, eSecurityAccess.Module_Reflex, True)

        'Donne  tous les droits les exports (pour l'instant)
        iRoles = claUserPrivilege.SetToRole(iRoles, eSecurityAccess.Module_ReflexInterface, True)
        iRoles = claUserPrivilege.SetToRole(iRoles, eSecurityAccess.Module_ReflexReference, True)
        iRoles = claUserPrivilege.SetToRole(iRoles, eSecurityAccess.Module_ReflexExport, True)

        iRoles = claUserPrivilege.SetToRole(iRoles, eSecurityAccess.Module_ReflexAdmin, True)
        iRoles = claUserPrivilege.SetToRole(iRoles, eSecurityAccess.Module_ReflexAdmin_User, True)
        iRoles = claUserPrivilege.SetToRole(iRoles, eSecurityAccess.Module_ReflexAdmin_DroitCube, True)

        ' Reference export is granted only when the server lists at least one cube.
        If g_AppLayer.Liste_Cube_Serveur.Count > 0 Then
            iRoles = claUserPrivilege.SetToRole(iRoles, eSecurityAccess.Module_ReflexAdmin_ExportReference, True)
        Else
            iRoles = claUserPrivilege.SetToRole(iRoles, eSecurityAccess.Module_ReflexAdmin_ExportReference, False)
        End If

        iRoles = claUserPrivilege.SetToRole(iRoles, eSecurityAccess.Module_ReflexAdmin_ImportDimension, True)
        iRoles = claUserPrivilege.SetToRole(iRoles, eSecurityAccess.Module_ReflexAdmin_Administrator, True)

        ' Each cube type reported by the server sets its bit in the cube mask; an empty list
        ' leaves that mask at 0.
        For Each oTypeCube As eTypeCube In g_AppLayer.Liste_Cube_Serveur
            iRoles_Cube = claUserPrivilege.SetToRole(iRoles_Cube, oTypeCube, True)
        Next

        ' Import is explicitly left off even for this administrator.
        iRoles = claUserPrivilege.SetToRole(iRoles, eSecurityAccess.Module_ReflexAdmin_Import, False)

        ' Consolidation needs both at least one cube and the server consolidation option.
        If g_AppLayer.Liste_Cube_Serveur.Count > 0 AndAlso g_AppLayer.Registry_Srv_Option_Consolidation Then
            iRoles = claUserPrivilege.SetToRole(iRoles, eSecurityAccess.Module_Consolidation, True)
        Else
            iRoles = claUserPrivilege.SetToRole(iRoles, eSecurityAccess.Module_Consolidation, False)
        End If

        'Donne  tous les droits sur le Scénario

        iRoles = claUserPrivilege.SetToRole(iRoles, eSecurityAccess.Module_ReflexVersion_Tous, True)

        row_DetailUser.roles = iRoles
        row_DetailUser.roles_cube = iRoles_Cube
        ' Confidential rights receive the same mask as cube rights.
        row_DetailUser.roles_confidentiel = iRoles_Cube

        ' On failure the error text from _App_User is shown and False is returned, which makes
        ' OnClosing cancel the close.
        If Not _App_User.Add_Detail_User(ds_DetailUser) Then
            Dim sTitre As String = g_Local.getText(Asy.idRes, "_#0231", "Création d'un utilisateur")
            MsgBox(g_Local.getText(Asy.idRes, "_#0058", "Création impossible") & " : " & _App_User.ErrorMsg, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, sTitre)
            Return False
        End If

        ' Accepting the changes after a successful save means a later RejectChanges cannot undo
        ' the stored row.
        ds_DetailUser.AcceptChanges()
        _SaisieEnregistree = True

        Return True
    End Function
    ''' <summary>
    ''' RejectChanges reverts the whole dataset to its last accepted state, discarding the row
    ''' prepared by New_Detail_User.
    ''' </summary>
    Private Sub User_Data_Annuler()
        'le problème est que pour aller plus loin que l'annulation de la ligne courante,
        'il aurait fallu gérer le recalcul une fois la modification annulée...
        ds_DetailUser.RejectChanges()
    End Sub
#End Region
#End Region
#Region "Bouttons"
    ''' <summary>
    ''' Closing with the flag set makes OnClosing validate and save.
    ''' </summary>
    Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click
        _Btn_OK_clic = True
        Me.Close()
    End Sub
    ''' <summary>
    ''' Same path as Escape: close without the OK flag, so OnClosing asks before abandoning.
    ''' </summary>
    Private Sub btn_Annuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Annuler.Click
        _Btn_Escape_clic = True
        Me.Close()
    End Sub
#End Region
End Class
