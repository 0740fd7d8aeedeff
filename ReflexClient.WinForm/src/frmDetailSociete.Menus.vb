' Switches the company detail window between its screens by rebuilding the tab pages of
' ongr_Societe, and routes menu, context-menu and toolbar clicks to the form's save, print, edit,
' navigation and list routines. The general and creation screens show the General and Detail tabs,
' then each visible metadata tab from _WinMeta.Onglets; the general screen also adds Notes. Every
' other screen shows a single list tab. _EcranCourant records the current screen, and every switch
' method treats eEcran.AUCUN as "switch in progress" and does nothing while it holds. The postal
' code and city handlers share the lis_Commune popup and the _ListeCommune_Escape flag to suggest
' communes, but only when the company's country is French.
Imports ReflexClient.Common
Imports ReflexClient.Common.ReflexWinMeta
Imports ReflexClient.AppLayer
Imports ReflexCube
Imports CalreVo.Kernel

Partial Public Class frmDetailSociete
    Inherits System.Windows.Forms.Form

#Region " Changement affichage  "

    ''' <summary>
    ''' Does nothing while _EcranCourant is AUCUN, so a switch cannot start while another is
    ''' rebuilding tabs. If the general screen is already shown and no refresh is asked for, it only
    ''' reselects the General tab. Otherwise it rebuilds the general tab set. When p_Raffraichir is
    ''' True it keeps the tab the user was on if that tab is still in the new set. For example, a
    ''' refresh while a now-hidden metadata tab is selected falls back to General.
    ''' </summary>
    Private Sub ChangementAffichage_general(ByVal p_Raffraichir As Boolean)
        If _EcranCourant <> eEcran.AUCUN Then
            If _EcranCourant = eEcran.GENERAL And Not p_Raffraichir Then
                ongr_Societe.SelectedTab = ong_General
            Else
                ' Each ChangementAffichage_* method in this file tests for AUCUN, so any switch
                ' reached from events raised by Clear, Add or DoEvents returns at once until the
                ' screen value is set at the end.
                _EcranCourant = eEcran.AUCUN 'Inutile de recharger tous les onglets
                Dim lCourantOnglet As TabPage
                If p_Raffraichir Then
                    ' The selected tab must be read before TabPages.Clear, because clearing the
                    ' collection loses the selection.
                    lCourantOnglet = ongr_Societe.SelectedTab
                Else
                    lCourantOnglet = ong_General
                End If
                With ongr_Societe
                    .SuspendLayout()
                    .TabPages.Clear()
                    .TabPages.Add(ong_General)
                    .TabPages.Add(ong_Detail)
                    ' Only visible metadata pages are added, in the order of _WinMeta.Onglets, so
                    ' hiding a page there removes it from this screen on the next rebuild.
                    For Each onglet As CalreVo.Controls.VSCustomTabPage In _WinMeta.Onglets
                        If onglet.Visible Then .TabPages.Add(onglet)
                    Next
                    .TabPages.Add(ong_Notes)
                    ' The saved tab may not belong to the new set. On a refresh from the contacts
                    ' screen, for example, the selected tab is ong_ListeContacts, which is not
                    ' added here, so General is selected instead.
                    If .TabPages.Contains(lCourantOnglet) Then
                        .SelectedTab = lCourantOnglet
                    Else
                        .SelectedTab = ong_General
                    End If
                    ' Pending window messages are processed while layout is still suspended and
                    ' _EcranCourant is still AUCUN, so switch requests coming from them are
                    ' ignored.
                    System.Windows.Forms.Application.DoEvents()
                    .ResumeLayout()
                End With
                ' In every switch method in this file, the menu check marks, the section submenu
                ' and the toolbar button are set after ChangementAffichage_Init.
                ChangementAffichage_Init()
                mnut_Memo.Visible = True
                mnu_AllerGeneral.Checked = True
                ' The screen value is set only after the tabs are rebuilt, which ends the AUCUN
                ' guard. The status bar is refreshed after this assignment, so it runs with the
                ' new screen value in place.
                _EcranCourant = eEcran.GENERAL
                Formulaire_Rafraichir_Bar_Statut()
                ts_btn_General.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the creation screen with the same General, Detail and metadata tabs as the general
    ''' screen, but without the Notes tab and without showing mnut_Memo. It always selects General.
    ''' It is skipped while a switch is in progress (AUCUN) or when the creation screen is already
    ''' shown.
    ''' </summary>
    Private Sub ChangementAffichage_Creation()
        If Not (_EcranCourant = eEcran.AUCUN Or _EcranCourant = eEcran.CREATION) Then
            _EcranCourant = eEcran.AUCUN 'Inutile de recharger tous les onglets
            With ongr_Societe
                .SuspendLayout()
                .TabPages.Clear()
                .TabPages.Add(ong_General)
                .TabPages.Add(ong_Detail)
                For Each onglet As CalreVo.Controls.VSCustomTabPage In _WinMeta.Onglets
                    If onglet.Visible Then .TabPages.Add(onglet)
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
    ''' Shows only the group tab and then selects the first row of the group's company grid. Like
    ''' the other list screens, it is skipped when that screen is already current or while a switch
    ''' is in progress.
    ''' </summary>
    Private Sub ChangementAffichage_groupe()
        If _EcranCourant <> eEcran.GROUPES AndAlso _EcranCourant <> eEcran.AUCUN Then
            _EcranCourant = eEcran.AUCUN 'Inutile de recharger tous les onglets
            With ongr_Societe
                .SuspendLayout()
                .TabPages.Clear()
                .TabPages.Add(ong_Groupe)
                .SelectedTab = ong_Groupe
                .ResumeLayout()
            End With
            ChangementAffichage_Init()
            mnu_AllerGroupe.Checked = True
            mnut_Groupe.Visible = True
            ts_btn_Groupe.Checked = True
            ' The first row is selected after the tab is visible, so the grid has been laid out on
            ' the page.
            gri_ListeSocietesGroupe.Select(0)
            _EcranCourant = eEcran.GROUPES
            Formulaire_Rafraichir_Bar_Statut()
        End If
    End Sub

    ''' <summary>
    ''' Shows only the establishment list tab. The New establishment toolbar button is enabled when
    ''' the user's profile passes at least one of three entry-right checks.
    ''' </summary>
    Private Sub ChangementAffichage_etablissements()
        If _EcranCourant <> eEcran.ETABLISSEMENTS AndAlso _EcranCourant <> eEcran.AUCUN Then
            _EcranCourant = eEcran.AUCUN 'Inutile de recharger tous les onglets
            With ongr_Societe
                .SuspendLayout()
                .TabPages.Clear()
                .TabPages.Add(ong_ListeEtablissements)
                .SelectedTab = ong_ListeEtablissements
                .ResumeLayout()
            End With
            ChangementAffichage_Init()
            mnu_AllerEtablis.Checked = True
            mnut_Etablis.Visible = True
            ts_btn_ListeEtablissements.Checked = True
            ' All three TestRegistre calls run, because And does not short-circuit. For example,
            ' with only autorisation_saisie_client granted, the test is Not False And Not False
            ' And Not True, which is False, so the button is enabled.
            If Not _oUser.Profil.TestRegistre("autorisation_saisie_suspect") _
            And Not _oUser.Profil.TestRegistre("autorisation_saisie_prospect") _
            And Not _oUser.Profil.TestRegistre("autorisation_saisie_client") Then
                btn_ts_Etablis_Nouveau.Enabled = False
            Else
                btn_ts_Etablis_Nouveau.Enabled = True
            End If
            gri_ListeEtablis.Select(0)
            _EcranCourant = eEcran.ETABLISSEMENTS
            Formulaire_Rafraichir_Bar_Statut()
        End If
    End Sub

    ''' <summary>
    ''' Shows only the subsidiaries tab. Unlike the other list screens, no grid row is preselected
    ''' here, and the status bar is refreshed before the toolbar button is checked.
    ''' </summary>
    Private Sub ChangementAffichage_filiales()
        If _EcranCourant <> eEcran.FILIALES AndAlso _EcranCourant <> eEcran.AUCUN Then
            _EcranCourant = eEcran.AUCUN 'Inutile de recharger tous les onglets
            With ongr_Societe
                .SuspendLayout()
                .TabPages.Clear()
                .TabPages.Add(ong_ListeFiliales)
                .SelectedTab = ong_ListeFiliales
                .ResumeLayout()

            End With
            ChangementAffichage_Init()
            mnu_AllerFiliales.Checked = True
            mnut_Filiales.Visible = True
            _EcranCourant = eEcran.FILIALES
            Formulaire_Rafraichir_Bar_Statut()
            ts_btn_ListeFiliales.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Shows only the contact list tab, checks the matching menu item and toolbar button, and
    ''' selects the first contact row.
    ''' </summary>
    Private Sub ChangementAffichage_Contacts()
        If _EcranCourant <> eEcran.CONTACTS AndAlso _EcranCourant <> eEcran.AUCUN Then
            _EcranCourant = eEcran.AUCUN 'Inutile de recharger tous les onglets
            With ongr_Societe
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
    ''' Shows only the opportunity list tab and selects the first opportunity row, following the
    ''' same guard and order as the other list screens.
    ''' </summary>
    Private Sub ChangementAffichage_Opportunités()
        If _EcranCourant <> eEcran.OPPORTUNITES AndAlso _EcranCourant <> eEcran.AUCUN Then
            _EcranCourant = eEcran.AUCUN 'Inutile de recharger tous les onglets
            With ongr_Societe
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
        End If
    End Sub

    ''' <summary>
    ''' Shows only the appointment list tab and selects the first appointment row.
    ''' </summary>
    Private Sub ChangementAffichage_Rdv()
        If _EcranCourant <> eEcran.RDV AndAlso _EcranCourant <> eEcran.AUCUN Then
            _EcranCourant = eEcran.AUCUN 'Inutile de recharger tous les onglets
            With ongr_Societe
                .SuspendLayout()
                .TabPages.Clear()
                .TabPages.Add(ong_ListeRdv)
                .SelectedTab = ong_ListeRdv
                .ResumeLayout()
            End With
            ChangementAffichage_Init()
            mnu_AllerRdv.Checked = True
            mnut_Rdv.Visible = True
            ts_btn_ListeRdv.Checked = True
            gri_ListeRdv.Select(0)
            _EcranCourant = eEcran.RDV
            Formulaire_Rafraichir_Bar_Statut()
        End If
    End Sub

    ''' <summary>
    ''' Shows only the task list tab and selects the first task row.
    ''' </summary>
    Private Sub ChangementAffichage_Taches()
        If _EcranCourant <> eEcran.TACHES AndAlso _EcranCourant <> eEcran.AUCUN Then
            _EcranCourant = eEcran.AUCUN 'Inutile de recharger tous les onglets
            With ongr_Societe
                .SuspendLayout()
                .TabPages.Clear()
                .TabPages.Add(ong_ListeTaches)
                .SelectedTab = ong_ListeTaches
                .ResumeLayout()
            End With
            ChangementAffichage_Init()
            mnu_AllerTache.Checked = True
            mnut_Taches.Visible = True
            ts_btn_ListeTache.Checked = True
            gri_ListeTache.Select(0)
            _EcranCourant = eEcran.TACHES
            Formulaire_Rafraichir_Bar_Statut()
        End If
    End Sub

    ''' <summary>
    ''' Shows only the partner list tab and selects the first partner row.
    ''' </summary>
    Private Sub ChangementAffichage_Partenaires()
        If _EcranCourant <> eEcran.PARTENAIRES AndAlso _EcranCourant <> eEcran.AUCUN Then
            _EcranCourant = eEcran.AUCUN 'Inutile de recharger tous les onglets
            With ongr_Societe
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
        End If
    End Sub

    ''' <summary>
    ''' Shows only the competitor list tab and selects the first competitor row.
    ''' </summary>
    Private Sub ChangementAffichage_Concurrents()
        If _EcranCourant <> eEcran.CONCURRENTS AndAlso _EcranCourant <> eEcran.AUCUN Then
            _EcranCourant = eEcran.AUCUN 'Inutile de recharger tous les onglets
            With ongr_Societe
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
        End If
    End Sub

    ''' <summary>
    ''' Shows the cube tab for one cube type. This method does not skip when the cube screen is
    ''' already current, so moving from one cube type to another rebuilds the screen. If the type is
    ''' not in the licensed cube table, nothing changes, including _EcranCourant.
    ''' </summary>
    Private Sub ChangementAffichage_Cubes(ByVal p_TypeCube As eTypeCube)
        If _EcranCourant <> eEcran.AUCUN Then
            ' FindByTypeCube is the typed-dataset lookup on the table's key, and it returns
            ' Nothing when no licensed row matches the requested type.
            Dim lDrCube As dsCubeSchema.dtCubeInfoRow = claAppCubeProvider.dt_CubeInfoLicence.FindByTypeCube(p_TypeCube)
            If lDrCube IsNot Nothing Then
                _EcranCourant = eEcran.AUCUN 'Inutile de recharger tous les onglets
                ' The cube context is assigned before both model lists are loaded, so the loading
                ' calls run after the new type and table id are in place.
                _Contexte_TypeCube = p_TypeCube
                _Contexte_TableListe = lDrCube.IdTableCube
                Cube_Charger_Liste_Modeles()
                ListeCube_Charger_Liste_Modeles()
                With ongr_Societe
                    .SuspendLayout()
                    .TabPages.Clear()
                    .TabPages.Add(ong_Cubes)
                    .SelectedTab = ong_Cubes
                    .ResumeLayout()
                End With
                ChangementAffichage_Init()
                ' The cube screen hides mnut_Cube, whereas the other list screens make their
                ' section submenu visible.
                mnut_Cube.Visible = False
                ' The toolbar holds one cube button per cube type, and the button is looked up by
                ' the requested type.
                ts_btn_Cube(p_TypeCube).Checked = True
                _EcranCourant = eEcran.CUBES
                ' The cube lists are localized after the screen value is set to CUBES and before
                ' the status bar is refreshed.
                Formulaire_Localiser_Cubes_Listes()

                Formulaire_Rafraichir_Bar_Statut()
            End If
        End If
    End Sub

#End Region

#Region " Affichage sous menus et barres "

    ''' <summary>
    ''' Each Basculer method flips its flag and then applies it. Option_Afficher applies all three
    ''' flags without changing them.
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
    ''' The menu check mark and the bar's visibility come from the same flag, so they always agree
    ''' after any call.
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

    Private Sub Option_Afficher()
        Option_Afficher_BarreOutlook()
        Option_Afficher_BarreOutils()
        Option_Afficher_BarreStatut()
    End Sub

