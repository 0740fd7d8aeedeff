' Routes the group detail form's menus, toolbars, context menus, grids and print events to the
' memo, partner, company, contact, opportunity, favourites and printing operations. The field
' _EcranCourant holds the current view. The ChangementAffichage_* methods rebuild the tab control
' and set that field, and Impression_Init and the PrintPage handler read it to decide what gets
' printed. Memo actions go through _WinMemo and printing goes through _WinPrint. Save commands
' depend on the Boolean result of Groupe_Saisie_Enregistrer before they hide or reset the form.
' Favourite and recent changes are broadcast with Messenger.Default so that other listeners can
' synchronise with this group.
#Region "Imports"

Imports ReflexClient.Common

Imports CalreVo.Wpf
Imports CalreVo.Kernel

Imports CalreVo.Controls
Imports CalreVo.Access
Imports System.Windows
#End Region

Partial Public Class frmDetailGroupe
    Inherits System.Windows.Forms.Form
    '================================================================================================================
#Region "Onglet Partenaires"

    ''' <summary>
    ''' Rebuilds the visible partner list. The row filter and sort are applied first, then the first
    ''' row is selected, then the status bar is refreshed so its count reflects the filtered view.
    ''' </summary>
    Private Sub Opport_part_Filtrer_Liste()
        ' DataView filter syntax: only rows whose filtre_visible column is true stay visible, so
        ' the table behind dv_ListePart must have that column.
        dv_ListePart.RowFilter = "filtre_visible = true"
        dv_ListePart.Sort = "lib_societe"
        ' When the filter leaves no rows, selecting index 0 is skipped, so an empty list simply
        ' shows nothing selected.
        If dv_ListePart.Count > 0 Then gri_ListePart.Select(0)
        Formulaire_Rafraichir_Bar_Statut()
    End Sub

    ''' <summary>
    ''' Entry point for other forms to ask for a partner list reload. It acts only in Liste or
    ''' Creation mode, and only when the id matches the displayed group or is -1. For example, with
    ''' group 12 on screen, calls with 12 or -1 reload the list, while a call with 7 does nothing.
    ''' </summary>
    Public Sub Opport_Part_Externe_Rafraichir_Liste(p_Id_Groupe As Integer)

        ' Until a group row is bound there is no id_groupe to compare against, so the request is
        ' ignored.
        If row_DetailGroupe Is Nothing Then
            Exit Sub
        End If

        If _ModeSaisie = eModeSaisie.Liste OrElse _ModeSaisie = eModeSaisie.Creation Then
            ' Loading must come before filtering, because the filter and sort are applied to the
            ' freshly loaded view.
            If p_Id_Groupe = row_DetailGroupe.id_groupe Or p_Id_Groupe = -1 Then
                Opport_part_Charger_Liste()
                Opport_part_Filtrer_Liste()
            End If
        End If
    End Sub

    Private Sub Opport_part_Modifier()
    End Sub
    ''' <summary>
    ''' Double-clicking a partner row has the same effect as the toolbar and menu Modifier commands,
    ''' which call the same routine.
    ''' </summary>
    Private Sub gri_listepart_DoubleClick(ByVal sender As Object, ByVal e As CalreVo.Controls.VSCellPositionEventArgs) Handles gri_ListePart.DoubleClick
        Opport_part_Modifier()
    End Sub
    Private Sub gri_listepart_LeftClick(ByVal sender As Object, ByVal e As CalreVo.Controls.VSCellPositionEventArgs) Handles gri_ListePart.LeftClick
        ' CStr on a DBNull cell would throw, so null cells are skipped. In that case the tooltip
        ' keeps whatever text it last showed.
        If Not IsDBNull(gri_ListePart.Item(e.Row, e.Column)) Then
            _ToolTip.SetToolTip(gri_ListePart, CStr(gri_ListePart.Item(e.Row, e.Column)))
        End If
    End Sub

    Private Sub btn_ts_Partenaire_Modifier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Partenaire_Modifier.Click
        Opport_part_Modifier()
    End Sub

#End Region

#Region "Memos"
    ''' <summary>
    ''' Every memo command in this region, whether from a grid, menu, popup or toolbar, is delegated
    ''' to _WinMemo, which owns the memo list.
    ''' </summary>
    Private Sub gri_ListeMemo_DoubleClick(ByVal sender As Object, ByVal e As CalreVo.Controls.VSCellPositionEventArgs) Handles gri_ListeMemo.DoubleClick
        _WinMemo.Memo_Modifier()
    End Sub
    Private Sub gri_Listememo_BackgroundDoubleClick() Handles gri_ListeMemo.BackgroundDoubleClick
        ' This gesture has no menu item of its own, so it checks the Nouveau menu item's Enabled
        ' state and is allowed only when that menu command would be.
        If mnu_NouveauMemo.Enabled Then _WinMemo.Memo_Nouveau()
    End Sub
    Private Sub gri_ListeMemo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles gri_ListeMemo.KeyDown
        If e.KeyCode = Keys.Delete Then
            ' The Delete key is gated on the Supprimer menu item's Enabled state in the same way,
            ' so the key cannot delete when the menu forbids it.
            If mnu_SupprimerMemo.Enabled Then _WinMemo.Memo_Supprimer()
        End If
    End Sub

    ''' <summary>
    ''' One handler serves both the user combo and the category combo. Filtering waits until
    ''' _FormulaireCharge is set, so index changes raised while the combos are being filled during
    ''' load do not refilter the list.
    ''' </summary>
    Private Sub cbo_CategorieMemo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbo_UserCreationMemo.SelectedIndexChanged, cbo_CategorieMemo.SelectedIndexChanged
        If _FormulaireCharge Then _WinMemo.Filtrer_Liste()
    End Sub

    Protected Sub Txt_VisuMemo_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txt_VisuMemo.MouseDown
        ' Only a left-button double click, with e.Clicks equal to 2, opens the memo for editing.
        ' Single clicks leave the preview text box with its normal behaviour.
        If e.Button = System.Windows.Forms.MouseButtons.Left And e.Clicks = 2 Then
            _WinMemo.Memo_Modifier()
        End If
    End Sub

    Private Sub btn_ts_Memo_Nouveau_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Memo_Nouveau.Click
        _WinMemo.Memo_Nouveau()
    End Sub
    Private Sub btn_ts_Memo_Modifier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Memo_Modifier.Click
        _WinMemo.Memo_Modifier()
    End Sub
    Private Sub btn_ts_Memo_Supprimer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Memo_Supprimer.Click
        _WinMemo.Memo_Supprimer()
    End Sub

    ''' <summary>
    ''' The main menu item and the popup item share this handler, so both always run the same memo
    ''' action.
    ''' </summary>
    Private Sub mnu_NouveauMemo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_NouveauMemo.Click, pop_ts_nouveauMemo.Click
        _WinMemo.Memo_Nouveau()
    End Sub
    Private Sub mnu_ModifierMemo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_ModifierMemo.Click, pop_ts_ModifierMemo.Click
        _WinMemo.Memo_Modifier()
    End Sub
    Private Sub mnu_SupprimerMemo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_SupprimerMemo.Click, pop_ts_SupprimerMemo.Click
        _WinMemo.Memo_Supprimer()
    End Sub

    ''' <summary>
    ''' Entry point for other forms after a memo change. Unlike the partner refresh, it takes no
    ''' group id and always reloads the memos of the displayed group, but only while the form is
    ''' visible and in Liste or Creation mode.
    ''' </summary>
    Public Sub Memo_Externe_Rafraichir_Liste()

        ' A hidden form or one with no bound group is not refreshed.
        If row_DetailGroupe Is Nothing Or Not Visible Then Exit Sub

        If _ModeSaisie = eModeSaisie.Liste OrElse _ModeSaisie = eModeSaisie.Creation Then

            ' The memos are reloaded for the current id_groupe and then filtered, which applies
            ' the category and user combo criteria to the new rows. The status bar is refreshed
            ' last so it sees the filtered result.
            _WinMemo.Charger_Liste(row_DetailGroupe.id_groupe)
            _WinMemo.Filtrer_Liste()
            Me.Formulaire_Rafraichir_Bar_Statut()
        End If
    End Sub
#End Region
#Region "Favoris"
    ''' <summary>
    ''' Builds a selection message for the group table that holds a single group id, then sends it
    ''' on the favourites synchronisation context, so that receivers registered for that context can
    ''' add or remove the favourite.
    ''' </summary>
    Private Sub Favoris_Basculer(p_Id_Groupe As Integer,
                                 p_Ajouter As Boolean)
        Dim l_Select As New claMessengerSelection()
        l_Select.Id_Table = eSchemaTable.T_GROUPE_GRG
        ' Checked carries the direction: True adds the group to favourites and False removes it.
        l_Select.Checked = p_Ajouter
        l_Select.ItemList.Add(p_Id_Groupe)
        Messenger.Default.Send(l_Select, eMessengerContext.Synchro_Favoris_Groupe)
    End Sub
    ''' <summary>
    ''' Needs row_DetailGroupe to be bound, since it reads id_groupe without checking for Nothing.
    ''' </summary>
    Private Sub Recents_Basculer()
        '------------------------------------
        'Mise à jour de la base de registre 
        'pour le tri par date de consultation
        '------------------------------------
        _App_Groupe.Update_Date_consultation(row_DetailGroupe.id_groupe)

        ' Same message shape as Favoris_Basculer, but sent on the recents context and always with
        ' Checked set to True, because a consultation only ever adds to recents.
        Dim l_Select As New claMessengerSelection()
        l_Select.Id_Table = eSchemaTable.T_GROUPE_GRG
        l_Select.Checked = True
        l_Select.ItemList.Add(row_DetailGroupe.id_groupe)
        Messenger.Default.Send(l_Select, eMessengerContext.Synchro_Recents_Groupe)
    End Sub
#End Region
#Region "Geolocalisation"
    ''' <summary>
    ''' Keeps the two map option items mutually exclusive: after any call, exactly one of Soc and
    ''' SocEtab is checked.
    ''' </summary>
    Private Sub Map_Switch_Etablissements(p_avec_etablissements As Boolean)

        If p_avec_etablissements Then
            btn_ts_Outils_GeoLoc_Soc.Checked = False
            btn_ts_Outils_GeoLoc_SocEtab.Checked = True
        Else
            btn_ts_Outils_GeoLoc_Soc.Checked = True
            btn_ts_Outils_GeoLoc_SocEtab.Checked = False
        End If
    End Sub
    Private Sub Map_Ouvrir_Formulaire_Geolocalisation()
    End Sub
#End Region

#Region "Gestion du menu/toolbar"
    Private Sub txt_site_web_LeftButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_site_web.LeftButtonClick
        ' The URL is opened only after the form has loaded and only when the box holds text, so an
        ' empty field never reaches claWebClient.
        If _FormulaireCharge AndAlso txt_site_web.BoxText.Length > 0 Then
            claWebClient.Atteindre_URL(txt_site_web.BoxText)
        End If
    End Sub
    'Informations Edition
    Private Sub Edition_Couper()
        ' The edit commands act only when the focused control is a VSTextBox or a TextBox. For any
        ' other active control they do nothing. VSTextBox is tested first, so a control that
        ' matches both types takes the VSTextBox branch.
        If TypeOf (ActiveControl) Is VSTextBox Then
            DirectCast(ActiveControl, VSTextBox).Cut()
        ElseIf TypeOf (ActiveControl) Is TextBox Then
            DirectCast(ActiveControl, TextBox).Cut()
        End If
    End Sub
    ''' <summary>
    ''' Copy follows the same type dispatch as Cut.
    ''' </summary>
    Private Sub Edition_Copier()
        If TypeOf (ActiveControl) Is VSTextBox Then
            DirectCast(ActiveControl, VSTextBox).Copy()
        ElseIf TypeOf (ActiveControl) Is TextBox Then
            DirectCast(ActiveControl, TextBox).Copy()
        End If
    End Sub
    ''' <summary>
    ''' Paste follows the same type dispatch as Cut.
    ''' </summary>
    Private Sub Edition_Coller()
        If TypeOf (ActiveControl) Is VSTextBox Then
            DirectCast(ActiveControl, VSTextBox).Paste()
        ElseIf TypeOf (ActiveControl) Is TextBox Then
            DirectCast(ActiveControl, TextBox).Paste()
        End If
    End Sub
    ''' <summary>
    ''' Select All follows the same type dispatch as Cut.
    ''' </summary>
    Private Sub Edition_SelectionnerTout()
        If TypeOf (ActiveControl) Is VSTextBox Then
            DirectCast(ActiveControl, VSTextBox).SelectAll()
        ElseIf TypeOf (ActiveControl) Is TextBox Then
            DirectCast(ActiveControl, TextBox).SelectAll()
        End If
    End Sub

    'Gestion des affichages
    Private Sub ChangementAffichage_Init()
        'Etat des menus 
        mnu_AllerGeneral.Checked = False
        ' Each view switch calls this reset first and then checks only its own menu item and
        ' toolbar button. That keeps at most one view marked in the menu and the toolbar at any
        ' time.
        mnu_AllerContacts.Checked = False
        mnu_AllerSocietes.Checked = False
        mnu_AllerActions.Checked = False
        mnu_AllerOpportunites.Checked = False
        mnu_AllerPartenaires.Checked = False
        mnu_AllerConcurrents.Checked = False
        'Etat de la toolbar 
        ts_btn_General.Checked = False
        ts_btn_ListeContact.Checked = False
        ts_btn_ListeSocietes.Checked = False
        ts_btn_ListeOpportunites.Checked = False
        ts_btn_ListeActions.Checked = False
        ts_btn_ListePartenaires.Checked = False
        ts_btn_ListeConcurrents.Checked = False
        'Initialisation des onglets
        mnut_Contacts.Visible = False
        ' The view-specific menus are all hidden here. Each view shows its own menu again after
        ' the reset, and the Creation view shows none.
        mnut_Societes.Visible = False
        mnut_Actions.Visible = False
        mnut_Opportunites.Visible = False
        mnut_Partenaires.Visible = False
        mnut_Concurrents.Visible = False
        mnut_Memo.Visible = False
    End Sub
    ''' <summary>
    ''' eEcran.AUCUN works as a guard. Each switch sets it while the tab pages are rebuilt, so a
    ''' switch requested during the rebuild exits immediately. As a consequence, no view switch
    ''' takes effect until _EcranCourant has been set to a real view elsewhere.
    ''' </summary>
    Private Sub ChangementAffichage_general()
        If _EcranCourant = eEcran.AUCUN Then Exit Sub
        ' When the General view is already active, only the General tab is reselected, because the
        ' user may be on the Notes tab. The pages are not rebuilt.
        If _EcranCourant = eEcran.GENERAL Then
            ongr_Groupe.SelectedTab = ong_General
            Exit Sub
        End If

        _EcranCourant = eEcran.AUCUN
        With ongr_Groupe
            .SuspendLayout()
            ' Clearing the pages and adding back only this view's pages is how views are swapped.
            ' The General view is the only one with two tabs, General and Notes.
            .TabPages.Clear()
            .TabPages.Add(ong_General)
            .TabPages.Add(ong_Notes)
            .SelectedTab = ong_General
            .ResumeLayout()
        End With

        ChangementAffichage_Init()
        mnu_AllerGeneral.Checked = True
        ' The memo menu is shown only in the General view, which is the view that contains the
        ' Notes tab.
        mnut_Memo.Visible = True
        ts_btn_General.Checked = True
        ' The new view is recorded only after the reset and the checks, which ends the AUCUN guard
        ' window. The status bar is refreshed afterwards so it reads the new view.
        _EcranCourant = eEcran.GENERAL
        Formulaire_Rafraichir_Bar_Statut()
    End Sub
    ''' <summary>
    ''' The Creation view shows the General tab only, with no Notes tab and no memo menu. It reuses
    ''' the General menu item and toolbar button as its marker.
    ''' </summary>
    Private Sub ChangementAffichage_Creation()
        ' Switching is refused while a switch is in progress or when Creation is already active.
        ' Other views, General included, can switch into Creation.
        If _EcranCourant = eEcran.AUCUN Or _EcranCourant = eEcran.CREATION Then Exit Sub
        _EcranCourant = eEcran.AUCUN
        With ongr_Groupe
            .SuspendLayout()
            .TabPages.Clear()
            .TabPages.Add(ong_General)
            .SelectedTab = ong_General
            .ResumeLayout()
        End With

        ChangementAffichage_Init()
        mnu_AllerGeneral.Checked = True

        ts_btn_General.Checked = True
        _EcranCourant = eEcran.CREATION
        Formulaire_Rafraichir_Bar_Statut()
    End Sub
    ''' <summary>
    ''' The Contacts view shows only the contacts list page. The same pattern is used by the
    ''' Societes, Actions, Opportunites, Partenaires and Concurrents views.
    ''' </summary>
    Private Sub ChangementAffichage_Contacts()
        If _EcranCourant = eEcran.CONTACTS Or _EcranCourant = eEcran.AUCUN Then Exit Sub
        _EcranCourant = eEcran.AUCUN
        With ongr_Groupe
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
        ' The first contact row is selected after the page has been added, so the grid is on
        ' screen when it gets its selection.
        gri_ListeContact.Select(0)
        _EcranCourant = eEcran.CONTACTS
        Formulaire_Rafraichir_Bar_Statut()
    End Sub
    ''' <summary>
    ''' Same pattern as the Contacts view, applied to the companies list page.
    ''' </summary>
    Private Sub ChangementAffichage_Societes()
        If _EcranCourant = eEcran.SOCIETES Or _EcranCourant = eEcran.AUCUN Then Exit Sub
        _EcranCourant = eEcran.AUCUN
        With ongr_Groupe
            .SuspendLayout()
            .TabPages.Clear()
            .TabPages.Add(ong_ListeSocietes)
            .SelectedTab = ong_ListeSocietes
            .ResumeLayout()
        End With

        ChangementAffichage_Init()
        mnu_AllerSocietes.Checked = True
        mnut_Societes.Visible = True
        ts_btn_ListeSocietes.Checked = True
        gri_ListeSociete.Select(0)
        _EcranCourant = eEcran.SOCIETES
        Formulaire_Rafraichir_Bar_Statut()
    End Sub
    ''' <summary>
    ''' The Actions view is recorded as eEcran.RDV, and Impression_Init and PrintPage match on RDV
    ''' to print the actions list.
    ''' </summary>
    Private Sub ChangementAffichage_Actions()
        If _EcranCourant = eEcran.RDV Or _EcranCourant = eEcran.AUCUN Then Exit Sub
        _EcranCourant = eEcran.AUCUN
        With ongr_Groupe
            .SuspendLayout()
            .TabPages.Clear()
            .TabPages.Add(ong_ListeActions)
            .SelectedTab = ong_ListeActions
            .ResumeLayout()
        End With

        ChangementAffichage_Init()
        mnu_AllerActions.Checked = True
        mnut_Actions.Visible = True
        ts_btn_ListeActions.Checked = True
        gri_ListeAction.Select(0)
        _EcranCourant = eEcran.RDV
        Formulaire_Rafraichir_Bar_Statut()
    End Sub
    ''' <summary>
    ''' Same pattern as the Contacts view, applied to the opportunities list page.
    ''' </summary>
    Private Sub ChangementAffichage_Opportunités()
        If _EcranCourant = eEcran.OPPORTUNITES Or _EcranCourant = eEcran.AUCUN Then Exit Sub
        _EcranCourant = eEcran.AUCUN
        With ongr_Groupe
            .SuspendLayout()
            .TabPages.Clear()
            .TabPages.Add(ong_ListeOpportunites)
            .SelectedTab = ong_ListeOpportunites
            .ResumeLayout()
        End With

        ChangementAffichage_Init()
        mnu_AllerOpportunites.Checked = True
        mnut_Opportunites.Visible = True
        ts_btn_ListeOpportunites.Checked = True
        gri_ListeOpport.Select(0)
        _EcranCourant = eEcran.OPPORTUNITES
        Formulaire_Rafraichir_Bar_Statut()
    End Sub
    ''' <summary>
    ''' Same pattern as the Contacts view, applied to the partners list page. gri_ListePart is
    ''' selected here without the row count check that Opport_part_Filtrer_Liste makes.
    ''' </summary>
    Private Sub ChangementAffichage_Partenaires()
        If _EcranCourant = eEcran.PARTENAIRES Or _EcranCourant = eEcran.AUCUN Then Exit Sub
        _EcranCourant = eEcran.AUCUN
        With ongr_Groupe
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
        gri_ListePart.Select(0)
        _EcranCourant = eEcran.PARTENAIRES
        Formulaire_Rafraichir_Bar_Statut()
    End Sub
    ''' <summary>
    ''' Same pattern as the Contacts view, applied to the competitors list page.
    ''' </summary>
    Private Sub ChangementAffichage_Concurrents()
        If _EcranCourant = eEcran.CONCURRENTS Or _EcranCourant = eEcran.AUCUN Then Exit Sub
        _EcranCourant = eEcran.AUCUN
        With ongr_Groupe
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
        gri_ListeConc.Select(0)
        _EcranCourant = eEcran.CONCURRENTS
        Formulaire_Rafraichir_Bar_Statut()
    End Sub

    'Gestion des options d'affichages
    Private Sub Option_Basculer_BarreOutlook()
        ' The Boolean field is the source of truth. Toggling it and then applying it keeps the
        ' menu check mark and the bar visibility equal.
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
    ''' Copies the flag to both the menu check mark and the Outlook bar's visibility, so the two
    ''' cannot drift apart.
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
    ''' Applies all three flags without toggling them, which brings the menus and bars in line with
    ''' flags that were set without going through the toggle routines.
    ''' </summary>
    Private Sub Option_Afficher()
        Option_Afficher_BarreOutlook()
        Option_Afficher_BarreOutils()
        Option_Afficher_BarreStatut()
    End Sub
#End Region

#Region "Breadcrumb"
#End Region

#Region "Menu Fichier"
    'Impression
    Private Sub mnu_ConfigurerImpression_Click(sender As System.Object, e As System.EventArgs) Handles mnu_Configurer_Impression.Click
        ' Only opens the print setup; nothing is printed.
        _WinPrint.Configurer_Impression()
    End Sub
    Private Sub mnu_Apercu_Click(sender As System.Object, e As System.EventArgs) Handles mnu_Apercu.Click
        ' Impression_Init must run before the preview, because it sets the page orientation and
        ' prepares the grid caption and print state for the current view.
        Impression_Init()
        _WinPrint.Ouvrir_Apercu()
    End Sub
    Private Sub mnu_Imprimer_Click(sender As System.Object, e As System.EventArgs) Handles mnu_Imprimer.Click
        Impression_Init()
        _WinPrint.Impression_Directe()
    End Sub

    'Quitter
    Private Sub mnu_Quitter_Click(sender As System.Object, e As System.EventArgs) Handles mnu_Quitter.Click
        ' The form is hidden only when the save routine returns True. Quitting is the only save
        ' command here that passes True.
        If Groupe_Saisie_Enregistrer(True) Then Hide()
    End Sub
#End Region

#Region "Menu Affichage"
    ''' <summary>
    ''' The View menu's bar toggles and Aller items call the same routines as the toolbar view
    ''' buttons, so menu and toolbar states stay consistent.
    ''' </summary>
    Private Sub mnu_BarreMenu_Click(sender As System.Object, e As System.EventArgs) Handles mnu_BarreOutlook.Click
        Option_Basculer_BarreOutlook()
    End Sub
    Private Sub mnu_BarreOutils_Click(sender As System.Object, e As System.EventArgs) Handles mnu_BarreOutils.Click
        Option_Basculer_BarreOutils()
    End Sub
    Private Sub mnu_BarreEtat_Click(sender As System.Object, e As System.EventArgs) Handles mnu_BarreStatut.Click
        Option_Basculer_BarreStatut()
    End Sub
    Private Sub mnu_AllerGeneral_Click(sender As System.Object, e As System.EventArgs) Handles mnu_AllerGeneral.Click
        ChangementAffichage_general()
    End Sub
    Private Sub mnu_AllerContacts_Click(sender As System.Object, e As System.EventArgs) Handles mnu_AllerContacts.Click
        ChangementAffichage_Contacts()
    End Sub
    Private Sub mnu_AllerSocietes_Click(sender As System.Object, e As System.EventArgs) Handles mnu_AllerSocietes.Click
        ChangementAffichage_Societes()
    End Sub
    Private Sub mnu_AllerActions_Click(sender As System.Object, e As System.EventArgs) Handles mnu_AllerActions.Click
        ChangementAffichage_Actions()
    End Sub
    Private Sub mnu_AllerOpportunites_Click(sender As System.Object, e As System.EventArgs) Handles mnu_AllerOpportunites.Click
        ChangementAffichage_Opportunités()
    End Sub
    Private Sub mnu_AllerPartenaires_Click(sender As System.Object, e As System.EventArgs) Handles mnu_AllerPartenaires.Click
        ChangementAffichage_Partenaires()
    End Sub
    Private Sub mnu_AllerConcurrents_Click(sender As System.Object, e As System.EventArgs) Handles mnu_AllerConcurrents.Click
        ChangementAffichage_Concurrents()
    End Sub
    'Navigation
    Private Sub mnu_ElementPremier_Click(sender As System.Object, e As System.EventArgs) Handles mnu_Element_Premier.Click
        ' Unlike the toolbar navigation buttons, the menu navigation items do not call Me.Select
        ' before moving.
        Navigation_First()
    End Sub
    Private Sub mnu_ElementPrecedent_Click(sender As System.Object, e As System.EventArgs) Handles mnu_Element_Precedent.Click
        Navigation_Previous()
    End Sub
    Private Sub mnu_ElementSuivant_Click(sender As System.Object, e As System.EventArgs) Handles mnu_Element_Suivant.Click
        Navigation_Next()
    End Sub
    Private Sub mnu_ElementDernier_Click(sender As System.Object, e As System.EventArgs) Handles mnu_Element_Dernier.Click
        Navigation_Last()
    End Sub

#End Region

#Region "Menu Edition"
    'Enregistrer
    Private Sub mnu_Enregistrer_Click(sender As System.Object, e As System.EventArgs) Handles mnu_Enregistrer.Click
        ' The save result is ignored here, so the form stays open whether or not the save
        ' succeeded.
        Groupe_Saisie_Enregistrer(False)
    End Sub
    Private Sub mnu_Enregistrer_Fermer_Click(sender As System.Object, e As System.EventArgs) Handles mnu_Enregistrer_Fermer.Click
        ' The form is closed only after a successful save, so a failed save leaves it open for
        ' correction.
        If Groupe_Saisie_Enregistrer(False) Then Hide()
    End Sub
    Private Sub mnu_Enregistrer_Nouveau_Click(sender As System.Object, e As System.EventArgs) Handles mnu_Enregistrer_Nouveau.Click
        ' After a successful save, the form is reinitialised for a new entry. A failed save keeps
        ' the current entry.
        If Groupe_Saisie_Enregistrer(False) Then Groupe_Saisie_Initialiser()
    End Sub
    'Supprimer 
    Private Sub mnu_Supprimer_Click(sender As System.Object, e As System.EventArgs) Handles mnu_Supprimer.Click
        Groupe_Saisie_Supprimer()
    End Sub
    'Réactiver 
    Private Sub mnu_Reactiver_Click(sender As System.Object, e As System.EventArgs) Handles mnu_Reactiver.Click
        Groupe_Saisie_Reactiver()
    End Sub
    'Couper Copier Coller
    Private Sub mnu_Copier_Click(sender As System.Object, e As System.EventArgs) Handles mnu_Copier.Click
        Edition_Copier()
    End Sub
    Private Sub mnu_Couper_Click(sender As System.Object, e As System.EventArgs) Handles mnu_Couper.Click
        Edition_Couper()
    End Sub
    Private Sub mnu_Coller_Click(sender As System.Object, e As System.EventArgs) Handles mnu_Coller.Click
        Edition_Coller()
    End Sub
    'Sélectionner tout
    Private Sub mnu_SelectionnerTout_Click(sender As System.Object, e As System.EventArgs) Handles mnu_SelectionnerTout.Click
        Edition_SelectionnerTout()
    End Sub
#End Region

#Region "Menu Nouveau"
    Private Sub mnu_NouveauSociete_Click(sender As System.Object, e As System.EventArgs) Handles mnu_NouveauSociete.Click

        ' Creates a company linked to the displayed group with the PartiedePrenante relation. This
        ' needs row_DetailGroupe to be bound.
        Societe_Nouveau(eSchemaTypeRelation.PartiedePrenante, row_DetailGroupe.id_groupe)

    End Sub
#End Region

#Region "Menu Modifier"
    ''' <summary>
    ''' Each Modifier and Supprimer command here is reachable from the main menu and from a popup
    ''' item through one shared handler.
    ''' </summary>
    Private Sub mnu_ModifierSociete_Click(sender As System.Object, e As System.EventArgs) Handles pop_ts_ModifierSociete.Click, mnu_ModifierSociete.Click
        Societe_Modifier()
    End Sub
    Private Sub mnu_ModifierContact_Click(sender As System.Object, e As System.EventArgs) Handles mnu_ModifierContact.Click, pop_ts_ModifierContact.Click
        Contact_Modifier()
    End Sub
    Private Sub mnu_Modifieropport_Click(sender As System.Object, e As System.EventArgs) Handles mnu_ModifierOpportunite.Click, pop_ts_ModifierOpport.Click
        Opport_Modifier()
    End Sub
#End Region

#Region "Menu Supprimer"
    Private Sub mnu_SupprimerSociete_Click(sender As System.Object, e As System.EventArgs) Handles mnu_SupprimerSociete.Click, pop_ts_SupprimerSociete.Click
        Societe_Supprimer()
    End Sub
    Private Sub mnu_SupprimerContact_Click(sender As System.Object, e As System.EventArgs) Handles mnu_SupprimerContact.Click, pop_ts_SupprimerContact.Click
        Contact_Supprimer()
    End Sub
    Private Sub mnu_Supprimeropport_Click(sender As System.Object, e As System.EventArgs) Handles mnu_SupprimerOpportunite.Click, pop_ts_SupprimerOpport.Click
        Opport_Supprimer()
    End Sub
#End Region

#Region "Menu Favoris/Récents"

    Private Sub mnu_AjouterFavorisSociete_Click(sender As System.Object, e As System.EventArgs) Handles pop_ts_AjouterFavorisSociete.Click, mnu_AjouterFavorisSociete.Click
    End Sub
    Private Sub mnu_RetirerFavorisSociete_Click(sender As System.Object, e As System.EventArgs) Handles pop_ts_RetirerFavorisSociete.Click, mnu_RetirerFavorisSociete.Click
    End Sub
    Private Sub mnu_AjouterFavoriscontact_Click(sender As System.Object, e As System.EventArgs) Handles pop_ts_AjouterFavorisContact.Click, mnu_AjouterFavorisContact.Click
    End Sub
    Private Sub mnu_RetirerFavoriscontact_Click(sender As System.Object, e As System.EventArgs) Handles pop_ts_RetirerFavorisContact.Click, mnu_RetirerFavorisContact.Click
    End Sub
#End Region

#Region "Menu_Selection_Groupe"
    ''' <summary>
    ''' Company inclusion and exclusion have both a menu entry and a popup entry, routed to one
    ''' routine each.
    ''' </summary>
    Private Sub mnu_InclureSociete_Click(sender As System.Object, e As System.EventArgs) Handles mnu_InclureSociete.Click, pop_ts_InclureSociete.Click
        Societe_Inclure_Liste()
    End Sub
    Private Sub mnu_ExclureSociete_Click(sender As System.Object, e As System.EventArgs) Handles mnu_ExclureSociete.Click, pop_ts_ExclureSociete.Click
        Societe_Exclure_Liste()
    End Sub
    Private Sub mnu_ModifierConc_Click(sender As System.Object, e As System.EventArgs) Handles pop_ts_ModifierConcurrent.Click, mnu_ModifierConcurrent.Click
        Opport_conc_Modifier()
    End Sub
    Private Sub mnu_ModifierPart_Click(sender As System.Object, e As System.EventArgs) Handles pop_ts_ModifierPartenaire.Click, mnu_ModifierPartenaire.Click
        Opport_part_Modifier()
    End Sub
    Private Sub mnu_Modifieraction_Click(sender As System.Object, e As System.EventArgs) Handles mnu_ModifierAction.Click, pop_ts_ModifierAction.Click

    End Sub
    Private Sub mnu_Supprimeraction_Click(sender As System.Object, e As System.EventArgs) Handles mnu_SupprimerAction.Click, pop_ts_SupprimerAction.Click

    End Sub
#End Region

#Region "Menu Action"
    Private Sub mnu_Action_Priorite0_Click(sender As System.Object, e As System.EventArgs) Handles pop_ts_PrioriteAction_0.Click

    End Sub
    Private Sub mnu_Action_Priorite1_Click(sender As System.Object, e As System.EventArgs) Handles pop_ts_PrioriteAction_1.Click

    End Sub
    Private Sub mnu_Action_Priorite2_Click(sender As System.Object, e As System.EventArgs) Handles pop_ts_PrioriteAction_2.Click

    End Sub
    Private Sub mnu_Action_Etat0_Click(sender As System.Object, e As System.EventArgs) Handles pop_ts_EtatAction_0.Click

    End Sub
    Private Sub mnu_Action_Etat1_Click(sender As System.Object, e As System.EventArgs) Handles pop_ts_EtatAction_1.Click

    End Sub
    Private Sub mnu_Action_Etat2_Click(sender As System.Object, e As System.EventArgs) Handles pop_ts_EtatAction_2.Click

    End Sub
    Private Sub mnu_Action_Etat3_Click(sender As System.Object, e As System.EventArgs) Handles pop_ts_EtatAction_3.Click

    End Sub

    Private Sub mnu_Action_Afaire_Click(sender As System.Object, e As System.EventArgs) Handles pop_ts_ActionAfaire.Click

    End Sub
#End Region

#Region "ToolBar ChangementAffichage"
#Region "Liste à lapin"

    ''' <summary>
    ''' The toolbar view buttons call the same ChangementAffichage methods as the Aller menu items,
    ''' and each method re-checks both, so clicking either keeps the two marks equal.
    ''' </summary>
    Private Sub ts_btn_General_Click(sender As System.Object, e As System.EventArgs) Handles ts_btn_General.Click
        ChangementAffichage_general()
    End Sub
    Private Sub ts_btn_ListeContact_Click(sender As System.Object, e As System.EventArgs) Handles ts_btn_ListeContact.Click
        ChangementAffichage_Contacts()
    End Sub
    Private Sub ts_btn_ListeSocietes_Click(sender As System.Object, e As System.EventArgs) Handles ts_btn_ListeSocietes.Click
        ChangementAffichage_Societes()
    End Sub
    Private Sub ts_btn_ListeOpportunites_Click(sender As System.Object, e As System.EventArgs) Handles ts_btn_ListeOpportunites.Click
        ChangementAffichage_Opportunités()
    End Sub
    Private Sub ts_btn_ListeActions_Click(sender As System.Object, e As System.EventArgs) Handles ts_btn_ListeActions.Click
        ChangementAffichage_Actions()
    End Sub
    Private Sub ts_btn_ListePartenaires_Click(sender As System.Object, e As System.EventArgs) Handles ts_btn_ListePartenaires.Click
        ChangementAffichage_Partenaires()
    End Sub
    Private Sub ts_btn_ListeConcurrents_Click(sender As System.Object, e As System.EventArgs) Handles ts_btn_ListeConcurrents.Click
        ChangementAffichage_Concurrents()
    End Sub
#End Region
#End Region

#Region "ToolBar Enregistrer Supprimer Imprimer"

    'Enregistrer
    Private Sub btn_ts_Outils_Enregistrer_Fermer_Click(sender As System.Object, e As System.EventArgs) Handles btn_ts_Outils_Enregistrer_Fermer.Click
        ' Moving the focus before saving lets the control being edited raise its leave and
        ' validation events before the save reads the data. Every toolbar save, delete and
        ' navigation button does this.
        Me.Select(True, True)
        If Groupe_Saisie_Enregistrer(False) Then Hide()
    End Sub
    Private Sub btn_ts_Outils_Enregistrer_Click(sender As System.Object, e As System.EventArgs) Handles btn_ts_Outils_Enregistrer.Click
        Me.Select(True, True)
        Groupe_Saisie_Enregistrer(False)
    End Sub
    Private Sub btn_ts_Outils_Enregistrer_Nouveau_Click(sender As System.Object, e As System.EventArgs) Handles btn_ts_Outils_Enregistrer_Nouveau.Click
        Me.Select(True, True)
        If Groupe_Saisie_Enregistrer(False) Then Groupe_Saisie_Initialiser()
    End Sub

    'Supprimer 
    Private Sub btn_ts_Outils_Supprimer_Click(sender As System.Object, e As System.EventArgs) Handles btn_ts_Outils_Supprimer.Click
        Me.Select(True, True)
        Groupe_Saisie_Supprimer()
    End Sub

    'Imprimer
    Private Sub btn_ts_Outils_Apercu_Click(sender As System.Object, e As System.EventArgs) Handles btn_ts_Outils_Apercu.Click
        ' The toolbar preview and print buttons mirror the File menu: the view is prepared first,
        ' then printing is delegated to _WinPrint.
        Impression_Init()
        _WinPrint.Ouvrir_Apercu()
    End Sub
    Private Sub btn_ts_Outils_Imprimer_Click(sender As System.Object, e As System.EventArgs) Handles btn_ts_Outils_Imprimer.Click
        Impression_Init()
        _WinPrint.Impression_Directe()
    End Sub
#End Region

#Region "ToolBar Edition"

    'Couper Copier Coller
    Private Sub btn_ts_Outils_Couper_Click(sender As System.Object, e As System.EventArgs) Handles btn_ts_Outils_Couper.Click
        Edition_Couper()
    End Sub
    Private Sub btn_ts_Outils_Copier_Click(sender As System.Object, e As System.EventArgs) Handles btn_ts_Outils_Copier.Click
        Edition_Copier()
    End Sub
    Private Sub btn_ts_Outils_Coller_Click(sender As System.Object, e As System.EventArgs) Handles btn_ts_Outils_Coller.Click
        Edition_Coller()
    End Sub
#End Region

#Region "ToolBar Navigation"

    ''' <summary>
    ''' The logbook navigation buttons move focus first, like the other toolbar navigation buttons.
    ''' </summary>
    Private Sub btn_ts_Outils_LivreBord_Precedent_Click(sender As System.Object, e As System.EventArgs) Handles btn_ts_Outils_LivreBord_Precedent.Click
        Me.Select(True, True)
        Navigation_LivreBord_Previous()
    End Sub

    Private Sub btn_ts_Outils_LivreBord_Suivant_Click(sender As System.Object, e As System.EventArgs) Handles btn_ts_Outils_LivreBord_Suivant.Click
        Me.Select(True, True)
        Navigation_LivreBord_Next()
    End Sub

    Private Sub btn_ts_Outils_Element_Premier_Click(sender As System.Object, e As System.EventArgs) Handles btn_ts_Outils_Element_Premier.Click
        Me.Select(True, True)
        Navigation_First()
    End Sub

    Private Sub btn_ts_Outils_Element_Precedent_Click(sender As System.Object, e As System.EventArgs) Handles btn_ts_Outils_Element_Precedent.Click
        Me.Select(True, True)
        Navigation_Previous()
    End Sub

    Private Sub btn_ts_Outils_Element_Suivant_Click(sender As System.Object, e As System.EventArgs) Handles btn_ts_Outils_Element_Suivant.Click
        Me.Select(True, True)
        Navigation_Next()
    End Sub

    Private Sub btn_ts_Outils_Element_Dernier_Click(sender As System.Object, e As System.EventArgs) Handles btn_ts_Outils_Element_Dernier.Click
        Me.Select(True, True)
        Navigation_Last()
    End Sub
