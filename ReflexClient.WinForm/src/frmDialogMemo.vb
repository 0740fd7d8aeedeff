#Region "Imports"

Option Explicit On

Imports System.Drawing.Printing
Imports System.ComponentModel
Imports CalreVo.Controls
Imports CalreVo.Kernel
Imports ReflexClient.AppLayer
Imports ReflexClient.Common
Imports CalreVo.Doc
Imports CalreVo.Wpf
Imports Microsoft.Win32

#End Region

Public Class frmDialogMemo

#Region "Constantes"

    ''' <summary>
    ''' These names become the Name of the notepad buttons and are matched against the sender's Name
    ''' in txt_Memo_ButtonClick. Both places must stay in step.
    ''' </summary>
    Const ct_btn_insert_date As String = "btn_insert_date"
    Const ct_btn_insert_user As String = "btn_insert_user"
    Const ct_btn_insert_contact As String = "btn_insert_contact"

#End Region

#Region "Variables globales"

    Public _Id_Table As Integer = 0                             ' l'Id_table de l'élément auquel le memo est rattaché
    Public _Id_Cle As Integer = 0                               ' l'Id_cle de l'élément auquel le memo est rattaché
    Public _Id_Memo As Integer = 0                              ' l'Id_memo en cas de mise à jour
    Public _Ordre As Integer = 0                                ' L'Ordre pour la construction des liens Ordre_racine
    Public _Id_Societe As Integer = -1                          ' l'Id_societe de l'élément auquel le memo est rattaché, ou -1 si non pertinent
    Public ds_ListeContact As dsContact1                        ' la liste des contacts

    Private _oBag As claBag
    Private ds_DetailMemo As dsMemo0
    Private ds_ListePJ As dsDocHeader1

    Private ds_ListeUser As dsUser1                             ' la liste des utilisateurs ReflexClient
    Private dv_ListePJ As DataView                              ' le dataView pour la grille PJ  
    Private row_DetailMemo As dsMemo0.crmd_memoRow              ' pointe vers l'enregistrement dans le dataset 
    Private _App_memo As claAppMemo                             ' la couche applicative Memo
    Private _App_User As claAppUser                             ' la couche applicative User
    Private WithEvents _AppSynchro As claAppSynchroCRM          ' la couche applicative synchro, pour la synchronisation ponctuelle des documents
    Private _oFileIcons As claFileIcons                         ' la classe regroupant les icones standard
    Private _Dernier_Id_Categorie As Integer = -1               ' le dernier id de categorie valide
    Private _FormulaireCharge As Boolean = False                ' le chargement des données est cours
    Private _ModeSaisie As eModeSaisie                          ' le mode de saisie
    Private _SaisieEnregistree As Boolean = False               ' on a enregistré au moins une fois lors de l'appel
    Private _ActionEnCours As Boolean = False                   ' true pendant l'exécution d'un sous programme afin d'éviter les re-entrées
    Private _Btn_OK_clic As Boolean = False                     ' indique que l'utilisateur a cliqué sur OK pour valider la saisie
    Private _Btn_Annuler_clic As Boolean = False                ' indique que l'utilisateur a cliqué sur Annuler pour abandonner la saisie
    Private _Btn_Escape_clic As Boolean = False                 ' indique que l'utilisateur a cliqué sur Echap
    Private _ToolTip As New ToolTip                             ' pour le tooltip
    Private _oVSCtlManager As New VSCtlManager                  ' le manager pour les controles CalreVo
    Private _Win_Print As claWinPrint                           ' le manager pour l'impression 
    Private _frmDropZone As frmDropZone                         ' la fenetre DropZone
    Private _frmProg As CalreVo.Kernel.frmProgression          ' la fenetre de progression

#End Region

#Region "Constructeur de la Forme"

    Public Sub New()
        InitializeComponent()
        Formulaire_Initialiser()
    End Sub

#End Region