#End Region

#Region " Fermeture "

    ''' <summary>
    ''' Print setup runs without Impression_Init, while preview and direct print both call
    ''' Impression_Init first.
    ''' </summary>
    Private Sub mnu_ConfigurerImpression_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_Configurer_Impression.Click
        _WinPrint.Configurer_Impression()
    End Sub

    Private Sub mnu_Apercu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Apercu.Click
        Impression_Init()
        _WinPrint.Ouvrir_Apercu()
    End Sub

    Private Sub mnu_Imprimer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Imprimer.Click
        Impression_Init()
        _WinPrint.Impression_Directe()
    End Sub

    ''' <summary>
    ''' Saves with True, whereas the other save commands pass False. The window is only hidden, not
    ''' closed, and only when the save routine returns True.
    ''' </summary>
    Private Sub mnu_Quitter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Quitter.Click
        If Societe_Saisie_Enregistrer(True) Then Me.Hide()
    End Sub

#End Region

#Region " Menu Affichage "

#Region " Section Fenêtre Détail "

    Private Sub mnu_BarreMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_BarreOutlook.Click
        Option_Basculer_BarreOutlook()
    End Sub

    Private Sub mnu_BarreOutils_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_BarreOutils.Click
        Option_Basculer_BarreOutils()
    End Sub

    Private Sub mnu_BarreEtat_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_BarreStatut.Click
        Option_Basculer_BarreStatut()
    End Sub

