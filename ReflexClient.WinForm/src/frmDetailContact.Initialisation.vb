' Sets up and manages a contact detail form: its working fields, read-only views of the loaded
' contact, one shared instance, and the wiring done when Formulaire_Initialiser runs.
' Formulaire_Initialiser must run before the form is used, because it assigns the bag, caches,
' user, application-layer objects, datasets and memo/meta helpers that the other methods rely on.
' Closing is intercepted: unless the forced-close flag is set, the form tries to save the contact
' and then only hides. UnloadDefInstance is the route that really closes and disposes the shared
' instance, after disconnecting its event subscriptions.
Imports ClosedXML.Excel
Imports System.ComponentModel
Imports System.Drawing.Printing
Imports CalreVo.Data
Imports ReflexClient.Common
Imports CalreVo.Kernel
Imports CalreVo.Controls
Imports CalreVo.Wpf
Imports VSCtl10

Partial Class frmDetailContact
    Inherits System.Windows.Forms.Form

#Region "Declaration"

    'Mode en cours

    'LocalID Forcé
    Public _Id_Societe_Forcee As Int32 = 0
    Friend _Id_Etablis_Force As Int32 = 0
    Private _Cod_Pays_Defaut As String = ""

    'Id de l'ecran courant à charger
    Private _EcranCourant As Int32 = -1

    'Flag pour savoir si on doit charger les datas
    Private _FormulaireCharge As Boolean = False
    Private _FormulaireSocieteForcee As Boolean = False

    ''' <summary>
    ''' Backing field for Fermeture_Forcee; when True, FormClosing lets the close go ahead after the
    ''' save attempt instead of cancelling it and hiding the form.
    ''' </summary>
    Private _Formulaire_Fermeture_Forcee As Boolean = False

    Dim _oVSCtlManager As New VSCtlManager
    Private _oSoundex As New claSoundex

    'Declaration des ImageList qui contiendront les icones à afficher
    Dim ima_Led As New ImageList
    Dim ima_priorite As New ImageList
    Dim ima_Type_Relation As New ImageList

    ''' <summary>
    ''' Display options, all True by default.
    ''' </summary>
    Dim _AfficherBarreOutlook As Boolean = True
    Dim _AfficherBarreOutils As Boolean = True
    Dim _AfficherBarreStatut As Boolean = True

    Dim _Formulaire_Titre_Court As String = ""

    'Opport
    Private _LibelleVoirOpport(1) As String
    ''' <summary>
    ''' Opportunity amounts, all starting at 0, kept as pairs: total versus selection, each in a
    ''' plain and a weighted (pondere) form.
    ''' </summary>
    Private _MtOpport_Total As Double = 0
    Private _MtOpport_Selection As Double = 0
    Private _MtOpport_Pondere_Total As Double = 0
    Private _MtOpport_Pondere_Selection As Double = 0

    'Outil Tips
    Private _ToolTip As New System.Windows.Forms.ToolTip

#End Region ' Declaration


#Region "Proprietes Publiques"

    ''' <summary>
    ''' UnloadDefInstance sets this to True just before Close, so the close is not turned into a
    ''' hide.
    ''' </summary>
    Public Property Fermeture_Forcee() As Boolean
        Get
            Return _Formulaire_Fermeture_Forcee
        End Get
        Set(ByVal Value As Boolean)
            _Formulaire_Fermeture_Forcee = Value
        End Set
    End Property

    ''' <summary>
    ''' Gives -1 when no contact row is loaded, otherwise the id_contact of row_DetailContact.
    ''' </summary>
    Public ReadOnly Property Id_Contact_Courant() As Int32
        Get
            If row_DetailContact Is Nothing Then
                Return (-1)
            Else
                Return row_DetailContact.id_contact
            End If
        End Get
    End Property

    ''' <summary>
    ''' Only nom is trimmed: nom "Dupont  " and prenom "Jean" give "Dupont, Jean". Gives an empty
    ''' string when no row is loaded.
    ''' </summary>
    Public ReadOnly Property Nom_prenom_Contact_Courant() As String
        Get
            If row_DetailContact Is Nothing Then
                Return String.Empty
            Else
                Return row_DetailContact.nom.Trim() + ", " + row_DetailContact.prenom
            End If
        End Get
    End Property