#Region "Méthodes du Formulaire"

    Private Sub frmDialogMemo_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        'evite le Fire des evenements GridDoubleClick et Supprimer si l'utilisateur ferme la fenetre en double-cliquant sur le menu système de la fenêtre
        PJ_Deconnecter_Evenements()
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Escape Then
            _Btn_Escape_clic = True
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Runs on every close path: OK button, Annuler, Escape (here or from the drop zone) and the
    ''' system close box. Annuler discards edits. Any other path tries to save, asking the user
    ''' first unless OK was clicked. If the save fails or validation refuses, the flags are reset
    ''' and the close is cancelled so the user stays in the dialog.
    ''' </summary>
    Protected Overrides Sub OnClosing(e As CancelEventArgs)

        If _Btn_Annuler_clic Then
            '--- Utilisateur a cliqué sur le bouton ANNULER
            Memo_Saisie_Abandonner()
            PJ_Fermer_Fenetre_DropZone()
            ' OK is returned whenever something was written during this call, even when the last
            ' edit is cancelled, because attachments added or removed earlier are already stored.
            Me.DialogResult = CType(IIf(_SaisieEnregistree, DialogResult.OK, DialogResult.Cancel), Windows.Forms.DialogResult)
            Exit Sub
        ElseIf Memo_Saisie_Enregistrer(Not _Btn_OK_clic) Then
            '--- Fermeture normale
            PJ_Fermer_Fenetre_DropZone()
            Me.DialogResult = CType(IIf(_SaisieEnregistree, DialogResult.OK, DialogResult.Cancel), Windows.Forms.DialogResult)
            Exit Sub
        End If

        _Btn_OK_clic = False
        _Btn_Annuler_clic = False
        _Btn_Escape_clic = False
        ' The three flags are reset so the next close attempt is judged on its own, not on a click
        ' that led to a refused save.
        e.Cancel = True 'evite de fermer la form en n'ayant pas validé la saisie

    End Sub

    Private Sub frmDialogMemo_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        gri_ListePJ.CalcAutosize()
    End Sub

    Private Sub frmDialogMemo_LocationChanged_OR_ReSizeEnd(sender As Object, e As EventArgs) Handles Me.LocationChanged, Me.ResizeEnd
        'enregistre en mémoire la nouvelle taille et la position de la fenetre quand elle est déplacée ou redimentionnée
        If _FormulaireCharge AndAlso Me.WindowState <> FormWindowState.Minimized Then
            g_AppLayer.UserBaseSettings.frmMemo_State = CType(Me.WindowState, Integer)
            g_AppLayer.UserBaseSettings.frmMemo_Location = New Rectangle(Me.Left, Me.Top, Me.Width, Me.Height)
        End If
    End Sub

    Private Sub Formulaire_Initialiser()
        'initialise les variables du formulaire
        _ToolTip.AutomaticDelay = 300
        _ToolTip.ShowAlways = True
        _Win_Print = New claWinPrint(PrintDocument1)
        _oFileIcons = New claFileIcons
    End Sub

    ''' <summary>
    ''' Expects the public fields (_Id_Table, _Id_Cle, _Id_Memo, _Id_Societe, ds_ListeContact) to be
    ''' set before the call. The contact button is added only if ds_ListeContact is already
    ''' assigned. Returns False when the memo cannot be created or loaded, and the dialog should
    ''' then not be shown.
    ''' </summary>
    Public Function Formulaire_Configurer(ByVal p_Bag As claBag, ByVal p_Mode As eModeSaisie) As Boolean
        'initialise la forme en chargeant le contexte de l'appel de la forme memo

        ' chaque fois que le formulaire est créé :
        _oBag = p_Bag

        ' on relocalise et on redimensionne la forme sur la position historisée par l'utilisateur
        With g_AppLayer.UserBaseSettings
            Me.WindowState = CType(.frmMemo_State, FormWindowState)
            If Me.WindowState = FormWindowState.Normal Then
                ' A zero width means no placement has been saved yet, so the designer size and
                ' position are kept. StartPosition is Manual, so the Top and Left set here are
                ' honoured.
                If .frmMemo_Location.Width > 0 Then
                    Me.Top = .frmMemo_Location.Top
                    Me.Left = .frmMemo_Location.Left
                    Me.Width = .frmMemo_Location.Width
                End If

                If .frmMemo_Location.Height > 0 Then
                    Me.Height = .frmMemo_Location.Height
                End If

                ' A saved position that lies on no current screen, for example after a monitor was
                ' removed, falls back to the top-left corner.
                If Not SystemTools.ScreensContains(Me.Location) Then
                    Me.Location = New Point(0, 0)
                End If
            End If
        End With

        _SaisieEnregistree = False
        _App_memo = New claAppMemo(_oBag, g_AppLayer, _Id_Table)
        _AppSynchro = New claAppSynchroCRM(_oBag, _oBag.UserInfo.Profil_CRM_Acceder)
        _App_User = New claAppUser(_oBag)
        ds_ListeUser = New dsUser1
        _App_User.Fill_Liste_User(ds_ListeUser)
        ds_DetailMemo = New dsMemo0
        ds_ListePJ = New dsDocHeader1
        ds_DetailMemo.crmd_memo.IdentifyColumns()
        Formulaire_Charger_ComboBox()
        Formulaire_Plug_Champs()
        PJ_Init_Grille()
        Fomulaire_Charger_Images()
        Fomulaire_Charger_Boutons_NotePad()
        Formulaire_Localiser()

        ' on configure le mode de saisie en cours (création ou modification), puis on initialise le formulaire
        If p_Mode = eModeSaisie.Creation Then
            ' Creation starts a blank note. Any other mode loads _Id_Memo and then chooses
            ' Modification or Consultation from the user's rights.
            Return Memo_Saisie_Initialiser()
        Else
            Return Memo_Saisie_Charger()
        End If
    End Function

    ''' <summary>
    ''' Reopens the drop zone on every activation when the user preference says it was open.
    ''' PJ_Ouvrir_Fenetre_DropZone does nothing if one already exists.
    ''' </summary>
    Private Sub frmDialogMemo_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        'affiche la fenetre DropZone si elle est activée dans les préférences utilisateurs
        If g_AppLayer.UserBaseSettings.frmDropZone_Memo_Open Then
            PJ_Ouvrir_Fenetre_DropZone()
        Else
            btn_ts_PJ_DragDrop.Image = My.Resources.resImages.dragdropWindow
        End If

        Application.DoEvents()
    End Sub

    Private Sub Formulaire_Localiser()
        'tous les éléments texte du formulaire sont indexés dans la base de données 
        'la méthode GetText fait appel au gestionnaire de de langue pour charger le texte correspondant
        cbo_CategorieMemo.LabelText = g_Local.GetText(Asy.IdRes, "_#0277", "Catégorie") + " :"
        txt_User_creation.LabelText = g_Local.GetText(Asy.IdRes, "_#0275", "Créée par")
        txt_User_Modif.LabelText = g_Local.GetText(Asy.IdRes, "_#1188", "Modifiée par")
        btn_Couleur.Text = g_Local.GetText(Asy.IdRes, "_#0439", "Couleur") + "..."
        btn_Imprimer.Text = g_Local.GetText(Asy.IdRes, "_#0440", "Imprimer") + "..."
        btn_OK.Text = g_Local.GetText(Asy.IdRes, "_#0368", "OK")
        btn_Annuler.Text = g_Local.GetText(Asy.IdRes, "_#0426", "Annuler")

        'Pieces jointes
        ts_PJ_Titre.Text = g_Local.GetText(Asy.IdRes, "_#1189", "Pièces jointes")
        btn_ts_PJ_Consulter.Text = g_Local.GetText(Asy.IdRes, "_#1190", "Visualiser")
        btn_ts_PJ_Nouveau.Text = g_Local.GetText(Asy.IdRes, "_#1191", "Ajouter")
        btn_ts_PJ_DragDrop.Text = g_Local.GetText(Asy.IdRes, "_#1192", "Zone Glisser-Déposer")
        btn_ts_PJ_Synchroniser.Text = g_Local.GetText(Asy.IdRes, "_#0607", "Synchroniser")

        '-- Le notepad : on donne accès au notepad au Language Manager
        claWinMemo.Localiser_NotePad(txt_Memo, _oBag.Local)
    End Sub

    ''' <summary>
    ''' Sets the controls for the current mode. Consultation turns OK into Fermer and disables
    ''' adding and removing attachments.
    ''' </summary>
    Private Sub Formulaire_Agencer()
        ' change le bouton OK dans le cas d'une consultation
        If _ModeSaisie = eModeSaisie.Consultation Then
            btn_OK.Text = g_Local.GetText(Asy.IdRes, "_#0367", "Fermer")
            btn_ts_PJ_Nouveau.Enabled = False
            btn_ts_PJ_Supprimer.Enabled = False
        Else
            btn_OK.Text = g_Local.GetText(Asy.IdRes, "_#0368", "OK")
            btn_ts_PJ_Nouveau.Enabled = True
            btn_ts_PJ_Supprimer.Enabled = True
        End If

        ' Synchroniser is enabled only while at least one attachment has a zero taille_zip_body,
        ' meaning its body still has to be fetched from the server.
        Dim nbPies_Jointes_A_Synchroniser As Integer = CInt(ds_ListePJ.crmd_doc_header.Compute("COUNT(id_doc)", "taille_zip_body=0"))
        btn_ts_PJ_Synchroniser.Enabled = nbPies_Jointes_A_Synchroniser > 0
    End Sub

#End Region

