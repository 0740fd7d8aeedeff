' Sets up the company detail window: one shared default instance, its closing behaviour, and a
' one-time initialisation that builds the business services, datasets, memo and meta helpers,
' menus, grids and filters. Callers construct the form, which records itself as the default
' instance, then call Formulaire_Initialiser with the bag, user and client base before using it,
' since nearly every helper built there reads _oBag, _oUser or _oBaseCliente. A close started by
' the user is always cancelled and the form is only hidden after a successful save, so the same
' instance stays alive behind DefInstance. UnloadDefInstance is the path that actually ends it,
' first detaching the handlers and messenger registration through
' Formulaire_Deconnecter_Evenements.
Imports System.ComponentModel
Imports System.Net.Mail
Imports CalreVo.Controls
Imports CalreVo.Kernel
Imports System.Drawing
Imports System.Drawing.Text
Imports System.Windows.Forms
Imports ReflexClient.AppLayer
Imports ReflexClient.Common
Imports CalreVo.Wpf
Imports System.Windows

Partial Public Class frmDetailSociete
    Inherits System.Windows.Forms.Form

#Region "CONTROLES"

#End Region

#Region "PROPRIETES"

    ''' <summary>
    ''' Renvoie le Formulaire par defaut
    ''' </summary>
    Public Shared ReadOnly Property DefInstance() As frmDetailSociete
        Get
            ' A disposed form is reported as Nothing, so callers get Nothing both before any
            ' construction and after UnloadDefInstance or any other Dispose, and must create a new
            ' form in that case.
            If s_DefInstance Is Nothing OrElse s_DefInstance.IsDisposed Then
                Return Nothing
            End If
            Return s_DefInstance
        End Get
    End Property

#End Region

#Region "VARIABLES_ASSOCIEES_AUX_PROPRIETES"

    ''' <summary>
    ''' Fermeture automatique sans check
    ''' </summary>
    Public Property Fermeture_Forcee() As Boolean
        Get
            ' Read by FormClosing: when True the close goes through after the save call, instead
            ' of being cancelled and turned into a hide.
            Return _Formulaire_Fermeture_Forcee
        End Get
        Set(ByVal Value As Boolean)
            _Formulaire_Fermeture_Forcee = Value
        End Set
    End Property

    ''' <summary>
    ''' Liste des habilitations
    ''' </summary>
    Public ReadOnly Property Liste_Habilitations() As List(Of claElement)
        Get
            ' Returns the field's own list object. Until Formulaire_Initialiser runs it is the
            ' empty list created with the field; afterwards it is the list returned by
            ' Formulaire_Plug_Habilitation.
            Return _lstHabilitations
        End Get
    End Property

    ''' <summary>
    ''' Renvoie l'id du dernier détail Société lié au formulaire (même si la ligne a été supprimé)
    ''' </summary>
    Public ReadOnly Property Id_Societe_Courant() As Integer
        Get
            ' -1 marks that no company row is bound, so callers must test for it before using the
            ' value as an id.
            If Me.Row_DetailSociete Is Nothing Then Return -1
            Return Me.Row_DetailSociete.id_societe
        End Get
    End Property

    ''' <summary>
    ''' Renvoie le libéllé de la dernière Societe liée au formulaire (même si la ligne a été supprimé)
    ''' </summary>
    Public ReadOnly Property Lib_Societe_Courant() As String
        Get
            ' An empty string, not Nothing, is returned when no row is bound, so callers can use
            ' the result without a null check.
            If Me.Row_DetailSociete Is Nothing Then Return String.Empty
            Return Me.Row_DetailSociete.lib_societe
        End Get
    End Property

#End Region

#Region "VARIABLES"

    '----------------------------
    '	Info. formulaire
    '----------------------------

    Private _EcranCourant As Integer = -1                   'Numéro de l'écran en cour d'affichage
    Private _FormulaireCharge As Boolean = False            'Ventre indiquant le formulaire à été chargé
    Private _Formulaire_Fermeture_Forcee As Boolean = False 'Ventre indiquant que l'utilisateur peut forcer la fermeture de l'écran sans contrôle
    Private _Formulaire_Groupe_Force As Boolean = False     'Vaut True : onglet des groupes sélectionné dès l'affichage du form
    Public _Id_Groupe_Force As Integer = 0                 'Id du groupe par défaut à l'affichage du form
    Private _Formulaire_Titre_Court As String = ""
    Private _Flag_groupe_modifie As Boolean = False          'indique qu'il y a eu un changement d'ids de groupe des sociétés
    Private _ListeCommune_Departement As String = "00"
    Private _ListeCommune_Ville As String = ":"
    Private _ListeCommune_Escape As Boolean = False

    ''' <summary>
    ''' Replaced as a whole in Formulaire_Initialiser, so any reference taken before that call still
    ''' points to the empty initial list.
    ''' </summary>
    Private _lstHabilitations As New List(Of claElement)  'Liste des habilitations

    Private _oSoundex As New claSoundex                 'Gestionnaire de la compensation des touches du clavier
    Private _oVSCtlManager As New VSCtlManager      'VSctl renomme la touche Enter en Tab ; voici comment remettre la touche Enter normale
    Private _al_Type_Relation As New ArrayList      'Collection des types de Relations existants

    '-----------------------------------
    '   Image pour les composants
    '-----------------------------------
    Friend WithEvents ima_Potentiel As New ImageList
    Friend WithEvents ima_Led As New ImageList
    Friend WithEvents ima_priorite As New ImageList
    Friend WithEvents ima_Type_Relation As New ImageList
    Friend WithEvents ima_Boutons As New ImageList

    '---------------------
    ' Option d'affichage
    '---------------------
    Private _AfficherBarreOutlook As Boolean = True
    Private _AfficherBarreOutils As Boolean = True
    Private _AfficherBarreStatut As Boolean = True

    '----------------------------
    ' Gestionnaire Infos-Bulles
    '----------------------------
    Private _ToolTip As New ToolTip

    '---------------------------------------
    ' Contient le libelle d'affichage on/off
    '---------------------------------------
    Private _LibelleVoirOpport(1) As String

    ''' <summary>
    ''' Opportunity amounts, plain and weighted, for all rows and for the selection; each starts at
    ''' zero.
    ''' </summary>
    Private _MtOpport_Total As Double = 0
    Private _MtOpport_Selection As Double = 0
    Private _MtOpport_Pondere_Total As Double = 0
    Private _MtOpport_Pondere_Selection As Double = 0

#End Region

#Region "CONSTRUCTEUR"

    ''' <summary>
    ''' Each construction overwrites the shared default instance, so the most recently created form
    ''' is the one that DefInstance and UnloadDefInstance act on.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        s_DefInstance = Me
    End Sub

    ''' <summary>
    ''' Décharge le formulaire par défaut
    ''' </summary>
    Public Shared Sub UnloadDefInstance(Optional ByVal p_Abandonner As Boolean = False)
        ' Order matters: the optional abandon runs while the form is still intact, events are
        ' detached before Close, and Fermeture_Forcee is set before Close so that FormClosing lets
        ' the close through instead of cancelling it and hiding the form.
        Try
            If s_DefInstance IsNot Nothing Then
                If p_Abandonner Then
                    ' Even after abandoning, Close still passes through FormClosing, which calls
                    ' Societe_Saisie_Enregistrer(True) there.
                    s_DefInstance.Societe_Saisie_Abandonner()
                End If
                s_DefInstance.Formulaire_Deconnecter_Evenements()
                s_DefInstance.Fermeture_Forcee = True
                s_DefInstance.Close()
                ' Dispose follows Close so that DefInstance reports Nothing for this object;
                ' clearing the shared field then drops the last static reference.
                s_DefInstance.Dispose()
                s_DefInstance = Nothing
            End If
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "FORMULAIRE"

    Private Sub frmDetailSociete_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' A forced close still calls the save but ignores its result and leaves e.Cancel False, so
        ' the window closes whatever the save returns.
        If _Formulaire_Fermeture_Forcee Then
            Societe_Saisie_Enregistrer(True)
            Return
        End If
        ' Any close that is not forced is cancelled. The form is hidden, not destroyed, only when
        ' the save returns True; when it returns False the form stays on screen with its data.
        e.Cancel = True
        If Societe_Saisie_Enregistrer(True) Then
            Me.Hide()
        End If
    End Sub

    Private Sub frm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' F5 reloads the external meeting and task lists and both cube model lists. A form-level
        ' KeyDown only receives keys pressed in focused child controls when the form's KeyPreview
        ' is on.
        Select Case e.KeyCode
            Case Keys.F5
                Rdv_Externe_Rafraichir_Liste()
                Tache_Externe_Rafraichir_Liste()
                Cube_Charger_Liste_Modeles()
                ListeCube_Charger_Liste_Modeles()
        End Select
    End Sub

    ''' <summary>
    ''' Déconnecte les évènements du formulaire
    ''' </summary>
    Public Sub Formulaire_Deconnecter_Evenements()
        Groupe_Deconnecter_Evenements()
        Etablis_Deconnecter_Evenements()
        Contact_Deconnecter_Evenements()
        Opport_Deconnecter_Evenements()
        Opport_part_Deconnecter_Evenements()
        Opport_conc_Deconnecter_Evenements()
        ' _WinMeta is created only in Formulaire_Initialiser, so it is skipped when that method
        ' has not run.
        If _WinMeta IsNot Nothing Then _WinMeta.Deconnecter_Evenements()
        Rdv_Deconnecter_Evenements()
        Tache_Deconnecter_Evenements()
        ' Unregister runs in its own Try so that a messenger failure cannot stop a caller such as
        ' UnloadDefInstance from going on to close the form.
        Try
            Messenger.Default.Unregister(Of claMessengerSelection)(Me)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Initialise le formulaire
    ''' </summary>
    Public Sub Formulaire_Initialiser(ByVal p_Bag As claBag, ByVal p_oUser As claWinUser, ByVal p_oBaseCliente As ClaAppLayer)
        ' The bag, local text source, client base, cache and user are stored first because the
        ' objects built below read them, and Formulaire_Localiser runs only after they are set.
        _oBag = p_Bag
        _oLocal = _oBag.Local
        _oBaseCliente = p_oBaseCliente
        _oCache = p_oBaseCliente.Cache
        _oUser = p_oUser
        _WinBox = New claWinBox(Me)
        Formulaire_Localiser()
        ' AutomaticDelay of 300 ms sets the ToolTip's initial, reshow and autopop delays from one
        ' value; ShowAlways keeps tips visible even when the form is not the active window.
        _ToolTip.AutomaticDelay = 300
        _ToolTip.ShowAlways = True
        ' The form starts in consultation mode, and display options are applied after that.
        _ModeSaisie = eModeSaisie.Consultation
        Option_Afficher()

        ' The business service objects share the same bag. The geography service gets only the
        ' user's environment id, and the meeting and task services also receive the client base.
        _App_Societe = New claAppSociete(_oBag)
        _App_Contact = New claAppContact(_oBag)
        _App_Groupe = New claAppGroupe(_oBag)
        _App_Etablis = New claAppEtablis(_oBag)
        _App_Filiale = New claAppFiliale(_oBag)
        _App_Opport = New claAppOpport(_oBag)
        _App_Geo = New claAppGeo(_oUser.Id_Env)
        _App_Rdv = New claAppRdv(_oBag, _oBaseCliente)
        _App_Tache = New claAppTache(_oBag, _oBaseCliente)
        _oNavigation = New claNavigation
        _WinPrint = New claWinPrint(PrintDocument1)
        ' ReDim to -1 leaves an empty array of cube buttons, ready for Cube_Generer_boutons_menus,
        ' which runs later in this method.
        ReDim ts_btn_Cube(-1)

        ' The datasets must exist before Formulaire_Init_DataTables and the meeting and task
        ' document setup that follow. Meetings and tasks use untyped DataSets, while the other
        ' lists use typed ones.
        ds_DetailSociete = New dsSociete0
        ds_ListeEtablis = New dsEtablissement1
        ds_ListeFiliale = New dsFiliale1
        ds_ListeOpport_Soc = New dsOpport1
        ds_ListeConc = New dsSociete1
        ds_ListePart = New dsSociete1
        ds_ListeCommune = New dsCommuneFr1
        ds_ListeRdv = New DataSet
        ds_ListeTache = New DataSet
        Formulaire_Init_DataTables()
        Rdv_Init_Document()
        Tache_Init_Document()

        ' The memo helper gets its user and cache fields before Initialiser, then is bound to the
        ' memo grid, the category and creator combos, the preview box and the attachment list.
        _WinMemo = New claWinMemo(_oBag, _oBaseCliente, gri_ListeMemo, eSchemaTable.Societe, Me)
        _WinMemo._oUser = _oUser
        _WinMemo._oCache = _oCache
        _WinMemo.Initialiser()
        _WinMemo.Init_Combobox_Categorie(cbo_CategorieMemo)
        _WinMemo.Init_RichTextBox_Visu(txt_VisuMemo)
        _WinMemo.Init_Combobox_UserCreation(cbo_UserCreationMemo)
        _WinMemo.Init_ListView_PJ(lvw_PJ)

        ' The meta helper is created only here, which is why Formulaire_Deconnecter_Evenements
        ' checks it for Nothing; its tabs are generated inside ong_General.
        _WinMeta = New claWinMeta(_oBag, _oBaseCliente, Me, eSchemaTable.Societe)
        _WinMeta._oUser = _oUser
        _WinMeta.Initialiser()
        _WinMeta.Generer_Onglets(ong_General)

        ds_DetailSociete.crmd_societe.IdentifyColumns()
        Formulaire_Initialiser_Menus()
        Formulaire_Charger_Images()
        Formulaire_Charger_ComboBox()
        Formulaire_Plug_Champs()
        Relation_Charger_Images()
        Relation_Charger_ComboBox()
        ' Permissions are plugged after the fields and combo boxes are set up, and
        ' Formulaire_Init_Droits follows right after the list is replaced.
        _lstHabilitations = Formulaire_Plug_Habilitation()
        Formulaire_Init_Droits()
        Cube_Generer_boutons_menus()

        ' Every list grid is set up after menus, combo boxes and rights, and before the filter
        ' defaults below.
        Contact_Init_Grille()
        Etablis_Init_Grille()
        Groupe_Init_Grille_Societes()
        Opport_Init_Grille()
        Opport_conc_Init_Grille()
        Opport_part_Init_Grille()
        Rdv_Init_Grille()
        Tache_Init_Grille()

        ' Default filters show only the company's own opportunities, with partner, competitor and
        ' closed ones unchecked. The 'mine' and 'past' meeting and task filters start off. Tasks
        ' not started, in progress and waiting are shown, while abandoned and finished ones are
        ' hidden.
        chk_FiltreOpport_Societe.Checked = True
        chk_FiltreOpport_Part.Checked = False
        chk_FiltreOpport_Conc.Checked = False
        chk_FiltreOpport_Cloture.Checked = False
        chk_FiltreRdv_Mes.Checked = False
        chk_FiltreRdv_Passe.Checked = False
        chk_FiltreTache_Mes.Checked = False
        chk_FiltreTache_NonCommence.Checked = True
        chk_FiltreTache_EnCours.Checked = True
        chk_FiltreTache_Attente.Checked = True
        chk_FiltreTache_Abandonne.Checked = False
        chk_FiltreTache_Termine.Checked = False

        lnk_societe_com.Visible = True
        lnk_google_maps_adresse.Visible = True
        lnk_google_maps_entreprise.Visible = True

        ' The relation diagram title is read from localised resource _#0720, with the given French
        ' text used as the fallback.
        lbl_ts_Filiale_Titre.Text = _oLocal.GetText(Asy.IdRes, "_#0720", "Diagramme des relations")
        Map_Switch_Avec_ou_Sans_Etablissements(True)

        ' Registered last, after grids and datasets are built, for selection messages in the
        ' DetailSociete context; the matching Unregister is in Formulaire_Deconnecter_Evenements.
        Messenger.Default.Register(Of claMessengerSelection)(Me, AddressOf Messenger_Raffraichir_Ligne_Liste, eMessengerContext.DetailSociete)
    End Sub

    ''' <summary>
    ''' Affecte les images des menus
    ''' </summary>
    Private Sub Formulaire_Initialiser_Menus()
        ' Menu bar items and their pop_ts context-menu counterparts use the same resource images,
        ' so create, modify and delete actions look the same on every tab.
        mnu_Enregistrer_Fermer.Image = My.Resources.resImages.enregistrerQuitter
        mnu_Enregistrer.Image = My.Resources.resImages.enregistrer
        mnu_Enregistrer_Nouveau.Image = My.Resources.resImages.enregistrerNouveau
        mnu_Supprimer.Image = My.Resources.resImages.supprimer
        mnu_Apercu.Image = My.Resources.resImages.apercu
        mnu_Imprimer.Image = My.Resources.resImages.imprimer
        mnu_Couper.Image = My.Resources.resImages.couper
        mnu_Copier.Image = My.Resources.resImages.copier
        mnu_Coller.Image = My.Resources.resImages.coller
        mnu_NouveauContact.Image = My.Resources.resImages.creer
        mnu_ModifierContact.Image = My.Resources.resImages.modifier
        mnu_SupprimerContact.Image = My.Resources.resImages.supprimer
        mnu_NouveauMemo.Image = My.Resources.resImages.creer
        mnu_ModifierMemo.Image = My.Resources.resImages.modifier
        mnu_SupprimerMemo.Image = My.Resources.resImages.supprimer
        mnu_ModifierSocieteGroupe.Image = My.Resources.resImages.modifier
        mnu_NouveauEtablis.Image = My.Resources.resImages.creer
        mnu_ModifierEtablis.Image = My.Resources.resImages.modifier
        mnu_SupprimerEtablis.Image = My.Resources.resImages.supprimer
        mnu_NouveauFiliale.Image = My.Resources.resImages.creer
        mnu_ModifierFiliale.Image = My.Resources.resImages.modifier
        mnu_SupprimerFiliale.Image = My.Resources.resImages.supprimer
        mnu_NouveauRdv.Image = My.Resources.resImages.creer
        mnu_ModifierRdv.Image = My.Resources.resImages.modifier
        mnu_SupprimerRdv.Image = My.Resources.resImages.supprimer
        mnu_NouveauTache.Image = My.Resources.resImages.creer
        mnu_ModifierTache.Image = My.Resources.resImages.modifier
        mnu_SupprimerTache.Image = My.Resources.resImages.supprimer
        mnu_NouveauOpportunite.Image = My.Resources.resImages.creer
        mnu_ModifierOpportunite.Image = My.Resources.resImages.modifier
        mnu_SupprimerOpportunite.Image = My.Resources.resImages.supprimer
        mnu_ModifierConcurrent.Image = My.Resources.resImages.modifier
        mnu_ModifierPartenaire.Image = My.Resources.resImages.modifier
        mnu_RecentrerFiliale.Image = My.Resources.resImages.centrerFiliale
        mnu_AjouterFavorisContacts.Image = My.Resources.resImages.ajouterFavori
        mnu_RetirerFavorisContact.Image = My.Resources.resImages.supprimerFavori
        mnu_Element_Premier.Image = My.Resources.resImages.flechePremier
        mnu_Element_Precedent.Image = My.Resources.resImages.flechePrec
        mnu_Element_Suivant.Image = My.Resources.resImages.flecheSuiv
        mnu_Element_Dernier.Image = My.Resources.resImages.flecheDernier
        mnu_Quitter.Image = My.Resources.resImages.quitter
        pop_ts_ModifierSocieteGroupe.Image = My.Resources.resImages.modifier
        pop_ts_NouveauContact.Image = My.Resources.resImages.creer
        pop_ts_ModifierContact.Image = My.Resources.resImages.modifier
        pop_ts_SupprimerContact.Image = My.Resources.resImages.supprimer
        pop_ts_AjouterFavorisContact.Image = My.Resources.resImages.ajouterFavori
        pop_ts_RetirerFavorisContact.Image = My.Resources.resImages.supprimerFavori
        pop_ts_NouveauEtablis.Image = My.Resources.resImages.creer
        pop_ts_ModifierEtablis.Image = My.Resources.resImages.modifier
        pop_ts_SupprimerEtablis.Image = My.Resources.resImages.supprimer
        pop_ts_RecentrerFiliale.Image = My.Resources.resImages.centrerFiliale
        pop_ts_NouveauFiliale.Image = My.Resources.resImages.creer
        pop_ts_ModifierFiliale.Image = My.Resources.resImages.modifier
        pop_ts_SupprimerFiliale.Image = My.Resources.resImages.supprimer
        pop_ts_NouveauOpport.Image = My.Resources.resImages.creer
        pop_ts_ModifierOpport.Image = My.Resources.resImages.modifier
        pop_ts_SupprimerOpport.Image = My.Resources.resImages.supprimer
        pop_ts_NouveauRdv.Image = My.Resources.resImages.creer
        pop_ts_ModifierRdv.Image = My.Resources.resImages.modifier
        pop_ts_SupprimerRdv.Image = My.Resources.resImages.supprimer
        pop_ts_NouveauTache.Image = My.Resources.resImages.creer
        pop_ts_ModifierTache.Image = My.Resources.resImages.modifier
        pop_ts_SupprimerTache.Image = My.Resources.resImages.supprimer
        pop_ts_nouveauMemo.Image = My.Resources.resImages.creer
        pop_ts_ModifierMemo.Image = My.Resources.resImages.modifier
        pop_ts_SupprimerMemo.Image = My.Resources.resImages.supprimer
        pop_ts_ModifierConcurrent.Image = My.Resources.resImages.modifier
        pop_ts_ModifierPartenaire.Image = My.Resources.resImages.modifier
    End Sub

#End Region

End Class
