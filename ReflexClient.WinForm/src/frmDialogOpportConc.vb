Imports ReflexClient.Common
Imports ReflexClient.AppLayer
Imports System.Windows.Forms
Imports System.Data

Public Class frmDialogOpportConc

#Region "Variables"
    'Identifiant de l'opportunité à charger
    Public _Id_Opport As Integer = 0
    'Identifiant du concurrent sur l'opportunité à charger 
    Public _Id_Opport_conc As Integer = 0
    ''' <summary>
    ''' A non-zero value after closing means the user asked to open that company or contact. It is
    ''' kept public for the calling form.
    ''' </summary>
    Public _Id_Societe_Zoom As Integer = 0
    Public _Id_Contact_Zoom As Integer = 0

    'Tables contenant la liste de référence passée par le formulaire appellant
    '------------------------------------------------------------------------
    Public ds_ListeSociete As dsSociete1
    Public ds_ListeContact As dsContact1
    '------------------------------------------------------------------------

    Private _oBag As claBag

    'Data set contenant le détail du concurrent sur l'opportunité
    Private ds_DetailOpportConc As dsOpportConc0

    'Row pointant sur le data set ci-dessus
    Private row_DetailOpportConc As dsOpportConc0.crmd_opport_concRow

    'Couche Application Services Appel
    Private _App_OpportConc As claAppOpportConc

    'Couche Application utilisée pour charger des informations complémentaires
    Private _App_Societe As AppLayer.claAppSociete
    Private _App_Contact As AppLayer.claAppContact

    ''' <summary>
    ''' False while data is being loaded, saved or rolled back. The picker handlers do nothing in
    ''' that state.
    ''' </summary>
    Private _FormulaireCharge As Boolean = False
    Private _ModeSaisie As eModeSaisie
    Private _SaisieEnregistree As Boolean = False
    Private _Btn_OK_clic As Boolean = False
    Private _Btn_Escape_clic As Boolean = False

    Private _ToolTip As New ToolTip
    Private _oVSCtlManager As CalreVo.Controls.VSCtlManager = New CalreVo.Controls.VSCtlManager
#End Region

