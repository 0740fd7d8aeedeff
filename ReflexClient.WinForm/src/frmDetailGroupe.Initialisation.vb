' Sets up the group detail form and controls its lifetime. Construction stores the new form as the
' shared default instance. Formulaire_Initialiser must then run once: it keeps the passed bag,
' user and client-base services, creates the application services, datasets, navigation, printing
' and memo helpers, and prepares menus, images, combos, fields, rights, grids and action filters.
' Closing is intercepted: unless a close is forced, it is cancelled and the form only hides when
' the save routine returns True. UnloadDefInstance does the real teardown, and the read-only
' properties expose the current group's id and label, with fallbacks when no group row exists.
Imports ReflexClient.AppLayer
Imports ReflexClient.Common

Imports CalreVo.Kernel
Imports CalreVo.Controls

Partial Public Class frmDetailGroupe
    Inherits System.Windows.Forms.Form

#Region " Code généré par le Concepteur Windows Form "

#End Region

#Region "Service de gestion des contrôles Calrevo"
    Private _oVSCtlManager As New VSCtlManager
#End Region

#Region "Service de gestion des données locales (INI)"
#End Region

#Region "claBag, utiliser pour passer des objets d'info entre les différentes couches du CRM/ERP ReflexCRM"
#End Region

#Region "Service utilisés par pour accéder aux informations Sous-Applications du CRM/ERP ReflexCRM"
#End Region

#Region "Dataset contenant le détail du groupe courant"
#End Region

#Region "Object OVSSoundex et dataset TSOUNDEX"
    Private _oSoundex As New claSoundex
#End Region

#Region "Prop Formulaire_Fermeture_Forcee"
    ''' <summary>
    ''' Read in FormClosing. When True the close goes through instead of being cancelled and turned
    ''' into a hide. UnloadDefInstance sets it just before calling Close.
    ''' </summary>
    Private _Formulaire_Fermeture_Forcee As Boolean = False
#End Region

#Region "Objet de navigation parmi le dsGroupe0 (Virtualisation)"
#End Region

#Region "Objet de GeoLoc"

#End Region

#Region "Indicateur de numéro d'écran"
    'Mis à jour par Form.Activated()
    Private _EcranCourant As Short = -1
#End Region

#Region "Indique si le contrat a été chargé au moins une fois"
    Private _FormulaireCharge As Boolean = False
#End Region

#Region "Titre Court"
    Private _Formulaire_Titre_Court As String = ""
#End Region

    ''' <summary>
    ''' Each new instance overwrites the shared reference, so DefInstance and UnloadDefInstance
    ''' always act on the most recently constructed form.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        s_DefInstance = Me
    End Sub

#Region "Prop Id_Groupe_Courant"
    Public ReadOnly Property Id_Groupe_Courant() As Integer
        Get
            ' -1 means no group row is loaded, so callers can test for it before using the id.
            If row_DetailGroupe Is Nothing Then Return -1
            Return row_DetailGroupe.id_groupe
        End Get
    End Property
#End Region

#Region "Prop Lib_Groupe_Courant"
    Public ReadOnly Property Lib_Groupe_Courant() As String
        Get
            ' Returns an empty string, never Nothing, when no row is loaded.
            If row_DetailGroupe Is Nothing Then Return String.Empty
            Return row_DetailGroupe.lib_groupe
        End Get
    End Property
#End Region

#Region "Prop Fermeture_Forcee"
    ''' <summary>
    ''' The public setter also lets other callers force the next close through without going to the
    ''' hide path.
    ''' </summary>
    Public Property Fermeture_Forcee() As Boolean
        Get
            Return _Formulaire_Fermeture_Forcee
        End Get
        Set(ByVal Value As Boolean)
            _Formulaire_Fermeture_Forcee = Value
        End Set
    End Property
#End Region

    Private Sub frmDetailGroupe_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        'Si la fermeture est forcée ,on ferme sans enregistrer ni demander
        If _Formulaire_Fermeture_Forcee Then
            ' On a forced close the save routine is still called with True, but its result is
            ' ignored and e.Cancel stays False, so the form closes whatever it returns.
            Groupe_Saisie_Enregistrer(True)
            Return
        End If

        ' Cancelling first keeps the form alive in every case. It is hidden, not closed, only when
        ' the save routine returns True; otherwise it stays open as it was.
        e.Cancel = True
        If Groupe_Saisie_Enregistrer(True) Then
            Me.Hide()
        End If

    End Sub

    Public Shared ReadOnly Property DefInstance() As frmDetailGroupe
        Get
            ' A disposed form is reported as Nothing so callers never get a form they cannot show
            ' again; the shared field itself is not cleared here.
            If s_DefInstance Is Nothing OrElse s_DefInstance.IsDisposed Then
                Return Nothing
            Else
                Return s_DefInstance
            End If
        End Get
    End Property

    ''' <summary>
    ''' Teardown order matters: abandon pending edits if asked, detach event handlers, set the
    ''' forced flag, then Close, Dispose and clear the shared reference. Any exception is caught and
    ''' ignored, so a step that throws skips the remaining steps, including the reset to Nothing.
    ''' </summary>
    Public Shared Sub UnloadDefInstance(Optional ByVal p_Abandonner As Boolean = False)
        Try
            If Not s_DefInstance Is Nothing Then
                'Abandonner les modifs eventuelles non enregistrées
                If p_Abandonner Then s_DefInstance.Groupe_Saisie_Abandonner()
                s_DefInstance.Formulaire_Deconnecter_Evenements()
                ' Must come before Close; otherwise FormClosing would cancel the close and only
                ' hide the form, and Dispose would follow on a form that never closed.
                s_DefInstance.Fermeture_Forcee = True
                s_DefInstance.Close()
                s_DefInstance.Dispose()
                s_DefInstance = Nothing
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Detaches the handlers of the contact, company, opportunity, partner and competitor sections
    ''' in that order; UnloadDefInstance calls it before closing the form for good.
    ''' </summary>
    Public Sub Formulaire_Deconnecter_Evenements()

        Contact_Deconnecter_Evenements()
        Societe_Deconnecter_Evenements()
        Opport_Deconnecter_Evenements()
        Opport_part_Deconnecter_Evenements()
        Opport_conc_Deconnecter_Evenements()

    End Sub