#End Region

#Region " Sections Affichage "

    Private Sub mnu_AllerGeneral_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_AllerGeneral.Click
        ChangementAffichage_general(False)
    End Sub

    Private Sub mnu_AllerContact_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_AllerContacts.Click
        ChangementAffichage_Contacts()
    End Sub

    Private Sub mnu_AllerEtablissement_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_AllerEtablis.Click
        ChangementAffichage_etablissements()
    End Sub

    Private Sub mnu_AllerGroupe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_AllerGroupe.Click
        ChangementAffichage_groupe()
    End Sub

    Private Sub mnu_AllerFiliales_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_AllerFiliales.Click
        ChangementAffichage_filiales()
    End Sub

    Private Sub mnu_AllerOpportunites_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_AllerOpportunites.Click
        ChangementAffichage_Opportunités()
    End Sub

    Private Sub mnu_AllerRdv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_AllerRdv.Click
        ChangementAffichage_Rdv()
    End Sub

    Private Sub mnu_AllerTache_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_AllerTache.Click
        ChangementAffichage_Taches()
    End Sub

    Private Sub mnu_AllerPartenaires_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_AllerPartenaires.Click
        ChangementAffichage_Partenaires()
    End Sub

    Private Sub mnu_AllerConcurrents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_AllerConcurrents.Click
        ChangementAffichage_Concurrents()
    End Sub

