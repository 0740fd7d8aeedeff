' Routes the menu, toolbar and popup commands of the establishment detail form to the form's
' display-switching, navigation, save, edit and print routines. It also runs a postal code and
' city autocomplete: key and focus events on the two text boxes load communes through _App_Geo
' into ds_ListeCommune, then sort or filter dv_ListeCommune and select a row in lis_Commune, whose
' tab-separated value is copied back into the boxes and row_DetailEtablis. Printing depends on the
' shared screen code _EcranCourant. Impression_Init sets orientation and grid captions before a
' preview or print, and PrintDocument1_PrintPage sends each page to the routine for the current
' screen, with _WinPrint.Paragraph tracking progress across pages.
Imports CalreVo.Kernel
Imports CalreVo.Component.Envelope
Imports CalreVo.CleanBase
Imports ReflexClient.Common
Imports ReflexClient.Common.dsEtablissement0
Imports ReflexClient.AppLayer
Imports CalreVo.Controls
Imports System.Windows.Forms
Imports System.Drawing.Printing
Imports System.Drawing

Partial Public Class frmDetailEtablis
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the checked state of eleven check boxes: four numbered Etat flags, six Famille flags
    ''' and one Retard flag.
    ''' </summary>
    Private Structure sEtatCheckBoxesAction
        Dim Etat0_Checked As Boolean

        Dim Etat1_Checked As Boolean

        Dim Etat2_Checked As Boolean

        Dim Etat3_Checked As Boolean


        Dim Famille1_Checked As Boolean

        Dim Famille2_Checked As Boolean

        Dim Famille3_Checked As Boolean

        Dim Famille4_Checked As Boolean

        Dim Famille5_Checked As Boolean

        Dim Famille6_Checked As Boolean

        Dim Retard_Checked As Boolean


    End Structure




    '**************************************************************************
    '           présentation de la fiche détail d'un établissement
    '**************************************************************************

    Private Sub ChangementAffichage_Actions()
        ' Screen code 13 is the actions list, which Impression_Init and PrintPage also test for.
        ' Code 0 is set first while the switch is in progress, so a nested call raised by the tab
        ' changes below returns at once.
        If Not (_EcranCourant = 13 Or _EcranCourant = 0) Then
            _EcranCourant = 0
            With ongr_Etablis
                ' Layout is suspended while the tab pages are replaced, so the tab control is
                ' rearranged once and not on every page change.
                .SuspendLayout()
                .TabPages.Clear()
                .TabPages.Add(ong_ListeActions)
                .SelectedTab = ong_ListeActions
                .ResumeLayout()
            End With
            ' ChangementAffichage_Init runs while _EcranCourant is still 0, before the menu,
            ' toolbar and grid are marked as the actions view.
            ChangementAffichage_Init()
            mnu_AllerActions.Checked = True
            mnut_Actions.Visible = True
            ts_btn_ListeActions.Checked = True
            ' Selects the first row of the actions grid so that the list opens with a current row.
            gri_ListeAction.Select(0)
            ' The code is set to 13 only after the view is fully prepared, so the status bar
            ' refresh below sees the final screen.
            _EcranCourant = 13
            Formulaire_Rafraichir_Bar_Statut()
        End If
    End Sub

    ''' <summary>
    ''' Flips the stored flag and reapplies it, so the menu check mark and the Outlook bar's
    ''' visibility always change together.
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
    ''' Reapplies all three stored visibility flags to their menu items and bars in one pass.
    ''' </summary>
    Private Sub Option_Afficher()
        Option_Afficher_BarreOutlook()
        Option_Afficher_BarreOutils()
        Option_Afficher_BarreStatut()
    End Sub

    Private Sub mnu_ConfigurerImpression_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_Configurer_Impression.Click
        _WinPrint.Configurer_Impression()
    End Sub

    ''' <summary>
    ''' Impression_Init must run before the preview so that orientation and the grid caption match
    ''' the screen being shown.
    ''' </summary>
    Private Sub mnu_Apercu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_Apercu.Click
        Impression_Init()
        _WinPrint.Ouvrir_Apercu()
    End Sub

    Private Sub mnu_Imprimer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_Imprimer.Click
        Impression_Init()
        _WinPrint.Impression_Directe()
    End Sub

    Private Sub mnu_Quitter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_Quitter.Click
        ' Quitting passes True to the save routine, while the other save commands pass False. The
        ' form is only hidden, and only when the save reports success.
        If Etablis_Saisie_Enregistrer(True) Then
            Me.Hide()
        End If
    End Sub

    Private Sub mnu_BarreMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_BarreOutlook.Click
        Option_Basculer_BarreOutlook()
    End Sub

    Private Sub mnu_BarreOutils_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_BarreOutils.Click
        Option_Basculer_BarreOutils()
    End Sub

    Private Sub mnu_BarreEtat_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_BarreStatut.Click
        Option_Basculer_BarreStatut()
    End Sub

    Private Sub mnu_AllerGeneral_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_AllerGeneral.Click
        ChangementAffichage_general()
    End Sub

    Private Sub mnu_AllerContact_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_AllerContacts.Click
        ChangementAffichage_Contacts()
    End Sub

    Private Sub mnu_AllerOpportunites_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_AllerOpportunites.Click
        ChangementAffichage_Opportunités()
    End Sub

    Private Sub mnu_AllerActions_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_AllerActions.Click
        ChangementAffichage_Actions()
    End Sub

    Private Sub mnu_ElementPremier_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_Element_Premier.Click
        Navigation_First()
    End Sub

    Private Sub mnu_ElementPrecedent_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_Element_Precedent.Click
        Navigation_Previous()
    End Sub

    Private Sub mnu_ElementSuivant_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_Element_Suivant.Click
        Navigation_Next()
    End Sub

    Private Sub mnu_ElementDernier_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_Element_Dernier.Click
        Navigation_Last()
    End Sub

    Private Sub mnu_Enregistrer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_Enregistrer.Click
        Etablis_Saisie_Enregistrer(False)
    End Sub

    Private Sub mnu_Enregistrer_Fermer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_Enregistrer_Fermer.Click
        ' The form is hidden only if the save succeeds, so a failed save leaves the user on the
        ' record.
        If Etablis_Saisie_Enregistrer(False) Then
            Me.Hide()
        End If
    End Sub

    Private Sub mnu_Enregistrer_Nouveau_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_Enregistrer_Nouveau.Click
        ' The input is reset for a new establishment only after a successful save.
        If Etablis_Saisie_Enregistrer(False) Then
            Etablis_Saisie_Initialiser()
        End If
    End Sub

    Private Sub mnu_Supprimer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_Supprimer.Click
        Etablis_Saisie_Supprimer()
    End Sub

    Private Sub mnu_Reactiver_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_Reactiver.Click
        Etablis_Saisie_Reactiver()
    End Sub

    Private Sub mnu_Copier_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_Copier.Click
        Edition_Copier()
    End Sub

    Private Sub mnu_Couper_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_Couper.Click
        Edition_Couper()
    End Sub

    Private Sub mnu_Coller_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_Coller.Click
        Edition_Coller()
    End Sub

    Private Sub mnu_SelectionnerTout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_SelectionnerTout.Click
        Edition_SelectionnerTout()
    End Sub

    Private Sub mnu_NouveauContact_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_NouveauContact.Click, pop_ts_NouveauContact.Click
    End Sub

    Private Sub mnu_ModifierContact_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_ModifierContact.Click, pop_ts_ModifierContact.Click
    End Sub

    Private Sub mnu_SupprimerContact_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_SupprimerContact.Click, pop_ts_SupprimerContact.Click
    End Sub

    Private Sub mnu_AjouterFavoriscontact_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_AjouterFavorisContacts.Click, pop_ts_AjouterFavorisContact.Click
    End Sub

    Private Sub mnu_RetirerFavoriscontact_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_RetirerFavorisContact.Click, pop_ts_RetirerFavorisContact.Click
    End Sub

    ''' <summary>
    ''' One handler serves both the main menu item and the matching popup item.
    ''' </summary>
    Private Sub mnu_Nouveauopport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_NouveauOpportunite.Click, pop_ts_NouveauOpport.Click
        Opport_Nouveau()
    End Sub

    Private Sub mnu_Modifieropport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_ModifierOpportunite.Click, pop_ts_ModifierOpport.Click
        Opport_Modifier()
    End Sub

    Private Sub mnu_Supprimeropport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_SupprimerOpportunite.Click, pop_ts_SupprimerOpport.Click
        Opport_Supprimer()
    End Sub

    Private Sub mnu_Nouveauaction_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_NouveauAction.Click, pop_ts_NouveauAction.Click
    End Sub

    Private Sub mnu_Modifieraction_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_ModifierAction.Click, pop_ts_ModifierAction.Click
    End Sub

    Private Sub mnu_Supprimeraction_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_SupprimerAction.Click, pop_ts_SupprimerAction.Click
    End Sub

    Private Sub mnu_Action_Priorite0_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pop_ts_PrioriteAction_0.Click
    End Sub

    Private Sub mnu_Action_Priorite1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pop_ts_PrioriteAction_1.Click
    End Sub

    Private Sub mnu_Action_Priorite2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pop_ts_PrioriteAction_2.Click
    End Sub

    Private Sub mnu_Action_Etat0_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pop_ts_EtatAction_0.Click
    End Sub

    Private Sub mnu_Action_Etat1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pop_ts_EtatAction_1.Click
    End Sub

    Private Sub mnu_Action_Etat2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pop_ts_EtatAction_2.Click
    End Sub

    Private Sub mnu_Action_Etat3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pop_ts_EtatAction_3.Click
    End Sub

    Private Sub mnu_Action_Afaire_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pop_ts_ActionAfaire.Click
    End Sub

    Private Sub ts_btn_General_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ts_btn_General.Click
        ChangementAffichage_general()
    End Sub

    Private Sub ts_btn_ListeContact_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ts_btn_ListeContact.Click
        ChangementAffichage_Contacts()
    End Sub

    Private Sub ts_btn_ListeOpportunites_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ts_btn_ListeOpportunites.Click
        ChangementAffichage_Opportunités()
    End Sub

    Private Sub ts_btn_ListeActions_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ts_btn_ListeActions.Click
        ChangementAffichage_Actions()
    End Sub

    Private Sub btn_ts_Outils_Enregistrer_Fermer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_ts_Outils_Enregistrer_Fermer.Click
        ' Moves focus within the form before saving. Toolbar items do not take focus, so this
        ' makes the control being edited lose focus and raise its leave events before the save
        ' reads the data.
        Me.Select(True, True)
        If Etablis_Saisie_Enregistrer(False) Then
            Me.Hide()
        End If
    End Sub

    Private Sub btn_ts_Outils_Enregistrer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_ts_Outils_Enregistrer.Click
        Me.Select(True, True)
        Etablis_Saisie_Enregistrer(False)
    End Sub

    Private Sub btn_ts_Outils_Enregistrer_Nouveau_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_ts_Outils_Enregistrer_Nouveau.Click
        Me.Select(True, True)
        If Etablis_Saisie_Enregistrer(False) Then
            Etablis_Saisie_Initialiser()
        End If
    End Sub

    Private Sub btn_ts_Outils_Supprimer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_ts_Outils_Supprimer.Click
        Me.Select(True, True)
        Etablis_Saisie_Supprimer()
    End Sub

    ''' <summary>
    ''' Same sequence as the preview menu item: prepare layout for the current screen, then open the
    ''' preview.
    ''' </summary>
    Private Sub btn_ts_Outils_Apercu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_ts_Outils_Apercu.Click
        Impression_Init()
        _WinPrint.Ouvrir_Apercu()
    End Sub

    Private Sub btn_ts_Outils_Imprimer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_ts_Outils_Imprimer.Click
        Impression_Init()
        _WinPrint.Impression_Directe()
    End Sub

    Private Sub btn_ts_Outils_Couper_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_ts_Outils_Couper.Click
        Edition_Couper()
    End Sub

    Private Sub btn_ts_Outils_Copier_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_ts_Outils_Copier.Click
        Edition_Copier()
    End Sub

    Private Sub btn_ts_Outils_Coller_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_ts_Outils_Coller.Click
        Edition_Coller()
    End Sub

    Private Sub btn_ts_Outils_LivreBord_Precedent_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_ts_Outils_LivreBord_Precedent.Click
        ' Focus is moved first so pending edits are pushed out before moving to another record.
        Me.Select(True, True)
        Navigation_LivreBord_Previous()
    End Sub

    Private Sub btn_ts_Outils_LivreBord_Suivant_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_ts_Outils_LivreBord_Suivant.Click
        Me.Select(True, True)
        Navigation_LivreBord_Next()
    End Sub

    Private Sub btn_ts_Outils_Element_Premier_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_ts_Outils_Element_Premier.Click
        Me.Select(True, True)
        Navigation_First()
    End Sub

    Private Sub btn_ts_Outils_Element_Precedent_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_ts_Outils_Element_Precedent.Click
        Me.Select(True, True)
        Navigation_Previous()
    End Sub

    Private Sub btn_ts_Outils_Element_Suivant_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_ts_Outils_Element_Suivant.Click
        Me.Select(True, True)
        Navigation_Next()
    End Sub

    Private Sub btn_ts_Outils_Element_Dernier_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_ts_Outils_Element_Dernier.Click
        Me.Select(True, True)
        Navigation_Last()
    End Sub

    Private Sub btn_ts_Outils_Nouvelle_Action_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_ts_Outils_Action_Nouveau_Rapide.Click
    End Sub

    Private Sub btn_ts_Outils_GeoLoc_ButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_ts_Outils_GeoLoc.Click
        Me.Select(True, True)
    End Sub

    Private Sub btn_ts_Action_Nouveau_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_ts_Action_Nouveau.Click
    End Sub

    Private Sub btn_ts_Action_Modifier_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_ts_Action_Modifier.Click
    End Sub

    Private Sub btn_ts_Action_Supprimer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_ts_Action_Supprimer.Click
    End Sub

    Private Sub Split_Memo_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles Split_Memo.SplitterMoved
        ' The position is stored only once the form is loaded, so splitter moves during the first
        ' layout do not overwrite the user's saved setting.
        If _FormulaireCharge Then
            _oUser.App_Notes_SplitPosition = Split_Memo.SplitPosition
        End If
    End Sub

    Private Sub txt_Code_postal_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Code_postal.Enter
        ' Entering the box clears the Escape flag, so the commune list may appear again after an
        ' earlier Escape.
        _ListeCommune_Escape = False
    End Sub

    Private Sub txt_Code_postal_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Code_postal.Leave
        ' The list stays open when focus moves to the list itself or to the city box, because the
        ' postal code and city boxes share the same list.
        If Me.ActiveControl IsNot lis_Commune AndAlso Me.ActiveControl IsNot txt_Ville Then
            lis_Commune.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' While the list is shown, the arrow keys move the selection and Return or Escape act on it.
    ''' e.Handled stops the text box from also handling these keys. Up on the first row passes -1,
    ''' which f_Communes_Select ignores.
    ''' </summary>
    Private Sub txt_Code_postal_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Code_postal.KeyDown
        If lis_Commune.Visible Then
            If e.KeyCode = Keys.Up Then
                f_Communes_Select(lis_Commune.SelectedIndex - 1)
                e.Handled = True
            ElseIf e.KeyCode = Keys.Down Then
                f_Communes_Select(lis_Commune.SelectedIndex + 1)
                e.Handled = True
            ElseIf e.KeyCode = Keys.Return Then
                ' Return copies the selected commune and moves on to the city box.
                f_Communes_Choisir_Ville()
                txt_Ville.Select()
                txt_Ville.Focus()
                e.Handled = True
            ElseIf e.KeyCode = Keys.Escape AndAlso lis_Commune.Visible Then
                lis_Commune.Visible = False
                ' Escape hides the list and sets the flag, so KeyUp does not reopen it until the
                ' box is entered again.
                _ListeCommune_Escape = True
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub txt_Code_postal_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Code_postal.KeyUp
        ' Autocomplete runs only when the establishment has a country that claAppGeo counts as
        ' French and the key passes SystemTools.Key_IsDigitOrLetter. The arrows, Return and Escape
        ' handled in KeyDown are therefore expected not to reload the list.
        If Not IsDBNull(row_DetailEtablis.cod_pays) AndAlso claAppGeo.EstUnPaysFrancais(row_DetailEtablis.cod_pays) AndAlso SystemTools.Key_IsDigitOrLetter(e.KeyValue) AndAlso Not _ListeCommune_Escape Then
            ' With fewer than two characters the list is hidden and nothing is loaded.
            If txt_Code_postal.Text.Length < 2 Then
                lis_Commune.Visible = False
            Else
                ' Reloads the communes matching the typed prefix, sorted by postal code.
                f_Communes_Charger_par_Code_Postal(False)
                ' A partial code of 2 to 4 characters shows the list at the nearest code. At 5 or
                ' more, exactly one match fills both boxes and jumps to the city, no match just
                ' jumps to the city, and several matches show the list.
                If txt_Code_postal.Text.Length < 5 Then
                    f_Communes_Chercher_Code_Postal()
                ElseIf dv_ListeCommune.Count = 1 Then
                    f_Communes_Select(0)
                    f_Communes_Choisir_Ville()
                    ' The selected value holds the postal code and the city separated by a tab.
                    ' For example, "75001<tab>PARIS" gives "75001" and "PARIS".
                    Dim tabCommune As String() = CType(lis_Commune.SelectedValue.Split(ControlChars.Tab), String())
                    txt_Code_postal.BoxText = tabCommune(0).Trim()
                    txt_Ville.BoxText = tabCommune(1).Trim()
                    lis_Commune.Visible = False
                    txt_Ville.Select()
                    txt_Ville.Focus()
                ElseIf dv_ListeCommune.Count = 0 Then
                    lis_Commune.Visible = False
                    txt_Ville.Select()
                    txt_Ville.Focus()
                Else
                    f_Communes_Chercher_Code_Postal()
                End If
            End If
        End If
    End Sub

    Private Sub txt_Ville_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Ville.Enter
        _ListeCommune_Escape = False
        ' When the postal code is partial (2 to 4 characters), entering the city box reloads that
        ' code's communes sorted by city and filters them on the city text already typed.
        If (Not IsDBNull(row_DetailEtablis.cod_pays) AndAlso claAppGeo.EstUnPaysFrancais(row_DetailEtablis.cod_pays)) And txt_Code_postal.Text.Length > 1 And txt_Code_postal.Text.Length < 5 Then
            f_Communes_Charger_par_Code_Postal(True)
            f_Communes_Chercher_Ville()
        End If
    End Sub

    Private Sub txt_Ville_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Ville.Leave
        ' Leaving for any control other than the list or the postal code box hides the list and,
        ' once the form is loaded, refreshes the department and region fields.
        If Me.ActiveControl IsNot lis_Commune AndAlso Me.ActiveControl IsNot txt_Code_postal Then
            lis_Commune.Visible = False
            If _FormulaireCharge Then
                Champs_Charger_DepartementRegion(False)
            End If
        End If
    End Sub

    Private Sub txt_Ville_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Ville.KeyDown
        If lis_Commune.Visible Then
            If e.KeyCode = Keys.Up Then
                f_Communes_Select(lis_Commune.SelectedIndex - 1)
                e.Handled = True
            ElseIf e.KeyCode = Keys.Down Then
                f_Communes_Select(lis_Commune.SelectedIndex + 1)
                e.Handled = True
            ElseIf e.KeyCode = Keys.Return Then
                ' Return in the city box moves on to the country combo, one step past where Return
                ' in the postal code box goes.
                f_Communes_Choisir_Ville()
                cbo_Pays.Select()
                cbo_Pays.Focus()
                e.Handled = True
            ElseIf e.KeyCode = Keys.Escape AndAlso lis_Commune.Visible Then
                lis_Commune.Visible = False
                _ListeCommune_Escape = True
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub txt_Ville_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Ville.KeyUp
        If Not IsDBNull(row_DetailEtablis.cod_pays) AndAlso claAppGeo.EstUnPaysFrancais(row_DetailEtablis.cod_pays) AndAlso SystemTools.Key_IsDigitOrLetter(e.KeyValue) AndAlso Not _ListeCommune_Escape Then
            ' Empty city text hides the list. With fewer than two postal code characters, communes
            ' are loaded by the city's first letter. Otherwise they are loaded by postal code,
            ' sorted by city. The city filter then applies whenever text is present.
            If txt_Ville.Text.Length = 0 Then
                lis_Commune.Visible = False
            ElseIf txt_Code_postal.Text.Length < 2 Then
                f_Communes_Charger_par_ville()
            Else
                f_Communes_Charger_par_Code_Postal(True)
            End If
            If txt_Ville.Text.Length > 0 Then f_Communes_Chercher_Ville()
        End If
    End Sub

    ''' <summary>
    ''' Records the postal code prefix used and sets the city marker to a colon.
    ''' f_Communes_Charger_par_ville then reloads unless the city text starts with a colon.
    ''' </summary>
    Private Sub f_Communes_Charger_par_Code_Postal(ByVal p_Tri_par_ville As Boolean)
        Cursor.Current = Cursors.WaitCursor
        _ListeCommune_Departement = txt_Code_postal.Text
        _ListeCommune_Ville = ":"
        _App_Geo.Fill_Liste_Communes_ByCode_Postal(ds_ListeCommune, _ListeCommune_Departement)
        Cursor.Current = Cursors.Default
        ' IIf returns Object, so the chosen sort column name is converted back to String.
        dv_ListeCommune.Sort = CStr(IIf(p_Tri_par_ville, "ville", "code_postal"))
    End Sub

    ''' <summary>
    ''' Loads by first letter only and skips the reload while the city text still starts with the
    ''' cached letter. For example, after "P" is loaded, typing "Par" keeps the list, while "Lyon"
    ''' reloads with "L". Callers reach this only with non-empty text, which Substring(0, 1)
    ''' requires.
    ''' </summary>
    Private Sub f_Communes_Charger_par_ville()
        If Not txt_Ville.Text.StartsWith(_ListeCommune_Ville) Then
            Cursor.Current = Cursors.WaitCursor
            ' "00" replaces the postal code prefix to mark that the current list was loaded by
            ' city.
            _ListeCommune_Departement = "00"
            _ListeCommune_Ville = txt_Ville.Text.Substring(0, 1)
            _App_Geo.Fill_Liste_Communes_ByVille(ds_ListeCommune, _ListeCommune_Ville)
            dv_ListeCommune.Sort = "ville"
            Cursor.Current = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Clears any city filter so the whole loaded list is searched, then positions on the entry
    ''' nearest the typed code. Index starts at -1, and f_Communes_Select ignores any result outside
    ''' the list.
    ''' </summary>
    Private Sub f_Communes_Chercher_Code_Postal()
        Dim index As Integer = -1
        dv_ListeCommune.RowFilter = ""
        lis_Commune.Visible = True
        lis_Commune.BringToFront()
        index = DataviewTools.Find_Approx(dv_ListeCommune, "code_postal", txt_Code_postal.Text)
        f_Communes_Select(index)
    End Sub

    ''' <summary>
    ''' Filters on the first word of the city text only. For example, "Saint Denis" filters on
    ''' "Saint". A leading space makes IndexOf return 0, so the whole text is used.
    ''' </summary>
    Private Sub f_Communes_Chercher_Ville()
        Dim index As Integer = -1
        Dim premierMot As String = ""
        Dim codeSoundex As String = ""
        Dim filtre As String = ""
        If txt_Ville.Text.IndexOf(" ") > 0 Then
            premierMot = txt_Ville.Text.Substring(0, txt_Ville.Text.IndexOf(" "))
        Else
            premierMot = txt_Ville.Text
        End If
        ' The phonetic code of the first word lets spellings that sound alike match through the
        ' soundex_ville column, alongside the prefix match on ville.
        codeSoundex = _oSoundex.CalcSoundex(premierMot)
        SqlTools.addLikeMidFilter(filtre, codeSoundex, New String() {"soundex_ville"})
        SqlTools.addLikeStartFilter(filtre, premierMot, New String() {"ville"})
        dv_ListeCommune.RowFilter = filtre
        lis_Commune.Visible = True
        lis_Commune.BringToFront()
        ' After filtering, the nearest match on the full city text, not just the first word, is
        ' selected.
        index = DataviewTools.Find_Approx(dv_ListeCommune, "ville", txt_Ville.Text)
        f_Communes_Select(index)
    End Sub

    ''' <summary>
    ''' Selects the row and scrolls so that up to four rows remain visible above it. For example,
    ''' index 10 gives TopIndex 6 and index 2 gives 0. Indexes outside the list, such as -1, change
    ''' nothing.
    ''' </summary>
    Private Sub f_Communes_Select(ByVal Index As Integer)
        Dim premierVisible As Integer = 0
        If Index >= 0 AndAlso Index < lis_Commune.Items.Count Then
            lis_Commune.SetSelected(Index, True)
            premierVisible = Index - 4
            lis_Commune.TopIndex = CInt(IIf(premierVisible > 0, premierVisible, 0))
        End If
    End Sub

    ''' <summary>
    ''' Double-clicking a commune works like Return in the city box: copy it, then move to the
    ''' country combo.
    ''' </summary>
    Private Sub lis_Commune_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lis_Commune.DoubleClick
        f_Communes_Choisir_Ville()
        cbo_Pays.Select()
        cbo_Pays.Focus()
    End Sub

    Private Sub lis_Commune_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lis_Commune.Leave
        ' The list is hidden only when focus leaves all three related controls.
        If Me.ActiveControl IsNot txt_Code_postal AndAlso Me.ActiveControl IsNot txt_Ville Then
            lis_Commune.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' With a selection, the postal code and city are written to the data row first, then shown in
    ''' the boxes. Without one, the department and region are still refreshed and the list is
    ''' hidden.
    ''' </summary>
    Private Sub f_Communes_Choisir_Ville()
        If lis_Commune.SelectedIndex >= 0 Then
            Dim tabCommune As String() = CType(lis_Commune.SelectedValue.Split(ControlChars.Tab), String())
            row_DetailEtablis.code_postal = tabCommune(0).Trim()
            row_DetailEtablis.ville = tabCommune(1).Trim()
            txt_Code_postal.BoxText = row_DetailEtablis.code_postal
            txt_Ville.BoxText = row_DetailEtablis.ville
        End If
        If _FormulaireCharge Then
            Champs_Charger_DepartementRegion(False)
        End If
        lis_Commune.Visible = False
    End Sub

    ''' <summary>
    ''' Codes 3, 12 and 13 are the contact, opportunity and action lists. These print in landscape
    ''' with scale adjustment shown and a caption that starts with the form's short title. Any other
    ''' screen prints in portrait without adjustment.
    ''' </summary>
    Private Sub Impression_Init()
        Select Case _EcranCourant
            Case 3
                _WinPrint.AdjustmentVisible = True
                _WinPrint.PageSettings.Landscape = True
                gri_ListeContact.CaptionText = _Formulaire_Titre_Court & " - " & _oLocal.GetText(Asy.IdRes, "_#0024", "Liste des contacts", New String() {})
                gri_ListeContact.InitPrint()
            Case 12
                _WinPrint.AdjustmentVisible = True
                _WinPrint.PageSettings.Landscape = True
                gri_ListeOpport.CaptionText = _Formulaire_Titre_Court & " - " & lbl_ts_Opport_Titre.Text
                gri_ListeOpport.InitPrint()
            Case 13
                _WinPrint.AdjustmentVisible = True
                _WinPrint.PageSettings.Landscape = True
                gri_ListeAction.CaptionText = _Formulaire_Titre_Court & " - " & lbl_ts_Action_Titre.Text
                gri_ListeAction.InitPrint()
            Case Else
                _WinPrint.AdjustmentVisible = False
                _WinPrint.PageSettings.Landscape = False
        End Select
    End Sub

    ''' <summary>
    ''' Runs once per page: starts a new page, resets scale and margins, prints the footer, then
    ''' prints the body for the current screen. Codes 2 and 14 print the detail sheet. Any code
    ''' without a case prints only the footer.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        _WinPrint.NewPage()
        _WinPrint.Reinitialiser_Echelle_et_Marges(e)
        _WinPrint.Imprimer_bas_page(e, False)
        Select Case _EcranCourant
            Case 2, 14
                Impression_Detail(e)
            Case 3
                ' The contact grid is scaled to the page and then prints itself at that scale.
                _WinPrint.Ajuster_Echelle_Impression(e, gri_ListeContact)
                gri_ListeContact.PrintPage(e, _WinPrint.PrintScale)
            Case 12
                Impression_ListeOpport(e)
            Case 13
                Impression_ListeAction(e)
        End Select
    End Sub

    ''' <summary>
    ''' Paragraph 0 is the first page: title, a cancelled mark if needed, and the controls of the
    ''' General tab. Later paragraphs print the prepared notes text. The selected tab is switched to
    ''' General for printing and always restored at the end.
    ''' </summary>
    Private Sub Impression_Detail(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim decalage As Point
        Dim ongletCourant As TabPage = ongr_Etablis.SelectedTab
        If _WinPrint.Paragraph = 0 Then
            _WinPrint.Imprimer_Titre(e, Me.Text)
            If row_DetailEtablis.annule Then
                _WinPrint.Imprimer_Annule(e)
            End If
            ongr_Etablis.SelectedTab = ong_General
            ' The offset places txt_Lib_Societe at the page margin, 50 units lower. For example,
            ' margin X 100 and Left 20 shift every control 80 units right.
            decalage.X = e.MarginBounds.X - txt_Lib_Societe.Left
            decalage.Y = e.MarginBounds.Y - txt_Lib_Societe.Top + 50
            _oVSCtlManager.Imprimer_Controles_DataBox(e, ong_General.Controls, decalage, False)
            ' Notes are added only when the user preference asks for them and at least one memo
            ' exists. They are prepared, the paragraph is advanced, and another page is requested
            ' for them.
            If _oUser.Pref_Detail_ImpNotes AndAlso _WinMemo.Count > 0 Then
                _WinMemo.Preparer_impression_Liste(_WinPrint)
                _WinPrint.NextParagraph()
                e.HasMorePages = True
            End If
        Else
            _WinPrint.Imprimer_Texte(e)
        End If
        ongr_Etablis.SelectedTab = ongletCourant
    End Sub

    ''' <summary>
    ''' Paragraph 0 prints grid pages while the grid reports more pages. After the last grid page it
    ''' switches to paragraph 1 and places the cursor 24 units below the grid, so the status bar
    ''' message prints on that same page.
    ''' </summary>
    Private Sub Impression_ListeOpport(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        If _WinPrint.Paragraph = 0 Then
            _WinPrint.Ajuster_Echelle_Impression(e, gri_ListeOpport)
            gri_ListeOpport.PrintPage(e, _WinPrint.PrintScale)
            If Not e.HasMorePages Then
                _WinPrint.NextParagraph()
                _WinPrint.Y = gri_ListeOpport.CurrentYPrint + 24
            End If
        End If
        If _WinPrint.Paragraph = 1 Then
            _WinPrint.Imprimer_Ligne(e, bar_Statut_PanelMsg.Text, 9.0F)
        End If
    End Sub

    ''' <summary>
    ''' Same two-step page flow as the opportunity list, applied to the actions grid: grid pages
    ''' first, then the status message line below it.
    ''' </summary>
    Private Sub Impression_ListeAction(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        If _WinPrint.Paragraph = 0 Then
            _WinPrint.Ajuster_Echelle_Impression(e, gri_ListeAction)
            gri_ListeAction.PrintPage(e, _WinPrint.PrintScale)
            If Not e.HasMorePages Then
                _WinPrint.NextParagraph()
                _WinPrint.Y = gri_ListeAction.CurrentYPrint + 24
            End If
        End If
        If _WinPrint.Paragraph = 1 Then
            _WinPrint.Imprimer_Ligne(e, bar_Statut_PanelMsg.Text, 9.0F)
        End If
    End Sub

    Private Sub frm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
        End Select
    End Sub
End Class