#Region "Méthodes spécifiques du Formulaire"

    ''' <summary>
    ''' Binds the category and the two dates to the single memo row. The note text is copied to the
    ''' row by hand in Memo_Saisie_Valider.
    ''' </summary>
    Private Sub Formulaire_Plug_Champs()
        'connecte les objects dataset aux contrôles du formulaire
        cbo_CategorieMemo.BindData(ds_DetailMemo, "crmd_memo.id_categorie_memo")
        dat_Date_creation.BindData(ds_DetailMemo, "crmd_memo.date_creation")
        dat_Date_Modif.BindData(ds_DetailMemo, "crmd_memo.date_modif")
    End Sub

    Private Sub Formulaire_Charger_ComboBox()
        'charge la combobox 
        With cbo_CategorieMemo
            .DataSource = g_AppLayer.Cache.ds_CategorieMem.crmp_categorie_mem
            .DisplayMember = "lib_categorie_memo"
            .ValueMember = "id_categorie_memo"
        End With
    End Sub

    Private Sub Fomulaire_Charger_Images()
        'charge les images utilisées dans le formulaire
        Dim oResources As New System.Resources.ResourceManager("ReflexClient.WinForm.resImages", Me.[GetType]().Assembly)
        ImageList1.ImageSize = New Size(16, 16)

        With ImageList1.Images
            .Clear()
            ' The keys "ok" and "sync" are looked up by name in PJ_FormatterCellules, so renaming
            ' them needs both places changed.
            .Add("ok", oResources.GetObject("etat_termine"))            ' = 0       (doc à jour dans la base client)
            .Add("sync", oResources.GetObject("synchroniser"))          ' = 1       (doc à synchroniser)
        End With
    End Sub

    Private Sub Fomulaire_Charger_Boutons_NotePad()
        '-- Le notepad : on ajoute un bouton spécifique pour l'appel à la fonction d'insertion de la date dans le texte
        txt_Memo.AddButton(ct_btn_insert_date, My.Resources.resImages.calendrier, g_Local.GetText(Asy.IdRes, "_#1984", "Insérer la date et l'heure"))

        '-- Le notepad : on ajoute un bouton spécifique pour l'appel à la fonction d'insertion du nom de l'utilisateur dans le texte
        txt_Memo.AddButton(ct_btn_insert_user, My.Resources.resImages.user16, g_Local.GetText(Asy.IdRes, "_#1985", "Insérer votre nom d'utilisateur"))

        '-- Le notepad : on ajoute un bouton pour l'appel à la fonction d'insertion d'un contact dans le texte
        If ds_ListeContact IsNot Nothing Then
            txt_Memo.AddButton(ct_btn_insert_contact, My.Resources.resImages.crm_contact, g_Local.GetText(Asy.IdRes, "_#1986", "Insérer le nom d'un contact"))
        End If
    End Sub

    Private Function Memo_Saisie_Initialiser() As Boolean
        ' charge le formulaire en mode création avec les valeurs par défaut 

        If (_Id_Table = 0 And _Id_Cle > 0) Or (_Id_Table > 0 And _Id_Cle = 0) Then
            ' si on transmet un id_cle, il faut un id_table et vice-versa
            MsgBox("Internal Error : 'Id_table or Id_cle not initialized", MsgBoxStyle.Critical)
            ' Hiding the form before returning keeps the Activated handler from running on a
            ' dialog that will not be shown.
            If Me.Visible Then Me.Hide() ' event is not Drawn => evite le fire de l'event Activated

            Return False
        ElseIf g_AppLayer.Cache.ds_CategorieMem.crmp_categorie_mem.Rows.Count = 0 Then
            ' la table des catégories doit être renseignée
            Dim sCaption As String = g_Local.GetText(Asy.IdRes, "_#0369", "Création d'une note")
            MsgBox(g_Local.GetText(Asy.IdRes, "_#0058", "Création impossible") & " : " & g_Local.GetText(Asy.IdRes, "_#0370", "La table des catégories est vide"), MsgBoxStyle.Critical, sCaption)
            Return False
        End If

        _FormulaireCharge = False
        _App_memo.New_Detail_Memo(ds_DetailMemo, _Id_Cle)
        row_DetailMemo = CType(ds_DetailMemo.crmd_memo.Rows(0), dsMemo0.crmd_memoRow)

        ' init de la combobox et de la couleur du formulaire
        cbo_CategorieMemo.SelectedIndex = 0
        row_DetailMemo.id_categorie_memo = CInt(cbo_CategorieMemo.SelectedValueMember)
        _Dernier_Id_Categorie = row_DetailMemo.id_categorie_memo
        row_DetailMemo.code_couleur = g_AppLayer.Cache.Get_couleur_CategorieMem(row_DetailMemo.id_categorie_memo)
        Memo_Coloriser(Color.FromArgb(row_DetailMemo.code_couleur))

        ' init du memo
        txt_Memo.BoxText = ""
        Memo_Saisie_Charger_Complements()
        PJ_Init_Liste()

        ' on met en place les contrôles 
        _ModeSaisie = eModeSaisie.Creation
        Formulaire_Agencer()

        ' la position dans le dataset est maintenant ajustée sur le Record que l'on a ajouté
        BindingContext(ds_DetailMemo.crmd_memo).Position = 0
        ' The binding position is set before handlers are re-enabled, so the first row shown does
        ' not count as a user change.
        _FormulaireCharge = True

        Me.Text = g_Local.GetText(Asy.IdRes, "_#0371", "Nouvelle note")

        ' la mise au point du focus est nécessaire quand la forme est déjà présente
        Me.ActiveControl = txt_Memo
        txt_Memo.Focus()
        Return True

    End Function

    Private Function Memo_Saisie_Charger() As Boolean
        ' initialise la modification d'un memo existant

        _FormulaireCharge = False
        _App_memo.Fill_Detail_Memo(ds_DetailMemo, _Id_Memo)
        If ds_DetailMemo.crmd_memo.Rows.Count = 0 Then
            MsgBox("Internal Error : 'Memo' Not Found", MsgBoxStyle.Critical)
            If Me.Visible Then Me.Hide() ' event is not Drawn => evite le fire de l'event Activated
            Return False
        End If

        row_DetailMemo = CType(ds_DetailMemo.crmd_memo.Rows(0), dsMemo0.crmd_memoRow)
        Memo_Coloriser(Color.FromArgb(row_DetailMemo.code_couleur))

        ' récupère le contenu du memo
        txt_Memo.BoxRtf = row_DetailMemo.memo
        Memo_Saisie_Charger_Complements()
        PJ_Charger_Liste()
        _Dernier_Id_Categorie = row_DetailMemo.id_categorie_memo
        Recents_Basculer()

        ' On renseigne la variable _ModeSaisie en fonction du profil de l'utilisateur
        _ModeSaisie = CType(IIf(_oBag.UserInfo.Modification_CRM_Autorisee, eModeSaisie.Modification, eModeSaisie.Consultation), eModeSaisie)
        ' on règle l'état des contrôles
        Formulaire_Agencer()


        ' Loading and colouring the row leave pending changes. Accepting them here makes
        ' HasChanges reflect only the user's later edits.
        ds_DetailMemo.AcceptChanges()
        BindingContext(ds_DetailMemo.crmd_memo).Position = 0

        _FormulaireCharge = True
        Me.Text = g_Local.GetText(Asy.IdRes, "_#0276", "Note") & " #" & row_DetailMemo.id_memo

        Me.ActiveControl = txt_Memo
        txt_Memo.Focus()

        Return True
    End Function

    Private Sub Memo_Saisie_Charger_Complements()

        ' affiche le nom de l'utilisateur de la création dans la zone text
        txt_User_creation.BoxText = _App_User.Get_Nom_Prenom_User(ds_ListeUser, row_DetailMemo.id_user_creation)
        'rend sensible l'action cliquer sur le code user si un mail est renseigné
        Dim sMail As String = _App_User.Get_Email_User(ds_ListeUser, row_DetailMemo.id_user_creation)
        ' The button that emails a user is enabled only when that user has an address.
        ' Envoi_mail_user checks again before composing.
        txt_User_creation.LbtnEnabled = CBool(IIf(sMail.Length = 0, False, True))

        ' When the same user created and last modified the note, the creation values are reused
        ' instead of being looked up twice.
        If row_DetailMemo.id_user_modif = row_DetailMemo.id_user_creation Then
            txt_User_Modif.BoxText = txt_User_creation.BoxText
            txt_User_Modif.LbtnEnabled = txt_User_creation.LbtnEnabled
        Else
            txt_User_Modif.BoxText = _App_User.Get_Nom_Prenom_User(ds_ListeUser, row_DetailMemo.id_user_modif)
            sMail = _App_User.Get_Email_User(ds_ListeUser, row_DetailMemo.id_user_modif)
            txt_User_Modif.LbtnEnabled = CBool(IIf(sMail.Length = 0, False, True))
        End If
    End Sub

    Private Function Memo_Saisie_Valider() As Boolean
        'teste la validité des valeurs saisies dans le formulaire

        ' affiche un MsgBox si les critères de validation ne sont pas remplis et retourne FALSE
        If Not _oVSCtlManager.Valider_Saisie_VSTextBox(Me.Controls) Then Return False

        ' The RTF length in characters is compared with the limit in megabytes. With
        ' TailleMaxDoc_Mo = 5 the limit is 5 × 1024² = 5,242,880 characters.
        If txt_Memo.BoxRtf.Length > g_AppLayer.TailleMaxDoc_Mo * (1024 ^ 2) Then
            Dim sCaption As String
            If _ModeSaisie = eModeSaisie.Creation Then
                ' création d'un memo
                sCaption = g_Local.GetText(Asy.IdRes, "_#0369", "Création d'une note")
            Else
                '  modification d'un memo
                sCaption = g_Local.GetText(Asy.IdRes, "_#0373", "Modification d'une note")
            End If
            MsgBox(g_Local.GetText(Asy.IdRes, "_#2127", "La taille de la note dépasse la limite autorisée de %1 Mo", g_AppLayer.TailleMaxDoc_Mo), MsgBoxStyle.Critical, sCaption)
            Return False
        End If

        'recharge la row avec le texte
        row_DetailMemo.memo = txt_Memo.BoxRtf

        Return True
    End Function

    ''' <summary>
    ''' Returns True when the dialog may close: on a successful save, on read-only consultation,
    ''' when there is nothing to save, or when the user declines. Returns False only on a validation
    ''' or storage failure. p_Confirmer is False when the caller wants a save without any question.
    ''' </summary>
    Private Function Memo_Saisie_Enregistrer(p_Confirmer As Boolean) As Boolean
        'enregistre la saisie Creation/Modification
        If _ModeSaisie = eModeSaisie.Consultation Then
            Memo_Saisie_Abandonner()
            Return True
        End If

        If Not Memo_Saisie_Valider() Then Return False

        ' si l'utilisateur a cliqué sur OK, certains controles n'ont pas reçu l' "End Edit" 
        BindingContext(ds_DetailMemo.crmd_memo).EndCurrentEdit()

        Dim bOK As Boolean
        If _ModeSaisie = eModeSaisie.Creation Then
            ' on vérifie que la note contient un texte
            If p_Confirmer Then
                If String.IsNullOrWhiteSpace(row_DetailMemo.memo) Then
                    Return True
                Else
                    Dim sCaption As String = g_Local.GetText(Asy.IdRes, "_#0369", "Création d'une note")
                    If MsgBox(g_Local.GetText(Asy.IdRes, "_#0372", "Voulez-vous enregistrer la nouvelle note ?"), MsgBoxStyle.Question + MsgBoxStyle.YesNo, sCaption) = MsgBoxResult.No Then
                        Memo_Data_Annuler()
                        Return True
                    End If
                End If
            End If

            ' on crée un nouveau Memo
            ' avec les pièces jointes, ces dernières sont directement créées dans la BDD au moment où elles sont ajoutées
            bOK = Memo_Data_Creer()
        Else
            ' on modifie un Memo existant 

            ' on vérifie qu'il y a bien eu une modif sur le Dataset
            If Not DatasetTools.HasChanges(ds_DetailMemo) Then Return True

            If p_Confirmer Then
                Dim sCaption As String = g_Local.GetText(Asy.IdRes, "_#0373", "Modification d'une note")
                If MsgBox(g_Local.GetText(Asy.IdRes, "_#0374", "Voulez-vous enregistrer les modifications apportées à cette note ?"), MsgBoxStyle.Question + MsgBoxStyle.YesNo, sCaption) = MsgBoxResult.No Then
                    Memo_Data_Annuler()
                    Return True
                End If
            End If
            bOK = Memo_Data_Modifier()
        End If

        Return bOK
    End Function

    Private Sub Memo_Saisie_Abandonner()
        ' abandonne les modifications en cours. Retour à l'état précédent le chargement du formulaire ou le dernier enregistrement valide en base 

        BindingContext(ds_DetailMemo.crmd_memo).CancelCurrentEdit()
        Memo_Data_Annuler()
    End Sub

    Private Function Memo_Data_Creer() As Boolean

        ' crée un nouveau Memo
        _FormulaireCharge = False

        ' On success the id assigned to the new memo is kept in _Id_Memo, so a later reload or
        ' attachment uses the stored record. On failure the dialog stays in creation mode with the
        ' user's input intact.
        If _App_memo.Add_Detail_Memo(ds_DetailMemo) Then
            ' création ok, on remet l'historique du dataset à zéro

            ds_DetailMemo.AcceptChanges()
            _Id_Memo = row_DetailMemo.id_memo
            Memo_Rafraichir_Liste_Update_WPF(row_DetailMemo.id_memo)
            _SaisieEnregistree = True
            _FormulaireCharge = True
            Return True
        Else
            ' échec de la création, on reste en mode Creation
            Dim sCaption As String = g_Local.GetText(Asy.IdRes, "_#0369", "Création d'une note")
            MsgBox(g_Local.GetText(Asy.IdRes, "_#0058", "Création impossible") & " : " & _App_memo.ErrorMsg, MsgBoxStyle.Critical, sCaption)
            _FormulaireCharge = True
            Return False
        End If
    End Function

    Private Function Memo_Data_Modifier() As Boolean
        ' modifie un memo existant
        _FormulaireCharge = False

        If _App_memo.Update_Detail_Memo(ds_DetailMemo) Then
            ' modif ok, on remet l'historique du dataset à zéro
            ds_DetailMemo.AcceptChanges()
            Memo_Rafraichir_Liste_Update_WPF(row_DetailMemo.id_memo)
            _SaisieEnregistree = True
            _FormulaireCharge = True
            Return True
        Else
            ' échec de la modification
            Dim sCaption As String = g_Local.GetText(Asy.IdRes, "_#0373", "Modification d'une note")
            MsgBox(g_Local.GetText(Asy.IdRes, "_#0059", "Modification impossible") & " : " & _App_memo.ErrorMsg, MsgBoxStyle.Critical, sCaption)
            _FormulaireCharge = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' _FormulaireCharge is False during RejectChanges so that rebinding the restored values does
    ''' not trigger the category recolouring or placement handlers.
    ''' </summary>
    Private Sub Memo_Data_Annuler()
        _FormulaireCharge = False
        ds_DetailMemo.RejectChanges()
        _FormulaireCharge = True
    End Sub

    Private Sub Envoi_mail_user(ByVal p_id_user As Integer)

        Dim sMail As String = _App_User.Get_Email_User(ds_ListeUser, p_id_user)
        If sMail.Length > 0 Then
            ' si l'utilisateur possède un mail, on envoi un email

            claMailService.Nouveau_Message(sMail)
        End If
    End Sub

    Private Sub Memo_Coloriser(ByVal p_Couleur As Color)
        ' change la couleur de fond de la forme et applique le bon contraste aux texteBox
        txt_Memo.BoxBackColor = p_Couleur
        ' GetBrightness is (max + min) / 2 of the RGB channels on a 0 to 1 scale. Yellow
        ' (255,255,0) gives 0.5 and gets black text. Navy (0,0,128) gives about 0.25 and gets
        ' white text.
        txt_Memo.BoxForeColor = CType(IIf(p_Couleur.GetBrightness() > 0.4F, Color.Black, Color.White), Color)
    End Sub

    Private Sub Memo_Ouvrir_Fenetre_Contacts()


        If _FormulaireCharge Then
            Dim frm As New frmPickerContact
            ' met à disposition la liste chargée en global
            frm.ds_ListeContact = ds_ListeContact

            ' configure la forme
            Select Case _Id_Table
                Case eSchemaTable.crmt_societe
                    frm._Id_Societe = _Id_Cle
                Case eSchemaTable.crmt_groupe
                    frm._Id_Groupe = _Id_Cle
                Case Else
                    frm._Id_Societe = _Id_Societe
            End Select
            frm._Contexte_Email = True
            frm.StartPosition = FormStartPosition.CenterParent
            frm.Formulaire_Configurer()

            ' affiche la forme
            If frm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                txt_Memo.InsertText(frm._Lib_Choisi)
            End If

            frm.Dispose()
            frm = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Broadcasts the memo id so that open WPF lists can refresh the entry after a create or an
    ''' update.
    ''' </summary>
    Private Sub Memo_Rafraichir_Liste_Update_WPF(ByVal p_Id_Memo As Integer)
        ' signale aux listes WPF que le memo a été créé ou modifié
        Dim oSelection As New claMessengerSelection(eSchemaTable.Aucune, -1)
        oSelection.Id_Table = eSchemaTable.crmd_memo
        oSelection.ItemList.Add(p_Id_Memo, "", False)
        Messenger.Default.Send(Of claMessengerSelection)(oSelection, eMessengerContext.Liste_Update)
    End Sub

#End Region

#Region "Liste des PJ"

    ''' <summary>
    ''' Builds the eight-column attachment grid. The column order here fixes the indexes used by the
    ''' cell formatting and tooltip handlers.
    ''' </summary>
    Private Sub PJ_Init_Grille()
        'initialise la grid listant les pièces
        Dim tableStyle As New DataGridTableStyle
        Dim Tab_Col(7) As VSDataGridTextBoxColumn
        Dim oColStyle As VSDataGridTextBoxColumn

        ' définit les colonnes 
        For i As Integer = 0 To 7
            Tab_Col(i) = New VSDataGridTextBoxColumn(i)
            ' One CellFormat handler per column. PJ_Deconnecter_Evenements removes the same
            ' handlers when the form closes.
            AddHandler Tab_Col(i).CellFormat, AddressOf PJ_FormatterCellules
        Next

        'DataGrid
        gri_ListePJ.TableStyles.Add(tableStyle)

        'TableStyle
        With tableStyle
            .GridColumnStyles.AddRange(Tab_Col)
            .GridLineStyle = DataGridLineStyle.None
            .HeaderForeColor = SystemColors.ControlText
            .MappingName = "crmd_doc_header"
            .ReadOnly = True
            ' The mapping name must match the doc header table name for this style to apply to the
            ' bound DataView.
            .RowHeadersVisible = False
            .AllowSorting = True
        End With

        ' Column0 : synchronisation
        With Tab_Col(0)
            .HeaderText = ""
            .MappingName = "taille_zip_body"
            .Width = 20
            .ImageList = ImageList1
            .ValueVisible = False
        End With

        ' Column1 : date de création
        oColStyle = Tab_Col(1)
        With oColStyle
            .HeaderText = g_Local.GetText(Asy.IdRes, "_#1170", "Ajouté le")
            .MappingName = "date_creation"
            .ColumnType = eTextBoxColumnType.Date
            .Format = "dd/MM/yy HH:mm"
            .Width = 90
        End With

        ' Column2 : utilisateur de création
        oColStyle = Tab_Col(2)
        With oColStyle
            .HeaderText = g_Local.GetText(Asy.IdRes, "_#1171", "Par")
            .MappingName = "lib_user_creation"
            .Width = 120
        End With

        ' Column3 : Icone du document
        With Tab_Col(3)
            .HeaderText = ""
            .MappingName = "icone_doc"
            .Width = 20
            .ImageList = _oFileIcons.SmallImageList
            .ValueVisible = False
        End With

        ' Column4 : nom_fichier
        oColStyle = Tab_Col(4)
        With oColStyle
            .HeaderText = g_Local.GetText(Asy.IdRes, "_#1172", "Fichier")
            .MappingName = "nom_fichier"
            .Width = 300
            .Autosize = True
        End With

        ' Column5 :  type
        oColStyle = Tab_Col(5)
        With oColStyle
            .HeaderText = g_Local.GetText(Asy.IdRes, "_#1173", "Type")
            .MappingName = "extension_doc"
            .Width = 40
        End With

        ' Column6 :  taille
        oColStyle = Tab_Col(6)
        With oColStyle
            .HeaderText = g_Local.GetText(Asy.IdRes, "_#1174", "Taille (Ko)")
            .MappingName = "taille_ori_ko"
            .ColumnType = eTextBoxColumnType.[Integer]
            .ZeroValue = eTextBoxZero.ZeroYesHide
            .TextAlignment = StringAlignment.Far
            .Width = 60
        End With

        ' Column7  : identifiant du document - Cette col est définie à la fin de la grid class et n'est pas visible
        oColStyle = Tab_Col(7)
        ' Width 0 hides the id while keeping it readable by index 7 for the tooltip.
        With oColStyle
            .HeaderText = ""
            .MappingName = "id_doc"
            .Width = 0
        End With

        gri_ListePJ.CalcAutosize()
        gri_ListePJ.Refresh()
    End Sub

    Private Sub PJ_Deconnecter_Evenements()
        Try
            If (gri_ListePJ.TableStyles.Count > 0) Then
                For Each ColStyle As DataGridColumnStyle In gri_ListePJ.TableStyles(0).GridColumnStyles
                    If TypeOf ColStyle Is VSDataGridTextBoxColumn Then
                        RemoveHandler DirectCast(ColStyle, VSDataGridTextBoxColumn).CellFormat, AddressOf PJ_FormatterCellules
                    End If
                Next
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Column indexes here and in gri_ListePJ_LeftClick follow the order built in PJ_Init_Grille.
    ''' Column 0 is the sync state, 3 is the file icon and 7 is the hidden id_doc. Reordering those
    ''' columns changes which value is read.
    ''' </summary>
    Private Sub PJ_FormatterCellules(ByVal sender As Object, ByVal e As VSFormatCellEventArgs)
        'appelé à chaque refresh de la grille
        gri_ListePJ.SetRowBrushes(e)
        Select Case e.Column
            Case 0
                ' A zero taille_zip_body means the body is not yet stored locally, so the sync
                ' icon is shown. Any other value shows the up-to-date icon.
                If gri_ListePJ.Item(e.Row, 0) = 0 Then
                    e.ImageIndex = ImageList1.Images.IndexOfKey("sync")
                Else
                    e.ImageIndex = ImageList1.Images.IndexOfKey("ok")
                End If

            Case 3
                Dim extension As String = CStr(gri_ListePJ.Item(e.Row, 3))
                e.ImageIndex = _oFileIcons.GetIndexOfSmallImage(extension)

        End Select
    End Sub

    Private Sub gri_ListePJ_DoubleClick(ByVal sender As Object, ByVal e As VSCellPositionEventArgs) Handles gri_ListePJ.DoubleClick
        PJ_Consulter()
    End Sub

    ''' <summary>
    ''' A double click on empty grid space adds an attachment, but only when adding is allowed in
    ''' the current mode.
    ''' </summary>
    Private Sub gri_ListePJ_BackgroundDoubleClick() Handles gri_ListePJ.BackgroundDoubleClick
        If btn_ts_PJ_Nouveau.Enabled Then PJ_Nouveau()
    End Sub

    ''' <summary>
    ''' The tooltip shows the full cell text, because narrow columns may cut it. On the sync column
    ''' it shows the state together with the document id from column 7.
    ''' </summary>
    Private Sub gri_ListePJ_LeftClick(ByVal sender As Object, ByVal e As VSCellPositionEventArgs) Handles gri_ListePJ.LeftClick
        'Affiche un tooltip avec le contenu du texte intégral de la cellule, dans le cas où il  n'a pas pu s'afficher dans sa totalité

        If IsDBNull(gri_ListePJ.Item(e.Row, e.Column)) Then Exit Sub

        Select Case e.Column

            Case 0
                If gri_ListePJ.Item(e.Row, 0) = 0 Then
                    _ToolTip.SetToolTip(gri_ListePJ, g_Local.GetText(Asy.IdRes, "_#1175", "Pièce jointe %1 à récupérer sur le serveur", "#" & gri_ListePJ.Item(e.Row, 7)))
                Else
                    _ToolTip.SetToolTip(gri_ListePJ, g_Local.GetText(Asy.IdRes, "_#1176", "Pièce jointe %1 présente dans la base locale", "#" & gri_ListePJ.Item(e.Row, 7)))
                End If


            Case Else
                _ToolTip.SetToolTip(gri_ListePJ, CStr(gri_ListePJ.Item(e.Row, e.Column)))
        End Select
    End Sub

    Private Sub gri_ListePJ_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles gri_ListePJ.KeyDown
        If e.KeyCode = Keys.Delete AndAlso btn_ts_PJ_Supprimer.Enabled Then PJ_Supprimer()
    End Sub

    Public Sub PJ_Init_Liste()
        ' initialise la grid des PJ
        ds_ListePJ.crmd_doc_header.Clear()
        ' associe le dataview à la grid
        dv_ListePJ = New DataView
        dv_ListePJ.Table = ds_ListePJ.crmd_doc_header
        gri_ListePJ.DataSource = dv_ListePJ
        gri_ListePJ.DataMember = ""
    End Sub

    Public Sub PJ_Charger_Liste()
        ' rafraichit la liste des PJ de la table de données

        ' récupère la liste des docs headers
        _App_memo.Fill_Liste_PJ(ds_ListePJ, _Id_Memo)
        ' associe le dataview à la grid
        dv_ListePJ = New DataView
        dv_ListePJ.Table = ds_ListePJ.crmd_doc_header
        gri_ListePJ.DataSource = dv_ListePJ
        gri_ListePJ.DataMember = ""
    End Sub

    Private Sub PJ_Nouveau()
        ' permet d'ajouter une piece jointe

        ' _ActionEnCours blocks re-entry while a dialog, message box or DoEvents lets another
        ' click or drop arrive during the action. Every exit path must reset it.
        If _ActionEnCours = True Then Exit Sub
        _ActionEnCours = True

        Dim sCaption As String = g_Local.GetText(Asy.IdRes, "_#1177", "Ajout d'une pièce jointe")
        Dim sText As String = g_Local.GetText(Asy.IdRes, "_#1178", "Ajouter le fichier") & " :"

        ' enregistre un memo uniquement si des données on été modifiées (un enregistrement du memo déclenche obligatoirement un reload)
        If _ModeSaisie = eModeSaisie.Creation Then
            If Memo_Saisie_Enregistrer(False) Then
                If _SaisieEnregistree Then
                    ' Reloading refreshes the row, the attachment list and the window title with
                    ' the new memo's id.
                    Memo_Saisie_Charger()
                End If
            Else
                ' retour à la saisie
                _ActionEnCours = False
                Exit Sub
            End If
        End If

        ' Détermine le dernier dossier utilisé pour récupérer ou déposer un document
        Dim sRepertoire As String = g_AppLayer.UserBaseSettings.Pref_PJ_Dossier

        ' With no saved folder the dialog starts in My Documents. If that cannot be resolved, it
        ' starts with an empty path.
        If String.IsNullOrEmpty(sRepertoire) Then
            Try
                sRepertoire = My.Computer.FileSystem.SpecialDirectories.MyDocuments
            Catch ex As Exception
                sRepertoire = String.Empty
            End Try
        End If

        ' call the "Open File" dialog 
        Dim frm As New frmDialogFichier
        With frm
            .Formulaire_Configurer(sCaption, sText, sRepertoire)
            ' Megabytes become kilobytes for the file dialog. For example, 5 Mo gives 5120 Ko.
            .TailleMaxFichierEnKo = g_AppLayer.TailleMaxDoc_Mo * 1024
            If .ShowDialog() = DialogResult.OK Then
                ' Renvoie le répertoire de la dernière pièce jointe pour initialiser les futures recherches de documents
                sRepertoire = .Path_Fichier
                If _App_memo.Add_PJ_Fichier(ds_DetailMemo, sRepertoire) Then
                    ' Only the folder of the added file is kept, so the next file dialog opens
                    ' there.
                    g_AppLayer.UserBaseSettings.Save_PJ_Dossier(My.Computer.FileSystem.GetFileInfo(sRepertoire).DirectoryName)

                    PJ_Charger_Liste()

                    Dim sTxt As String = ">> " & g_Local.GetText(Asy.IdRes, "_#1179", "Pièce jointe") & " : " & My.Computer.FileSystem.GetName(sRepertoire)
                    txt_Memo.AppendText(sTxt, True)
                    _SaisieEnregistree = True
                Else
                    MsgBox(_App_memo.ErrorMsg, MsgBoxStyle.Critical, sCaption)
                End If
            End If
        End With
        frm.Dispose()
        frm = Nothing

        ' Any message left by the application layer is also written to the journal, whether or not
        ' the add succeeded.
        If Not String.IsNullOrWhiteSpace(_App_memo.ErrorMsg) Then
            g_AppLayer.Ajouter_Info_Journal(_App_memo.ErrorMsg)
        End If

        _ActionEnCours = False

    End Sub

    Private Sub PJ_Synchroniser_Tout()
        ' permet de synchroniser en mode ponctuel tous les documents dans l'état "pièces jointes à récupérer sur le serveur" (taille_zip_body = 0)

        If _ActionEnCours = True Then Exit Sub
        _ActionEnCours = True

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Application.DoEvents()

        ' déterminer la liste des id_doc à synchroniser
        Dim Tab_ToSynchro As dsDocHeader1.crmd_doc_headerRow() = CType(ds_ListePJ.crmd_doc_header.Select("taille_zip_body=0"), dsDocHeader1.crmd_doc_headerRow())

        If Tab_ToSynchro.Length = 0 Then
            Cursor.Current = Cursors.Default
            _ActionEnCours = False
            Exit Sub
        End If

        Dim oRow As dsDocHeader1.crmd_doc_headerRow
        Dim liste_id_doc_a_synchroniser As New List(Of Integer)
        For Each oRow In Tab_ToSynchro
            liste_id_doc_a_synchroniser.Add(oRow.id_doc)
        Next

        ' synchroniser les PJ à récupérer directement depuis le serveur
        If Not PJ_Synchro_Ponctuelle(liste_id_doc_a_synchroniser) Then
            Cursor.Current = Cursors.Default
            _ActionEnCours = False
            Exit Sub
        Else
            ' confirmation de synchro réussie (pour ne pas recharger toute la liste)
            For Each oRow In Tab_ToSynchro
                oRow.taille_zip_body = 1
            Next
            gri_ListePJ.Refresh()

            Formulaire_Agencer()
        End If

        Cursor.Current = Cursors.Default
        _ActionEnCours = False
    End Sub

    Private Sub PJ_Consulter()
        ' consulte la pièce jointe, si elle est à récupérer sur le serveur, on effectue d'abord une synchronisation ponctuelle

        Dim rowDoc As dsDocHeader1.crmd_doc_headerRow
        Dim sFichierOutput As String = ""
        Dim sCaptionMsgBox As String = g_Local.GetText(Asy.IdRes, "_#1090", "Visualisation d'une pièce jointe")

        ' Nothing happens when no row is selected. This check comes before the re-entry lock so
        ' the lock is never left set.
        If gri_ListePJ.CurrentRowIndex = -1 Then Exit Sub
        If _ActionEnCours = True Then Exit Sub
        _ActionEnCours = True
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Application.DoEvents()

        ' The DataView is the grid's data source, so the grid row index addresses the same row in
        ' the view, including after sorting.
        rowDoc = CType(dv_ListePJ(gri_ListePJ.CurrentRowIndex).Row, dsDocHeader1.crmd_doc_headerRow)
        If rowDoc.taille_zip_body = 0 Then
            ' synchroniser le PJ si il n'est pas encore présent en local
            Dim liste_id_doc_a_synchroniser As New List(Of Integer)
            liste_id_doc_a_synchroniser.Add(rowDoc.id_doc)
            If Not PJ_Synchro_Ponctuelle(liste_id_doc_a_synchroniser) Then
                Cursor.Current = Cursors.Default
                _ActionEnCours = False
                Exit Sub
            Else
                ' confirmation de synchro réussie (pour ne pas recharger toute la liste)
                rowDoc.taille_zip_body = 1
                gri_ListePJ.Refresh()
                Formulaire_Agencer()
            End If
        End If

        ' récupère la pièce jointe dans un répertoire temporaire et retourne le path complet dans sFichierOutput
        If Not _App_memo.Extract_PJ_To_TempFile(rowDoc, sFichierOutput) Then
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            MsgBox(_App_memo.ErrorMsg, MsgBoxStyle.Exclamation, sCaptionMsgBox)
            _ActionEnCours = False
            Exit Sub
        End If

        ' lance l'application associée au document contenu dans le répertoire temporaire
        Dim oProcess As New Process
        oProcess.StartInfo.FileName = sFichierOutput
        Try
            oProcess.Start()
        Catch
            MsgBox(g_Local.GetText(Asy.IdRes, "_#1091", "Le démarrage de l'application associée au fichier a échoué"), MsgBoxStyle.Exclamation, sCaptionMsgBox)
        Finally
            oProcess.Close()
        End Try

        Cursor.Current = Cursors.Default
        _ActionEnCours = False
    End Sub

    ''' <summary>
    ''' Runs one synchronisation session for the given document ids while showing a progress window.
    ''' It returns False after showing the session report if the session cannot start or fails. When
    ''' the session fails after starting, it is ended before returning.
    ''' </summary>
    Private Function PJ_Synchro_Ponctuelle(p_Tab_Id_Doc As List(Of Integer)) As Boolean

        Dim sCaption As String = g_Local.GetText(Asy.IdRes, "_#1092", "Synchronisation ponctuelle d'une pièce jointe")

        ' affichage de la fenetre de progression
        _frmProg = New CalreVo.Kernel.frmProgression
        If p_Tab_Id_Doc.Count = 1 Then
            _frmProg.Titre = g_Local.GetText(Asy.IdRes, "_#1093", "Récupération du document sur le serveur")
        Else
            _frmProg.Titre = g_Local.GetText(Asy.IdRes, "_#1180", "Récupération des documents sur le serveur")
        End If
        _frmProg.ConfigurerMinimum()
        _frmProg.Show()
        _frmProg.ModifierProgression1(10, "")
        ' Progress events from the synchronisation layer update this window through
        ' PJ_Synchro_Rafraichir_Fenetre_Progression.
        RemoveHandler _AppSynchro.ev_RafraichirFenetreProgression, AddressOf PJ_Synchro_Rafraichir_Fenetre_Progression
        AddHandler _AppSynchro.ev_RafraichirFenetreProgression, AddressOf PJ_Synchro_Rafraichir_Fenetre_Progression
        Application.DoEvents()

        If Not _AppSynchro.Debute_Synchro_Documents_Ponctuelle() Then
            _frmProg.Close()
            _frmProg.Dispose()
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            MsgBox(_AppSynchro.CompteRendu_Session, MsgBoxStyle.Exclamation, sCaption)
            Return False

        ElseIf Not _AppSynchro.Effectue_Session_Synchro_Documents_Ponctuelle(p_Tab_Id_Doc) Then
            _AppSynchro.Termine_Synchro_Documents_Ponctuelle()
            _frmProg.Close()
            _frmProg.Dispose()
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            MsgBox(_AppSynchro.CompteRendu_Session, MsgBoxStyle.Exclamation, sCaption)
            Return False

        Else
            _frmProg.ModifierProgression1(90, "")
            _AppSynchro.Termine_Synchro_Documents_Ponctuelle()
            _frmProg.Close()
            _frmProg.Dispose()
            Return True
        End If

    End Function

    Private Sub PJ_Synchro_Rafraichir_Fenetre_Progression()
        '   mise à jour de la fenetre de progression
        _frmProg.ModifierProgression1(CShort(_AppSynchro.PourcentageProgression), "")
        _frmProg.BringToFront()
    End Sub

    Private Sub PJ_Supprimer()
        ' supprime une piece jointe de la liste

        Dim rowDoc As dsDocHeader1.crmd_doc_headerRow
        Dim sMessage As String
        Dim sNomFichier As String
        Dim sCaptionBox As String

        If gri_ListePJ.CurrentRowIndex = -1 Then Exit Sub

        If _ActionEnCours = True Then Exit Sub
        _ActionEnCours = True

        ' The row is read before the confirmation prompt so the message can name the file.
        rowDoc = CType(dv_ListePJ.Item(gri_ListePJ.CurrentRowIndex).Row, dsDocHeader1.crmd_doc_headerRow)
        sNomFichier = My.Computer.FileSystem.GetName(rowDoc.nom_fichier)

        ' demande confirmation avant la suppression
        sCaptionBox = g_Local.GetText(Asy.IdRes, "_#1181", "Suppression d'une pièce jointe")

        sMessage = g_Local.GetText(Asy.IdRes, "_#1182", "La pièce jointe '%1' va être supprimée de la liste.", rowDoc.nom_fichier) & Chr(13) & Chr(10) & g_Local.GetText(Asy.IdRes, "_#0044", "Confirmez-vous ?")
        If MsgBox(sMessage, MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, sCaptionBox) = MsgBoxResult.No Then
            _ActionEnCours = False
            Exit Sub
        End If

        ' The attachment is removed through the application layer at once, not at memo save. The
        ' list is then reloaded, and the call counts as a saved change.
        If _App_memo.Remove_PJ(rowDoc.id_doc) Then
            ' suppression OK
            PJ_Charger_Liste()
            _SaisieEnregistree = True
        End If

        _ActionEnCours = False
    End Sub

    Private Sub PJ_Ouvrir_Fenetre_DropZone()

        ' Only one drop zone exists per dialog. The toolbar image is greyed while it is open.
        If Me._frmDropZone Is Nothing Then
            _frmDropZone = New frmDropZone

            ' initialise la fenetre
            With _frmDropZone
                .SetTexteAttente(g_Local.GetText(Asy.IdRes, "_#1183", "Glisser-Déposer ici un document à ajouter dans ReflexClient"))
                ' enregistre la fenetre comme ouverte
                g_AppLayer.UserBaseSettings.frmDropZone_Memo_Open = True
                ' relie les events utiles
                AddHandler .DropEvent, AddressOf PJ_DropEvent
                AddHandler .EscapeEvent, AddressOf PJ_EscapeEvent
                AddHandler .FormClosed, AddressOf PJ_CloseEvent

                ' affiche la fenetre
                .Show()

            End With

            btn_ts_PJ_DragDrop.Image = My.Resources.resImages.dragdropWindow_Grey
        End If
    End Sub

    Private Sub PJ_Fermer_Fenetre_DropZone()

        If Me._frmDropZone IsNot Nothing Then
            _frmDropZone.Close()
            Application.DoEvents()
            ' FormClosed has already run PJ_CloseEvent, which cleared this preference. Setting it
            ' back means the drop zone reopens the next time a memo dialog is activated, because
            ' it was open when this one closed.
            g_AppLayer.UserBaseSettings.frmDropZone_Memo_Open = True
        End If

    End Sub

    Public Sub PJ_EscapeEvent(ByVal sender As Object, ByVal e As EventArgs)
        ' indique que l'utilisateur a cliqué sur Echap
        _Btn_Escape_clic = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Raised when the drop zone closes by any means, including the toolbar toggle. It detaches the
    ''' handlers, forgets the window so the toggle can open a new one, and records the zone as
    ''' closed.
    ''' </summary>
    Public Sub PJ_CloseEvent(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)
        With _frmDropZone
            RemoveHandler .DropEvent, AddressOf PJ_DropEvent
            RemoveHandler .FormClosed, AddressOf PJ_CloseEvent
            .Dispose()
        End With
        Me._frmDropZone = Nothing
        ' enregistre la fenetre comme fermée
        g_AppLayer.UserBaseSettings.frmDropZone_Memo_Open = False
        btn_ts_PJ_DragDrop.Image = My.Resources.resImages.dragdropWindow
    End Sub

    Public Sub PJ_DropEvent(ByVal sender As Object, ByVal p_path_fichier As String, ByVal p_buffer() As Byte)
        Dim sRetour As String
        Dim sCaption As String
        If _ModeSaisie = eModeSaisie.Consultation Then Exit Sub
        If _ActionEnCours = True Then Exit Sub
        _ActionEnCours = True

        ' enregistre un memo uniquement si des données on été modifiées (un enregistrement du memo déclenche obligatoirement un reload)
        If _ModeSaisie = eModeSaisie.Creation Then
            If Memo_Saisie_Enregistrer(False) Then
                If _SaisieEnregistree Then
                    Memo_Saisie_Charger()
                End If
            Else
                ' retour à la saisie
                _ActionEnCours = False
                Exit Sub
            End If
        End If

        If _App_memo.Add_PJ_Buffer(ds_DetailMemo, p_path_fichier, p_buffer) Then
            ' ajout OK
            sRetour = g_Local.GetText(Asy.IdRes, "_#1184", "[%1] a été ajouté aux pièces jointes", My.Computer.FileSystem.GetName(p_path_fichier))
            ' Drops come only from the open drop zone, so _frmDropZone is set here.
            _frmDropZone.SetTexteTemporaire(sRetour)
            PJ_Charger_Liste()

            Dim sTxt As String = ">> " & g_Local.GetText(Asy.IdRes, "_#1179", "Pièce jointe") & " : " & My.Computer.FileSystem.GetName(p_path_fichier)
            txt_Memo.AppendText(sTxt, True)
            _SaisieEnregistree = True
        Else
            ' echec de l'ajout
            sRetour = StrDup(30, "*") & Chr(13) & Chr(10) & _App_memo.ErrorMsg & Chr(13) & Chr(10) & Chr(13) & Chr(10) & StrDup(30, "*")
            _frmDropZone.SetTexteTemporaire(sRetour)

            ' affichage du Msgbox
            sCaption = g_Local.GetText(Asy.IdRes, "_#1177", "Ajout d'une pièce jointe")
            MsgBox(_App_memo.ErrorMsg, MsgBoxStyle.MsgBoxSetForeground + MsgBoxStyle.Critical, sCaption)
        End If

        If Not String.IsNullOrWhiteSpace(_App_memo.ErrorMsg) Then
            g_AppLayer.Ajouter_Info_Journal(_App_memo.ErrorMsg)
        End If

        _ActionEnCours = False
    End Sub

