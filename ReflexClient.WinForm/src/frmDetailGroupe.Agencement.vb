' Sets up the group detail form. It fills the image lists from the assembly's image resources,
' binds the group fields and combo boxes to their data, and enables, disables or relabels the
' menus, toolbar buttons and tabs according to the entry mode and whether the current group row is
' cancelled. Formulaire_Configurer is the public entry point: in creation or modify mode it first
' saves the group being edited, then either creates a new record or reloads the current one. Every
' navigation routine calls Groupe_Saisie_Enregistrer before moving _oNavigation, so the form only
' moves when the save returns True. Groupe_Saisie_Initialiser builds a fresh row, resets the child
' lists, then runs Formulaire_Agencer and Navigation_Agencer so the controls match creation mode.
#Region "Imports"

#End Region

Imports VisualBasic = Microsoft.VisualBasic

Imports System
Imports System.Data
Imports System.Resources
Imports System.Windows.Forms

Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Color
Imports System.Reflection.Emit
Imports ReflexClient.Common
Imports ReflexClient.Common.dsGroupe0

Partial Public Class frmDetailGroupe
    Inherits System.Windows.Forms.Form

#Region "Fonctions privées"

#Region "  Formulaire: général"

    ''' <summary>
    ''' Création de la liste des images.
    ''' </summary>
    Private Sub Formulaire_Charger_Images()
        ' One resource manager reads every icon from the resImages resource set of this form's own
        ' assembly.
        Dim oResMgr As ResourceManager
        oResMgr = New ResourceManager("ReflexClient.WinForm.resImages", Me.GetType().Assembly)

        '-- Les icones du potentiel
        ima_Potentiel.ImageSize = New System.Drawing.Size(44, 16)
        ' Clearing first lets this routine run again without duplicating entries. The order of the
        ' Add calls fixes each image's index: here 0 is the unknown potential and 1 to 5 are zero
        ' to four stars.
        With ima_Potentiel.Images
            .Clear()
            .Add(oResMgr.GetObject("inconnu"))
            .Add(oResMgr.GetObject("etoiles0"))
            .Add(oResMgr.GetObject("etoiles1"))
            .Add(oResMgr.GetObject("etoiles2"))
            .Add(oResMgr.GetObject("etoiles3"))
            .Add(oResMgr.GetObject("etoiles4"))
        End With

        '-- Les icones des leds
        ima_Led.ImageSize = New System.Drawing.Size(52, 16)
        With ima_Led.Images
            Dim i As Integer
            .Clear()
            ' The loop builds led00sur10 through led09sur10, since i is a single digit after the
            ' literal 0; for example, i = 3 gives led03sur10. led10sur10 is added after the loop,
            ' giving eleven images with indexes 0 to 10.
            For i = 0 To 9
                .Add(oResMgr.GetObject("led0" + i.ToString + "sur10"))
            Next
            .Add(oResMgr.GetObject("led10sur10"))
        End With

        '-- Les icones de la priorité
        ima_priorite.ImageSize = New System.Drawing.Size(16, 16)
        ' Three priority icons, at indexes 0 to 2, in the order low, normal, high.
        With ima_priorite.Images
            .Clear()
            .Add(oResMgr.GetObject("priBasse"))
            .Add(oResMgr.GetObject("priNormale"))
            .Add(oResMgr.GetObject("priHaute"))
        End With

        '-- Les icones de la famille des actions
        ima_FamilleAction.ImageSize = New System.Drawing.Size(16, 16)
        ' Six family icons, at indexes 0 to 5, in resource name order action1 to action6.
        With ima_FamilleAction.Images
            .Clear()
            .Add(oResMgr.GetObject("action1"))
            .Add(oResMgr.GetObject("action2"))
            .Add(oResMgr.GetObject("action3"))
            .Add(oResMgr.GetObject("action4"))
            .Add(oResMgr.GetObject("action5"))
            .Add(oResMgr.GetObject("action6"))
        End With

        '-- Les icones du sens des actions
        ima_SensAction.ImageSize = New System.Drawing.Size(16, 16)
        ' Incoming is index 0 and outgoing is index 1.
        With ima_SensAction.Images
            .Clear()
            .Add(oResMgr.GetObject("actionEntrant"))
            .Add(oResMgr.GetObject("actionSortant"))
        End With

        '-- Les icones de l'état les actions
        ima_EtatAction.ImageSize = New System.Drawing.Size(16, 16)
        ' Four state icons, at indexes 0 to 3, in the order to do, in progress, abandoned,
        ' finished.
        With ima_EtatAction.Images
            .Clear()
            .Add(oResMgr.GetObject("etat_a_faire"))
            .Add(oResMgr.GetObject("etat_en_cours"))
            .Add(oResMgr.GetObject("etat_abandonne"))
            .Add(oResMgr.GetObject("etat_termine"))
        End With

    End Sub

    ''' <summary>
    ''' Agencer les fonctionnalités générales du formulaire
    ''' </summary>
    Private Sub Formulaire_Agencer()

        ' bAnnule is read from the current row, so row_DetailGroupe must be loaded before this
        ' runs. bSaisie is true only in Modifier mode, so creation mode counts as read-only for
        ' all the child-list commands below.
        Dim bAnnule As Boolean = row_DetailGroupe.annule
        Dim bSaisie As Boolean = (Me._ModeSaisie = eModeSaisie.Modifier)
        Dim bGroupe As Boolean

        ' In creation the group does not exist yet, so only saving and the general tab are
        ' allowed. In Modifier mode a cancelled group can only be reactivated. Any other mode is
        ' read-only: no save, delete or reactivate.
        Select Case Me._ModeSaisie
            Case eModeSaisie.Création
                bGroupe = False
                Me.mnu_Enregistrer.Enabled = True
                Me.mnu_Supprimer.Enabled = False
                Me.mnu_Reactiver.Enabled = False
                Me.lbl_ts_Annule.Visible = False
                Me.ong_General.Enabled = True
                Me.ong_Notes.Enabled = False
            Case eModeSaisie.Modifier
                bGroupe = True
                Me.mnu_Enregistrer.Enabled = Not bAnnule
                Me.mnu_Supprimer.Enabled = Not bAnnule
                ' VB And does not short-circuit, so the privilege lookup runs even when the group
                ' is not cancelled. Reactivation needs both the cancelled flag and the privilege.
                Me.mnu_Reactiver.Enabled = bAnnule And Me._oBag.UserInfo.Privilege.Get(ePrivilege.Reactivation)
                Me.lbl_ts_Annule.Visible = bAnnule
                Me.ong_General.Enabled = Not bAnnule
                Me.ong_Notes.Enabled = Not bAnnule
            Case Else
                bGroupe = True
                Me.mnu_Enregistrer.Enabled = False
                Me.mnu_Supprimer.Enabled = False
                Me.mnu_Reactiver.Enabled = False
                Me.lbl_ts_Annule.Visible = bAnnule
                Me.ong_General.Enabled = Not bAnnule
                Me.ong_Notes.Enabled = Not bAnnule
        End Select

        ' The related-list toolbar buttons need an existing group, so they are off only in
        ' creation mode.
        Me.ts_btn_ListeActions.Enabled = bGroupe
        Me.ts_btn_ListeSocietes.Enabled = bGroupe
        Me.ts_btn_ListeContact.Enabled = bGroupe
        Me.ts_btn_ListeOpportunites.Enabled = bGroupe
        Me.ts_btn_ListePartenaires.Enabled = bGroupe
        Me.ts_btn_ListeConcurrents.Enabled = bGroupe

        ' The save variants and the toolbar buttons copy the menu states chosen in the Select
        ' Case, so these assignments must stay after it.
        Me.mnu_Enregistrer_Nouveau.Enabled = Me.mnu_Enregistrer.Enabled
        Me.mnu_Enregistrer_Fermer.Enabled = Me.mnu_Enregistrer.Enabled
        Me.btn_ts_Outils_Enregistrer.Enabled = Me.mnu_Enregistrer.Enabled
        Me.btn_ts_Outils_Enregistrer_Nouveau.Enabled = Me.mnu_Enregistrer_Nouveau.Enabled
        Me.btn_ts_Outils_Enregistrer_Fermer.Enabled = Me.mnu_Enregistrer_Fermer.Enabled
        Me.btn_ts_Outils_Supprimer.Enabled = Me.mnu_Supprimer.Enabled

        ' The memo menu follows the notes tab, which is off in creation mode and for a cancelled
        ' group.
        Me.mnut_Memo.Enabled = Me.ong_Notes.Enabled

        ' The list tabs and their menus depend only on the cancelled flag, not on the mode.
        Me.ong_ListeContacts.Enabled = Not bAnnule
        Me.ong_ListeSocietes.Enabled = Not bAnnule
        Me.ong_ListeActions.Enabled = Not bAnnule
        Me.ong_ListeOpportunites.Enabled = Not bAnnule
        Me.ong_ListeConcurrents.Enabled = Not bAnnule
        Me.ong_ListePartenaires.Enabled = Not bAnnule

        Me.mnut_Contacts.Enabled = Not bAnnule
        Me.mnut_Societes.Enabled = Not bAnnule
        Me.mnut_Actions.Enabled = Not bAnnule
        Me.mnut_Opportunites.Enabled = Not bAnnule
        Me.mnut_Concurrents.Enabled = Not bAnnule
        Me.mnut_Partenaires.Enabled = Not bAnnule

        ' For each child list, the menu item, popup item and toolbar tooltip share one caption. It
        ' reads "Modify" in Modifier mode and "Consult" otherwise, and the delete commands follow
        ' bSaisie. IIf evaluates both GetText calls before choosing one.
        Me.btn_ts_Contact_Nouveau.Visible = False
        Me.mnu_ModifierContact.Text = IIf(bSaisie, _oLocal.GetText(Asy.IdRes, "_#0265", "Modifier un contact"), _oLocal.GetText(Asy.IdRes, "_#0266", "Consulter un contact"))
        Me.pop_ts_ModifierContact.Text = Me.mnu_ModifierContact.Text
        Me.btn_ts_Contact_Modifier.ToolTipText = Me.mnu_ModifierContact.Text
        Me.mnu_SupprimerContact.Enabled = bSaisie
        Me.pop_ts_SupprimerContact.Enabled = bSaisie
        Me.btn_ts_Contact_Supprimer.Enabled = bSaisie

        ' Companies are the only child list whose new, include and exclude commands are offered
        ' here. Each command has a menu, popup and toolbar form kept in the same state.
        Me.mnu_NouveauSociete.Enabled = bSaisie
        Me.pop_ts_NouveauSociete.Enabled = bSaisie
        Me.btn_ts_Societe_Nouveau.Enabled = bSaisie
        Me.mnu_ModifierSociete.Text = IIf(bSaisie, _oLocal.GetText(Asy.IdRes, "_#0351", "Modifier une societé"), _oLocal.GetText(Asy.IdRes, "_#0352", "Consulter une societé"))
        Me.pop_ts_ModifierSociete.Text = Me.mnu_ModifierSociete.Text
        Me.btn_ts_Societe_Modifier.ToolTipText = Me.mnu_ModifierSociete.Text
        Me.mnu_SupprimerSociete.Enabled = bSaisie
        Me.pop_ts_SupprimerSociete.Enabled = bSaisie
        Me.btn_ts_Societe_Supprimer.Enabled = bSaisie
        Me.mnu_InclureSociete.Enabled = bSaisie
        Me.pop_ts_InclureSociete.Enabled = bSaisie
        Me.btn_ts_Societe_Inclure.Enabled = bSaisie
        Me.mnu_ExclureSociete.Enabled = bSaisie
        Me.pop_ts_ExclureSociete.Enabled = bSaisie
        Me.btn_ts_Societe_Exclure.Enabled = bSaisie

        Me.btn_ts_Action_Nouveau.Visible = False
        Me.mnu_ModifierAction.Text = IIf(bSaisie, _oLocal.GetText(Asy.IdRes, "_#0346", "Modifier un rendez-vous"), _oLocal.GetText(Asy.IdRes, "_#0347", "Consulter un rendez-vous"))
        Me.pop_ts_ModifierAction.Text = Me.mnu_ModifierAction.Text
        Me.btn_ts_Action_Modifier.ToolTipText = Me.mnu_ModifierAction.Text
        Me.mnu_SupprimerAction.Enabled = bSaisie
        Me.pop_ts_SupprimerAction.Enabled = bSaisie
        Me.btn_ts_Action_Supprimer.Enabled = bSaisie
        ' The state, priority and to-do popup items change the action itself, so they are also
        ' enabled only in Modifier mode.
        Me.pop_ts_EtatAction.Enabled = bSaisie
        Me.pop_ts_PrioriteAction.Enabled = bSaisie
        Me.pop_ts_ActionAfaire.Enabled = bSaisie

        Me.btn_ts_Opport_Nouveau.Visible = False
        Me.mnu_ModifierOpportunite.Text = IIf(bSaisie, _oLocal.GetText(Asy.IdRes, "_#0348", "Modifier une opportunité"), _oLocal.GetText(Asy.IdRes, "_#0349", "Consulter une opportunité"))
        Me.pop_ts_ModifierOpport.Text = Me.mnu_ModifierOpportunite.Text
        Me.btn_ts_Opport_Modifier.ToolTipText = Me.mnu_ModifierOpportunite.Text
        Me.mnu_SupprimerOpportunite.Enabled = bSaisie
        Me.pop_ts_SupprimerOpport.Enabled = bSaisie
        Me.btn_ts_Opport_Supprimer.Enabled = bSaisie

        ' Competitors and partners only get their caption switched; this routine sets no enable
        ' state for them.
        Me.mnu_ModifierConcurrent.Text = IIf(bSaisie, _oLocal.GetText(Asy.IdRes, "_#0356", "Modifier un concurrent"), _oLocal.GetText(Asy.IdRes, "_#0357", "Consulter un concurrent"))
        Me.pop_ts_ModifierConcurrent.Text = Me.mnu_ModifierConcurrent.Text
        Me.btn_ts_Concurrent_Modifier.ToolTipText = Me.mnu_ModifierConcurrent.Text

        Me.mnu_ModifierPartenaire.Text = IIf(bSaisie, _oLocal.GetText(Asy.IdRes, "_#0358", "Modifier un partenaire"), _oLocal.GetText(Asy.IdRes, "_#0359", "Consulter un partenaire"))
        Me.pop_ts_ModifierPartenaire.Text = Me.mnu_ModifierPartenaire.Text
        Me.btn_ts_Partenaire_Modifier.ToolTipText = Me.mnu_ModifierPartenaire.Text

        ' The notes commands follow the same rule: create, modify and delete only in Modifier
        ' mode.
        Me.mnu_NouveauMemo.Enabled = bSaisie
        Me.pop_ts_nouveauMemo.Enabled = bSaisie
        Me.btn_ts_Memo_Nouveau.Enabled = bSaisie
        Me.mnu_ModifierMemo.Text = IIf(bSaisie, _oLocal.GetText(Asy.IdRes, "_#0267", "Modifier une note"), _oLocal.GetText(Asy.IdRes, "_#0268", "Consulter une note"))
        Me.pop_ts_ModifierMemo.Text = Me.mnu_ModifierMemo.Text
        Me.btn_ts_Memo_Modifier.ToolTipText = Me.mnu_ModifierMemo.Text
        Me.mnu_SupprimerMemo.Enabled = bSaisie
        Me.pop_ts_SupprimerMemo.Enabled = bSaisie
        Me.btn_ts_Memo_Supprimer.Enabled = bSaisie

    End Sub

    ''' <summary>
    ''' Configurer le formulaire
    ''' </summary>
    ''' <param name="p_Mode">Mode de saisie (création, modification ou suppression</param>
    Public Function Formulaire_Configurer(ByVal p_Mode As eModeSaisie) As Boolean

        '--- Enregistrement des données du groupe en cours
        If Me._ModeSaisie = eModeSaisie.Création Or Me._ModeSaisie = eModeSaisie.Modifier Then
            ' Select(True, True) moves focus in tab order before saving, so the control being
            ' edited can validate and push its value into the binding. If the save fails, the
            ' routine returns False before anything is reloaded.
            Me.Select(True, True)
            If Not (Groupe_Saisie_Enregistrer(True)) Then
                Return False
            End If
        End If

        '--- Purge de la pile de navigation pour les listes
        Me.Contact_Plug_Liste()
        Me.Societe_Plug_Liste()

        '--- Déclenchement de la saisie (création ou modification)
        Dim OK As Boolean
        ' Creation builds a new record; any other mode reloads the current group and refreshes the
        ' general display. OK carries the result of this step, not of the earlier save.
        If p_Mode = eModeSaisie.Création Then
            OK = Me.Groupe_Saisie_Initialiser()
        Else
            OK = Me.Groupe_Saisie_Charger(False)
            Call Me.ChangementAffichage_general()
        End If

        ' The stored split position is not applied while the window is minimized, because the
        ' client area is collapsed then.
        If Not (Me.WindowState = FormWindowState.Minimized) Then
            Me.Split_Memo.SplitPosition = Me._oUser.App_Notes_SplitPosition
        End If
        ' The memo window is given the same contact list dataset as this form.
        Me._WinMemo.ds_ListeContact = Me.ds_ListeContact

        ' Both view filters reset to their first entry on every configuration. Which view that
        ' entry is depends on the rows built in Formulaire_Charger_ComboBox.
        cbo_VoirOpport.SelectedIndex = 0
        cbo_VoirAction.SelectedIndex = 0

        Return OK

    End Function

#End Region
#Region "  Formulaire: champs obligatoires"

    ''' <summary>
    ''' Connecter le dataset avec des composants du formulaire.
    ''' </summary>
    Private Sub Formulaire_Plug_Champs()

        '--- ONGLET : Général
        txt_Lib_Groupe.BindData(ds_DetailGroupe, "crmd_groupe.lib_groupe")
        ' BindData links each control to a table.column path of ds_DetailGroupe; nationality is
        ' stored as its id.
        cbo_Nationalite.BindData(ds_DetailGroupe, "crmd_groupe.id_nationalite")
        txt_site_web.BindData(ds_DetailGroupe, "crmd_groupe.site_web")
        txt_nb_Sites.BindData(ds_DetailGroupe, "crmd_groupe.nb_sites")
        txt_nb_Salaries.BindData(ds_DetailGroupe, "crmd_groupe.nb_salaries")

        ' The text limits come from the dataset schema, so the user cannot type a value longer
        ' than the column allows.
        txt_Lib_Groupe.MaxLength = ds_DetailGroupe.crmd_groupe.lib_groupeColumn.MaxLength
        txt_site_web.MaxLength = ds_DetailGroupe.crmd_groupe.site_webColumn.MaxLength

    End Sub

#End Region
#Region "  Formulaire: listes et combobox"

    ''' <summary>
    ''' Charger les listes et combobox
    ''' </summary>
    Private Sub Formulaire_Charger_ComboBox()

        ' Les nationalites
        With cbo_Nationalite
            ' The nationality list comes from the shared cache. The combo shows lib_nationalite
            ' and stores id_nationalite, the value bound to the group.
            .DataSource = Me._oCache.ds_Nationalite.crmp_nationalite
            .DisplayMember = "lib_nationalite"
            .ValueMember = "id_nationalite"
        End With

        ' Voir Actions (Toutes/Miennes)
        Me._LibelleVoirAction(_iVoirAction_Mes) = Me._oLocal.GetText(Asy.IdRes, "_#0330", "Mes actions")

        ' The table gets one row per entry of _LibelleVoirAction, with the array index as id, so
        ' the selected value equals the index; a two-entry array gives ids 0 and 1.
        Me._dt_VoirAction = New DataTable()
        With Me._dt_VoirAction
            Dim drNew As DataRow

            .Columns.Add("id", System.Type.GetType("System.Byte"))
            .Columns.Add("libelle", System.Type.GetType("System.String"))

            For i As Integer = 0 To Me._LibelleVoirAction.GetUpperBound(0)
                drNew = .NewRow()
                drNew("id") = i
                drNew("libelle") = Me._LibelleVoirAction(i)
                .Rows.Add(drNew)
            Next
        End With
        With Me.cbo_VoirAction
            .Items.Clear()
            .DataSource = Me._dt_VoirAction
            .DisplayMember = "libelle"
            .ValueMember = "id"
            .Item0ForeColor = System.Drawing.Color.Black
            ' The combo is enabled only when there is more than one choice.
            .Enabled = (Me._dt_VoirAction.Rows.Count > 1)
            .SelectedIndex = 0
        End With

        ' Voir Opportunites (Toutes/Miennes)
        Me._LibelleVoirOpport(_iVoirOpport_Tous) = Me._oLocal.GetText(Asy.IdRes, "_#0139", "Toutes les opportunités")
        Me._LibelleVoirOpport(_iVoirOpport_Mes) = Me._oLocal.GetText(Asy.IdRes, "_#0140", "Mes opportunités")

        Me._dt_VoirOpport = New DataTable()
        With Me._dt_VoirOpport
            Dim drNew As DataRow

            .Columns.Add("id", System.Type.GetType("System.Byte"))
            .Columns.Add("libelle", System.Type.GetType("System.String"))

            ' Add item 0
            If (Me._oBag.UserInfo.Liste_Users_Partage_Opport.Count > 0 _
                    OrElse Me._oBag.UserInfo.Voir_Toutes_les_Opportunites) Then
                drNew = .NewRow()
                drNew("id") = _iVoirOpport_Tous
                drNew("libelle") = Me._LibelleVoirOpport(_iVoirOpport_Tous)
                .Rows.Add(drNew)
            End If

            ' Add item 1
            drNew = .NewRow()
            drNew("id") = _iVoirOpport_Mes
            drNew("libelle") = Me._LibelleVoirOpport(_iVoirOpport_Mes)
            .Rows.Add(drNew)
        End With
        With Me.cbo_VoirOpport
            .Items.Clear()
            .DataSource = Me._dt_VoirOpport
            .DisplayMember = "libelle"
            .ValueMember = "id"
            .Item0ForeColor = System.Drawing.Color.Black
            .SelectedIndex = 0
            .Enabled = (Me._dt_VoirOpport.Rows.Count > 1)
        End With

    End Sub

#End Region
#Region "  Formulaire: libellé"

    ''' <summary>
    ''' Traduire le titre du formulaire.
    ''' </summary>
    Private Sub Formulaire_Titrer()

        ' The title is the group label followed by the localized word for group and the id in
        ' brackets. With the default text, a group labelled Nord with id 12 gives "Nord  [Groupe
        ' #12]". The short title drops the id: "Groupe Nord".
        Text = row_DetailGroupe.lib_groupe
        Text = Text + "  [" + _oLocal.GetText(Asy.IdRes, "_#0016", "Groupe") & " #" & row_DetailGroupe.id_groupe & "]"
        Me._Formulaire_Titre_Court = Me._oLocal.GetText(Asy.IdRes, "_#0016", "Groupe") & " " & row_DetailGroupe.lib_groupe

    End Sub

#End Region

#Region "  TAB: général"

    ''' <summary>
    ''' Fills the status bar for the current screen. The list panel shows the row count of that
    ''' screen's view, and the message panel shows amount totals only on the opportunities screen.
    ''' nbElements stays -1 for screens without a counted list, which blanks the list panel.
    ''' </summary>
    Private Sub Formulaire_Rafraichir_Bar_Statut()

        Dim nbElements As Integer = -1
        Dim Message As String = ""

        Select Case Me._EcranCourant

            Case eEcran.SOCIETES
                nbElements = Me.dv_ListeSociete.Count()

            Case eEcran.CONTACTS
                nbElements = Me.dv_ListeContact.Count()

            Case eEcran.OPPORTUNITES
                ' Amounts are formatted with #,0, which groups thousands and drops decimals:
                ' 12500.4 shows as 12,500 or 12 500, depending on the culture. %1, %2 and %3
                ' receive the amount, the weighted amount and the server currency symbol.
                nbElements = Me.dv_ListeOpport.Count()

                'Formatage du message
                Message = _oLocal.GetText(Asy.IdRes, "_#0331", "Total montants: %1 %3 (pondéré: %2 %3)", _
                            Format(Me._MtOpport_Total, "#,0"), _
                            Format(Me._MtOpport_Pondere_Total, "#,0"), _
                            g_AppLayer.Pref_Serveur.Symb_Devise)

                ' The selection totals are appended after the full totals, separated by a dash.
                Message = Message + " - " + _oLocal.GetText(Asy.IdRes, "_#0332", "Sélection: %1 %3 (pondéré: %2 %3)", _
                                Format(Me._MtOpport_Selection, "#,0"), _
                                Format(Me._MtOpport_Pondere_Selection, "#,0"), _
                                g_AppLayer.Pref_Serveur.Symb_Devise)

            Case eEcran.PARTENAIRES
                nbElements = Me.dv_ListePart.Count()

            Case eEcran.CONCURRENTS
                nbElements = Me.dv_ListeConc.Count()

            ' On the actions screen no count is set, so the list panel is blanked.
            Case eEcran.RDV
                ' Action des sociétés du groupe mais n'est pas encore implentée !

            Case eEcran.RDV
                ' Action des contacts du groupe mais n'est pas encore implentée !

            Case eEcran.RDV
                ' Action des opportunités du groupe mais n'est pas encore implentée !

        End Select
        ' Texte_Statut is used with index 0 for an empty list, 1 for a single row and 2 for more;
        ' for example, 5 rows give "5" followed by the index 2 text.
        Select Case nbElements
            Case -1 ' --- Pas de liste
                Me.bar_Statut_PanelListe.Text = ""
            Case 0  ' --- La liste est vide
                Me.bar_Statut_PanelListe.Text = Me._oBag.GlobalInfo.Texte_Statut(0)
            Case 1  ' --- Il y a 1 élément dans la liste
                Me.bar_Statut_PanelListe.Text = nbElements.ToString() & " " & Me._oBag.GlobalInfo.Texte_Statut(1)
            Case Else
                Me.bar_Statut_PanelListe.Text = nbElements.ToString() & " " & Me._oBag.GlobalInfo.Texte_Statut(2)
        End Select
        ' Message stays empty except on the opportunities screen, so the other screens clear the
        ' message panel.
        Me.bar_Statut_PanelMsg.Text = Message

    End Sub

    ''' <summary>
    ''' Aller au PREMIER élement de la liste.
    ''' </summary>
    Private Sub Navigation_First()
        ' The form is kept on top while it saves and reloads, then TopMost is cleared. The cursor
        ' only moves when the save returns True, so a refused save leaves the current group
        ' displayed.
        Me.TopMost = True
        ' At the start of the list CanGoBackward is false, so going to the first element does
        ' nothing there.
        If _oNavigation.CanGoBackward() Then
            If Me.Groupe_Saisie_Enregistrer(True) Then
                _oNavigation.First()
                Me.Groupe_Saisie_Charger(False)
            End If
        End If
        Me.TopMost = False
    End Sub

    ''' <summary>
    ''' Aller à l'élement PRECEDANT de la liste.
    ''' </summary>
    Private Sub Navigation_Previous()
        Me.TopMost = True
        If _oNavigation.CanGoBackward() Then
            If Me.Groupe_Saisie_Enregistrer(True) Then
                _oNavigation.Previous()
                Me.Groupe_Saisie_Charger(False)
            End If
        End If
        Me.TopMost = False
    End Sub

    ''' <summary>
    ''' Aller à l'élement SUIVANT de la liste.
    ''' </summary>
    Private Sub Navigation_Next()
        Me.TopMost = True
        ' At the end of the list CanGoForward is false, so nothing is saved or loaded.
        If _oNavigation.CanGoForward() Then
            If Me.Groupe_Saisie_Enregistrer(True) Then
                _oNavigation.Next()
                Me.Groupe_Saisie_Charger(False)
            End If
        End If
        Me.TopMost = False
    End Sub

    ''' <summary>
    ''' Aller au DERNIER élement de la liste.
    ''' </summary>
    Private Sub Navigation_Last()
        Me.TopMost = True
        If _oNavigation.CanGoForward() Then
            If Me.Groupe_Saisie_Enregistrer(True) Then
                _oNavigation.Last()
                Me.Groupe_Saisie_Charger(False)
            End If
        End If
        Me.TopMost = False
    End Sub

    ''' <summary>
    ''' Aller à l'élement PRECEDANT de la liste.
    ''' </summary>
    Private Sub Navigation_LivreBord_Previous()
        ' The LivreBord moves use their own checks and moves on _oNavigation. They pass True to
        ' Groupe_Saisie_Charger, where the list moves pass False.
        Me.TopMost = True
        If _oNavigation.LivreBord_CanGoBackward() Then
            If Me.Groupe_Saisie_Enregistrer(True) Then
                _oNavigation.LivreBord_Previous()
                Me.Groupe_Saisie_Charger(True)
            End If
        End If
        Me.TopMost = False
    End Sub

    ''' <summary>
    ''' Aller à l'élement SUIVANT de la liste.
    ''' </summary>
    Private Sub Navigation_LivreBord_Next()
        Me.TopMost = True
        If _oNavigation.LivreBord_CanGoForward() Then
            If Me.Groupe_Saisie_Enregistrer(True) Then
                _oNavigation.LivreBord_Next()
                Me.Groupe_Saisie_Charger(True)
            End If
        End If
        Me.TopMost = False
    End Sub

    ''' <summary>
    ''' Permet l'agencement du formulaire en fonction de la navigation.
    ''' </summary>
    Private Sub Navigation_Agencer()

        ' In creation mode there is no saved group to move from, so every navigation button is
        ' off.
        If Me._ModeSaisie = eModeSaisie.Création Then
            '--- Creation (aucune navigation)
            btn_ts_Outils_Element_Premier.Enabled = False
            btn_ts_Outils_Element_Precedent.Enabled = False
            btn_ts_Outils_Element_Suivant.Enabled = False
            btn_ts_Outils_Element_Dernier.Enabled = False
            btn_ts_Outils_LivreBord_Precedent.Enabled = False
            btn_ts_Outils_LivreBord_Suivant.Enabled = False

        Else
            ' --- Saisie (navigation selon liste)
            If _oNavigation.IsNavigationKey() Then
                btn_ts_Outils_Element_Premier.Enabled = _oNavigation.CanGoBackward()
                btn_ts_Outils_Element_Precedent.Enabled = _oNavigation.CanGoBackward()
                btn_ts_Outils_Element_Suivant.Enabled = _oNavigation.CanGoForward()
                btn_ts_Outils_Element_Dernier.Enabled = _oNavigation.CanGoForward()
            Else
                btn_ts_Outils_Element_Premier.Enabled = False
                btn_ts_Outils_Element_Precedent.Enabled = False
                btn_ts_Outils_Element_Suivant.Enabled = False
                btn_ts_Outils_Element_Dernier.Enabled = False
            End If
            btn_ts_Outils_LivreBord_Precedent.Enabled = _oNavigation.LivreBord_CanGoBackward()
            btn_ts_Outils_LivreBord_Suivant.Enabled = _oNavigation.LivreBord_CanGoForward()

        End If

        ' The menu items copy the toolbar button states, so they must be set after the buttons.
        mnu_Element_Premier.Enabled = btn_ts_Outils_Element_Premier.Enabled
        mnu_Element_Precedent.Enabled = btn_ts_Outils_Element_Precedent.Enabled
        mnu_Element_Suivant.Enabled = btn_ts_Outils_Element_Suivant.Enabled
        mnu_Element_Dernier.Enabled = btn_ts_Outils_Element_Dernier.Enabled

    End Sub

#End Region
#Region "  TAB: Action"

    ''' <summary>
    ''' Mémoriser l'état des checkboxes dans le tableau _EtatCheckBoxesAction.
    ''' </summary>
    ''' <param name="p_iVoirAction">Voir Action Mes/Toutes</param>
    Private Sub EtatCheckBoxesAction_Memoriser(ByVal p_iVoirAction As Int16)
        ' One filter set is kept per view value, so switching between "mine" and "all" keeps
        ' separate checkbox states. p_iVoirAction must be a valid index of _EtatCheckBoxesAction.
        With Me._EtatCheckBoxesAction(p_iVoirAction)
            .Etat0_Checked = Me.chk_FiltreAction_Etat0.Checked
            .Etat1_Checked = Me.chk_FiltreAction_Etat1.Checked
            .Etat2_Checked = Me.chk_FiltreAction_Etat2.Checked
            .Etat3_Checked = Me.chk_FiltreAction_Etat3.Checked
            .Famille1_Checked = Me.chk_FiltreAction_Famille1.Checked
            .Famille2_Checked = Me.chk_FiltreAction_Famille2.Checked
            .Famille3_Checked = Me.chk_FiltreAction_Famille3.Checked
            .Famille4_Checked = Me.chk_FiltreAction_Famille4.Checked
            .Famille5_Checked = Me.chk_FiltreAction_Famille5.Checked
            .Famille6_Checked = Me.chk_FiltreAction_Famille6.Checked
            .Retard_Checked = Me.chk_FiltreAction_Retard.Checked
        End With
    End Sub

    ''' <summary>
    ''' Restaurer l'état des checkboxes, à partir du tableau _EtatCheckBoxesAction.
    ''' </summary>
    ''' <param name="p_iVoirAction">Voir Action Mes/Toutes</param>
    Private Sub EtatCheckBoxesAction_Restaurer(ByVal p_iVoirAction As Int16)
        ' Restores the boxes from the same per-view slot that the memorising routine fills.
        ' Setting Checked raises CheckedChanged for each box whose value actually changes.
        With Me._EtatCheckBoxesAction(p_iVoirAction)
            Me.chk_FiltreAction_Etat0.Checked = .Etat0_Checked
            Me.chk_FiltreAction_Etat1.Checked = .Etat1_Checked
            Me.chk_FiltreAction_Etat2.Checked = .Etat2_Checked
            Me.chk_FiltreAction_Etat3.Checked = .Etat3_Checked
            Me.chk_FiltreAction_Famille1.Checked = .Famille1_Checked
            Me.chk_FiltreAction_Famille2.Checked = .Famille2_Checked
            Me.chk_FiltreAction_Famille3.Checked = .Famille3_Checked
            Me.chk_FiltreAction_Famille4.Checked = .Famille4_Checked
            Me.chk_FiltreAction_Famille5.Checked = .Famille5_Checked
            Me.chk_FiltreAction_Famille6.Checked = .Famille6_Checked
            Me.chk_FiltreAction_Retard.Checked = .Retard_Checked
        End With
    End Sub

#End Region

#End Region
#Region "Fonctions génériques wf"

#Region "  Saisies wf"

    ''' <summary>
    ''' Initialisation de l'enregistrement courant.
    ''' </summary>
    Private Function Groupe_Saisie_Initialiser() As Boolean

        '--- Permission d'accès ?
        If Not (Me._oBag.UserInfo.Modification_CRM_Autorisee) Then
            ' Without CRM modification rights, the routine returns False before touching the form
            ' or the cursor.
            Return False
        End If

        Cursor.Current = Cursors.WaitCursor

        ' Suspendre les binding de controls
        Me.SuspendLayout()

        ' The flag is held False while the new record and lists are built, and set True just
        ' before the binding position is set.
        Me._FormulaireCharge = False

        '--- Creation de l'enregistrement
        Me._App_Groupe.New_Detail_Groupe(Me.ds_DetailGroupe)
        Me.row_DetailGroupe = CType(Me.ds_DetailGroupe.crmd_groupe.Rows(0), crmd_groupeRow)

        ' The opportunity, competitor, partner and memo lists are reinitialised for the new record
        ' before the lists are filtered.
        Opport_Groupe_Init_Liste()
        Opport_conc_Init_Liste()
        Opport_part_Init_Liste()
        Me._WinMemo.Init_Liste()

        Me.Formulaire_Filtrer_Listes()

        ' The mode must be Création before Formulaire_Agencer and Navigation_Agencer run, because
        ' both read _ModeSaisie.
        Me._ModeSaisie = eModeSaisie.Création

        Me._FormulaireCharge = True

        '--- Position sur le premier enregistrement 
        Me.BindingContext(Me.ds_DetailGroupe.crmd_groupe).Position = 0

        Me.ChangementAffichage_Creation()
        Me.Formulaire_Agencer()
        Me.Navigation_Agencer()

        ' The title is set after the layout calls and replaces the title of any group shown
        ' before.
        Me.Text = Me._oLocal.GetText(Asy.IdRes, "_#0073", "Nouveau groupe")

        ' Focus goes to the label field, the first field to fill for a new group.
        Me.ActiveControl = txt_Lib_Groupe
        Me.ActiveControl = txt_Lib_Groupe
        txt_Lib_Groupe.Focus()

        Me.ResumeLayout()

        Cursor.Current = Cursors.Default

        Return True

    End Function

#End Region
#End Region

End Class
