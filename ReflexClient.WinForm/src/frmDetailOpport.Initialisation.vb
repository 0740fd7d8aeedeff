' Manages the lifecycle of the opportunity detail window: a shared default instance with a
' teardown routine, close interception that saves and hides instead of destroying, an F5 refresh,
' one-time wiring of application-layer objects, datasets, helpers, menus, bindings and grids, and
' per-record configuration and enabling of controls by entry mode. Formulaire_Initialiser must run
' first, because Formulaire_Configurer and Formulaire_Agencer use the bag, user, datasets,
' _WinMemo and _WinMeta it creates. Formulaire_Agencer also reads row_DetailOpport, so a record
' must already be loaded. Messenger registration made during initialisation is undone by
' Formulaire_Deconnecter_Evenements, which UnloadDefInstance calls before closing.
#Region "Imports"

Imports ReflexClient.Common
Imports ReflexClient.AppLayer
Imports CalreVo.Kernel
Imports CalreVo.Controls
Imports CalreVo.Wpf

#End Region

Partial Public Class frmDetailOpport
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Gives callers a usable instance or Nothing. A disposed form is reported as Nothing even
    ''' though s_DefInstance still holds it, so callers must create a new form whenever this returns
    ''' Nothing.
    ''' </summary>
    Public Shared ReadOnly Property DefInstance() As frmDetailOpport
        Get
            Return If(s_DefInstance Is Nothing OrElse s_DefInstance.IsDisposed, Nothing, s_DefInstance)
        End Get
    End Property

    ''' <summary>
    ''' Tears down the shared form in a fixed order: optional abandon, event disconnection,
    ''' forced-close flag, Close, Dispose, then clearing the field. Everything runs inside a Try
    ''' with an empty Catch, so an exception at any step skips the remaining steps silently and may
    ''' leave s_DefInstance set.
    ''' </summary>
    Public Shared Sub UnloadDefInstance(Optional p_Abandonner As Boolean = False)
        Try
            If s_DefInstance IsNot Nothing Then
                ' Abandoning happens while the form's events are still connected, before anything
                ' is disconnected or closed.
                If p_Abandonner Then
                    s_DefInstance.Opport_Saisie_Abandonner()
                End If
                s_DefInstance.Formulaire_Deconnecter_Evenements()
                ' Set before Close(), which raises FormClosing, where the forced-close state
                ' decides between really closing and only hiding.
                s_DefInstance.Fermeture_Forcee = True

                s_DefInstance.Close()
                s_DefInstance.Dispose()
                ' After this, DefInstance returns Nothing until a new instance is assigned.
                s_DefInstance = Nothing
            End If

        Catch
        End Try

    End Sub

#Region "Fermeture du formulaire"

    ''' <summary>
    ''' A user close never destroys the form. It is cancelled and the form is hidden, so the same
    ''' instance can be shown again later. In forced mode the save is still attempted, but its
    ''' result is ignored and the close goes ahead.
    ''' </summary>
    Private Sub frmDetailOpport_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If _Formulaire_Fermeture_Forcee Then
            Opport_Saisie_Enregistrer(True)
            Return
        End If

        ' Cancelled before the save is tried, so a failed save leaves the form open and visible
        ' for the user to correct the entry.
        e.Cancel = True

        If Opport_Saisie_Enregistrer(True) Then
            Me.Hide()
        End If
    End Sub

#End Region

#Region "Keypress"

    Private Sub frm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode

            ' F5 refreshes both the external appointment list and the external task list in one
            ' keystroke.
            Case Keys.F5
                Rdv_Externe_Rafraichir_Liste()
                Tache_Externe_Rafraichir_Liste()

        End Select

    End Sub

#End Region