#Region "Prop Vairables liées aux Fav/Hist"

    Private ima_Potentiel As New ImageList
    Private ima_Led As New ImageList
    Private ima_priorite As New ImageList
    Private ima_SensAction As New ImageList
    Private ima_FamilleAction As New ImageList
    Private ima_EtatAction As New ImageList

#End Region

    ''' <summary>
    ''' Order of steps matters: the bag, user and client base are stored first because the
    ''' application services, memo helper and rights check read them, and the datasets are created
    ''' before the grid initialisers run.
    ''' </summary>
    Public Sub Formulaire_Initialiser(ByVal p_Bag As claBag, ByVal p_oUser As claWinUser, ByVal p_oBaseCliente As ReflexClient.AppLayer.ClaAppLayer)

        'Stocker la Bag de l'appli
        _oBag = p_Bag
        ' The local store and the cache are taken from the passed bag and client base rather than
        ' created here.
        _oLocal = _oBag.Local

        'Service de gestion des données liées à la base cliente
        _oBaseCliente = p_oBaseCliente
        _oCache = p_oBaseCliente.Cache

        'Service de gestion de l'utilisateur
        _oUser = p_oUser

        'Service de gestion WinBox de l'utilisateur
        _WinBox = New claWinBox(Me)

        'Réglage des propiètés du Tooltip
        _ToolTip.AutomaticDelay = 300
        'Afficher le Tooltip même si la fenêtre parent ne possède pas le focus
        _ToolTip.ShowAlways = True

        ' No entry mode is active when initialisation starts.
        _ModeSaisie = eModeSaisie.Aucun

        'Procédure globale pour afficher les éléments de la form
        Option_Afficher()

        'Création des services applicatifs Groupe et Soc
        _App_Groupe = New claAppGroupe(_oBag)
        _App_Societe = New claAppSociete(_oBag)
        _App_Opport = New claAppOpport(_oBag)

        'Créer le dataset
        ds_DetailGroupe = New dsGroupe0
        ' Competitors and partners use the same dataset type but separate instances, so their two
        ' lists stay independent.
        ds_ListeConc = New dsSociete1
        ds_ListePart = New dsSociete1
        ds_ListeOpport = New dsOpport1

        'Identifier les colonnes "identifiantes" de la table primaire
        ds_DetailGroupe.crmd_groupe.IdentifyColumns()

        'Créer l'objet pour gérer la navigation sur le Dataset
        _oNavigation = New claNavigation

        _WinPrint = New claWinPrint(PrintDocument1)

        'Init l'objet pour tout ce qui sera lié aux Memos
        _WinMemo = New claWinMemo(_oBag, _oBaseCliente, gri_ListeMemo, eSchemaTable.CRMT_MEMO, Me)
        ' The memo helper receives the user and cache before Initialiser runs, then is bound to
        ' the category combo, viewer, creator combo and attachment list.
        _WinMemo._oUser = _oUser
        _WinMemo._oCache = _oCache
        _WinMemo.Initialiser()
        _WinMemo.Init_Combobox_Categorie(cbo_CategorieMemo)
        _WinMemo.Init_RichTextBox_Visu(txt_VisuMemo)
        _WinMemo.Init_Combobox_UserCreation(cbo_UserCreationMemo)
        _WinMemo.Init_ListView_PJ(lvw_PJ)
        ' ds_ListeContact is not created in this method; the helper gets whatever reference the
        ' field holds at this point.
        _WinMemo.ds_ListeContact = ds_ListeContact

        'Initaliser les menus
        Formulaire_Initialiser_Menus()

        'Charger les images de la form
        Formulaire_Charger_Images()

        'Charger les Combobox une fois pour toutes
        Formulaire_Charger_ComboBox()

        'Initialiaer le tableau de vérification et d'accessibilité aux champs
        Formulaire_Plug_Champs()

        'Gestion des droits d'ajout, modif des sociétés contacts etc...
        Formulaire_Init_Droits()

        'Init la grille
        Contact_Init_Grille()
        ' Grids are prepared after the combos, field plugging and rights, in the order contacts,
        ' companies, opportunities, competitors, partners.
        Societe_Init_Grille()
        Opport_Init_Grille()

        Opport_conc_Init_Grille()
        Opport_part_Init_Grille()

        '14/02/2005 Filtre opport Off
        chk_FiltreOpport_Cloture.Checked = False

        '14/02/2005 Filtre Actions Mont initial
        chk_FiltreAction_Etat0.Checked = True
        ' With the line above, only states 0 and 1 start checked, all six families start checked,
        ' and the late-only filter starts off.
        chk_FiltreAction_Etat1.Checked = True
        chk_FiltreAction_Etat2.Checked = False
        chk_FiltreAction_Etat3.Checked = False
        chk_FiltreAction_Famille1.Checked = True
        chk_FiltreAction_Famille2.Checked = True
        chk_FiltreAction_Famille3.Checked = True
        chk_FiltreAction_Famille4.Checked = True
        chk_FiltreAction_Famille5.Checked = True
        chk_FiltreAction_Famille6.Checked = True
        chk_FiltreAction_Retard.Checked = False

        ' Memorises the freshly set checkbox state under indexes 0 and 1, so each saved state
        ' matches the defaults just applied.
        For i As Integer = 0 To 1
            EtatCheckBoxesAction_Memoriser(CShort(i))
        Next i

        ' Runs last, once the services, datasets and grids are in place.
        Map_Switch_Etablissements(True)

    End Sub

    ''' <summary>
    ''' Only assigns shared resource images to main menu items, popup items and priority and state
    ''' items; no form state is read or changed.
    ''' </summary>
    Private Sub Formulaire_Initialiser_Menus()
        'Menu
        mnu_Enregistrer_Fermer.Image = My.Resources.resImages.enregistrerQuitter
        mnu_Enregistrer.Image = My.Resources.resImages.enregistrer
        mnu_Enregistrer_Nouveau.Image = My.Resources.resImages.enregistrerNouveau
        mnu_Supprimer.Image = My.Resources.resImages.supprimer
        mnu_Apercu.Image = My.Resources.resImages.apercu
        mnu_Imprimer.Image = My.Resources.resImages.imprimer
        mnu_Couper.Image = My.Resources.resImages.couper
        mnu_Copier.Image = My.Resources.resImages.copier
        mnu_Coller.Image = My.Resources.resImages.coller
        mnu_NouveauSociete.Image = My.Resources.resImages.creer
        mnu_ModifierSociete.Image = My.Resources.resImages.modifier
        mnu_SupprimerSociete.Image = My.Resources.resImages.supprimer
        mnu_NouveauMemo.Image = My.Resources.resImages.creer
        mnu_ModifierMemo.Image = My.Resources.resImages.modifier
        mnu_SupprimerMemo.Image = My.Resources.resImages.supprimer
        mnu_ModifierContact.Image = My.Resources.resImages.modifier
        mnu_SupprimerContact.Image = My.Resources.resImages.supprimer
        mnu_ModifierPartenaire.Image = My.Resources.resImages.modifier
        mnu_ModifierConcurrent.Image = My.Resources.resImages.modifier
        mnu_ModifierOpportunite.Image = My.Resources.resImages.modifier
        mnu_SupprimerOpportunite.Image = My.Resources.resImages.supprimer
        mnu_ModifierAction.Image = My.Resources.resImages.modifier
        mnu_SupprimerAction.Image = My.Resources.resImages.supprimer
        mnu_AllerGeneral.Image = My.Resources.resImages.crm_groupe
        mnu_AllerActions.Image = My.Resources.resImages.crm_action
        mnu_AllerConcurrents.Image = My.Resources.resImages.crm_concurrent
        mnu_AllerContacts.Image = My.Resources.resImages.crm_contact
        mnu_AllerOpportunites.Image = My.Resources.resImages.crm_opportunite
        mnu_AllerPartenaires.Image = My.Resources.resImages.crm_partenaire
        mnu_AllerSocietes.Image = My.Resources.resImages.crm_societe

        mnu_AjouterFavorisContact.Image = My.Resources.resImages.ajouterFavori
        mnu_RetirerFavorisContact.Image = My.Resources.resImages.supprimerFavori
        mnu_AjouterFavorisSociete.Image = My.Resources.resImages.ajouterFavori
        mnu_RetirerFavorisSociete.Image = My.Resources.resImages.supprimerFavori

        mnu_Element_Premier.Image = My.Resources.resImages.flechePremier
        mnu_Element_Precedent.Image = My.Resources.resImages.flechePrec
        mnu_Element_Suivant.Image = My.Resources.resImages.flecheSuiv
        mnu_Element_Dernier.Image = My.Resources.resImages.flecheDernier
        mnu_Quitter.Image = My.Resources.resImages.quitter

        'Popup Soc
        pop_ts_NouveauSociete.Image = My.Resources.resImages.creer
        pop_ts_ModifierSociete.Image = My.Resources.resImages.modifier
        pop_ts_SupprimerSociete.Image = My.Resources.resImages.supprimer

        pop_ts_AjouterFavorisSociete.Image = My.Resources.resImages.ajouterFavori
        pop_ts_RetirerFavorisSociete.Image = My.Resources.resImages.supprimerFavori

        pop_ts_InclureSociete.Image = My.Resources.resImages.popupListe
        pop_ts_ExclureSociete.Image = My.Resources.resImages.popupListeAnnuler

        'Popup Contact
        pop_ts_ModifierContact.Image = My.Resources.resImages.modifier
        pop_ts_SupprimerContact.Image = My.Resources.resImages.supprimer

        pop_ts_AjouterFavorisContact.Image = My.Resources.resImages.ajouterFavori
        pop_ts_RetirerFavorisContact.Image = My.Resources.resImages.supprimerFavori

        'Popup Opport
        pop_ts_ModifierOpport.Image = My.Resources.resImages.modifier
        pop_ts_SupprimerOpport.Image = My.Resources.resImages.supprimer

        'Popup Actions
        pop_ts_ModifierAction.Image = My.Resources.resImages.modifier
        pop_ts_SupprimerAction.Image = My.Resources.resImages.supprimer

        'Popup Mémo
        pop_ts_nouveauMemo.Image = My.Resources.resImages.creer
        pop_ts_ModifierMemo.Image = My.Resources.resImages.modifier
        pop_ts_SupprimerMemo.Image = My.Resources.resImages.supprimer

        'Popup Concurrent
        pop_ts_ModifierConcurrent.Image = My.Resources.resImages.modifier

        'Popup Partenaire
        pop_ts_ModifierPartenaire.Image = My.Resources.resImages.modifier

        'Init Priorité Actions
        pop_ts_PrioriteAction_0.Image = My.Resources.resImages.priBasse
        ' Only priority items 0 and 2 get an image here.
        pop_ts_PrioriteAction_2.Image = My.Resources.resImages.priHaute

        pop_ts_ActionAfaire.Image = My.Resources.resImages.calendrier

        'Init Etats Actions
        pop_ts_EtatAction_0.Image = My.Resources.resImages.etat_a_faire
        pop_ts_EtatAction_1.Image = My.Resources.resImages.etat_en_cours
        pop_ts_EtatAction_2.Image = My.Resources.resImages.etat_abandonne
        pop_ts_EtatAction_3.Image = My.Resources.resImages.etat_termine

    End Sub

    ''' <summary>
    ''' Competitor and partner entries are always made visible, action entries are always hidden,
    ''' opportunity entries follow the profile's access to the opportunities module, and the
    ''' geolocation button depends on the user profile. Reads _oBag and _oUser, so it must run after
    ''' Formulaire_Initialiser has stored them.
    ''' </summary>
    Private Sub Formulaire_Init_Droits()

        ts_btn_ListeConcurrents.Visible = True
        mnu_AllerConcurrents.Visible = True
        ts_btn_ListePartenaires.Visible = True
        mnu_AllerPartenaires.Visible = True

        ' Both branches set all three opportunity controls, so the result does not depend on their
        ' earlier visibility.
        If _oBag.UserInfo.Profil_Autorise_Acces_Module(eModuleCRM.Opportunites) Then
            ts_btn_ListeOpportunites.Visible = True
            mnu_AllerOpportunites.Visible = True
            mnut_Opportunites.Visible = True
        Else
            ts_btn_ListeOpportunites.Visible = False
            mnu_AllerOpportunites.Visible = False
            mnut_Opportunites.Visible = False
        End If

        ts_btn_ListeActions.Visible = False
        mnu_AllerActions.Visible = False

        ' There is no Else branch: when the profile allows geolocation, the button keeps whatever
        ' visibility it already had.
        If Not _oUser.Profil_Geolocalisation Then
            btn_ts_Outils_GeoLoc.Visible = False
        End If

    End Sub

End Class