#Region "Global Form Management"
    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().

        'Le formulaire est construit ici :
        '=================================
        Formulaire_Initialiser()

    End Sub
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        'Gestion du Keypreview
        '=====================

        Select Case e.KeyCode
            ' KeyPreview is on, so Escape reaches here even when a child control has focus.
            Case Keys.Escape
                'Action sur la touche échappement
                '================================
                _Btn_Escape_clic = True
                Me.Close()
        End Select

    End Sub
    ''' <summary>
    ''' Decides what closing means. Escape or Annuler discards edits and returns Abort. Closing a
    ''' new record without OK also discards it and returns Abort. Every other close goes through the
    ''' save path, and a failed save cancels the close.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        'Procédure OnClosing (Evènement fermeture de la fenêtre)
        'Si le click sur le bouton OK a entraîné l'exécution du Closing, _Btn_OK_clic=True
        'Si le formulaire est fermé par Annuler ou Escape _Btn_Escape_clic=True

        If Me._Btn_Escape_clic = True Then
            'Annulation : pas de confirmation, on abandonne la saisie
            Me.Opport_conc_Saisie_Abandonner()
            ' Abort tells the caller that the edits were thrown away, whatever DialogResult the
            ' Annuler button carries.
            Me.DialogResult = Windows.Forms.DialogResult.Abort
        ElseIf Not Me._Btn_OK_clic AndAlso Me._ModeSaisie = eModeSaisie.Creation Then
            'si création et fermeture sans OK, on abandonne
            Me.Opport_conc_Saisie_Abandonner()
            Me.DialogResult = Windows.Forms.DialogResult.Abort
        Else
            'Saisie sans Erreur , si demande de confirmation Alors , affiche Msg de confirmation 
            '------------------------------------------------------------------------------------
            If Me.Opport_conc_Saisie_Enregistrer(p_Confirmer:=Not Me._Btn_OK_clic) Then
                'Saisie enregistrée sans Erreur ou confirmer enregistrement (retour OK)
                '----------------------------------------------------------------------
                'Le retour sera OK si des modifs sont enregistrées, sinon Ignore (on est sorti sans rien sauvegarder)
                Me.DialogResult = CType(IIf(Me._SaisieEnregistree, Windows.Forms.DialogResult.OK, Windows.Forms.DialogResult.Ignore), Windows.Forms.DialogResult)
            Else
                'Erreur dans Saisie , on ne ferme pas le formulaire
                '-------------------------------------------------
                Me._Btn_OK_clic = False
                Me._Id_Societe_Zoom = 0
                Me._Id_Contact_Zoom = 0
                ' Keeps the dialog open so the user can correct the input shown by validation or
                ' by the save error.
                e.Cancel = True
            End If
        End If

    End Sub

    Private Sub Formulaire_Initialiser()
        'Initialisation des composants du formulaires
        '=============================================
        Me._ToolTip.AutomaticDelay = 300
        Me._ToolTip.ShowAlways = True

        ' The real mode is set only once Formulaire_Configurer has loaded or created a record.
        Me._ModeSaisie = eModeSaisie.ErreurDonnees

        'Données
        '=======
        Me.ds_DetailOpportConc = New dsOpportConc0()
        Me.ds_DetailOpportConc.crmd_opport_conc.IdentifyColumns()

        'Plug Champs
        '===========
        Me.Formulaire_Localiser()
        ' The level list is given to the combo before Formulaire_Plug_Champs binds id_niv_concur
        ' to it, so the bound id has items to match.
        Me.Formulaire_Charger_ComboBox()
        Me.Formulaire_Plug_Champs()

    End Sub
    ''' <summary>
    ''' The caller sets _Id_Opport (creation) or _Id_Opport_conc (edit) before calling. False means
    ''' loading failed and the form should not be shown.
    ''' </summary>
    Public Function Formulaire_Configurer(ByVal p_Bag As claBag, ByVal p_Mode As eModeSaisie) As Boolean
        'Configuration du formulaire , chargement des données
        'Renvoie false si problème pendant le chargement
        '=============================================================================================
        Me._oBag = p_Bag

        'Déclaration de la couche Application
        '------------------------------------
        Me._SaisieEnregistree = False
        Me._Btn_Escape_clic = False
        ' Zoom ids are reset on every configuration, so a reused dialog does not hand back an old
        ' request.
        Me._Id_Societe_Zoom = 0
        Me._Id_Contact_Zoom = 0

        Me._App_OpportConc = New AppLayer.claAppOpportConc(Me._oBag)

        'Déclaration de la couche pour charger des infos complémentaires
        '--------------------------------------------------------------- 
        Me._App_Societe = New AppLayer.claAppSociete(Me._oBag)
        Me._App_Contact = New AppLayer.claAppContact(Me._oBag)

        If p_Mode = eModeSaisie.Creation Then
            'Mode création d'une concurrence, pas besoin du charger existante
            '----------------------------------------------------------------

            Return Me.Opport_conc_Saisie_Initialiser()

        Else

            'Charger Concurrent existante
            '----------------------------

            Return Me.Opport_conc_Saisie_Charger()

        End If

    End Function
    Private Sub Formulaire_Localiser()
        '===========================================================================
        '   Procédure de localisation du formulaire (traduction, élements culturaux)
        '===========================================================================
        Me.txt_Objet_conc.LabelText = g_Local.GetText(Asy.IdRes, "_#0129", "Objet")
        Me.txt_Lib_Societe.LabelText = g_Local.GetText(Asy.IdRes, "_#0286", "Societé")
        Me.txt_Lib_Contact.LabelText = g_Local.GetText(Asy.IdRes, "_#0041", "Contact")
        Me.cbo_Niv_concur.LabelText = g_Local.GetText(Asy.IdRes, "_#0444", "Niveau de concurrence")
        Me.txt_Montant_eval.LabelText = g_Local.GetText(Asy.IdRes, "_#0174", "Montant estimé")
        Me.txt_Memo_conc.LabelText = g_Local.GetText(Asy.IdRes, "_#0445", "Mémo")

        Me.btn_OK.Text = g_Local.GetText(Asy.IdRes, "_#0368", "OK")
        Me.btn_Annuler.Text = g_Local.GetText(Asy.IdRes, "_#0426", "Annuler")

        'Gestion des éléments culturaux 
        '------------------------------
        Me.txt_Montant_eval.RightUnit = g_AppLayer.Pref_Serveur.Symb_Devise
    End Sub
    Private Sub Formulaire_Plug_Champs()
        '===========================================================================
        '   Procédure de binding des données du formulaire 
        '===========================================================================
        Me.txt_Objet_conc.BindData(Me.ds_DetailOpportConc, "crmd_Opport_conc.objet_conc")
        Me.cbo_Niv_concur.BindData(Me.ds_DetailOpportConc, "crmd_Opport_conc.id_niv_concur")
        Me.txt_Montant_eval.BindData(Me.ds_DetailOpportConc, "crmd_Opport_conc.montant_eval")
        Me.txt_Memo_conc.BindData(Me.ds_DetailOpportConc, "crmd_Opport_conc.memo_conc")

        Me.txt_Lib_Societe.ToolTip = Me._ToolTip
        Me.txt_Lib_Contact.ToolTip = Me._ToolTip
    End Sub
    Private Sub Formulaire_Charger_ComboBox()
        '===========================================================================
        '   Initialisation des ComboBox
        '===========================================================================
        With Me.cbo_Niv_concur
            ' The combo lists the cached level table. Its ValueMember id_niv_concur is the value
            ' stored in the row.
            .DataSource = g_AppLayer.Cache.ds_NivConcur.crmp_niv_concur
            .DisplayMember = "lib_niv_concur"
            .ValueMember = "id_niv_concur"
        End With

    End Sub
    Private Sub Formulaire_Verrouiller_Picker()
        'Gestion de l'enabled des pickers et autres champs à interactivité variable
        'en fonction de la saisie
        '=========================================================================
        Me.txt_Lib_Societe.LbtnEnabled = (Me.row_DetailOpportConc.id_societe > 0)
        Me.txt_Lib_Contact.LbtnEnabled = (Me.row_DetailOpportConc.id_contact > 0)
        ' The contact picker is filtered by the row's company, so it is enabled only once a
        ' company is chosen.
        Me.txt_Lib_Contact.RbtnEnabled = (Me.row_DetailOpportConc.id_societe > 0)
    End Sub