#Region "Déconnection des événements"

    ''' <summary>
    ''' Must run before the form is closed and disposed so that child grids, _WinMeta, appointments
    ''' and tasks stop raising handlers on this form. _WinMeta is used directly, so this can only be
    ''' called after Formulaire_Initialiser has created it.
    ''' </summary>
    Public Sub Formulaire_Deconnecter_Evenements()
        Opport_part_Deconnecter_Evenements()
        Opport_conc_Deconnecter_Evenements()

        Opport_part_Deconnecter_Evenements()
        Opport_conc_Deconnecter_Evenements()

        _WinMeta.Deconnecter_Evenements()

        Rdv_Deconnecter_Evenements()
        Tache_Deconnecter_Evenements()

        Try
            ' Pairs with the Register call at the end of Formulaire_Initialiser. Any exception is
            ' swallowed so teardown continues.
            Messenger.Default.Unregister(Of claMessengerSelection)(Me)
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Initialisation"

    ''' <summary>
    ''' Order matters here. _oBag is stored first because every claApp object, _WinMemo and _WinMeta
    ''' are built from it. The datasets are created before Rdv_Init_Document, the field bindings and
    ''' the grids, which all use them. The form starts in VISUALISATION mode.
    ''' </summary>
    Public Sub Formulaire_Initialiser(p_Bag As claBag, p_oUser As claWinUser, p_oBaseCliente As ClaAppLayer)
        _oBag = p_Bag
        _oLocal = _oBag.Local
        _oBaseCliente = p_oBaseCliente
        _oCache = p_oBaseCliente.Cache
        _oUser = p_oUser

        'Initialisation des classes métier
        '========================================================================================
        _WinBox = New claWinBox(Me)
        ' The 300 ms automatic delay drives the tooltip's initial, reshow and autopop timings.
        ' ShowAlways displays tips even when the form is not active.
        _ToolTip.AutomaticDelay = 300
        _ToolTip.ShowAlways = True
        ' Starting in VISUALISATION means the save guard in Formulaire_Configurer does not fire on
        ' the first configuration.
        _ModeSaisie = eModeSaisie.VISUALISATION

        Option_Afficher()

        'Initialisation des classes et DS de la couche application
        '========================================================================================
        _App_Opport = New claAppOpport(_oBag)
        _App_OpportProd = New claAppOpportProd(_oBag)
        _App_OpportEtape = New claAppOpportEtape(_oBag)
        _App_OpportConc = New claAppOpportConc(_oBag)
        _App_Opportpart = New claAppOpportPart(_oBag)
        _App_Societe = New claAppSociete(_oBag)
        _App_Etablis = New claAppEtablis(_oBag)
        _App_Contact = New claAppContact(_oBag)
        _App_Projet = New claAppProjet(_oBag)
        ' Appointments and tasks also receive the client base, unlike the other application
        ' objects, which only take the bag.
        _App_Rdv = New claAppRdv(_oBag, _oBaseCliente)
        _App_Tache = New claAppTache(_oBag, _oBaseCliente)

        ds_DetailOpport = New dsOpport0
        ds_ListeOpportEtape = New dsOpportEtape1
        ds_ListeOpportProd = New dsOpportProd1
        ds_ListeOpportConc = New dsOpportConc1
        ds_ListeOpportPart = New dsOpportPart1

        ' Kept separate from ds_ListeOpportEtape, so the current stage can be held apart from the
        ' stage list.
        ds_EtapeCourante = New dsOpportEtape1

        ' A second copy of the opportunity dataset and a metadata dataset, kept separate from
        ' ds_DetailOpport.
        ds_Cloture = New dsOpport0
        ds_MetaCloture = New dsMetaData0

        ' Untyped DataSets. Their structure is left to Rdv_Init_Document and Tache_Init_Document,
        ' which run just below.
        ds_ListeRdv = New DataSet
        ds_ListeTache = New DataSet

        ds_DetailOpport.crmd_opport_info.IdentifyColumns()
        ds_Cloture.crmd_opport_info.IdentifyColumns()

        Rdv_Init_Document()
        Tache_Init_Document()

        _oNavigation = New claNavigation
        _WinPrint = New claWinPrint(PrintDocument1)

        ' Memo helper bound to the memo grid for the OPPORT_INFO schema. The user and cache are
        ' set before Initialiser() so that they are available when it runs.
        _WinMemo = New claWinMemo(_oBag, _oBaseCliente, gri_ListeMemo, eSchemaTable.OPPORT_INFO, Me)
        _WinMemo._oUser = _oUser
        _WinMemo._oCache = _oCache
        _WinMemo.Initialiser()

        _WinMemo.Init_Combobox_Categorie(cbo_CategorieMemo)
        _WinMemo.Init_RichTextBox_Visu(txt_VisuMemo)
        _WinMemo.Init_Combobox_UserCreation(cbo_UserCreationMemo)
        _WinMemo.Init_ListView_PJ(lvw_PJ)

        ' Copies the current ds_ListeContact reference into _WinMemo. Formulaire_Configurer
        ' repeats this after Contact_Plug_Liste.
        _WinMemo.ds_ListeContact = ds_ListeContact ' Pour pouvoir rafraichir le mémo avec le bon nom de contact

        ' _WinMeta generates its tabs into ong_General. Formulaire_Agencer later enables or
        ' disables those controls together with ong_General.
        _WinMeta = New claWinMeta(_oBag, _oBaseCliente, Me, eSchemaTable.OPPORT_INFO)
        _WinMeta._oUser = _oUser
        _WinMeta.Initialiser()
        _WinMeta.Generer_Onglets(ong_General)

        Formulaire_Initialiser_Menus()
        Formulaire_Charger_Images()
        Formulaire_Charger_ComboBox()
        ' Bindings target ds_DetailOpport, so this must follow its creation above. Binding to a
        ' new dataset instance would need a new call.
        Formulaire_Plug_Champs()

        ' In the shown code every list button and menu is made visible unconditionally. No
        ' privilege is checked here.
        Formulaire_Init_Droits()

        Opport_prod_Init_Grille()
        Opport_Etape_Init_Grille()
        Opport_conc_Init_Grille()
        Opport_part_Init_Grille()
        Contact_Init_Grille()
        Rdv_Init_Grille()
        Tache_Init_Grille()

        ' Default filters: appointments are shown for everyone and not limited by the
        ' past-appointment box. Tasks not started, in progress and waiting are shown, while
        ' abandoned and finished ones are hidden.
        chk_FiltreRdv_Mes.Checked = False
        chk_FiltreRdv_Passe.Checked = False

        chk_FiltreTache_Mes.Checked = False
        chk_FiltreTache_NonCommence.Checked = True
        chk_FiltreTache_EnCours.Checked = True
        chk_FiltreTache_Attente.Checked = True
        chk_FiltreTache_Abandonne.Checked = False
        chk_FiltreTache_Termine.Checked = False

        ' Only claMessengerSelection messages sent with the GOTO_OPPORT_FROM_TACHES context reach
        ' Messenger_Raffraichir_Ligne_Liste. The registration is tied to this form instance and is
        ' removed in Formulaire_Deconnecter_Evenements.
        Messenger.Default.Register(Of claMessengerSelection)(
            Me,
            AddressOf Messenger_Raffraichir_Ligne_Liste,
            eMessengerContext.GOTO_OPPORT_FROM_TACHES
        )
    End Sub