#End Region


    'Modifier Supprimer
    Private Sub btn_ts_Action_Modifier_Click(sender As System.Object, e As System.EventArgs) Handles btn_ts_Action_Modifier.Click

    End Sub
    Private Sub btn_ts_Action_Supprimer_Click(sender As System.Object, e As System.EventArgs) Handles btn_ts_Action_Supprimer.Click

    End Sub
    ''' <summary>
    ''' The main face of the geolocation split button opens the map, while its drop-down items only
    ''' choose whether establishments are included.
    ''' </summary>
    Private Sub btn_ts_Outils_GeoLoc_ButtonClick(sender As System.Object, e As System.EventArgs) Handles btn_ts_Outils_GeoLoc.ButtonClick
        Map_Ouvrir_Formulaire_Geolocalisation()
    End Sub
    Private Sub btn_ts_Outils_GeoLoc_Soc_Click(sender As System.Object, e As System.EventArgs) Handles btn_ts_Outils_GeoLoc_Soc.Click
        Map_Switch_Etablissements(False)
    End Sub
    Private Sub btn_ts_Outils_GeoLoc_SocEtab_Click(sender As System.Object, e As System.EventArgs) Handles btn_ts_Outils_GeoLoc_SocEtab.Click
        Map_Switch_Etablissements(True)
    End Sub