#End Region ' Proprietes Publiques

    ''' <summary>
    ''' Each new form stores itself as s_DefInstance, replacing any earlier reference.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        s_DefInstance = Me
    End Sub

    ''' <summary>
    ''' A disposed form is reported as Nothing, so one Nothing check covers both the missing and the
    ''' disposed cases.
    ''' </summary>
    Public Shared ReadOnly Property DefInstance() As frmDetailContact
        Get
            If s_DefInstance Is Nothing OrElse s_DefInstance.IsDisposed Then
                Return Nothing
            Else
                Return s_DefInstance
            End If
        End Get
    End Property

    ''' <summary>
    ''' The order matters: optionally abandon edits, disconnect events, set forced close, close,
    ''' dispose, then clear the shared reference.
    ''' </summary>
    Public Shared Sub UnloadDefInstance(Optional ByVal p_Abandonner As Boolean = False)
        ' Any exception in these steps is swallowed, and s_DefInstance then keeps its current
        ' reference.
        Try
            If Not s_DefInstance Is Nothing Then
                ' The abandon is requested before Close, and so before the save attempt that
                ' FormClosing makes.
                If p_Abandonner = True Then
                    s_DefInstance.Contact_Saisie_Abandonner()
                End If
                s_DefInstance.Formulaire_Deconnecter_Evenements()

                ' Without this flag, FormClosing would set e.Cancel and only hide the form.
                s_DefInstance.Fermeture_Forcee = True
                s_DefInstance.Close()
                s_DefInstance.Dispose()
                ' Clearing the reference makes DefInstance return Nothing from now on.
                s_DefInstance = Nothing
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' In a forced close, the save is attempted and the close goes ahead whatever it returns.
    ''' Otherwise the close is always cancelled, and the form is hidden only when the save returns
    ''' True; on False it stays visible.
    ''' </summary>
    Private Sub frmDetailContact_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing

        If _Formulaire_Fermeture_Forcee = True Then
            Me.Contact_Saisie_Enregistrer(True)
        Else

            'Empecher la fermeture du formulaire
            e.Cancel = True

            'Test l'enregistrement du contact courant (SI AUTO)
            If Me.Contact_Saisie_Enregistrer(True) = True Then
                'Le contact courant à ete enregistré avec succes , on cache le formulaire en retaint son etat (Non affecte par sa fermeture)
                Me.Hide()
            End If

        End If

    End Sub


    ''' <summary>
    ''' F5 refreshes the external appointment list; other keys are ignored here.
    ''' </summary>
    Private Sub frm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case Keys.F5
                'Rafraichissement de la liste des RDV Externes
                Rdv_Externe_Rafraichir_Liste()
        End Select
    End Sub

    ''' <summary>
    ''' Needs Formulaire_Initialiser to have run first, since _WinMeta and the messenger
    ''' registration are set up there. It disconnects opportunity, meta and appointment events, then
    ''' drops the messenger subscription.
    ''' </summary>
    Public Sub Formulaire_Deconnecter_Evenements()

        'Meta
        Opport_Deconnecter_Evenements()
        _WinMeta.Deconnecter_Evenements()
        Rdv_Deconnecter_Evenements()

        ' A failure to unregister is ignored, so shutdown in UnloadDefInstance can carry on.
        Try
            Messenger.Default.Unregister(Of ReflexClient.Common.claMessengerSelection)(Me)
        Catch ex As Exception

        End Try

    End Sub

#Region "Initialisation du Formulaire"

    ''' <summary>
    ''' The order matters: bag, local, app layer, cache and user are stored first, because the
    ''' helpers created later read them. The interface helpers and grids come next, then menus,
    ''' images, field binding, combo boxes and rights. Default filters are set and the messenger is
    ''' registered last.
    ''' </summary>
    Public Sub Formulaire_Initialiser(ByVal p_Bag As ReflexClient.Common.claBag, ByVal p_oUser As claWinUser, ByVal p_oBaseCliente As ReflexClient.AppLayer.ClaAppLayer)

        '********************************************************** Init des classes de base

        'Bag
        _oBag = p_Bag

        '********************************************************** Init des classes technique
        _oLocal = _oBag.Local

        '********************************************************** Init de l'appLayer
        _oBaseCliente = p_oBaseCliente

        '********************************************************** Init des caches
        _oCache = p_oBaseCliente.Cache

        '********************************************************** User
        _oUser = p_oUser

        '********************************************************** Init des classes d'interface
        _WinBox = New claWinBox(Me)

        '0) Option d'affichage de ma barre
        _ToolTip.AutomaticDelay = 300
        ' The tooltip appears after 300 ms and shows even when the form is not the active window.
        _ToolTip.ShowAlways = True

        '1) Etat du module
        _ModeSaisie = eModeSaisie.Aucun

        '2) Options d'affichage de l'ecran
        Option_Afficher()

        '********************************************************** Init de la "Couche Application"
        _App_Contact = New ReflexClient.AppLayer.claAppContact(_oBag)
        ' All application-layer objects share the same bag; only the appointment one also gets the
        ' client base.
        _App_Societe = New ReflexClient.AppLayer.claAppSociete(_oBag)
        _App_Etablis = New ReflexClient.AppLayer.claAppEtablis(_oBag)
        _App_Opport = New ReflexClient.AppLayer.claAppOpport(_oBag)
        _App_Rdv = New ReflexClient.AppLayer.claAppRdv(_oBag, _oBaseCliente)

        '********************************************************** Declaration des DataSet
        ds_DetailContact = New ReflexClient.Common.dsContact0
        ' Contact details and opportunities use typed datasets; appointments use an untyped
        ' DataSet.
        ds_ListeOpport = New ReflexClient.Common.dsOpport1
        ds_ListeRdv = New DataSet

        '********************************************************** Identification des primary Key
        ds_DetailContact.crmd_contact.IdentifyColumns()

        '********************************************************************************************************
        '*******************************************   Chargement Ecran    **************************************
        '********************************************************************************************************

        '********************************************************** Init des classes d'interface

        'Doc
        Rdv_Init_Document()

        'Navigation
        _oNavigation = New claNavigation

        'Init de l'objet d'impression
        _WinPrint = New claWinPrint(PrintDocument1)

        'Memo
        Me._WinMemo = New claWinMemo(_oBag, _oBaseCliente, gri_ListeMemo, eSchemaTable.contact, Me)
        ' User and cache are assigned before Initialiser. ds_ListeContact is not created in this
        ' method, so the memo helper gets whatever reference that field holds at this point.
        Me._WinMemo._oUser = _oUser
        Me._WinMemo._oCache = _oCache
        Me._WinMemo.Initialiser()
        Me._WinMemo.Init_Combobox_Categorie(cbo_CategorieMemo)
        Me._WinMemo.Init_RichTextBox_Visu(txt_VisuMemo)
        Me._WinMemo.Init_Combobox_UserCreation(cbo_UserCreationMemo)
        Me._WinMemo.Init_ListView_PJ(lvw_PJ)
        Me._WinMemo.ds_ListeContact = ds_ListeContact

        'Meta
        Me._WinMeta = New claWinMeta(_oBag, _oBaseCliente, Me, eSchemaTable.contact)
        ' Tabs are generated into ong_General only after the meta helper has been initialised.
        Me._WinMeta._oUser = _oUser
        Me._WinMeta.Initialiser()
        Me._WinMeta.Generer_Onglets(Me.ong_General)

        'Metadonnées liés aux opport
        Opport_Init_Grille()
        ' The grid setup runs after _WinMeta exists, as the opportunity grid is tied to metadata.
        Rdv_Init_Grille()

        'Menu
        Formulaire_Initialiser_Menus()

        'Images
        Formulaire_Charger_Images()

        'Plug des champs de saisies
        Formulaire_Plug_Champs()

        'Chargement des ComboBox
        Formulaire_Charger_ComboBox()

        'Charge les droits sur les differentes zones de l'ecran 
        Formulaire_Init_Droits()

        '*************** Chargement des données par defaut pour le Cartouche de filtre ***************'
        chk_FiltreOpport_Societe.Checked = True
        ' The default filter state has only the company opportunities box checked; partner,
        ' competitor, closed and both appointment filters are off.
        chk_FiltreOpport_Part.Checked = False
        chk_FiltreOpport_Conc.Checked = False
        chk_FiltreOpport_Cloture.Checked = False

        chk_FiltreRdv_Mes.Checked = False
        chk_FiltreRdv_Passe.Checked = False

        ' Selection messages for the Contact context go to Messenger_Raffraichir_Ligne_Liste.
        ' Formulaire_Deconnecter_Evenements removes this registration.
        Messenger.Default.Register(Of ReflexClient.Common.claMessengerSelection)(Me, AddressOf Messenger_Raffraichir_Ligne_Liste, ReflexClient.Common.eMessengerContext.Contact)

    End Sub

    ''' <summary>
    ''' Only assigns resource icons to the main menu and to the opportunity, appointment and memo
    ''' pop-up items; it has no effect on behaviour.
    ''' </summary>
    Private Sub Formulaire_Initialiser_Menus()
        mnu_Enregistrer_Fermer.Image = My.Resources.resImages.enregistrerQuitter
        mnu_Enregistrer.Image = My.Resources.resImages.enregistrer
        mnu_Enregistrer_Nouveau.Image = My.Resources.resImages.enregistrerNouveau
        mnu_Supprimer.Image = My.Resources.resImages.supprimer
        mnu_Apercu.Image = My.Resources.resImages.apercu
        mnu_Imprimer.Image = My.Resources.resImages.imprimer
        mnu_Couper.Image = My.Resources.resImages.couper
        mnu_Copier.Image = My.Resources.resImages.copier
        mnu_Coller.Image = My.Resources.resImages.coller
        mnu_NouveauOpport.Image = My.Resources.resImages.creer
        mnu_ModifierOpportunite.Image = My.Resources.resImages.modifier
        mnu_SupprimerOpportunite.Image = My.Resources.resImages.supprimer
        mnu_NouveauMemo.Image = My.Resources.resImages.creer
        mnu_ModifierMemo.Image = My.Resources.resImages.modifier
        mnu_SupprimerMemo.Image = My.Resources.resImages.supprimer
        mnu_AllerGeneral.Image = My.Resources.resImages.crm_contact
        mnu_AllerOpportunites.Image = My.Resources.resImages.crm_opportunite
        mnu_Element_Premier.Image = My.Resources.resImages.flechePremier
        mnu_Element_Precedent.Image = My.Resources.resImages.flechePrec
        mnu_Element_Suivant.Image = My.Resources.resImages.flecheSuiv
        mnu_Element_Dernier.Image = My.Resources.resImages.flecheDernier
        mnu_Quitter.Image = My.Resources.resImages.quitter

        pop_ts_NouveauOpport.Image = My.Resources.resImages.creer
        pop_ts_ModifierOpport.Image = My.Resources.resImages.modifier
        pop_ts_SupprimerOpport.Image = My.Resources.resImages.supprimer

        pop_ts_NouveauRdv.Image = My.Resources.resImages.creer
        pop_ts_ModifierRdv.Image = My.Resources.resImages.modifier
        pop_ts_SupprimerRdv.Image = My.Resources.resImages.supprimer

        pop_ts_nouveauMemo.Image = My.Resources.resImages.creer
        pop_ts_ModifierMemo.Image = My.Resources.resImages.modifier
        pop_ts_SupprimerMemo.Image = My.Resources.resImages.supprimer
    End Sub

    ''' <summary>
    ''' Opportunity entry points (toolbar button, menu item and menu tab) follow the profile's
    ''' module access, shown or hidden together. Appointment entry points are always made visible.
    ''' </summary>
    Private Sub Formulaire_Init_Droits()

        'Acces Opport
        If Me._oBag.UserInfo.Profil_Autorise_Acces_Module(eModuleCRM.Opport) = True Then
            Me.ts_btn_ListeOpportunites.Visible = True
            Me.mnu_AllerOpportunites.Visible = True
            Me.mnut_Opportunites.Visible = True
        Else
            Me.ts_btn_ListeOpportunites.Visible = False
            Me.mnu_AllerOpportunites.Visible = False
            Me.mnut_Opportunites.Visible = False
        End If

        'Acces Rendez-vous
        Me.ts_btn_ListeRdv.Visible = True
        Me.mnut_Rdv.Visible = True

    End Sub


#End Region ' Initialisation du Formulaire

End Class