#Region "Méthodes de Formulaire_Initialiser"

    ''' <summary>
    ''' Assigns icons only. Matching toolbar, menu and popup items share the same resource images
    ''' (create, modify, delete), so changing a resource changes every item that uses it.
    ''' </summary>
    Private Sub Formulaire_Initialiser_Menus()
        'barre standard
        mnu_Enregistrer_Fermer.Image = My.Resources.resImages.enregistrerQuitter
        mnu_Enregistrer.Image = My.Resources.resImages.enregistrer
        mnu_Enregistrer_Nouveau.Image = My.Resources.resImages.enregistrerNouveau
        mnu_Supprimer.Image = My.Resources.resImages.supprimer

        mnu_Apercu.Image = My.Resources.resImages.apercu
        mnu_Imprimer.Image = My.Resources.resImages.imprimer
        mnu_Couper.Image = My.Resources.resImages.couper
        mnu_Copier.Image = My.Resources.resImages.copier
        mnu_Coller.Image = My.Resources.resImages.coller

        'barre contacts
        mnu_NouveauContact.Image = My.Resources.resImages.creer
        mnu_ModifierContact.Image = My.Resources.resImages.modifier
        mnu_SupprimerContact.Image = My.Resources.resImages.supprimer

        'barre concurrents
        mnu_NouveauConcurrent.Image = My.Resources.resImages.creer
        mnu_ModifierConcurrent.Image = My.Resources.resImages.modifier
        mnu_SupprimerConcurrent.Image = My.Resources.resImages.supprimer

        'barre Partenaire
        mnu_NouveauPartenaire.Image = My.Resources.resImages.creer
        mnu_ModifierPartenaire.Image = My.Resources.resImages.modifier
        mnu_SupprimerPartenaire.Image = My.Resources.resImages.supprimer

        'barre notes
        mnu_NouveauMemo.Image = My.Resources.resImages.creer
        mnu_ModifierMemo.Image = My.Resources.resImages.modifier
        mnu_SupprimerMemo.Image = My.Resources.resImages.supprimer

        'barre Produit
        mnu_NouveauProduitService.Image = My.Resources.resImages.creer
        mnu_ModifierProduitService.Image = My.Resources.resImages.modifier
        mnu_SupprimerProduitService.Image = My.Resources.resImages.supprimer

        'barre Etape
        mnu_EtapeCourante.Image = My.Resources.resImages.flecheEtape
        mnu_ModifierEtape.Image = My.Resources.resImages.modifier
        mnu_SupprimerEtape.Image = My.Resources.resImages.supprimer

        'barre onglets / Favoris
        mnu_AjouterFavorisContact.Image = My.Resources.resImages.ajouterFavori
        mnu_RetirerFavorisContact.Image = My.Resources.resImages.supprimerFavori
        mnu_AllerGeneral.Image = My.Resources.resImages.crm_opportunite
        mnu_AllerContacts.Image = My.Resources.resImages.crm_contact
        mnu_AllerPartenaires.Image = My.Resources.resImages.crm_partenaire
        mnu_AllerConcurrents.Image = My.Resources.resImages.crm_concurrent

        'barre navigation
        mnu_Element_Premier.Image = My.Resources.resImages.flechePremier
        mnu_Element_Precedent.Image = My.Resources.resImages.flechePrec
        mnu_Element_Suivant.Image = My.Resources.resImages.flecheSuiv
        mnu_Element_Dernier.Image = My.Resources.resImages.flecheDernier

        'Barre quitter
        mnu_Quitter.Image = My.Resources.resImages.quitter
        'popup
        'produit
        pop_ts_NouveauProduitService.Image = My.Resources.resImages.creer
        pop_ts_ModifierProduitService.Image = My.Resources.resImages.modifier
        pop_ts_SupprimerProduitService.Image = My.Resources.resImages.supprimer
        'etape
        pop_ts_ModifierEtape.Image = My.Resources.resImages.modifier
        pop_ts_SupprimerEtape.Image = My.Resources.resImages.supprimer
        pop_ts_EtapeCourante.Image = My.Resources.resImages.flecheEtape
        'contact
        pop_ts_NouveauContact.Image = My.Resources.resImages.creer
        pop_ts_ModifierContact.Image = My.Resources.resImages.modifier
        pop_ts_SupprimerContact.Image = My.Resources.resImages.supprimer
        pop_ts_AjouterFavorisContact.Image = My.Resources.resImages.ajouterFavori
        pop_ts_RetirerFavorisContact.Image = My.Resources.resImages.supprimerFavori
        'rdv
        pop_ts_NouveauRdv.Image = My.Resources.resImages.creer
        pop_ts_ModifierRdv.Image = My.Resources.resImages.modifier
        pop_ts_SupprimerRdv.Image = My.Resources.resImages.supprimer
        'tache
        pop_ts_NouveauTache.Image = My.Resources.resImages.creer
        pop_ts_ModifierTache.Image = My.Resources.resImages.modifier
        pop_ts_SupprimerTache.Image = My.Resources.resImages.supprimer
        'memo
        pop_ts_nouveauMemo.Image = My.Resources.resImages.creer
        pop_ts_ModifierMemo.Image = My.Resources.resImages.modifier
        pop_ts_SupprimerMemo.Image = My.Resources.resImages.supprimer
        'concurrents
        pop_ts_NouveauConcurrent.Image = My.Resources.resImages.creer
        pop_ts_ModifierConcurrent.Image = My.Resources.resImages.modifier
        pop_ts_SupprimerConcurrent.Image = My.Resources.resImages.supprimer
        'partenaires
        pop_ts_NouveauPartenaire.Image = My.Resources.resImages.creer
        pop_ts_ModifierPartenaire.Image = My.Resources.resImages.modifier
        pop_ts_SupprimerPartenaire.Image = My.Resources.resImages.supprimer
    End Sub

    ''' <summary>
    ''' Every list button and tab menu is forced visible, whatever the user's rights.
    ''' </summary>
    Private Sub Formulaire_Init_Droits()
        ts_btn_ListeConcurrents.Visible = True
        mnu_AllerConcurrents.Visible = True
        ts_btn_ListePartenaires.Visible = True
        mnu_AllerPartenaires.Visible = True
        ts_btn_ListeRdv.Visible = True
        mnut_Rdv.Visible = True
        ts_btn_ListeTache.Visible = True
        mnut_Taches.Visible = True

    End Sub

#End Region

    ''' <summary>
    ''' Enables or disables controls from _ModeSaisie and the record's annule flag. For example, in
    ''' SAISIE with annule True, Save and Delete are disabled, Reactivate follows the MODIF
    ''' privilege, and the general, notes, product and stage areas are disabled. In NOUVEAU, notes,
    ''' products, stages and the list buttons are disabled, because l_objetEtapevente stays False.
    ''' </summary>
    Private Sub Formulaire_Agencer()
        Dim l_Annule As Boolean = row_DetailOpport.annule
        ' True only in SAISIE. In NOUVEAU and VISUALISATION every New/Delete child action below is
        ' disabled and the modify items switch to their consult wording.
        Dim l_EnSaisie As Boolean = (_ModeSaisie = eModeSaisie.SAISIE)
        Dim l_objetEtapevente As Boolean
        'gestion des boutons
        If _ModeSaisie = eModeSaisie.NOUVEAU Then 'ajout
            l_objetEtapevente = False
            mnu_Enregistrer.Enabled = True
            mnu_Supprimer.Enabled = False
            mnu_Reactiver.Enabled = False
            lbl_ts_Annule.Visible = False
            ong_General.Enabled = True
            ong_Notes.Enabled = False
            ts_Produit.Enabled = False
            ts_EtapeVente.Enabled = False
            txt_Etat_Opport.RbtnEnabled = True

            btn_ts_Outils_Rdv_Nouveau_Rapide.Enabled = False
            btn_ts_Outils_Tache_Nouveau_Rapide.Enabled = False

        ElseIf _ModeSaisie = eModeSaisie.SAISIE Then 'modif
            l_objetEtapevente = True
            mnu_Enregistrer.Enabled = Not l_Annule
            mnu_Supprimer.Enabled = Not l_Annule
            ' And does not short-circuit, so the privilege is read even when the record is not
            ' annulled.
            mnu_Reactiver.Enabled = l_Annule And _oBag.UserInfo.Privilege.Get(ePrivilege.MODIF)
            lbl_ts_Annule.Visible = l_Annule

            ong_General.Enabled = Not l_Annule
            ong_Notes.Enabled = Not l_Annule
            ts_Produit.Enabled = Not l_Annule
            ts_EtapeVente.Enabled = Not l_Annule
            txt_Etat_Opport.RbtnEnabled = Not l_Annule

            btn_ts_Outils_Rdv_Nouveau_Rapide.Enabled = Not l_Annule
            btn_ts_Outils_Tache_Nouveau_Rapide.Enabled = Not l_Annule

        Else 'Visu
            l_objetEtapevente = True
            mnu_Enregistrer.Enabled = False
            mnu_Supprimer.Enabled = False
            mnu_Reactiver.Enabled = False
            lbl_ts_Annule.Visible = l_Annule

            ong_General.Enabled = Not l_Annule
            ong_Notes.Enabled = Not l_Annule
            ts_Produit.Enabled = False
            ts_EtapeVente.Enabled = False
            txt_Etat_Opport.RbtnEnabled = False
            btn_ts_Outils_Rdv_Nouveau_Rapide.Enabled = False
            btn_ts_Outils_Tache_Nouveau_Rapide.Enabled = False
        End If

        'Activation des sous menus
        '-------------------------------------------------------------------------------

        ts_btn_ListeContact.Enabled = l_objetEtapevente
        ts_btn_ListePartenaires.Enabled = l_objetEtapevente
        ts_btn_ListeConcurrents.Enabled = l_objetEtapevente
        ts_btn_ListeRdv.Enabled = l_objetEtapevente
        ts_btn_ListeTache.Enabled = l_objetEtapevente

        ' Derived from mnu_Enregistrer after the mode block, so the save-and-new and
        ' save-and-close items and the toolbar buttons always match the main Save item.
        mnu_Enregistrer_Nouveau.Enabled = mnu_Enregistrer.Enabled
        mnu_Enregistrer_Fermer.Enabled = mnu_Enregistrer.Enabled
        btn_ts_Outils_Enregistrer.Enabled = mnu_Enregistrer.Enabled
        btn_ts_Outils_Enregistrer_Nouveau.Enabled = mnu_Enregistrer_Nouveau.Enabled
        btn_ts_Outils_Enregistrer_Fermer.Enabled = mnu_Enregistrer_Fermer.Enabled

        btn_ts_Outils_Supprimer.Enabled = mnu_Supprimer.Enabled
        ong_Detail.Enabled = ong_General.Enabled
        mnut_Memo.Enabled = ong_Notes.Enabled

        ' Metadata controls generated into ong_General follow the same enabled state as the tab
        ' itself.
        _WinMeta.Enable_Controls(ong_General.Enabled)

        mnut_ProduitService.Enabled = ts_Produit.Enabled
        pop_ts_NouveauProduitService.Enabled = ts_Produit.Enabled
        pop_ts_ModifierProduitService.Enabled = ts_Produit.Enabled
        pop_ts_SupprimerProduitService.Enabled = ts_Produit.Enabled

        mnut_Etape.Enabled = ts_EtapeVente.Enabled
        pop_ts_ModifierEtape.Enabled = ts_EtapeVente.Enabled
        pop_ts_SupprimerEtape.Enabled = ts_EtapeVente.Enabled
        pop_ts_EtapeCourante.Enabled = ts_EtapeVente.Enabled

        ' Applies in every mode: an annulled record disables all list tabs and their menus, even
        ' in read-only visualisation.
        ong_ListeConcurrents.Enabled = Not l_Annule
        ong_ListeContacts.Enabled = Not l_Annule
        ong_ListePartenaires.Enabled = Not l_Annule
        ong_ListeRdv.Enabled = Not l_Annule
        ong_ListeTaches.Enabled = Not l_Annule

        mnut_Concurrents.Enabled = Not l_Annule
        mnut_Contacts.Enabled = Not l_Annule
        mnut_Partenaires.Enabled = Not l_Annule
        mnut_Rdv.Enabled = Not l_Annule
        mnut_Taches.Enabled = Not l_Annule

        mnu_NouveauContact.Enabled = l_EnSaisie
        pop_ts_NouveauContact.Enabled = l_EnSaisie
        btn_ts_Contact_Nouveau.Enabled = l_EnSaisie

        ' IIf evaluates both GetText calls every time, then keeps one. The chosen text is copied
        ' to the popup item and the toolbar tooltip so all three stay in step.
        mnu_ModifierContact.Text = IIf(l_EnSaisie, _oLocal.GetText(Asy.IdRes, "_#0265", "Modifier un contact"), _
                                                   _oLocal.GetText(Asy.IdRes, "_#0266", "Consulter un contact"))

        pop_ts_ModifierContact.Text = mnu_ModifierContact.Text
        btn_ts_Contact_Modifier.ToolTipText = mnu_ModifierContact.Text

        mnu_SupprimerContact.Enabled = l_EnSaisie
        pop_ts_SupprimerContact.Enabled = l_EnSaisie
        btn_ts_Contact_Supprimer.Enabled = l_EnSaisie

        mnu_NouveauConcurrent.Enabled = l_EnSaisie
        pop_ts_NouveauConcurrent.Enabled = l_EnSaisie
        btn_ts_Concurrent_Nouveau.Enabled = l_EnSaisie

        mnu_ModifierConcurrent.Text = IIf(l_EnSaisie, _oLocal.GetText(Asy.IdRes, "_#0356", "Modifier un concurrent"), _
                                                      _oLocal.GetText(Asy.IdRes, "_#0357", "Consulter un concurrent"))

        pop_ts_ModifierConcurrent.Text = mnu_ModifierConcurrent.Text
        btn_ts_Concurrent_Modifier.ToolTipText = mnu_ModifierConcurrent.Text

        mnu_SupprimerConcurrent.Enabled = l_EnSaisie
        pop_ts_SupprimerConcurrent.Enabled = l_EnSaisie
        btn_ts_Concurrent_Supprimer.Enabled = l_EnSaisie

        mnu_NouveauPartenaire.Enabled = l_EnSaisie
        pop_ts_NouveauPartenaire.Enabled = l_EnSaisie
        btn_ts_Partenaire_Nouveau.Enabled = l_EnSaisie

        mnu_ModifierPartenaire.Text = IIf(l_EnSaisie, _oLocal.GetText(Asy.IdRes, "_#0358", "Modifier un partenaire"), _
                                                      _oLocal.GetText(Asy.IdRes, "_#0359", "Consulter un partenaire"))

        pop_ts_ModifierPartenaire.Text = mnu_ModifierPartenaire.Text
        btn_ts_Partenaire_Modifier.ToolTipText = mnu_ModifierPartenaire.Text

        mnu_SupprimerPartenaire.Enabled = l_EnSaisie
        pop_ts_SupprimerPartenaire.Enabled = l_EnSaisie
        btn_ts_Partenaire_Supprimer.Enabled = l_EnSaisie

        mnu_NouveauMemo.Enabled = l_EnSaisie
        pop_ts_nouveauMemo.Enabled = l_EnSaisie
        btn_ts_Memo_Nouveau.Enabled = l_EnSaisie

        mnu_ModifierMemo.Text = IIf(l_EnSaisie, _oLocal.GetText(Asy.IdRes, "_#0267", "Modifier une note"), _
                                                _oLocal.GetText(Asy.IdRes, "_#0268", "Consulter une note"))
        pop_ts_ModifierMemo.Text = mnu_ModifierMemo.Text
        btn_ts_Memo_Modifier.ToolTipText = mnu_ModifierMemo.Text

        mnu_SupprimerMemo.Enabled = l_EnSaisie
        pop_ts_SupprimerMemo.Enabled = l_EnSaisie
        btn_ts_Memo_Supprimer.Enabled = l_EnSaisie

        mnu_NouveauRdv.Enabled = l_EnSaisie
        pop_ts_NouveauRdv.Enabled = l_EnSaisie
        btn_ts_Rdv_Nouveau.Enabled = l_EnSaisie

        mnu_ModifierRdv.Text = IIf(l_EnSaisie, _oLocal.GetText(Asy.IdRes, "_#0346", "Modifier un rendez-vous"), _
                                               _oLocal.GetText(Asy.IdRes, "_#0347", "Consulter un rendez-vous"))

        pop_ts_ModifierRdv.Text = mnu_ModifierRdv.Text
        btn_ts_Rdv_Modifier.ToolTipText = mnu_ModifierRdv.Text

        mnu_SupprimerRdv.Enabled = l_EnSaisie
        pop_ts_SupprimerRdv.Enabled = l_EnSaisie
        btn_ts_Rdv_Supprimer.Enabled = l_EnSaisie

        mnu_NouveauTache.Enabled = l_EnSaisie
        pop_ts_NouveauTache.Enabled = l_EnSaisie
        btn_ts_Tache_Nouveau.Enabled = l_EnSaisie

        mnu_ModifierTache.Text = IIf(l_EnSaisie, _oLocal.GetText(Asy.IdRes, "_#2112", "Modifier une tâche"), _
                                               _oLocal.GetText(Asy.IdRes, "_#2113", "Consulter une tâche"))

        pop_ts_ModifierTache.Text = mnu_ModifierTache.Text
        btn_ts_Tache_Modifier.ToolTipText = mnu_ModifierTache.Text

        mnu_SupprimerTache.Enabled = l_EnSaisie
        pop_ts_SupprimerTache.Enabled = l_EnSaisie
        btn_ts_Tache_Supprimer.Enabled = l_EnSaisie
    End Sub

    ''' <summary>
    ''' Rebuilds the button image list from the resImages resource base name. After Clear() the list
    ''' holds exactly one image, flecheEtape, at index 0.
    ''' </summary>
    Private Sub Formulaire_Charger_Images()
        Dim l_rm As Resources.ResourceManager
        Dim l_imageList As System.Windows.Forms.ImageList.ImageCollection

        l_rm = New Resources.ResourceManager("ReflexClient.WinForm.resImages", Me.GetType().Assembly)

        ' Images are fixed at 16 by 16 pixels.
        ima_Boutons.ImageSize = New Size(16, 16)


        l_imageList = ima_Boutons.Images
        l_imageList.Clear()
        'Ajout des images pour le volet "Etape en cours"
        l_imageList.Add(l_rm.GetObject("flecheEtape"))

    End Sub

    ''' <summary>
    ''' Switches the form to p_Mode and loads or initialises the record. If an edit or new entry is
    ''' in progress, focus is moved within the form and the entry is saved first. A failed save
    ''' returns False and leaves the form unchanged. Otherwise the result is that of the initialise
    ''' or load call, and the steps after it run whatever that result is.
    ''' </summary>
    Public Function Formulaire_Configurer(p_Mode As eModeSaisie) As Boolean
        Dim l_Initialisation As Boolean

        'garde-fou
        '-------------------------------------------------------------------------------
        If _ModeSaisie = eModeSaisie.SAISIE Or _ModeSaisie = eModeSaisie.NOUVEAU Then
            Me.Select(True, True)

            If Not Opport_Saisie_Enregistrer(True) Then Return False
        End If

        ' Reset on every call and set only for NOUVEAU. For example, with _Id_Societe_Forcee = 12,
        ' NOUVEAU sets _FormulaireSocieteForcee to True, while SAISIE with the same id leaves it
        ' False.
        _FormulaireSocieteForcee = False
        _FormulaireContactForce = False

        If p_Mode = eModeSaisie.NOUVEAU Then
            If _Id_Societe_Forcee > 0 Then 'si la Opportunité vient de la création de la société ou du contact
                _FormulaireSocieteForcee = True
            End If

            If _Id_Contact_Force > 0 Then
                _FormulaireContactForce = True
            End If
        End If

        'chargement du dataset de la liste des utilisateurs (combo des droits)
        _App_User = New claAppUser(_oBag)

        ' The user list is rebuilt from scratch on each configuration, so changes to users are
        ' picked up when the next record is opened.
        ds_ListeUser = New dsUser1
        _App_User.Fill_Liste_User(ds_ListeUser)

        Contact_Plug_Liste()

        ' NOUVEAU initialises a blank entry. Any other mode loads the current record and then
        ' refreshes the general display.
        If p_Mode = eModeSaisie.NOUVEAU Then
            l_Initialisation = Opport_Saisie_Initialiser()
        Else
            l_Initialisation = Opport_Saisie_Charger(False)

            ChangementAffichage_general()

        End If
        ' The saved split position is applied only when the window is not minimised.
        If Not Me.WindowState = FormWindowState.Minimized Then
            Split_Memo.SplitPosition = _oUser.App_Notes_SplitPosition
        End If

        ' Repeated after Contact_Plug_Liste so _WinMemo holds whatever ds_ListeContact refers to
        ' now. A reference copied earlier does not follow a later reassignment of the field.
        _WinMemo.ds_ListeContact = ds_ListeContact ' Pour pouvoir rafraichir le mémo avec le bon nom de contact

        'initialisation des filtres
        cbo_RdvOrganisateur.SelectedIndex = 0
        ' These filter combos are reset to their first entry on every configuration. Setting
        ' SelectedIndex to 0 on an empty ComboBox throws, so each combo must already have items by
        ' this point.
        cbo_RdvFamRdv.SelectedIndex = 0

        cbo_TacheProprietaire.SelectedIndex = 0
        cbo_TacheTypeTache.SelectedIndex = 0

        Return l_Initialisation
    End Function

    ''' <summary>
    ''' Binds each editor to a column of crmd_opport_info in ds_DetailOpport using "table.column"
    ''' paths. The two text lengths come from the dataset's column definitions, so a schema change
    ''' carries through to the editors.
    ''' </summary>
    Private Sub Formulaire_Plug_Champs()
        cbo_Fam_Opport.BindData(ds_DetailOpport, "crmd_opport_info.id_fam_opport")
        txt_Objet.BindData(ds_DetailOpport, "crmd_opport_info.objet")
        cbo_Priorite.BindData(ds_DetailOpport, "crmd_opport_info.id_priorite")
        cbo_scenario_vente.BindData(ds_DetailOpport, "crmd_opport_info.id_scenario_vente")
        dat_date_creation.BindData(ds_DetailOpport, "crmd_opport_info.date_creation")
        dat_date_modif.BindData(ds_DetailOpport, "crmd_opport_info.date_modif")

        cbo_origine.BindData(ds_DetailOpport, "crmd_opport_info.id_origine")
        txt_Memo_origine.BindData(ds_DetailOpport, "crmd_opport_info.memo_origine")

        txt_Objet.MaxLength = ds_DetailOpport.crmd_opport_info.objetColumn.MaxLength
        txt_Memo_origine.MaxLength = ds_DetailOpport.crmd_opport_info.memo_origineColumn.MaxLength

        ' All four label fields share the single _ToolTip configured in Formulaire_Initialiser, so
        ' its delay settings apply to every one of them.
        txt_Lib_Groupe.ToolTip = _ToolTip
        txt_Lib_Societe.ToolTip = _ToolTip

        txt_Lib_Etablis.ToolTip = _ToolTip
        txt_Lib_Contact.ToolTip = _ToolTip

    End Sub

#End Region


End Class