#End Region

#Region "Gestion des evènements Formulaire"
    Private Sub Opport_conc_Saisie_Abandonner()
        'Abandon des saisies eventuelles effectuées et restauration des données
        '===============================================================================
        Me.BindingContext(Me.ds_DetailOpportConc.crmd_opport_conc).CancelCurrentEdit()

        'annulation des changements du DS avant de le quitter.
        Opport_conc_Data_Annuler()

    End Sub
#End Region

#Region "Methodes d'affichage et de controle de la saisie"
    Private Function Opport_conc_Saisie_Initialiser() As Boolean
        'Saisie nouvelle concurrence, Initialiser le formulaire renvoie false pour remonter l'erreur
        '=======================================================================================
        Dim _Msg_Titre As String

        ' A new record needs a competition level. With an empty level table, the combo would offer
        ' nothing to choose.
        If g_AppLayer.Cache.ds_NivConcur.crmp_niv_concur.Rows.Count = 0 Then
            'La table des niveaux de concurrence n'est pas remplie , impossible de créer une concurrence
            '-----------------------------------------------------------------------------
            _Msg_Titre = g_Local.GetText(Asy.IdRes, "_#0183", "Création d'une concurrence")
            MsgBox(g_Local.GetText(Asy.IdRes, "_#0058", "Création impossible") & " : " & g_Local.GetText(Asy.IdRes, "_#0184", "La table des niveaux de concurrence est vide"), MsgBoxStyle.Critical, _Msg_Titre)
            'Remonte une erreur d'Initialisation
            Return False
        End If

        'Le formulaire n'est pas chargé, l'initialisation crée une concurrence
        '----------------------------------------------------------------
        Me._FormulaireCharge = False

        'Fill dans la couche Application , utilisé egalement pour la creation  
        '-------------------------------------------------------------------
        Me._App_OpportConc.New_Detail_opport_conc(Me.ds_DetailOpportConc, Me._Id_Opport)
        ' New_Detail_opport_conc is expected to leave exactly one new row in the table. The whole
        ' form works on Rows(0).
        Me.row_DetailOpportConc = CType(Me.ds_DetailOpportConc.crmd_opport_conc.Rows(0), dsOpportConc0.crmd_opport_concRow)

        'Chargement des données complémentaires (libellés société et contact)
        '----------------------------------------------------------------
        Call Me.Opport_conc_Saisie_Charger_Complements()

        Me._ModeSaisie = eModeSaisie.Creation
        Me._FormulaireCharge = True

        ' Moves the binding manager onto that row so the bound controls display and edit it.
        Me.BindingContext(Me.ds_DetailOpportConc.crmd_opport_conc).Position = 0

        ' Vérouille et dévérouille les boutons Pickers
        '---------------------------------------------
        Me.Formulaire_Verrouiller_Picker()

        Me.Text = g_Local.GetText(Asy.IdRes, "_#0185", "Nouvelle Concurrence")

        'Initialiser le focus sur le premier champs 
        '------------------------------------------
        Me.ActiveControl = Me.txt_Objet_conc
        Return True

    End Function
    Private Function Opport_conc_Saisie_Charger() As Boolean
        '=================================================================
        'Saisie concurrence , Charger ou Plugger renvoie false si pas de Data
        '========================================================

        'Le formulaire n'est pas chargé, le chargement de la concurrence
        '------------------------------------------------------------
        Me._FormulaireCharge = False

        'Fill dans la couche Application 
        '-------------------------------
        Me._App_OpportConc.Fill_Detail_opport_conc(Me.ds_DetailOpportConc, Me._Id_Opport_conc)

        ' An id that loads no row is reported, and the hidden form returns False so the caller
        ' does not show it.
        If Me.ds_DetailOpportConc.crmd_opport_conc.Rows.Count = 0 Then
            MsgBox("Internal Error : 'Opport Conc' Not Found", MsgBoxStyle.Critical)

            'on cache l'écran
            If Me.Visible Then Me.Hide()
            Return False 'erreur
        End If
        Me.row_DetailOpportConc = CType(Me.ds_DetailOpportConc.crmd_opport_conc.Rows(0), dsOpportConc0.crmd_opport_concRow)

        'Chargement des données complémentaires (libellés société et contact)
        '-------------------------------------------------------------------
        Call Me.Opport_conc_Saisie_Charger_Complements()

        'Positionne les instances de controles sur l'item correspondant
        '--------------------------------------------------------------
        Me._ModeSaisie = eModeSaisie.Edition
        Me._FormulaireCharge = True
        ' Marks the freshly loaded row as unchanged, so HasChanges later reflects only the user's
        ' edits.
        Me.ds_DetailOpportConc.AcceptChanges()
        Me.BindingContext(Me.ds_DetailOpportConc.crmd_opport_conc).Position = 0

        ' Vérouille et dévérouille les boutons Pickers
        '---------------------------------------------
        Me.Formulaire_Verrouiller_Picker()

        Me.Text = g_Local.GetText(Asy.IdRes, "_#0186", "Concurrence") & " #" & CStr(Me.row_DetailOpportConc.id_opport_conc)

        Return True
    End Function
    Private Sub Opport_conc_Saisie_Charger_Complements()
        'Charge les informations complémentaires non affichables par BindingManager
        '=========================================================================
        'Chargement des infos société/contact
        '-------------------------------------
        Dim p_ElSociete As claElementSociete
        p_ElSociete = Me._App_Societe.Get_Element_Societe(Me.row_DetailOpportConc.id_societe)
        Me.txt_Lib_Societe.BoxText = p_ElSociete.Libelle
        ' The contact name is looked up in ds_ListeContact, so the caller must assign that table
        ' before Formulaire_Configurer.
        Me.txt_Lib_Contact.BoxText = Me._App_Contact.Get_Nom_Prenom_Contact(Me.ds_ListeContact, Me.row_DetailOpportConc.id_contact)
    End Sub
    ''Gestion du clic sur  OK
    ''========================
    Private Function Opport_conc_Saisie_Valider() As Boolean
        ' Validation de la saisie lue depuis le formulaire , retourne false si erreur de saisie
        '------------------------------------------------------------------------------------
        If Not Me._oVSCtlManager.Valider_Saisie_VSTextBox(Me.Controls) Then
            Return False
        End If
        Return True

    End Function
    Private Function Opport_conc_Saisie_Enregistrer(ByVal p_Confirmer As Boolean) As Boolean
        '=======================================================================================
        'Routine Enregistrer dans la base les modifs effectuées
        'Retourne false si erreur durant le traitement ou non enregistrement (annulation)
        '=======================================================================================
        Dim _Msg_Titre As String
        Dim _Msg_Text As String

        ' Validation de la saisie lue depuis le formulaire
        '-------------------------------------------------
        If Not Me.Opport_conc_Saisie_Valider() Then
            Return False
        End If
        'Force la sauvegarde des données courantes en cours de saisie
        '------------------------------------------------------------
        Me.BindingContext(Me.ds_DetailOpportConc.crmd_opport_conc).EndCurrentEdit()

        Dim _Ret As Boolean

        ' Creation is saved without a HasChanges check, because the new row is itself the change.
        If Me._ModeSaisie = eModeSaisie.Creation Then
            If p_Confirmer Then
                _Msg_Titre = g_Local.GetText(Asy.IdRes, "_#0183", "Création d'une concurrence")
                _Msg_Text = g_Local.GetText(Asy.IdRes, "_#0187", "Voulez-vous enregistrer la nouvelle concurrence ?")
                'Demande à l'opérateur s'il faut bien enregistrer la nouvelle concurrence, si pas confirmé annule les données du DS
                '---------------------------------------------------------------------------------------------------
                If MsgBox(_Msg_Text, MsgBoxStyle.Question + MsgBoxStyle.YesNo, _Msg_Titre) = MsgBoxResult.No Then
                    'annulation des changements du DS avant de le quitter.
                    Opport_conc_Data_Annuler()
                    'Annulation sans erreur
                    Return True
                End If
            End If
            'Enregistrement dans la base des données passées dans le DS par la binding Source via la couche Application
            '---------------------------------------------------------------------------------------------------------
            _Ret = Opport_conc_Data_Creer()
        Else
            'Si pas de changements dans les données, rien à enregistrer
            '----------------------------------------------------------
            If Not CalreVo.Kernel.DatasetTools.HasChanges(ds_DetailOpportConc) Then
                ' An unchanged record returns True without setting _SaisieEnregistree, so the
                ' dialog closes with Ignore.
                Return True
            Else
                If p_Confirmer Then
                    _Msg_Titre = g_Local.GetText(Asy.IdRes, "_#0188", "Modification d'une concurrence")
                    _Msg_Text = g_Local.GetText(Asy.IdRes, "_#0189", "Voulez-vous enregistrer les modifications apportées à cette concurrence ?")
                    'Demande à l'opérateur s'il faut bien modifier la concurrence, si pas confirmé annule les données du DS
                    '---------------------------------------------------------------------------------------------------
                    If MsgBox(_Msg_Text, MsgBoxStyle.Question + MsgBoxStyle.YesNo, _Msg_Titre) = MsgBoxResult.No Then
                        'annulation des changements du DS avant de le quitter.
                        Opport_conc_Data_Annuler()
                        'Annulation sans erreur
                        Return True
                    End If
                End If
                'Enregistrement dans la base des données passées dans le DS par la binding Source via la couche Application 
                '-------------------------------------------------------------------------------------------------------
                _Ret = Opport_conc_Data_Modifier()
            End If
        End If
        Return _Ret

    End Function