#End Region

#Region "Section Aller "

    Private Sub mnu_ElementPremier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Element_Premier.Click
        Navigation_First()
    End Sub

    Private Sub mnu_ElementPrecedent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Element_Precedent.Click
        Navigation_Previous()
    End Sub

    Private Sub mnu_ElementSuivant_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Element_Suivant.Click
        Navigation_Next()
    End Sub

    Private Sub mnu_ElementDernier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Element_Dernier.Click
        Navigation_Last()
    End Sub

#End Region

#End Region

#Region " Menu Fichier "

    ''' <summary>
    ''' The save result is ignored here, so the window stays open whether or not the save succeeds.
    ''' </summary>
    Private Sub mnu_Enregistrer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_Enregistrer.Click
        Societe_Saisie_Enregistrer(False)
    End Sub

    Private Sub mnu_Enregistrer_Fermer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_Enregistrer_Fermer.Click
        If Societe_Saisie_Enregistrer(False) Then
            Me.Hide()
        End If
    End Sub

    ''' <summary>
    ''' A new blank entry is started only after a successful save, so a failed save keeps the user's
    ''' current input.
    ''' </summary>
    Private Sub mnu_Enregistrer_Nouveau_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_Enregistrer_Nouveau.Click
        If Societe_Saisie_Enregistrer(False) Then Societe_Saisie_Initialiser()
    End Sub

    Private Sub mnu_Supprimer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Supprimer.Click
        Societe_Saisie_Supprimer()
    End Sub

    Private Sub mnu_Reactiver_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Reactiver.Click
        Societe_Saisie_Reactiver()
    End Sub

#End Region

#Region " Menu Edition "

    Private Sub mnu_Copier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Copier.Click
        Edition_Copier()
    End Sub

    Private Sub mnu_Couper_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Couper.Click
        Edition_Couper()
    End Sub

    Private Sub mnu_Coller_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Coller.Click
        Edition_Coller()
    End Sub

    Private Sub mnu_SelectionnerTout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_SelectionnerTout.Click
        Edition_SelectionnerTout()
    End Sub

#End Region

#Region " Section contact "

    Private Sub mnu_NouveauContact_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_NouveauContact.Click, pop_ts_NouveauContact.Click
        ' The new contact is linked to the current company's id; the second argument is passed as
        ' 0.
        Contact_Nouveau(Row_DetailSociete.id_societe, 0)
    End Sub

    Private Sub mnu_ModifierContact_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_ModifierContact.Click, pop_ts_ModifierContact.Click
        Contact_Modifier()
    End Sub

    Private Sub mnu_SupprimerContact_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_SupprimerContact.Click, pop_ts_SupprimerContact.Click
        Contact_Supprimer()
    End Sub

    Private Sub mnu_AjouterFavoriscontact_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_AjouterFavorisContacts.Click, pop_ts_AjouterFavorisContact.Click
    End Sub

    Private Sub mnu_RetirerFavoriscontact_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_RetirerFavorisContact.Click, pop_ts_RetirerFavorisContact.Click
    End Sub

#End Region

#Region " Section Etablissement "

    Private Sub mnu_Nouveauetablis_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_NouveauEtablis.Click, pop_ts_NouveauEtablis.Click
        ' The new establishment receives the current company's id and its relation type from
        ' Row_DetailSociete.
        Etablis_Nouveau(Row_DetailSociete.id_societe, Row_DetailSociete.id_type_relation)
    End Sub

    Private Sub mnu_Modifieretablis_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_ModifierEtablis.Click, pop_ts_ModifierEtablis.Click
        ' Modify and delete act on whatever row is selected in gri_ListeEtablis.
        Etablis_Modifier(gri_ListeEtablis)
    End Sub

    Private Sub mnu_Supprimeretablis_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_SupprimerEtablis.Click, pop_ts_SupprimerEtablis.Click
        Etablis_Supprimer(gri_ListeEtablis)
    End Sub

#End Region

#Region " Section Groupe "

    Private Sub mnu_ModifierSocieteGroupe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_ModifierSocieteGroupe.Click, pop_ts_ModifierSocieteGroupe.Click
    End Sub

#End Region

#Region " Section Filiale "

    Private Sub mnu_Nouveaufiliale_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_NouveauFiliale.Click, pop_ts_NouveauFiliale.Click
        ' The subsidiary commands use the Relation_* routines, the same ones called by the
        ' subsidiaries toolbar buttons.
        Relation_Nouveau()
    End Sub

    Private Sub mnu_Modifierfiliale_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_ModifierFiliale.Click, pop_ts_ModifierFiliale.Click
        Relation_Modifier()
    End Sub

    Private Sub mnu_Supprimerfiliale_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_SupprimerFiliale.Click, pop_ts_SupprimerFiliale.Click
        Relation_Supprimer()
    End Sub

    Private Sub mnu_Recentrerfiliale_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_RecentrerFiliale.Click, pop_ts_RecentrerFiliale.Click
        ' Recentre the subsidiary view through Relation_Recentrer, shared with
        ' btn_ts_Filiale_Recentrer.
        Relation_Recentrer()
    End Sub

#End Region

#Region " Section Opportunités "

    Private Sub mnu_Nouveauopport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_NouveauOpportunite.Click, pop_ts_NouveauOpport.Click
        ' The opportunity menu items and their context-menu twins both go through the Opport_*
        ' routines.
        Opport_Nouveau()
    End Sub

    Private Sub mnu_Modifieropport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_ModifierOpportunite.Click, pop_ts_ModifierOpport.Click
        Opport_Modifier()
    End Sub

    Private Sub mnu_Supprimeropport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_SupprimerOpportunite.Click, pop_ts_SupprimerOpport.Click
        Opport_Supprimer()
    End Sub

#End Region

#Region " Section Rdv "

    Private Sub mnu_NouveauRdv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_NouveauRdv.Click, pop_ts_NouveauRdv.Click
        ' The appointment commands share the Rdv_* routines with the quick-create toolbar button.
        Rdv_Nouveau()
    End Sub

    Private Sub mnu_ModifierRdv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_ModifierRdv.Click, pop_ts_ModifierRdv.Click
        Rdv_Modifier()
    End Sub

    Private Sub mnu_SupprimerRdv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_SupprimerRdv.Click, pop_ts_SupprimerRdv.Click
        Rdv_Supprimer()
    End Sub

#End Region

#Region " Section Tache "

    Private Sub mnu_NouveauTache_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_NouveauTache.Click, pop_ts_NouveauTache.Click
        ' The task commands share the Tache_* routines with the quick-create toolbar button.
        Tache_Nouveau()
    End Sub

    Private Sub mnu_ModifierTache_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_ModifierTache.Click, pop_ts_ModifierTache.Click
        Tache_Modifier()
    End Sub

    Private Sub mnu_SupprimerTache_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_SupprimerTache.Click, pop_ts_SupprimerTache.Click
        Tache_Supprimer()
    End Sub

#End Region

#Region " Section Concurrents "

    Private Sub mnu_ModifierConc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_ModifierConcurrent.Click, pop_ts_ModifierConcurrent.Click
        ' Competitors offer only a modify command, handled through Opport_conc_Modifier.
        Opport_conc_Modifier()
    End Sub

#End Region

#Region " Section Partenaire "

    Private Sub mnu_ModifierPart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pop_ts_ModifierPartenaire.Click, mnu_ModifierPartenaire.Click
        ' Partners offer only a modify command, handled through Opport_part_Modifier.
        Opport_part_Modifier()
    End Sub

#End Region

#Region " Gestion Barre Outils "

    ''' <summary>
    ''' Each toolbar screen button calls the same switch method as its menu item, so both paths
    ''' follow the same guard and final checked state.
    ''' </summary>
    Private Sub ts_btn_General_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ts_btn_General.Click
        ChangementAffichage_general(False)
    End Sub

    Private Sub ts_btn_Groupe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ts_btn_Groupe.Click
        ChangementAffichage_groupe()
    End Sub

    Private Sub ts_btn_ListeEtablissements_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ts_btn_ListeEtablissements.Click
        ChangementAffichage_etablissements()
    End Sub

    Private Sub ts_btn_ListeFiliales_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ts_btn_ListeFiliales.Click
        ChangementAffichage_filiales()
    End Sub

    Private Sub ts_btn_ListeContact_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ts_btn_ListeContact.Click
        ChangementAffichage_Contacts()
    End Sub

    Private Sub ts_btn_ListeOpportunites_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ts_btn_ListeOpportunites.Click
        ChangementAffichage_Opportunités()
    End Sub

    Private Sub ts_btn_ListeRdv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ts_btn_ListeRdv.Click
        ChangementAffichage_Rdv()
    End Sub

    Private Sub ts_btn_ListeTaches_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ts_btn_ListeTache.Click
        ChangementAffichage_Taches()
    End Sub

    Private Sub ts_btn_ListePartenaires_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ts_btn_ListePartenaires.Click
        ChangementAffichage_Partenaires()
    End Sub

    Private Sub ts_btn_ListeConcurrents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ts_btn_ListeConcurrents.Click
        ChangementAffichage_Concurrents()
    End Sub

    ''' <summary>
    ''' This handler has no Handles clause, so it runs only for controls attached to it at run time
    ''' with AddHandler. The Tag is read late-bound and converted with Val, which parses leading
    ''' digits. For example, Tag "3" gives 3, while text with no leading digits gives 0, and the
    ''' result is then cast to eTypeCube.
    ''' </summary>
    Private Sub ts_btn_CubeListe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ChangementAffichage_Cubes(CType(Val(sender.tag), eTypeCube))
    End Sub

    Private Sub btn_ts_Outils_Enregistrer_Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Outils_Enregistrer_Fermer.Click
        ' Toolbar buttons do not take focus, so focus is moved inside the form first. This lets
        ' the field being edited run its leave and validation handling before the save reads the
        ' data.
        Me.Select(True, True)
        If Societe_Saisie_Enregistrer(False) Then Me.Hide()
    End Sub

    Private Sub btn_ts_Outils_Enregistrer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Outils_Enregistrer.Click
        ' Same focus move as the other toolbar save buttons, and the save result is ignored.
        Me.Select(True, True)
        Societe_Saisie_Enregistrer(False)
    End Sub

    Private Sub btn_ts_Outils_Enregistrer_Nouveau_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Outils_Enregistrer_Nouveau.Click
        ' Starts a new entry only when the save succeeds.
        Me.Select(True, True)
        If Societe_Saisie_Enregistrer(False) Then Societe_Saisie_Initialiser()
    End Sub

    Private Sub btn_ts_Outils_Supprimer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Outils_Supprimer.Click
        ' Focus is moved before deleting, as with the other toolbar record commands.
        Me.Select(True, True)
        Societe_Saisie_Supprimer()
    End Sub

    Private Sub btn_ts_Outils_Apercu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Outils_Apercu.Click
        ' Same sequence as the Preview menu item: prepare the print job, then open the preview.
        Impression_Init()
        _WinPrint.Ouvrir_Apercu()
    End Sub


    Private Sub btn_ts_Outils_Imprimer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Outils_Imprimer.Click
        ' Same sequence as the Print menu item: prepare the print job, then print directly.
        Impression_Init()
        _WinPrint.Impression_Directe()
    End Sub

    Private Sub btn_ts_Outils_Couper_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Outils_Couper.Click
        Edition_Couper()
    End Sub

    Private Sub btn_ts_Outils_Copier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Outils_Copier.Click
        Edition_Copier()
    End Sub

    Private Sub btn_ts_Outils_Coller_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Outils_Coller.Click
        Edition_Coller()
    End Sub

    Private Sub btn_ts_Outils_LivreBord_Precedent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Outils_LivreBord_Precedent.Click
        ' The logbook navigation buttons move focus out of the current field before changing
        ' record, like the save buttons.
        Me.Select(True, True)
        Navigation_LivreBord_Previous()
    End Sub

    Private Sub btn_ts_Outils_LivreBord_Suivant_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Outils_LivreBord_Suivant.Click
        Me.Select(True, True)
        Navigation_LivreBord_Next()
    End Sub

    Private Sub btn_ts_Outils_Element_Premier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Outils_Element_Premier.Click
        ' Record navigation from the toolbar moves focus first. The menu navigation items call the
        ' same Navigation_* routines without this step.
        Me.Select(True, True)
        Navigation_First()
    End Sub

    Private Sub btn_ts_Outils_Element_Precedent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Outils_Element_Precedent.Click
        Me.Select(True, True)
        Navigation_Previous()
    End Sub

    Private Sub btn_ts_Outils_Element_Suivant_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Outils_Element_Suivant.Click
        Me.Select(True, True)
        Navigation_Next()
    End Sub

    Private Sub btn_ts_Outils_Element_Dernier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Outils_Element_Dernier.Click
        Me.Select(True, True)
        Navigation_Last()
    End Sub

    Private Sub btn_ts_Outils_Nouveau_Rdv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Outils_Rdv_Nouveau_Rapide.Click
        ' Quick creation of an appointment from the toolbar, sharing Rdv_Nouveau with the
        ' appointment menu.
        Rdv_Nouveau()
    End Sub

    Private Sub btn_ts_Outils_Nouvelle_Tache_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Outils_Tache_Nouveau_Rapide.Click
        ' Quick creation of a task from the toolbar, sharing Tache_Nouveau with the task menu.
        Tache_Nouveau()
    End Sub

    Private Sub btn_ts_Outils_GeoLoc_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Outils_GeoLoc.ButtonClick
        ' Clicking the main part of the split button only moves focus; the map is opened by its
        ' drop-down items.
        Me.Select(True, True)
    End Sub

    Private Sub btn_ts_Outils_GeoLoc_Soc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Outils_GeoLoc_Soc.Click
        ' False shows the company alone on the map; True below also includes its establishments.
        Map_Switch_Avec_ou_Sans_Etablissements(False)
    End Sub

    Private Sub btn_ts_Outils_GeoLoc_SocEtab_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Outils_GeoLoc_SocEtab.Click
        Map_Switch_Avec_ou_Sans_Etablissements(True)
    End Sub

#Region " Bar Outils Etablissement "

    Private Sub btn_ts_Etablis_Nouveau_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Etablis_Nouveau.Click
        Etablis_Nouveau(Row_DetailSociete.id_societe, Row_DetailSociete.id_type_relation)
    End Sub

    Private Sub btn_ts_Etablis_Modifier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Etablis_Modifier.Click
        Etablis_Modifier(gri_ListeEtablis)
    End Sub

    Private Sub btn_ts_Etablis_Supprimer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Etablis_Supprimer.Click
        Etablis_Supprimer(gri_ListeEtablis)
    End Sub

#End Region

#Region " Bar outils Filiales "

    Private Sub btn_ts_Filiale_Nouveau_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Filiale_Nouveau.Click
        Relation_Nouveau()
    End Sub

    Private Sub btn_ts_Filiale_Modifier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Filiale_Modifier.Click
        Relation_Modifier()
    End Sub

    Private Sub btn_ts_Filiale_Supprimer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Filiale_Supprimer.Click
        Relation_Supprimer()
    End Sub

    Private Sub btn_ts_Filiale_Recentrer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Filiale_Recentrer.Click
        Relation_Recentrer()
    End Sub

    Private Sub cbo_ts_Filiale_Filtre_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbo_ts_Filiale_Filtre.SelectedIndexChanged
        ' The diagram is reloaded only after the form has finished loading, so setting the filter
        ' during initialization does not trigger a load.
        If _FormulaireCharge Then
            Relation_Charger_Diagramme()
        End If
    End Sub

#End Region

#End Region

#Region " Split Memo Position "

    Private Sub Split_Memo_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles Split_Memo.SplitterMoved
        ' The splitter position is written into the user's settings only after loading, so the
        ' initial placement of the splitter is not saved back.
        If _FormulaireCharge Then
            _oUser.App_Notes_SplitPosition = Split_Memo.SplitPosition
        End If
    End Sub

#End Region

#Region " Code postal "

    Private Sub txt_Code_postal_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Code_postal.Enter
        ' Each time the postal code field is entered, the Escape suppression is cleared, so
        ' suggestions appear again.
        _ListeCommune_Escape = False
    End Sub

    Private Sub txt_Code_postal_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Code_postal.Leave
        ' The commune list is shared by the postal code and city fields, so it stays open when
        ' focus moves to the list itself or to the city field.
        If Me.ActiveControl IsNot lis_Commune AndAlso Me.ActiveControl IsNot txt_Ville Then
            lis_Commune.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Keys are handled only while the commune list is open. Up and Down move the selection by one
    ''' index from the current one, Enter takes the selected commune and moves to the city field,
    ''' and Escape suppresses suggestions. Handled stops the text box from also acting on these
    ''' keys.
    ''' </summary>
    Private Sub txt_Code_postal_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Code_postal.KeyDown
        If lis_Commune.Visible Then
            If e.KeyCode = Keys.Up Then
                f_Communes_Select(lis_Commune.SelectedIndex - 1)
                e.Handled = True
            ElseIf e.KeyCode = Keys.Down Then
                f_Communes_Select(lis_Commune.SelectedIndex + 1)
                e.Handled = True
            ElseIf e.KeyCode = Keys.Enter Then
                f_Communes_Choisir_Ville()
                txt_Ville.Select() : txt_Ville.Focus()
                e.Handled = True
            ElseIf e.KeyCode = Keys.Escape Then
                If lis_Commune.Visible Then
                    ' Here Escape only sets the flag, which stops the KeyUp handler from
                    ' suggesting communes until the field is entered again.
                    _ListeCommune_Escape = True
                    e.Handled = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Suggests communes as the postal code is typed, but only for a non-null French country, for
    ''' digit or letter keys, and while Escape has not been pressed. Under 2 characters the list is
    ''' hidden. With 2 to 4 characters, communes are loaded and searched. At 5 or more, the match
    ''' count decides: one match fills both fields, no match jumps to the city field, and several
    ''' matches are searched.
    ''' </summary>
    Private Sub txt_Code_postal_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Code_postal.KeyUp

        ' The DBNull test comes first and AndAlso short-circuits, so EstUnPaysFrancais is never
        ' passed a DBNull country code.
        If Not IsDBNull(Row_DetailSociete.cod_pays) AndAlso claAppGeo.EstUnPaysFrancais(Row_DetailSociete.cod_pays) Then
            If SystemTools.Key_IsDigitOrLetter(e.KeyValue) AndAlso Not _ListeCommune_Escape Then

                If txt_Code_postal.Text.Length < 2 Then
                    lis_Commune.Visible = False
                Else
                    f_Communes_Charger_par_Code_Postal(False)
                    ' For example, typing "75" loads and searches the communes for that prefix,
                    ' while a full five-character code goes on to the match count below.
                    If txt_Code_postal.Text.Length < 5 Then
                        f_Communes_Chercher_Code_Postal()
                    Else
                        ' With exactly one commune for the full code, the entry is completed
                        ' automatically and focus jumps to the city field, skipping the list.
                        If dv_ListeCommune.Count = 1 Then
                            f_Communes_Select(0) ' changer la sélection 
                            f_Communes_Choisir_Ville() ' choisir le code postal en fonction de la combo 
                            Dim liste() As String
                            ' The selected value holds the postal code and the city separated by a
                            ' tab. The first part fills the postal code field and the second fills
                            ' the city field, both trimmed. The value needs at least two parts for
                            ' the second index to exist.
                            liste = lis_Commune.SelectedValue.Split(CType(vbTab, Char))
                            txt_Code_postal.BoxText = liste(0).Trim()
                            txt_Ville.BoxText = liste(1).Trim()
                            lis_Commune.Visible = False
                            txt_Ville.Select()
                            txt_Ville.Focus()
                        ElseIf dv_ListeCommune.Count = 0 Then
                            ' With no match, the list is closed and the user moves on to type the
                            ' city by hand.
                            lis_Commune.Visible = False
                            txt_Ville.Select()
                            txt_Ville.Focus()
                        Else
                            f_Communes_Chercher_Code_Postal()
                        End If
                    End If
                End If
            End If
        End If
    End Sub

