' Menu, toolbar and field-button handlers for the opportunity detail form, most of them thin
' wrappers around shared routines. The ChangementAffichage routines rebuild the tab control for
' one view at a time. They keep _EcranCourant, the Aller menu checks, the toolbar toggles and the
' contextual menus in step, and Impression_Init reads _EcranCourant to set up printing.
' Linked-record fields either open a detail form or a modal picker. A detail form is reached
' through its DefInstance after a plug routine has created and fed it; a picker's choice is
' written into row_DetailOpport. Toolbar save, delete and navigation buttons move focus first, so
' the control being edited loses focus before the action runs.
Imports System.Windows.Forms
Imports CalreVo.Controls

Partial Public Class frmDetailOpport
  Inherits System.Windows.Forms.Form

  '************************************************************************************************************
  '*********          P L U G   F O R M U L A I R E S   A S S O C I E S                              **********
  '************************************************************************************************************

  '************************************************************************************************************
  '*********                                   G R O U P E                                            *********
  '************************************************************************************************************
  Public Sub Groupe_plug_formulaire_detail()
    ' Creates and initialises the group detail form only when no instance exists; later calls
    ' reuse it. The assignments below read DefInstance with no further check, so they rely on the
    ' new form becoming DefInstance during this block. The company and contact tables are handed
    ' over on every call, not only at creation, so the shared form always holds this form's
    ' current ds_ListeSociete and ds_ListeContact.
    If frmDetailGroupe.DefInstance Is Nothing Then
      Dim p_Form As New WinForm.frmDetailGroupe
      p_Form.Formulaire_Initialiser(_oBag, _oUser, _oBaseCliente)
    End If
    ' Passage des tables modifiables
    frmDetailGroupe.DefInstance.ds_ListeSociete = ds_ListeSociete
    frmDetailGroupe.DefInstance.ds_ListeContact = ds_ListeContact
  End Sub


  ''' <summary>
  ''' A minimised instance is only restored, while any other is shown; BringToFront then raises it
  ''' in both cases. Must follow Groupe_plug_formulaire_detail, since DefInstance is read without a
  ''' Nothing check.
  ''' </summary>
  Public Sub Groupe_show_formulaire_detail()
    If WinForm.frmDetailGroupe.DefInstance.WindowState = FormWindowState.Minimized Then
      WinForm.frmDetailGroupe.DefInstance.WindowState = FormWindowState.Normal
    Else
      WinForm.frmDetailGroupe.DefInstance.Show()
    End If

    WinForm.frmDetailGroupe.DefInstance.BringToFront()
  End Sub

  '************************************************************************************************************
  '*********                                    S O C I E T E S                                       *********
  '************************************************************************************************************
  Public Sub Societe_plug_formulaire_detail()
    ' Same pattern as the group plug: create once, then hand over the same company and contact
    ' tables on each call.
    If frmDetailSociete.DefInstance Is Nothing Then
      Dim p_Form As New WinForm.frmDetailSociete
      p_Form.Formulaire_Initialiser(_oBag, _oUser, _oBaseCliente)
    End If
    ' Passage des tables modifiables
    frmDetailSociete.DefInstance.ds_ListeSociete = ds_ListeSociete
    frmDetailSociete.DefInstance.ds_ListeContact = ds_ListeContact
  End Sub
  ''' <summary>
  ''' Restores a minimised company form or shows it, then brings it forward; DefInstance must
  ''' already exist.
  ''' </summary>
  Public Sub Societe_show_formulaire_detail()
    If WinForm.frmDetailSociete.DefInstance.WindowState = FormWindowState.Minimized Then
      WinForm.frmDetailSociete.DefInstance.WindowState = FormWindowState.Normal
    Else
      WinForm.frmDetailSociete.DefInstance.Show()
    End If
    WinForm.frmDetailSociete.DefInstance.BringToFront()
  End Sub

  '############################################################################################################
  '#########                                                                                          #########
  '#########                           E D I T I O N                                            #########
  '#########                                                                                          #########
  '############################################################################################################
  '------------------------------------------------------------------------------------------------------------
  '                  Edit : Couper
  '------------------------------------------------------------------------------------------------------------
  Private Sub Edition_Couper()
    ' Cut, like the Copy, Paste and Select All routines below, acts on the focused control only
    ' when it is a VSTextBox or a plain TextBox; with any other control focused the command does
    ' nothing.
    If TypeOf ActiveControl Is VSTextBox Then
      CType(ActiveControl, VSTextBox).Cut()
    Else
      If TypeOf ActiveControl Is TextBox Then
        CType(ActiveControl, TextBox).Cut()
      End If
    End If
  End Sub
  '------------------------------------------------------------------------------------------------------------
  '                   Edit : Copier
  '------------------------------------------------------------------------------------------------------------
  Private Sub Edition_Copier()
    If TypeOf ActiveControl Is VSTextBox Then
      CType(ActiveControl, VSTextBox).Copy()
    Else
      If TypeOf ActiveControl Is TextBox Then
        CType(ActiveControl, TextBox).Copy()
      End If
    End If
  End Sub
  '------------------------------------------------------------------------------------------------------------
  '                    Edit : Coller
  '------------------------------------------------------------------------------------------------------------
  Private Sub Edition_Coller()
    If TypeOf ActiveControl Is VSTextBox Then
      CType(ActiveControl, VSTextBox).Paste()
    Else
      If TypeOf ActiveControl Is TextBox Then
        CType(ActiveControl, TextBox).Paste()
      End If
    End If
  End Sub
  '------------------------------------------------------------------------------------------------------------
  '                    Edit : SelectAll
  '------------------------------------------------------------------------------------------------------------
  Private Sub Edition_SelectionnerTout()
    If TypeOf ActiveControl Is VSTextBox Then
      CType(ActiveControl, VSTextBox).SelectAll()
    Else
      If TypeOf ActiveControl Is TextBox Then
        CType(ActiveControl, TextBox).SelectAll()
      End If
    End If
  End Sub

  ''' <summary>
  ''' Picks the default country used to set up phone fields, in this order. First comes the
  ''' establishment's country when an establishment is set (id &gt; 0), then the company's from
  ''' ds_ListeSociete. Last is the server preference, used when the result is still null, empty or
  ''' blank. For example, with id_etablissement = 0 only the company lookup runs. With an
  ''' establishment whose code comes back empty, the company code is tried next.
  ''' </summary>
  Private Sub Champs_Parametrer_Telephone()

    If row_DetailOpport.id_etablissement > 0 Then
      _Cod_Pays_Defaut = _App_Etablis.Get_Cod_Pays(row_DetailOpport.id_etablissement)
      If _Cod_Pays_Defaut.Length = 0 Then _Cod_Pays_Defaut = _App_Societe.Get_Cod_Pays(ds_ListeSociete, row_DetailOpport.id_societe)
    Else
      _Cod_Pays_Defaut = _App_Societe.Get_Cod_Pays(ds_ListeSociete, row_DetailOpport.id_societe)
    End If

    If String.IsNullOrWhiteSpace(_Cod_Pays_Defaut) Then _Cod_Pays_Defaut = [Global].g_AppLayer.Pref_Serveur.Pays_Defaut

    _WinMeta.Parametrer_Pays_Telephone(_Cod_Pays_Defaut)

  End Sub

  ''' <summary>
  ''' Resets every view indicator: unchecks the four Aller menu items and the six toolbar buttons,
  ''' and hides the eight contextual menus. Each view switch calls it after rebuilding the tabs,
  ''' then turns on just its own items.
  ''' </summary>
  Private Sub ChangementAffichage_Init()

    mnu_AllerGeneral.Checked = False
    mnu_AllerContacts.Checked = False
    mnu_AllerPartenaires.Checked = False
    mnu_AllerConcurrents.Checked = False

    ts_btn_General.Checked = False
    ts_btn_ListeContact.Checked = False
    ts_btn_ListePartenaires.Checked = False
    ts_btn_ListeConcurrents.Checked = False
    ts_btn_ListeRdv.Checked = False
    ts_btn_ListeTache.Checked = False

    mnut_ProduitService.Visible = False
    mnut_Etape.Visible = False
    mnut_Contacts.Visible = False
    mnut_Rdv.Visible = False
    mnut_Taches.Visible = False
    mnut_Partenaires.Visible = False
    mnut_Concurrents.Visible = False
    mnut_Memo.Visible = False

  End Sub

  ''' <summary>
  ''' Shows the general view with these tabs in order: general, detail, each page from
  ''' _WinMeta.Onglets, then notes. If General is already current, only the tab selection is
  ''' restored. _EcranCourant is set to AUCUN during the rebuild, and every switch routine does
  ''' nothing when it finds AUCUN. So any switch triggered by events fired while the tabs are
  ''' cleared and re-added is ignored. The same guard means no switch can happen while the screen is
  ''' AUCUN, so the state must start as some other value.
  ''' </summary>
  Private Sub ChangementAffichage_general()

    If _EcranCourant = eEcran.GENERAL Then
      ongr_Opport.SelectedTab = ong_General
    Else
      If _EcranCourant <> eEcran.AUCUN Then

        _EcranCourant = eEcran.AUCUN

        With ongr_Opport
          ' SuspendLayout and ResumeLayout bracket the clear and re-add so the tab control lays
          ' itself out once, at the end, instead of after each page change.
          .SuspendLayout()
          .TabPages.Clear()
          .TabPages.Add(ong_General)
          .TabPages.Add(ong_Detail)
          For Each l_page As TabPage In _WinMeta.Onglets
            .TabPages.Add(l_page)
          Next
          .TabPages.Add(ong_Notes)
          .SelectedTab = ong_General
          .ResumeLayout()
        End With

        ChangementAffichage_Init()

        ' The product/service, step and memo menus belong to this view only; the creation view
        ' leaves them hidden.
        mnu_AllerGeneral.Checked = True
        mnut_ProduitService.Visible = True
        mnut_Etape.Visible = True
        mnut_Memo.Visible = True
        ts_btn_General.Checked = True
        _EcranCourant = eEcran.GENERAL

        Formulaire_Rafraichir_Bar_Statut()

      End If
    End If
  End Sub

  ''' <summary>
  ''' Creation view: the same tabs as the general view minus the notes page. Only the General menu
  ''' item and toolbar button are marked, and no contextual menu is shown. Unlike the general view,
  ''' calling it while already in CREATION does nothing, not even reselecting the first tab.
  ''' </summary>
  Private Sub ChangementAffichage_Creation()

    If _EcranCourant <> eEcran.CREATION _
    And _EcranCourant <> eEcran.AUCUN Then

      _EcranCourant = eEcran.AUCUN

      With ongr_Opport
        .SuspendLayout()
        .TabPages.Clear()
        .TabPages.Add(ong_General)
        .TabPages.Add(ong_Detail)
        For Each l_page As TabPage In _WinMeta.Onglets
          .TabPages.Add(l_page)
        Next
        .SelectedTab = ong_General
        .ResumeLayout()
      End With

      ChangementAffichage_Init()

      mnu_AllerGeneral.Checked = True
      ts_btn_General.Checked = True
      _EcranCourant = eEcran.CREATION
      Formulaire_Rafraichir_Bar_Statut()

    End If

  End Sub

  ''' <summary>
  ''' Contacts view: the tab control holds only the contact list page. The matching menu item,
  ''' toolbar button and contact menu are turned on, and row 0 of the grid is selected. It uses the
  ''' same AUCUN guard as the general view to ignore re-entrant calls.
  ''' </summary>
  Private Sub ChangementAffichage_Contacts()

    If _EcranCourant <> eEcran.CONTACTS _
    And _EcranCourant <> eEcran.AUCUN Then

      _EcranCourant = eEcran.AUCUN

      With ongr_Opport
        .SuspendLayout()
        .TabPages.Clear()
        .TabPages.Add(ong_ListeContacts)
        .SelectedTab = ong_ListeContacts
        .ResumeLayout()
      End With

      ChangementAffichage_Init()

      mnu_AllerContacts.Checked = True
      mnut_Contacts.Visible = True
      ts_btn_ListeContact.Checked = True
      gri_ListeContact.Select(0)
      _EcranCourant = eEcran.CONTACTS
      Formulaire_Rafraichir_Bar_Statut()

    End If

  End Sub

  ''' <summary>
  ''' Appointments view, built like the contacts view. Only the toolbar button and the appointment
  ''' menu are marked here; none of the four Aller menu items is checked.
  ''' </summary>
  Private Sub ChangementAffichage_Rdv()

    If _EcranCourant <> eEcran.RDV _
    And _EcranCourant <> eEcran.AUCUN Then

      _EcranCourant = eEcran.AUCUN

      With ongr_Opport
        .SuspendLayout()
        .TabPages.Clear()
        .TabPages.Add(ong_ListeRdv)
        .SelectedTab = ong_ListeRdv
        .ResumeLayout()
      End With

      ChangementAffichage_Init()

      mnut_Rdv.Visible = True
      ts_btn_ListeRdv.Checked = True
      gri_ListeRdv.Select(0)
      _EcranCourant = eEcran.RDV
      Formulaire_Rafraichir_Bar_Statut()

    End If
  End Sub

  ''' <summary>
  ''' Tasks view, built the same way: a single task-list page, the toolbar button and task menu
  ''' turned on, and the first grid row selected.
  ''' </summary>
  Private Sub ChangementAffichage_Taches()

    If _EcranCourant <> eEcran.TACHES _
    And _EcranCourant <> eEcran.AUCUN Then

      _EcranCourant = eEcran.AUCUN

      With ongr_Opport
        .SuspendLayout()
        .TabPages.Clear()
        .TabPages.Add(ong_ListeTaches)
        .SelectedTab = ong_ListeTaches
        .ResumeLayout()
      End With

      ChangementAffichage_Init()

      mnut_Taches.Visible = True
      ts_btn_ListeTache.Checked = True
      gri_ListeTache.Select(0)
      _EcranCourant = eEcran.TACHES
      Formulaire_Rafraichir_Bar_Statut()

    End If
  End Sub

  ''' <summary>
  ''' Partners view: a single partner-list page, with the Aller Partenaires item, toolbar button and
  ''' partner menu turned on and the first row of gri_ListeOpportPart selected.
  ''' </summary>
  Private Sub ChangementAffichage_Partenaires()

    If _EcranCourant <> eEcran.PARTENAIRES _
    And _EcranCourant <> eEcran.AUCUN Then

      _EcranCourant = eEcran.AUCUN

      With ongr_Opport
        .SuspendLayout()
        .TabPages.Clear()
        .TabPages.Add(ong_ListePartenaires)
        .SelectedTab = ong_ListePartenaires
        .ResumeLayout()
      End With

      ChangementAffichage_Init()

      mnu_AllerPartenaires.Checked = True
      mnut_Partenaires.Visible = True
      ts_btn_ListePartenaires.Checked = True
      gri_ListeOpportPart.Select(0)
      _EcranCourant = eEcran.PARTENAIRES

      Formulaire_Rafraichir_Bar_Statut()

    End If
  End Sub

  ''' <summary>
  ''' Competitors view, mirroring the partners view with gri_ListeOpportConc and the competitor
  ''' menu.
  ''' </summary>
  Private Sub ChangementAffichage_Concurrents()

    If _EcranCourant <> eEcran.CONCURRENTS _
    And _EcranCourant <> eEcran.AUCUN Then

      _EcranCourant = eEcran.AUCUN

      With ongr_Opport
        .SuspendLayout()
        .TabPages.Clear()
        .TabPages.Add(ong_ListeConcurrents)
        .SelectedTab = ong_ListeConcurrents
        .ResumeLayout()
      End With

      ChangementAffichage_Init()

      mnu_AllerConcurrents.Checked = True
      mnut_Concurrents.Visible = True
      ts_btn_ListeConcurrents.Checked = True
      gri_ListeOpportConc.Select(0)
      _EcranCourant = eEcran.CONCURRENTS

      Formulaire_Rafraichir_Bar_Statut()

    End If
  End Sub

  ''' <summary>
  ''' Each Basculer routine flips its flag and reapplies it through the matching Afficher routine,
  ''' so the menu check mark and the bar's visibility cannot drift apart. For example, with
  ''' _AfficherBarreOutlook True, one click leaves the flag, the check mark and
  ''' ts_bar_Outlook.Visible all False.
  ''' </summary>
  Private Sub Option_Basculer_BarreOutlook()

    _AfficherBarreOutlook = Not _AfficherBarreOutlook
    Option_Afficher_BarreOutlook()

  End Sub

  Private Sub Option_Basculer_BarreOutils()

    _AfficherBarreOutils = Not _AfficherBarreOutils
    Option_Afficher_BarreOutils()

  End Sub

  Private Sub Option_Basculer_BarreStatut()

    _AfficherBarreStatut = Not _AfficherBarreStatut
    Option_Afficher_BarreStatut()

  End Sub

  ''' <summary>
  ''' The Afficher routines only copy the stored flag to the menu check and the bar; they never
  ''' change the flag itself.
  ''' </summary>
  Private Sub Option_Afficher_BarreOutlook()

    mnu_BarreOutlook.Checked = _AfficherBarreOutlook
    ts_bar_Outlook.Visible = _AfficherBarreOutlook

  End Sub

  Private Sub Option_Afficher_BarreOutils()

    mnu_BarreOutils.Checked = _AfficherBarreOutils
    ts_Outils.Visible = _AfficherBarreOutils

  End Sub

  Private Sub Option_Afficher_BarreStatut()

    mnu_BarreStatut.Checked = _AfficherBarreStatut
    bar_Statut.Visible = _AfficherBarreStatut

  End Sub

  ''' <summary>
  ''' Applies all three stored bar flags at once, for use after the flags have been set without
  ''' going through a toggle.
  ''' </summary>
  Private Sub Option_Afficher()

    Option_Afficher_BarreOutlook()
    Option_Afficher_BarreOutils()
    Option_Afficher_BarreStatut()

  End Sub

  ''' <summary>
  ''' Opens the print settings only. Unlike preview and print, it skips Impression_Init, so it does
  ''' not depend on the current view.
  ''' </summary>
  Private Sub mnu_ConfigurerImpression_Click(sender As Object, e As EventArgs) Handles mnu_Configurer_Impression.Click
    _WinPrint.Configurer_Impression()
  End Sub

  ''' <summary>
  ''' Impression_Init must run first so the orientation, the adjustment option and the grid caption
  ''' match the current view before the preview opens.
  ''' </summary>
  Private Sub mnu_Apercu_Click(sender As Object, e As EventArgs) Handles mnu_Apercu.Click
    Impression_Init()
    _WinPrint.Ouvrir_Apercu()
  End Sub

  Private Sub mnu_Imprimer_Click(sender As Object, e As EventArgs) Handles mnu_Imprimer.Click
    Impression_Init()
    _WinPrint.Impression_Directe()
  End Sub

  ''' <summary>
  ''' The form is hidden rather than closed, and only when the save routine reports success; on
  ''' failure it stays open. This is the only caller in this code that passes True.
  ''' </summary>
  Private Sub mnu_Quitter_Click(sender As Object, e As EventArgs) Handles mnu_Quitter.Click
    If Opport_Saisie_Enregistrer(True) Then
      Hide()
    End If
  End Sub

  Private Sub mnu_BarreMenu_Click(sender As Object, e As EventArgs) Handles mnu_BarreOutlook.Click
    Option_Basculer_BarreOutlook()
  End Sub

  Private Sub mnu_BarreOutils_Click(sender As Object, e As EventArgs) Handles mnu_BarreOutils.Click
    Option_Basculer_BarreOutils()
  End Sub

  Private Sub mnu_BarreEtat_Click(sender As Object, e As EventArgs) Handles mnu_BarreStatut.Click
    Option_Basculer_BarreStatut()
  End Sub

  Private Sub mnu_AllerGeneral_Click(sender As Object, e As EventArgs) Handles mnu_AllerGeneral.Click
    ChangementAffichage_general()
  End Sub

  Private Sub mnu_AllerContacts_Click(sender As Object, e As EventArgs) Handles mnu_AllerContacts.Click
    ChangementAffichage_Contacts()
  End Sub

  Private Sub mnu_AllerActions_Click(sender As Object, e As EventArgs)
    ChangementAffichage_Rdv()
  End Sub

  Private Sub mnu_AllerPartenaires_Click(sender As Object, e As EventArgs) Handles mnu_AllerPartenaires.Click
    ChangementAffichage_Partenaires()
  End Sub

  Private Sub mnu_AllerConcurrents_Click(sender As Object, e As EventArgs) Handles mnu_AllerConcurrents.Click
    ChangementAffichage_Concurrents()
  End Sub

  Private Sub mnu_ElementPremier_Click(sender As Object, e As EventArgs) Handles mnu_Element_Premier.Click
    Navigation_First()
  End Sub

  Private Sub mnu_ElementPrecedent_Click(sender As Object, e As EventArgs) Handles mnu_Element_Precedent.Click
    Navigation_Previous()
  End Sub

  Private Sub mnu_ElementSuivant_Click(sender As Object, e As EventArgs) Handles mnu_Element_Suivant.Click
    Navigation_Next()
  End Sub

  Private Sub mnu_ElementDernier_Click(sender As Object, e As EventArgs) Handles mnu_Element_Dernier.Click
    Navigation_Last()
  End Sub

  ''' <summary>
  ''' The result is ignored, so the form stays open whether or not the save succeeds.
  ''' </summary>
  Private Sub mnu_Enregistrer_Click(sender As Object, e As EventArgs) Handles mnu_Enregistrer.Click
    Opport_Saisie_Enregistrer(False)
  End Sub

  ''' <summary>
  ''' Hides the form only after a successful save.
  ''' </summary>
  Private Sub mnu_Enregistrer_Fermer_Click(sender As Object, e As EventArgs) Handles mnu_Enregistrer_Fermer.Click
    If Opport_Saisie_Enregistrer(False) Then
      Hide()
    End If
  End Sub

  Private Sub mnu_Enregistrer_Nouveau_Click(sender As Object, e As EventArgs) Handles mnu_Enregistrer_Nouveau.Click
    Opport_Saisie_Enregistrer_Et_Nouveau()
  End Sub


  Private Sub mnu_Supprimer_Click(sender As Object, e As EventArgs) Handles mnu_Supprimer.Click
    Opport_Saisie_Supprimer()
  End Sub

  Private Sub mnu_Reactiver_Click(sender As Object, e As EventArgs) Handles mnu_Reactiver.Click
    Opport_Saisie_Reactiver()
  End Sub
  Private Sub mnu_Copier_Click(sender As Object, e As EventArgs) Handles mnu_Copier.Click
    Edition_Copier()
  End Sub

  Private Sub mnu_Couper_Click(sender As Object, e As EventArgs) Handles mnu_Couper.Click
    Edition_Couper()
  End Sub

  Private Sub mnu_Coller_Click(sender As Object, e As EventArgs) Handles mnu_Coller.Click
    Edition_Coller()
  End Sub

  Private Sub mnu_SelectionnerTout_Click(sender As Object, e As EventArgs) Handles mnu_SelectionnerTout.Click
    Edition_SelectionnerTout()
  End Sub

  Private Sub mnu_NouveauConcurrent_Click(sender As Object, e As EventArgs) Handles mnu_NouveauConcurrent.Click, pop_ts_NouveauConcurrent.Click
    Opport_conc_Nouveau()

  End Sub
  Private Sub mnu_Nouveaupartenaire_Click(sender As Object, e As EventArgs) Handles mnu_NouveauPartenaire.Click, pop_ts_NouveauPartenaire.Click
    Opport_part_Nouveau()
  End Sub

  Private Sub mnu_NouveauContact_Click(sender As Object, e As EventArgs) Handles mnu_NouveauContact.Click, pop_ts_NouveauContact.Click
  End Sub

  Private Sub mnu_NouveauProduitService_Click(sender As Object, e As EventArgs) Handles mnu_NouveauProduitService.Click, pop_ts_NouveauProduitService.Click
    Opport_Prod_Nouveau()
  End Sub

  Private Sub mnu_ModifierConcurrent_Click(sender As Object, e As EventArgs) Handles mnu_ModifierConcurrent.Click, pop_ts_ModifierConcurrent.Click
    Opport_conc_Modifier()
  End Sub

  Private Sub mnu_ModifierPart_Click(sender As Object, e As EventArgs) Handles mnu_ModifierPartenaire.Click, pop_ts_ModifierPartenaire.Click
    Opport_part_Modifier()
  End Sub

  Private Sub mnu_ModifierContact_Click(sender As Object, e As EventArgs) Handles mnu_ModifierContact.Click, pop_ts_ModifierContact.Click
  End Sub

  Private Sub mnu_ModifierProduitService_Click(sender As Object, e As EventArgs) Handles mnu_ModifierProduitService.Click, pop_ts_ModifierProduitService.Click
    Opport_Prod_Modifier()
  End Sub

  Private Sub mnu_ModifierEtape_Click(sender As Object, e As EventArgs) Handles mnu_ModifierEtape.Click, pop_ts_ModifierEtape.Click
    Opport_Etape_Modifier()
  End Sub

  Private Sub mnu_SupprimerConcurrent_Click(sender As Object, e As EventArgs) Handles mnu_SupprimerConcurrent.Click, pop_ts_SupprimerConcurrent.Click
    Opport_conc_Supprimer()
  End Sub

  Private Sub mnu_Supprimerpartenaire_Click(sender As Object, e As EventArgs) Handles mnu_SupprimerPartenaire.Click, pop_ts_SupprimerPartenaire.Click
    Opport_part_Supprimer()
  End Sub

  Private Sub mnu_SupprimerContact_Click(sender As Object, e As EventArgs) Handles mnu_SupprimerContact.Click, pop_ts_SupprimerContact.Click
  End Sub

  Private Sub mnu_SupprimerProduitService_Click(sender As Object, e As EventArgs) Handles mnu_SupprimerProduitService.Click, pop_ts_SupprimerProduitService.Click
    Opport_Prod_Supprimer()
  End Sub


  Private Sub mnu_SupprimerEtape_Click(sender As Object, e As EventArgs) Handles mnu_SupprimerEtape.Click, pop_ts_SupprimerEtape.Click
    Opport_Etape_Supprimer()
  End Sub
  Private Sub mnu_EtapeCourante_Click(sender As Object, e As EventArgs) Handles mnu_EtapeCourante.Click, pop_ts_EtapeCourante.Click
    Opport_Etape_Designer_Courante()
  End Sub

  Private Sub mnu_Nouveauaction_Click(sender As Object, e As EventArgs)

  End Sub

  Private Sub mnu_Modifieraction_Click(sender As Object, e As EventArgs)

  End Sub

  Private Sub mnu_Supprimeraction_Click(sender As Object, e As EventArgs)

  End Sub

  Private Sub mnu_Action_Priorite0_Click(sender As Object, e As EventArgs)

  End Sub

  Private Sub mnu_Action_Priorite1_Click(sender As Object, e As EventArgs)

  End Sub

  Private Sub mnu_Action_Priorite2_Click(sender As Object, e As EventArgs)

  End Sub

  Private Sub mnu_Action_Etat0_Click(sender As Object, e As EventArgs)

  End Sub

  Private Sub mnu_Action_Etat1_Click(sender As Object, e As EventArgs)

  End Sub

  Private Sub mnu_Action_Etat2_Click(sender As Object, e As EventArgs)

  End Sub

  Private Sub mnu_Action_Etat3_Click(sender As Object, e As EventArgs)

  End Sub

  Private Sub mnu_Action_Afaire_Click(sender As Object, e As EventArgs)

  End Sub

  Private Sub ts_btn_General_Click(sender As Object, e As EventArgs) Handles ts_btn_General.Click
    ChangementAffichage_general()
  End Sub

  Private Sub ts_btn_ListeContact_Click(sender As Object, e As EventArgs) Handles ts_btn_ListeContact.Click
    ChangementAffichage_Contacts()
  End Sub

  Private Sub ts_btn_ListeRdv_Click(sender As Object, e As EventArgs) Handles ts_btn_ListeRdv.Click
    ChangementAffichage_Rdv()
  End Sub

  Private Sub ts_btn_ListeTaches_Click(sender As Object, e As EventArgs) Handles ts_btn_ListeTache.Click
    ChangementAffichage_Taches()
  End Sub

  Private Sub ts_btn_ListePartenaires_Click(sender As Object, e As EventArgs) Handles ts_btn_ListePartenaires.Click
    ChangementAffichage_Partenaires()
  End Sub

  Private Sub ts_btn_ListeConcurrents_Click(sender As Object, e As EventArgs) Handles ts_btn_ListeConcurrents.Click
    ChangementAffichage_Concurrents()
  End Sub

  ''' <summary>
  ''' The toolbar save, delete and navigation buttons first call Me.Select(True, True) to move
  ''' focus. This makes the control being edited lose focus and raise its validation events before
  ''' the action runs. The menu equivalents above call the same routines directly.
  ''' </summary>
  Private Sub btn_ts_Outils_Enregistrer_Fermer_Click(sender As Object, e As EventArgs) Handles btn_ts_Outils_Enregistrer_Fermer.Click
    Me.Select(True, True)
    If Opport_Saisie_Enregistrer(False) Then
      Hide()
    End If

  End Sub

  Private Sub btn_ts_Outils_Enregistrer_Click(sender As Object, e As EventArgs) Handles btn_ts_Outils_Enregistrer.Click
    Me.Select(True, True)
    Opport_Saisie_Enregistrer(False)
  End Sub

  Private Sub btn_ts_Outils_Enregistrer_Nouveau_Click(sender As Object, e As EventArgs) Handles btn_ts_Outils_Enregistrer_Nouveau.Click
    Me.Select(True, True)
    Opport_Saisie_Enregistrer_Et_Nouveau()
  End Sub

  Private Sub btn_ts_Outils_Supprimer_Click(sender As Object, e As EventArgs) Handles btn_ts_Outils_Supprimer.Click
    Me.Select(True, True)
    Opport_Saisie_Supprimer()
  End Sub

  Private Sub btn_ts_Outils_Apercu_Click(sender As Object, e As EventArgs) Handles btn_ts_Outils_Apercu.Click
    Impression_Init()
    _WinPrint.Ouvrir_Apercu()
  End Sub

  Private Sub btn_ts_Outils_Imprimer_Click(sender As Object, e As EventArgs) Handles btn_ts_Outils_Imprimer.Click
    Impression_Init()
    _WinPrint.Impression_Directe()
  End Sub

  Private Sub btn_ts_Outils_Couper_Click(sender As Object, e As EventArgs) Handles btn_ts_Outils_Couper.Click
    Edition_Couper()
  End Sub

  Private Sub btn_ts_Outils_Copier_Click(sender As Object, e As EventArgs) Handles btn_ts_Outils_Copier.Click
    Edition_Copier()
  End Sub

  Private Sub btn_ts_Outils_Coller_Click(sender As Object, e As EventArgs) Handles btn_ts_Outils_Coller.Click
    Edition_Coller()
  End Sub

  Private Sub btn_ts_Outils_LivreBord_Precedent_Click(sender As Object, e As EventArgs) Handles btn_ts_Outils_LivreBord_Precedent.Click
    Me.Select(True, True)
    Navigation_LivreBord_Previous()
  End Sub

  Private Sub btn_ts_Outils_LivreBord_Suivant_Click(sender As Object, e As EventArgs) Handles btn_ts_Outils_LivreBord_Suivant.Click
    Me.Select(True, True)
    Navigation_LivreBord_Next()
  End Sub

  Private Sub btn_ts_Outils_Element_Premier_Click(sender As Object, e As EventArgs) Handles btn_ts_Outils_Element_Premier.Click
    Me.Select(True, True)
    Navigation_First()
  End Sub

  Private Sub btn_ts_Outils_Element_Precedent_Click(sender As Object, e As EventArgs) Handles btn_ts_Outils_Element_Precedent.Click
    Me.Select(True, True)
    Navigation_Previous()
  End Sub

  Private Sub btn_ts_Outils_Element_Suivant_Click(sender As Object, e As EventArgs) Handles btn_ts_Outils_Element_Suivant.Click
    Me.Select(True, True)
    Navigation_Next()
  End Sub

  Private Sub btn_ts_Outils_Element_Dernier_Click(sender As Object, e As EventArgs) Handles btn_ts_Outils_Element_Dernier.Click
    Me.Select(True, True)
    Navigation_Last()
  End Sub

  ''' <summary>
  ''' Stores the memo splitter position in the user settings only once the form is loaded. Splitter
  ''' moves made while the form is being built therefore do not overwrite the stored value.
  ''' </summary>
  Private Sub Split_Memo_SplitterMoved(sender As Object, e As SplitterEventArgs) Handles Split_Memo.SplitterMoved
    If _FormulaireCharge Then
      _oUser.App_Notes_SplitPosition = Split_Memo.SplitPosition
    End If
  End Sub

  Private Sub btn_ts_Outils_Rdv_Nouveau_Rapide_Click(sender As Object, e As EventArgs) Handles btn_ts_Outils_Rdv_Nouveau_Rapide.Click
    Rdv_Nouveau()
  End Sub

  Private Sub btn_ts_Outils_Tache_Nouveau_Rapide_Click(sender As Object, e As EventArgs) Handles btn_ts_Outils_Tache_Nouveau_Rapide.Click
    Tache_Nouveau()
  End Sub

  ''' <summary>
  ''' The left button opens the linked establishment in its detail form, but only after loading and
  ''' when an establishment is set. Navigation is reset and given just this one id, so the detail
  ''' form browses a single record. The form is shown only if Formulaire_Configurer succeeds in
  ''' Modification mode.
  ''' </summary>
  Private Sub txt_lib_Etablis_LeftButtonClick(sender As Object, e As EventArgs) Handles txt_Lib_Etablis.LeftButtonClick

    If _FormulaireCharge AndAlso row_DetailOpport.id_etablissement > 0 Then
      Etablis_plug_formulaire_detail()
      With WinForm.frmDetailEtablis.DefInstance
        ._oNavigation.Reset(0)
        ._oNavigation.Add(row_DetailOpport.id_etablissement)
        If .Formulaire_Configurer(eModeSaisie.Modification) Then
          Etablis_show_formulaire_detail()
        End If
      End With

    End If

  End Sub

  ''' <summary>
  ''' The right button opens a modal establishment picker limited to the opportunity's company. On
  ''' OK, the chosen id and label go into the row and the field, Formulaire_Verrouiller_Picker is
  ''' reapplied and focus moves on. On cancel nothing changes.
  ''' </summary>
  Private Sub txt_Lib_Etablis_RightButtonClick(sender As Object, e As EventArgs) Handles txt_Lib_Etablis.RightButtonClick

    If _FormulaireCharge Then

      Dim l_Frm As New frmPickerStandard
      l_Frm._Id_Societe = row_DetailOpport.id_societe
      l_Frm.Formulaire_Configurer(_oBag, eSchemaTable.Etabli)
      l_Frm.StartPosition = FormStartPosition.CenterParent
      If l_Frm.ShowDialog = DialogResult.OK Then
        row_DetailOpport.id_etablissement = l_Frm._Id_Choisi
        txt_Lib_Etablis.BoxText = l_Frm._Lib_Choisi
        Formulaire_Verrouiller_Picker()
        Me.Select(True, True)
      End If
      ' A form shown with ShowDialog is not disposed when it closes, so the picker is released
      ' here whatever the dialog result.
      l_Frm.Dispose()
      l_Frm = Nothing

    End If

  End Sub
  ''' <summary>
  ''' Same as the establishment link, for the contact; this detail form's Formulaire_Configurer
  ''' takes an extra False argument.
  ''' </summary>
  Private Sub txt_Lib_Contact_LeftButtonClick(sender As Object, e As EventArgs) Handles txt_Lib_Contact.LeftButtonClick
    If _FormulaireCharge AndAlso row_DetailOpport.id_contact > 0 Then
      Contact_plug_formulaire_detail()
      With WinForm.frmDetailContact.DefInstance
        ._oNavigation.Reset(0)
        ._oNavigation.Add(row_DetailOpport.id_contact)
        If .Formulaire_Configurer(eModeSaisie.Modification, False) Then
          Contact_show_formulaire_detail()
        End If
      End With

    End If
  End Sub

  ''' <summary>
  ''' Contact picker fed with this form's contact table and limited to the company. OK writes the id
  ''' and label back, then locks the pickers and moves focus.
  ''' </summary>
  Private Sub txt_Lib_Contact_RightButtonClick(sender As Object, e As EventArgs) Handles txt_Lib_Contact.RightButtonClick
    If _FormulaireCharge Then

      Dim l_Frm As New frmPickerContact
      l_Frm.ds_ListeContact = ds_ListeContact
      l_Frm._Id_Societe = row_DetailOpport.id_societe
      l_Frm.StartPosition = FormStartPosition.CenterParent
      l_Frm.Formulaire_Configurer()
      If l_Frm.ShowDialog = DialogResult.OK Then
        row_DetailOpport.id_contact = l_Frm._Id_Choisi
        txt_Lib_Contact.BoxText = l_Frm._Lib_Choisi
        Formulaire_Verrouiller_Picker()
        Me.Select(True, True)
      End If
      l_Frm.Dispose()
      l_Frm = Nothing

    End If
  End Sub

  ''' <summary>
  ''' Project picker, given the current project id as _Id_Choisi before configuring and with its
  ''' toolbar shown. On OK the id and label are taken as chosen. On cancel the label is read again
  ''' for the current id, and an empty label drops the project. For example, an id of 12 that no
  ''' longer gives a label becomes 0, and the field shows the label returned for id 0. Unlike the
  ''' other pickers, this one does not call Formulaire_Verrouiller_Picker.
  ''' </summary>
  Private Sub txt_Lib_Projet_RightButtonClick(sender As Object, e As EventArgs) Handles txt_Lib_Projet.RightButtonClick
    If _FormulaireCharge Then

      Dim l_Frm As New frmPickerStandard
      l_Frm._Id_Choisi = row_DetailOpport.id_projet
      l_Frm._BarreOutilsVisible = True
      l_Frm.Formulaire_Configurer(_oBag, eSchemaTable.Projet)
      l_Frm.StartPosition = FormStartPosition.CenterParent
      If l_Frm.ShowDialog = DialogResult.OK Then
        row_DetailOpport.id_projet = l_Frm._Id_Choisi
        txt_Lib_Projet.BoxText = l_Frm._Lib_Choisi
        Me.Select(True, True)
      Else
        txt_Lib_Projet.BoxText = _App_Projet.Get_Lib_Projet(row_DetailOpport.id_projet, True)
        If txt_Lib_Projet.BoxText.Length = 0 Then
          row_DetailOpport.id_projet = 0
          txt_Lib_Projet.BoxText = _App_Projet.Get_Lib_Projet(0, False)
        End If
      End If
      l_Frm.Dispose()
      l_Frm = Nothing

    End If
  End Sub

  ''' <summary>
  ''' Opens the company's group in the group detail form. The test here is Id_groupe &lt;&gt; 0, not
  ''' &gt; 0 as for the other links. The plug runs first so DefInstance exists, then navigation is
  ''' narrowed to that one group.
  ''' </summary>
  Private Sub txt_Lib_Groupe_LeftButtonClick(sender As Object, e As EventArgs) Handles txt_Lib_Groupe.LeftButtonClick

    If _FormulaireCharge AndAlso _ElementSociete.Id_groupe <> 0 Then
      Groupe_plug_formulaire_detail()
      With WinForm.frmDetailGroupe.DefInstance
        ._oNavigation.Reset(0)
        ._oNavigation.Add(_ElementSociete.Id_groupe)
        If .Formulaire_Configurer(eModeSaisie.Modification) Then
          Groupe_show_formulaire_detail()
        End If
      End With

    End If

  End Sub

  ''' <summary>
  ''' Opens the current-step dialog for this opportunity, passing the selected sales scenario label.
  ''' AndAlso means the dialog is shown only when Formulaire_Configurer succeeds. After OK the
  ''' current step is read back. When that works, the step fields and the step list are reloaded and
  ''' both opportunity lists are refreshed for this id. When it fails, the dialog is disposed and
  ''' the routine exits without refreshing.
  ''' </summary>
  Private Sub txt_etape_courante_LeftButtonClick(sender As Object, e As EventArgs) Handles txt_Etape_courante.LeftButtonClick

    ' Affichage du detail etape en cours et affichage possibilite de changer l'étape courante
    Dim l_FormModif As New frmDialogOpportEtape

    If _FormulaireCharge Then

      With l_FormModif
        ._Id_Opport = row_DetailOpport.id_opport
        ._Row_ListeOpportEtape = row_EtapeCourante
        ._Lib_Scenario_vente = CStr(cbo_scenario_vente.SelectedDisplayMember)
        .StartPosition = FormStartPosition.CenterParent
        If .Formulaire_Configurer(_oBag, eModeSaisie.Modification) AndAlso .ShowDialog() = DialogResult.OK Then

          If Opport_Data_Lire_Etape_courante() = True Then
            Opport_Saisie_Charger_Etape_courante()
            'Puis l'étape change also on reload list of steps
            Opport_Etape_Charger_Liste()
            Opport_Rafraichir_Liste_Update_WPF(row_DetailOpport.id_opport)
            Opport_Rafraichir_Liste_Update()
          Else
            .Dispose()
            Exit Sub
          End If
        End If
        .Dispose()
      End With
    End If
  End Sub

  ''' <summary>
  ''' The closing dialog works on ds_Cloture in the current entry mode. On OK the closing fields are
  ''' reloaded; the opportunity lists are refreshed only in Modification mode.
  ''' </summary>
  Private Sub txt_etat_opport_RightButtonClick(sender As Object, e As EventArgs) Handles txt_Etat_Opport.RightButtonClick

    If _FormulaireCharge Then

      Dim l_Form As New frmDialogOpportCloture
      l_Form.ds_cloture = ds_Cloture
      l_Form.Formulaire_Configurer(_oBag, _ModeSaisie)
      l_Form.StartPosition = FormStartPosition.CenterParent
      If l_Form.ShowDialog() = DialogResult.OK Then
        Opport_Saisie_Charger_Cloture()
        If _ModeSaisie = eModeSaisie.Modification Then
          Opport_Rafraichir_Liste_Update_WPF(row_DetailOpport.id_opport)
          Opport_Rafraichir_Liste_Update()
        End If
      End If
      l_Form.Dispose()

    End If
  End Sub

  ''' <summary>
  ''' Rebuilds the step list after the scenario box validates, in Modification mode only. Validated
  ''' also fires when focus leaves without a change, so the list can be reloaded even though the
  ''' scenario is unchanged.
  ''' </summary>
  Private Sub cbo_scenario_vente_Validated(sender As Object, e As EventArgs) Handles cbo_scenario_vente.Validated
    If _FormulaireCharge AndAlso _ModeSaisie = eModeSaisie.Modification Then
      Opport_Etape_Charger_Liste()
    End If
  End Sub

  ''' <summary>
  ''' The left buttons on the three user fields each start an email to that user when its id is
  ''' above zero.
  ''' </summary>
  Private Sub txt_user_resp_LeftButtonClick(sender As Object, e As EventArgs) Handles txt_User_resp.LeftButtonClick
    If _FormulaireCharge AndAlso row_DetailOpport.id_user_resp > 0 Then
      Envoi_mail_user(row_DetailOpport.id_user_resp)
    End If
  End Sub

  Private Sub txt_user_creation_LeftButtonClick(sender As Object, e As EventArgs) Handles txt_User_creation.LeftButtonClick
    If _FormulaireCharge AndAlso row_DetailOpport.id_user_creation > 0 Then
      Envoi_mail_user(row_DetailOpport.id_user_creation)
    End If
  End Sub

  Private Sub txt_user_modif_LeftButtonClick(sender As Object, e As EventArgs) Handles txt_User_modif.LeftButtonClick
    If _FormulaireCharge AndAlso row_DetailOpport.id_user_modif > 0 Then
      Envoi_mail_user(row_DetailOpport.id_user_modif)
    End If

  End Sub

  ''' <summary>
  ''' Looks up the address in ds_ListeUser and opens a new message only for a non-empty result, so a
  ''' user without an address is skipped silently.
  ''' </summary>
  Private Sub Envoi_mail_user(p_id_user As Integer)

    Dim l_Email_user As String = _App_User.Get_Email_User(ds_ListeUser, p_id_user)

    If l_Email_user.Length > 0 Then
      CalreVo.Kernel.claMailService.Nouveau_Message(l_Email_user)
    End If

  End Sub

  ''' <summary>
  ''' User picker for the responsible person. CShort narrows the chosen id to Int16, so an id
  ''' outside -32768 to 32767 raises an OverflowException here instead of being stored.
  ''' </summary>
  Private Sub txt_User_resp_RightButtonClick(sender As Object, e As EventArgs) Handles txt_User_resp.RightButtonClick

    If _FormulaireCharge Then

      Dim l_Frm As New frmPickerStandard
      l_Frm.Formulaire_Configurer(_oBag, eSchemaTable.User)
      l_Frm.StartPosition = FormStartPosition.CenterParent
      If l_Frm.ShowDialog = DialogResult.OK Then
        row_DetailOpport.id_user_resp = CShort(l_Frm._Id_Choisi)
        txt_User_resp.BoxText = l_Frm._Lib_Choisi
        Formulaire_Verrouiller_Picker()
        Me.Select(True, True)
      End If
      l_Frm.Dispose()
      l_Frm = Nothing

    End If

  End Sub

  ''' <summary>
  ''' Prepares printing for the current view. The contact, competitor and partner lists print in
  ''' landscape with the adjustment option shown. Their grid caption is the short form title plus
  ''' the list heading, e.g. title "Opp A" and heading "Contacts" give "Opp A - Contacts". Every
  ''' other view, including general, appointments and tasks, is set to portrait without adjustment.
  ''' Both settings are assigned on every call, so none carries over from an earlier print.
  ''' </summary>
  Private Sub Impression_Init()
    Select Case _EcranCourant
      Case eEcran.CONTACTS
        _WinPrint.AdjustmentVisible = True
        _WinPrint.PageSettings.Landscape = True
        gri_ListeContact.CaptionText = _Formulaire_Titre_Court + " - " + lbl_ts_Contact_Titre.Text
        gri_ListeContact.InitPrint()
      Case eEcran.CONCURRENTS
        _WinPrint.AdjustmentVisible = True
        _WinPrint.PageSettings.Landscape = True
        gri_ListeOpportConc.CaptionText = _Formulaire_Titre_Court + " - " + lbl_ts_Concurrent_Titre.Text
        gri_ListeOpportConc.InitPrint()
      Case eEcran.PARTENAIRES
        _WinPrint.AdjustmentVisible = True
        _WinPrint.PageSettings.Landscape = True
        gri_ListeOpportPart.CaptionText = _Formulaire_Titre_Court + " - " + lbl_ts_Partenaire_Titre.Text
        gri_ListeOpportPart.InitPrint()
      Case Else
        _WinPrint.AdjustmentVisible = False
        _WinPrint.PageSettings.Landscape = False
    End Select
  End Sub

End Class