#End Region

#Region "Methodes de gestion des data de la concurrence"

    ''' <summary>
    ''' On success, AcceptChanges clears the row state so a second close does not save again. On
    ''' failure, the changes stay and the form stays open.
    ''' </summary>
    Private Function Opport_conc_Data_Creer() As Boolean
        'Creation de la concurrence dans la table opport conc
        'Invoque la couche Application , lui passe le Dataset
        '=======================================================
        Dim _Msg_Titre As String

        'Saisie en cours  , le formulaire n'est pas chargé
        '-------------------------------------------------
        Me._FormulaireCharge = False

        'creation via la couche App
        If Me._App_OpportConc.Add_Detail_opport_conc(Me.ds_DetailOpportConc) Then
            'Création ok via la couche App
            '--------------------------------------------------
            Me.ds_DetailOpportConc.AcceptChanges()
            'Saisie enregistree , le formulaire est de nouveau chargé
            '-------------------------------------------------
            Me._SaisieEnregistree = True
            Me._FormulaireCharge = True
            Return True
        Else
            _Msg_Titre = g_Local.GetText(Asy.IdRes, "_#0183", "Création d'une concurrence")
            ' ErrorMsg is the reason returned by the application layer for the refused insert.
            MsgBox(g_Local.GetText(Asy.IdRes, "_#0058", "Création impossible") & " : " & Me._App_OpportConc.ErrorMsg, MsgBoxStyle.Critical, _Msg_Titre)
            Me._FormulaireCharge = True
            Return False
        End If
    End Function

    Private Function Opport_conc_Data_Modifier() As Boolean
        'Modification dans la table opport conc
        '======================================
        Dim _Msg_Titre As String

        'Saisie en cours  , le formulaire n'est pas chargé
        '-------------------------------------------------
        Me._FormulaireCharge = False

        'modification  ok 
        If Me._App_OpportConc.Update_Detail_opport_conc(Me.ds_DetailOpportConc) Then
            '--------------------------------------------------
            Me.ds_DetailOpportConc.AcceptChanges()

            'Saisie enregistree , le formulaire est de nouveau chargé
            '-------------------------------------------------
            Me._SaisieEnregistree = True
            ' Restored on both outcomes, so the pickers work again after a failed save.
            Me._FormulaireCharge = True

            Return True
        Else
            'Affichage d'un message d'erreur
            _Msg_Titre = g_Local.GetText(Asy.IdRes, "_#0188", "Modification d'une concurrence")
            MsgBox(g_Local.GetText(Asy.IdRes, "_#0059", "Modification impossible") & " : " & Me._App_OpportConc.ErrorMsg, MsgBoxStyle.Critical, _Msg_Titre)
            Me._FormulaireCharge = True
            Return False
        End If


    End Function
    Private Sub Opport_conc_Data_Annuler()

        ' While the flag is False, the picker handlers exit at once, so no picker acts on a row
        ' being rolled back.
        Me._FormulaireCharge = False
        ' On a row added for creation, RejectChanges removes the row entirely. On a loaded row, it
        ' restores the values read from the database.
        Me.ds_DetailOpportConc.RejectChanges()
        Me._FormulaireCharge = True

    End Sub