#End Region

#Region " Ville "

    Private Sub txt_Ville_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Ville.Enter
        ' Entering the city field clears the Escape suppression. When the country is French and
        ' the postal code has 2 to 4 characters, the communes for that partial code are loaded and
        ' filtered by city, so suggestions show as soon as the field is entered.
        _ListeCommune_Escape = False

        If Not IsDBNull(Row_DetailSociete.cod_pays) AndAlso claAppGeo.EstUnPaysFrancais(Row_DetailSociete.cod_pays) AndAlso txt_Code_postal.Text.Length > 1 And txt_Code_postal.Text.Length < 5 Then
            f_Communes_Charger_par_Code_Postal(True)
            f_Communes_Chercher_Ville()
        End If
    End Sub

    Private Sub txt_Ville_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Ville.Leave
        ' The list stays open if focus moves to it or back to the postal code field. Otherwise it
        ' is closed, and once the form is loaded the department and region are recomputed from the
        ' entered city.
        If Me.ActiveControl IsNot lis_Commune AndAlso Me.ActiveControl IsNot txt_Code_postal Then
            lis_Commune.Visible = False
            If _FormulaireCharge Then
                Champs_Charger_DepartementRegion(False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same keys as in the postal code field, but Enter moves on to the country combo, and Escape
    ''' also hides the list as well as setting the suppression flag.
    ''' </summary>
    Private Sub txt_Ville_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Ville.KeyDown
        If lis_Commune.Visible Then
            If e.KeyCode = Keys.Up Then
                f_Communes_Select(lis_Commune.SelectedIndex - 1)
                e.Handled = True
            ElseIf e.KeyCode = Keys.Down Then
                f_Communes_Select(lis_Commune.SelectedIndex + 1)
                e.Handled = True
            ElseIf e.KeyCode = Keys.Enter Then
                f_Communes_Choisir_Ville()
                cbo_Pays.Select()
                cbo_Pays.Focus()
                e.Handled = True
            ElseIf e.KeyCode = Keys.Escape Then
                If lis_Commune.Visible Then
                    lis_Commune.Visible = False
                    _ListeCommune_Escape = True
                    e.Handled = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Suggests communes as the city is typed, under the same country, key and Escape conditions as
    ''' the postal code field. An empty city hides the list. With fewer than 2 postal code
    ''' characters, communes are loaded by city name; otherwise they are loaded by postal code with
    ''' True, as on entering the field.
    ''' </summary>
    Private Sub txt_Ville_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Ville.KeyUp
        If Not IsDBNull(Row_DetailSociete.cod_pays) AndAlso claAppGeo.EstUnPaysFrancais(Row_DetailSociete.cod_pays) Then
            If SystemTools.Key_IsDigitOrLetter(e.KeyValue) AndAlso Not _ListeCommune_Escape Then
                If txt_Ville.Text.Length = 0 Then
                    lis_Commune.Visible = False
                Else
                    If txt_Code_postal.Text.Length < 2 Then
                        f_Communes_Charger_par_ville()
                    Else
                        f_Communes_Charger_par_Code_Postal(True)
                    End If
                End If
                ' The city search runs after either loading path, whenever the city text is not
                ' empty. For example, with an empty postal code, typing "Ly" loads communes by
                ' city and then filters them.
                If txt_Ville.Text.Length > 0 Then f_Communes_Chercher_Ville()
            End If
        End If

    End Sub

#End Region

End Class