#End Region

#Region "Saisie"

    Private Sub txt_user_creation_LeftButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_User_creation.LeftButtonClick
        If _FormulaireCharge Then Me.Envoi_mail_user(row_DetailMemo.id_user_creation)
    End Sub

    Private Sub txt_user_modif_LeftButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_User_Modif.LeftButtonClick
        If _FormulaireCharge Then Me.Envoi_mail_user(row_DetailMemo.id_user_modif)
    End Sub

    Private Sub cbo_CategorieMemo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbo_CategorieMemo.SelectedIndexChanged
        ' changer la couleur du memo à chaque changement dans la boite déroulante

        If _FormulaireCharge Then
            ' recalcule la couleur uniquement si la catégorie est différente de la dernière catégorie valide
            If cbo_CategorieMemo.SelectedValueMember <> _Dernier_Id_Categorie Then
                row_DetailMemo.code_couleur = g_AppLayer.Cache.Get_couleur_CategorieMem(row_DetailMemo.id_categorie_memo)
                Memo_Coloriser(Color.FromArgb(row_DetailMemo.code_couleur))
                _Dernier_Id_Categorie = row_DetailMemo.id_categorie_memo
            End If
        End If
    End Sub
    Private Sub btn_OK_Click(sender As Object, e As System.EventArgs) Handles btn_OK.Click
        ' click sur le bouton OK -> enregistre et ferme la fenetre
        _Btn_OK_clic = True
        Me.Close()
    End Sub

    Private Sub btn_Annuler_Click(sender As Object, e As System.EventArgs) Handles btn_Annuler.Click
        ' annule les modifications et ferme la fenetre
        _Btn_Annuler_clic = True
        Me.Close()
    End Sub

    Private Sub txt_Memo_ButtonClick(sender As Object, e As EventArgs) Handles txt_Memo.ButtonClick
        ' opérations personnalisées sur le texte

        Dim sender_key As String = CType(sender, ToolStripButton).Name

        ' traitement des actions déclenchées par l'utilisateur
        Select Case sender_key
            Case ct_btn_insert_date
                ' insère la date et l'heure à la position du curseur dans le texte
                txt_Memo.InsertText(DateTimeTools.NowInMinutesToLocalString())
            Case ct_btn_insert_user
                ' insère le nom de l'utilisateur à la position du curseur dans le texte
                txt_Memo.InsertText(_oBag.UserInfo.Nom_Prenom)
            Case ct_btn_insert_contact
                ' ouvre la fenetre de picker de contacts
                Memo_Ouvrir_Fenetre_Contacts()
        End Select
    End Sub

    Private Sub btn_Couleur_Click(sender As Object, e As EventArgs) Handles btn_Couleur.Click
        ' ouvre la fenetre couleur pour changer la couleur de fond du Memo
        With ColorDialog1
            .Color = txt_Memo.BackColor
            .CustomColors = g_WinUser.App_Notes_CustomColors
            If .ShowDialog() = DialogResult.OK Then
                ' The colour is stored as a single ARGB integer, the same form that Color.FromArgb
                ' reads back when the note is loaded.
                row_DetailMemo.code_couleur = .Color.ToArgb
                Memo_Coloriser(.Color)
                ' enregistre la dernières couleurs personnalisées
                g_WinUser.App_Notes_CustomColors = .CustomColors
            End If
        End With
    End Sub

    Private Sub btn_ts_PJ_Consulter_Click(sender As Object, e As EventArgs) Handles btn_ts_PJ_Consulter.Click
        PJ_Consulter()
    End Sub

    Private Sub btn_ts_PJ_Nouveau_Click(sender As Object, e As EventArgs) Handles btn_ts_PJ_Nouveau.Click
        PJ_Nouveau()
    End Sub

    Private Sub btn_ts_PJ_Supprimer_Click(sender As Object, e As EventArgs) Handles btn_ts_PJ_Supprimer.Click
        PJ_Supprimer()
    End Sub

    Private Sub btn_ts_PJ_DragDrop_Click(sender As Object, e As EventArgs) Handles btn_ts_PJ_DragDrop.Click
        'ouvre/ferme la fenetre Drop Zone
        If Me._frmDropZone Is Nothing Then
            PJ_Ouvrir_Fenetre_DropZone()
        Else
            _frmDropZone.Close()
            Application.DoEvents()

        End If
    End Sub

    Private Sub btn_ts_PJ_Synchroniser_Click(sender As Object, e As EventArgs) Handles btn_ts_PJ_Synchroniser.Click
        PJ_Synchroniser_Tout()
    End Sub

    Protected Sub Link_Clicked(ByVal sender As Object, ByVal e As LinkClickedEventArgs)
        Try
            System.Diagnostics.Process.Start(e.LinkText)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Records the consultation date and adds the memo to the recent-items list. It is called only
    ''' when an existing memo is loaded.
    ''' </summary>
    Private Sub Recents_Basculer()
        ' met à jour la date de consultation et signale le memo à la liste des éléments récents
        _App_memo.Update_Date_consultation(row_DetailMemo.id_memo)
        Dim oSelection As New claMessengerSelection(eSchemaTable.Aucune, -1)
        oSelection.Id_Table = eSchemaTable.crmd_memo
        oSelection.Checked = True
        oSelection.ItemList.Add(row_DetailMemo.id_memo, "", False)
        Messenger.Default.Send(Of claMessengerSelection)(oSelection, eMessengerContext.Recents)
    End Sub