#End Region

#Region "Gestion des pickers"
    ''Picker Société
    ''================
    Private Sub txt_lib_societe_LeftButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Lib_Societe.LeftButtonClick

        ' A zoom is ignored while data is busy or when no company is stored.
        If Not Me._FormulaireCharge OrElse Me.row_DetailOpportConc.id_societe <= 0 Then Exit Sub

        'Génération d'une demande de Zoom sur la société associée

        Me._Id_Societe_Zoom = Me.row_DetailOpportConc.id_societe

        'La fenêtre parente doit être fermée pour permettre le zoom vers la societe
        'Sinon la demande est ignorée par le formulaire grand-parent
        'Envoi du Bouton OK => déclenchera la fermeture du formulaire
        '---------------------------------------------------------------------------
        Me.btn_OK_Click(sender:=Me, e:=New System.EventArgs())

    End Sub
    Private Sub txt_Lib_Societe_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Lib_Societe.RightButtonClick

        ' The picker must not change the row while a load or save is in progress.
        If Not Me._FormulaireCharge Then Exit Sub

        Dim p_Form As New frmPickerSociete

        'Transmission de la table des sociétés
        p_Form.ds_ListeSociete = Me.ds_ListeSociete

        'Application du filtre de choix 
        p_Form._Option_Voir_Id_zero = False
        ' Only companies with a commercial relation are offered, and id 0 is hidden.
        p_Form._Option_Id_Type_Relation = eSchemaTypeRelation.Commercial

        'Position du formulaire : centré sur le parent
        p_Form.StartPosition = FormStartPosition.CenterParent


        'Le formulaire est prêt à être affiché = On affiche le formulaire ressource 
        '--------------------------------------------------------------------------
        p_Form.Formulaire_Configurer()
        If p_Form.ShowDialog() = Windows.Forms.DialogResult.OK Then
            'traitement du résultat OK : 
            'Récupération de l'action utilisateur : Mise à jour des champs 
            If Me.row_DetailOpportConc.id_societe <> p_Form._Id_Choisi Then
                'Si la société est changée, le contact associé est effacé
                Me.row_DetailOpportConc.id_contact = 0
                ' The label is refreshed through the same lookup used for id 0, so it matches the
                ' cleared id.
                Me.txt_Lib_Contact.BoxText = Me._App_Contact.Get_Nom_Prenom_Contact(Me.ds_ListeContact, Me.row_DetailOpportConc.id_contact)
            End If
            ' id_societe is not bound to a control, so it is written directly into the row.
            ' HasChanges sees it after EndCurrentEdit.
            Me.row_DetailOpportConc.id_societe = p_Form._Id_Choisi
            Me.txt_Lib_Societe.BoxText = p_Form._Lib_Choisi

            ' Re-evaluates the buttons, because the zoom and contact picker depend on the new
            ' company id.
            Call Me.Formulaire_Verrouiller_Picker()

            'Forcer la Validation du champ si modification
            Me.Select(True, True)

        End If

        'Destruction du formulaire picker 
        p_Form.Dispose()
        p_Form = Nothing

    End Sub
    ''Picker Contact
    ''================
    Private Sub txt_Lib_Contact_LeftButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Lib_Contact.LeftButtonClick

        ' Same rule as the company zoom: nothing to open while data is busy or without a contact
        ' id.
        If Not Me._FormulaireCharge OrElse Me.row_DetailOpportConc.id_contact <= 0 Then Exit Sub

        'Génération d'une demande de Zoom sur le contact associé

        Me._Id_Contact_Zoom = Me.row_DetailOpportConc.id_contact

        'La fenêtre parente doit être fermée pour permettre le zoom vers le contact
        'Sinon la demande est ignorée par le formulaire grand-parent
        'Envoi du Bouton OK => déclenchera la fermeture du formulaire
        '---------------------------------------------------------------------------
        Me.btn_OK_Click(sender:=Me, e:=New System.EventArgs())
    End Sub
    Private Sub txt_Lib_Contact_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Lib_Contact.RightButtonClick

        If Not Me._FormulaireCharge Then Exit Sub

        Dim p_Form As New frmPickerContact

        'Transmission de la table des contacts
        p_Form.ds_ListeContact = Me.ds_ListeContact

        'Application du filtre de choix 

        p_Form._Id_Societe = Me.row_DetailOpportConc.id_societe

        'Position du formulaire : centré sur le parent 
        p_Form.StartPosition = FormStartPosition.CenterParent

        'Le formulaire est prêt à être affiché = On affiche le formulaire ressource 
        '--------------------------------------------------------------------------
        p_Form.Formulaire_Configurer()

        If p_Form.ShowDialog() = Windows.Forms.DialogResult.OK Then
            'traitement du résultat OK : 
            'Récupération de l'action utilisateur : Mise à jour des champs 

            Me.row_DetailOpportConc.id_contact = p_Form._Id_Choisi
            ' The contact label is not bound either, so the picker's label is shown directly.
            Me.txt_Lib_Contact.BoxText = p_Form._Lib_Choisi

            Call Me.Formulaire_Verrouiller_Picker()

            'Forcer la Validation du champ si modification
            Me.Select(True, True)

        End If

        'Destruction du formulaire picker 
        p_Form.Dispose()
        p_Form = Nothing

    End Sub

#End Region

    ''' <summary>
    ''' Sets the flag before Close so OnClosing saves without a confirmation prompt.
    ''' </summary>
    Private Sub btn_OK_Click(sender As Object, e As EventArgs) Handles btn_OK.Click
        '=================================================================================
        'ce clic déclenche la fermeture du Formulaire
        Me._Btn_OK_clic = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Treated like Escape: OnClosing discards the edits and returns Abort.
    ''' </summary>
    Private Sub btn_Annuler_Click(sender As Object, e As EventArgs) Handles btn_Annuler.Click
        '=================================================================================
        Me._Btn_Escape_clic = True
        Me.Close()
    End Sub


End Class