#Region "Notes"
    Private Sub Split_Memo_SplitterMoved(sender As Object, e As System.Windows.Forms.SplitterEventArgs) Handles Split_Memo.SplitterMoved
        ' The splitter position is saved to the user preferences only after load, so the initial
        ' layout does not overwrite the stored value.
        If _FormulaireCharge Then _oUser.App_Notes_SplitPosition = Split_Memo.SplitPosition
    End Sub
#End Region

#Region "Impression"
    ''' <summary>
    ''' List views print landscape with scale adjustment available, and each grid gets a caption
    ''' made of the short title, " - ", and the view label. For example, a short title "ABC" and a
    ''' label "Partenaires" give "ABC - Partenaires". General, Creation and AUCUN fall to the
    ''' portrait settings with no adjustment.
    ''' </summary>
    Private Sub Impression_Init()
        Select Case _EcranCourant
            Case eEcran.CONTACTS
                _WinPrint.AdjustmentVisible = True
                _WinPrint.PageSettings.Landscape = True
                ' The contacts caption takes its text from _oLocal instead of a toolbar label,
                ' unlike the other lists.
                gri_ListeContact.CaptionText = _Formulaire_Titre_Court & " - " & _oLocal.GetText(Asy.IdRes, "_#0024", "Liste des contacts")
                ' InitPrint is called after the caption is set, so the caption is in place when
                ' the grid prepares to print.
                gri_ListeContact.InitPrint()
                Exit Sub
            Case eEcran.SOCIETES
                _WinPrint.AdjustmentVisible = True
                _WinPrint.PageSettings.Landscape = True
                gri_ListeSociete.CaptionText = _Formulaire_Titre_Court & " - " & lbl_ts_Societe_Titre.Text
                gri_ListeSociete.InitPrint()
                Exit Sub
            Case eEcran.CONCURRENTS
                _WinPrint.AdjustmentVisible = True
                _WinPrint.PageSettings.Landscape = True
                gri_ListeConc.CaptionText = _Formulaire_Titre_Court & " - " & lbl_ts_Concurrent_Titre.Text
                gri_ListeConc.InitPrint()
                Exit Sub
            Case eEcran.PARTENAIRES
                _WinPrint.AdjustmentVisible = True
                _WinPrint.PageSettings.Landscape = True
                gri_ListePart.CaptionText = _Formulaire_Titre_Court & " - " & lbl_ts_Partenaire_Titre.Text
                gri_ListePart.InitPrint()
                Exit Sub
            Case eEcran.OPPORTUNITES
                _WinPrint.AdjustmentVisible = True
                _WinPrint.PageSettings.Landscape = True
                gri_ListeOpport.CaptionText = _Formulaire_Titre_Court & " - " & lbl_ts_Opport_Titre.Text
                gri_ListeOpport.InitPrint()
                Exit Sub
            Case eEcran.RDV
                _WinPrint.AdjustmentVisible = True
                _WinPrint.PageSettings.Landscape = True
                gri_ListeAction.CaptionText = _Formulaire_Titre_Court & " - " & lbl_ts_Action_Titre.Text
                gri_ListeAction.InitPrint()
                Exit Sub
            ' Without this branch, a landscape setting left over from printing a list would carry
            ' over to a General or Creation print.
            Case Else
                _WinPrint.AdjustmentVisible = False
                _WinPrint.PageSettings.Landscape = False
        End Select
    End Sub
    ''' <summary>
    ''' The PrintDocument raises this handler for every page while e.HasMorePages is True. Each page
    ''' starts fresh, with a new page, reset scale and margins, and the footer, before the view's
    ''' content is drawn.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles _
        PrintDocument1.PrintPage

        _WinPrint.NewPage()
        _WinPrint.Reinitialiser_Echelle_et_Marges(e)
        _WinPrint.Imprimer_bas_page(e, False)

        Select Case _EcranCourant
            ' Both the General and Creation views print the group detail rather than a grid.
            Case eEcran.GENERAL, eEcran.CREATION
                Impression_Detail(e)
            Case eEcran.CONTACTS
                ' The scale is recomputed on every page before the grid prints with
                ' _WinPrint.PrintScale. The grid's PrintPage decides whether more pages follow.
                _WinPrint.Ajuster_Echelle_Impression(e, gri_ListeContact)
                gri_ListeContact.PrintPage(e, _WinPrint.PrintScale)
            Case eEcran.SOCIETES
                _WinPrint.Ajuster_Echelle_Impression(e, gri_ListeSociete)
                gri_ListeSociete.PrintPage(e, _WinPrint.PrintScale)
            Case eEcran.CONCURRENTS
                _WinPrint.Ajuster_Echelle_Impression(e, gri_ListeConc)
                gri_ListeConc.PrintPage(e, _WinPrint.PrintScale)
            Case eEcran.PARTENAIRES
                _WinPrint.Ajuster_Echelle_Impression(e, gri_ListePart)
                gri_ListePart.PrintPage(e, _WinPrint.PrintScale)
            ' Opportunities and actions have their own routines because they print more than the
            ' grid alone.
            Case eEcran.OPPORTUNITES
                Impression_ListeOpport(e)
            Case eEcran.RDV
                Impression_ListeAction(e)
            Case Else
                ' For any other view the page carries only the footer, and because HasMorePages is
                ' not set, printing stops after one page.
                Exit Sub
        End Select
    End Sub
    ''' <summary>
    ''' Prints in two phases, tracked by _WinPrint.Paragraph. In phase 0 it prints the title, the
    ''' cancelled mark and the General tab's data controls, then queues the notes. Later pages print
    ''' the queued text. The selected tab is saved and restored, because the General tab must be
    ''' selected while its controls are printed.
    ''' </summary>
    Private Sub Impression_Detail(e As System.Drawing.Printing.PrintPageEventArgs)
        Dim l_Point As System.Drawing.Point
        Dim l_Onglet As TabPage


        l_Point = New System.Drawing.Point
        l_Onglet = ongr_Groupe.SelectedTab

        If _WinPrint.Paragraph = 0 Then
            _WinPrint.Imprimer_Titre(e, Text)
            ' The cancelled mark is added under the title only when the group row is flagged
            ' annule.
            If row_DetailGroupe.annule Then
                _WinPrint.Imprimer_Annule(e)
            End If
            ongr_Groupe.SelectedTab = ong_General
            ' The offset moves every control so that txt_Lib_Groupe lands on the margin, 50 units
            ' lower. For example, with MarginBounds at (100, 100) and the box at Left 12, Top 20,
            ' the offset is (88, 130), so the box prints at (100, 150).
            l_Point.X = e.MarginBounds.X - txt_Lib_Groupe.Left
            l_Point.Y = e.MarginBounds.Y - txt_Lib_Groupe.Top + 50
            _oVSCtlManager.Imprimer_Controles_DataBox(e, ong_General.Controls, l_Point, False)

            'Imprimer les notes !

            If _oUser.Pref_Detail_ImpNotes AndAlso _WinMemo.Count > 0 Then
                ' This runs only when the user preference asks for notes and at least one memo
                ' exists. The list is handed to _WinPrint and the paragraph is advanced, so the
                ' next PrintPage call, requested by HasMorePages, takes the text branch.
                _WinMemo.Preparer_impression_Liste(_WinPrint)
                _WinPrint.NextParagraph()
                e.HasMorePages = True
            End If
        Else
            ' Pages after the first print the text that was prepared from the memo list.
            _WinPrint.Imprimer_Texte(e)
        End If

        ' Whatever tab the user had selected comes back, even after printing switched to General.
        ongr_Groupe.SelectedTab = l_Onglet
    End Sub
    ''' <summary>
    ''' Phase 0 prints the opportunities grid over as many pages as it needs. Once the grid reports
    ''' no more pages, phase 1 runs in the same call and prints the status bar message under the
    ''' grid.
    ''' </summary>
    Private Sub Impression_ListeOpport(e As System.Drawing.Printing.PrintPageEventArgs)
        If _WinPrint.Paragraph = 0 Then
            _WinPrint.Ajuster_Echelle_Impression(e, gri_ListeOpport)
            gri_ListeOpport.PrintPage(e, _WinPrint.PrintScale)
            ' While the grid still has pages, the paragraph stays 0, so the next page continues
            ' the grid.
            If Not e.HasMorePages Then
                _WinPrint.NextParagraph()
                ' The status line starts 24 units below the last grid line. For example, a grid
                ' ending at 700 puts it at 724.
                _WinPrint.Y = gri_ListeOpport.CurrentYPrint + 24
            End If
        End If
        ' This is a separate If rather than an Else, so the status line is printed on the same
        ' page where the grid finished.
        If _WinPrint.Paragraph = 1 Then
            _WinPrint.Imprimer_Ligne(e, bar_Statut_PanelMsg.Text, 9)
        End If
    End Sub

#End Region

End Class