#End Region

#Region "Impression"

    Private Sub PrintDocument1_PrintPage(sender As Object, e As PrintPageEventArgs) Handles PrintDocument1.PrintPage
        ' gestion de l'impression du memo
        _Win_Print.NewPage()
        _Win_Print.Imprimer_Texte(e)
        _Win_Print.Imprimer_bas_page(e, False)
    End Sub

    Private Sub btn_Imprimer_Click(sender As Object, e As EventArgs) Handles btn_Imprimer.Click
        ' impression de la note et des informations de bas de page
        Dim sTmp As String
        ' init du gestionnaire d'impressions
        _Win_Print.Nouveau_Rtf(txt_Memo.BoxRtf)

        ' init des infos de bas de page
        sTmp = New String("-"c, 150) + vbCrLf
        sTmp = sTmp & "Note créée le : " & dat_Date_creation.Text & "        par : " & txt_User_creation.Text & vbCrLf
        sTmp = sTmp & "Catégorie    : " & cbo_CategorieMemo.SelectedDisplayMember & vbCrLf
        sTmp = sTmp & New String("-"c, 150) + vbCrLf + vbCrLf
        _Win_Print.Inserer_Texte_Debut(sTmp)

        ' impression directe
        _Win_Print.Impression_Directe()
    End Sub
#End Region

End Class
