' Drives the detail screen for a single establishment. It creates a blank establishment or loads
' one by navigation key, binds its dataset rows and lookup lists to the controls, and saves,
' deletes or reactivates it through _App_Etablis. Etablis_Saisie_Initialiser and
' Etablis_Saisie_Charger rebuild the state the other methods read: row_DetailEtablis,
' row_ComplementEtablis, _ModeSaisie and _FormulaireCharge. Each navigation move first calls
' Etablis_Saisie_Enregistrer(True) and moves only if it returns True, then loads the new current
' key. _ModeSaisie decides what saving does: Creation inserts and then switches to Modification,
' Modification updates only when the dataset has changes, Consultation cancels pending edits, and
' Lecture or Encours do nothing.
Imports ReflexClient.cstQTC
Imports ReflexClient.cstQTC_Ordre
Imports ReflexClient.cstQTC_PageTitler
Imports ReflexClient.cstPers

Imports ReflexClient
Imports ReflexClient.AppLayer
Imports ReflexClient.Common
Imports ReflexClient.enuClient

Imports ClosedXML.Excel
Imports CalreVo.Kernel

Partial Public Class frmDetailEtablis
    Inherits Form

    ' --------------------------------------------------------------------------------
    Private Function Formulaire_Plug_Habilitation() As List(Of claElement)

        ' Each entry pairs a group number with a control name and False. Controls that share a
        ' number are listed under it; for example, 101 covers the country combo and every address
        ' field.
        Return New List(Of claElement) From {
            New claElement(100, "txt_Lib_Etablis", False),
            New claElement(101, "cbo_Pays", False),
            New claElement(101, "txt_Adresse_1", False),
            New claElement(101, "txt_Adresse_2", False),
            New claElement(101, "txt_Adresse_3", False),
            New claElement(101, "txt_Code_postal", False),
            New claElement(101, "txt_Ville", False),
            New claElement(101, "txt_Departement", False),
            New claElement(101, "txt_Region", False),
            New claElement(101, "txt_Etat_Province", False),
            New claElement(102, "txt_Teleph_princip", False),
            New claElement(102, "txt_Teleph_second", False),
            New claElement(102, "txt_FAx", False),
            New claElement(102, "txt_email", False),
            New claElement(103, "cbo_Sect_geo", False),
            New claElement(104, "cbo_Type_Etablis", False),
            New claElement(105, "txt_Cod_Etablis_ERP", False),
            New claElement(106, "cbo_Mode_Reglement", False),
            New claElement(106, "cbo_Echeance", False),
            New claElement(107, "txt_Contact_Principal_Societe", False),
            New claElement(107, "txt_Contact_Principal_Etablis", False),
            New claElement(108, "txt_Cod_siren", False),
            New claElement(108, "txt_Cod_fin_siret", False),
            New claElement(109, "txt_Effectif", False),
            New claElement(110, "cbo_Ambiance", False)
        }

    End Function

    Private Sub Formulaire_Appliquer_Habilitations(Optional p_Force As Boolean = False)

        Dim l_Formulaire As Form

        ' Restrictions are reapplied only when the relation type differs from the one last
        ' applied, or when p_Force is True. Otherwise the call does nothing, so it costs nothing
        ' on loads where the type is unchanged.
        If p_Force OrElse _Formulaire_Type_Relation_Precedent <> _Formulaire_Type_Relation Then

            l_Formulaire = Me
            ' The pass for the previous relation type, flagged True, runs before the pass for the
            ' new type, flagged False. This way the new type's restrictions are the last ones
            ' applied to the form.
            _WinProfil.AppliqueRestrictionFormulaire(l_Formulaire, _Formulaire_Type_Relation_Precedent, True)

            l_Formulaire = Me
            _WinProfil.AppliqueRestrictionFormulaire(l_Formulaire, _Formulaire_Type_Relation, False)

            ' Recording the applied type here is what makes the next call with the same type do
            ' nothing.
            _Formulaire_Type_Relation_Precedent = _Formulaire_Type_Relation

        End If

    End Sub

    ' --------------------------------------------------------------------------------
    Private Sub Formulaire_Charger_ComboBox()

        ' Each lookup combo is bound to a cached table: it shows the label column and its value is
        ' the id column (the country code for cbo_Pays).
        With cbo_Type_Etablis
            .DataSource = _oCache.ds_TypeEtablis.crmp_type_etablis
            .DisplayMember = "lib_type_etablis"
            .ValueMember = "id_type_etablis"
        End With

        With cbo_Ambiance
            .DataSource = _oCache.ds_Ambiance.crmp_ambiance
            .DisplayMember = "lib_ambiance"
            .ValueMember = "id_ambiance"
        End With

        With cbo_Sect_geo
            .DataSource = _App_Geo.ds_SectGeo.crmp_sect_geo
            .DisplayMember = "lib_sect_geo"
            .ValueMember = "id_sect_geo"
        End With

        With cbo_Pays
            .DataSource = _App_Geo.ds_Pays.crmp_pays
            .DisplayMember = "lib_pays"
            .ValueMember = "cod_pays"
        End With

        With cbo_Mode_Reglement
            .DataSource = _oCache.ds_Mode_Reglement.crmp_mode_reglem
            .DisplayMember = "lib_mode_reglem"
            .ValueMember = "id_mode_reglem"
        End With

        With cbo_Echeance
            .DataSource = _oCache.ds_Echeance.crmp_echeance
            .DisplayMember = "lib_echeance"
            .ValueMember = "id_echeance"
        End With

        ' ------------------------------------------------------------------------------------
        dv_ListeCommune = New DataView
        ' Wrapping the commune table in a DataView lets a row filter or sort be applied to the
        ' list without changing ds_ListeCommune itself. The list both shows and returns the same
        ' 'ligne' column.
        dv_ListeCommune.Table = ds_ListeCommune.crmp_commune_fr

        With lis_Commune
            .DataSource = dv_ListeCommune
            .DisplayMember = "ligne"
            .ValueMember = "ligne"
            .IntegralHeight = True
            ' IntegralHeight keeps only whole items visible. The height fits exactly
            ' _cListeCommune_NbLignes rows plus 2 pixels, so an ItemHeight of 13 with 8 rows gives
            ' 106 pixels.
            .Height = (.ItemHeight * _cListeCommune_NbLignes) + 2
        End With

        ' --------------------------------------------------------------------------------------------
        _LibelleVoirAction(_iVoirAction_Tous) = _oLocal.GetText(IdRes, "_#1132", "Les actions accessibles")
        ' Both labels come from localised resources, with the French text as the fallback.
        _LibelleVoirAction(_iVoirAction_Mes) = _oLocal.GetText(IdRes, "_#0330", "Mes actions")

        _dt_VoirAction = New DataTable

        With _dt_VoirAction
            .Columns.Add("id", Type.GetType("System.Byte"))
            .Columns.Add("libelle", Type.GetType("System.String"))

            Dim dr As DataRow

            ' One row is added per label slot, with the slot index as id, so the combo value
            ' equals the _iVoirAction_* index the label was stored under.
            For i As Integer = 0 To _LibelleVoirAction.GetUpperBound(0)
                dr = .NewRow
                dr("id") = i
                dr("libelle") = _LibelleVoirAction(i)
                .Rows.Add(dr)
            Next
        End With

        With cbo_VoirAction
            ' Items must be emptied while the combo is still unbound, because once DataSource is
            ' set the Items collection can no longer be changed directly.
            .Items.Clear()
            .DataSource = _dt_VoirAction
            .DisplayMember = "libelle"
            .ValueMember = "id"
            ' The combo is disabled when the table holds a single row, since there is then nothing
            ' to choose.
            .Enabled = (_dt_VoirAction.Rows.Count > 1)
            .SelectedIndex = 0
        End With

        ' --------------------------------------------------------------------------------------
        ' Les opportunités....

        ' Mise à jour du libellé dans la combo
        _LibelleVoirOpport(_iVoirOpport_Tous) = _oLocal.GetText(IdRes, "_#0139", "Toutes les opportunités")
        _LibelleVoirOpport(_iVoirOpport_Mes) = _oLocal.GetText(IdRes, "_#0140", "Mes opportunités")


        ' Unlike the action table, rows here are added selectively, so the id column carries the
        ' _iVoirOpport_* value rather than the row position.
        _dt_VoirOpport = New DataTable
        _dt_VoirOpport.Columns.Add("id", Type.GetType("System.Byte"))
        _dt_VoirOpport.Columns.Add("libelle", Type.GetType("System.String"))


        Dim l_dr As DataRow

        ' Si partage ou voir tout, on peut voir les 2....Sinon uniquement mes opportunités
        If _oBag.UserInfo.Liste_Users_Partage_Opport.Count > 0 OrElse _oBag.UserInfo.Voir_Toutes_les_Opportunites Then

            ' The 'all' row is added only when the user shares opportunities with at least one
            ' other user or may see every opportunity. It is added first, so when present it
            ' becomes the default selection at index 0.
            l_dr = _dt_VoirOpport.NewRow
            l_dr("id") = _iVoirOpport_Tous
            l_dr("libelle") = _LibelleVoirOpport(_iVoirOpport_Tous)
            _dt_VoirOpport.Rows.Add(l_dr)

        End If

        ' 'Mine' is always added, so the table is never empty. For a user without sharing or
        ' see-all rights it is the only row: it is selected and the combo is disabled.
        l_dr = _dt_VoirOpport.NewRow
        l_dr("id") = _iVoirOpport_Mes
        l_dr("libelle") = _LibelleVoirOpport(_iVoirOpport_Mes)
        _dt_VoirOpport.Rows.Add(l_dr)

        With cbo_VoirOpport
            .Items.Clear()
            .DataSource = _dt_VoirOpport
            .DisplayMember = "libelle"
            .ValueMember = "id"
            .SelectedIndex = 0
            .Enabled = (_dt_VoirOpport.Rows.Count > 1)
        End With


    End Sub

    ' --------------------------------------------------------------------------------
    Private Sub Formulaire_Titrer()
        ' The window title is the establishment name followed by the localised type word and the
        ' id. For id 42 this gives 'Lyon Nord  [Etablissement #42]', while the short title leaves
        ' out the id: 'Etablissement Lyon Nord'.
        Me.Text = row_DetailEtablis.lib_etablis
        Me.Text = Me.Text & "  [" & _oLocal.GetText(IdRes, "_#0047", "Etablissement") & " #" & row_DetailEtablis.id_etablissement & "]"
        _Formulaire_Titre_Court = _oLocal.GetText(IdRes, "_#0047", "Etablissement") & " " & row_DetailEtablis.lib_etablis
    End Sub

    ' --------------------------------------------------------------------------------
    Private Sub Formulaire_Rafraichir_Bar_Statut()

        ' -1 means the current screen has no counted list, which later blanks the list panel. Only
        ' screens 3 (contacts) and 12 (opportunities) set a count.
        Dim l_NbObjet As Integer = -1
        Dim l_msg As String = ""

        Select Case _EcranCourant

            Case 3
                l_NbObjet = dv_ListeContact.Count

            Case 12
                l_NbObjet = dv_ListeOpport.Count

                ' ----------------------------------------------------------------------------------------------------------
                l_msg = _oLocal.GetText(IdRes, "_#0331", "Total montants: %1 %3 (pondéré: %2 %3)", Format(_MtOpport_Total, "#,0"), Format(_MtOpport_Pondere_Total, "#,0"), g_AppLayer.Pref_Serveur.Symb_Devise)

                ' The message joins the totals for all listed opportunities and for the selection,
                ' each with its weighted amount. '#,0' rounds to whole units with group
                ' separators, so 1234567.8 shows as 1,234,568 (separator per culture), and %3 is
                ' the server's currency symbol.
                l_msg = l_msg & " - " & _oLocal.GetText(IdRes, "_#0332", "Sélection: %1 %3 (pondéré: %2 %3)", Format(_MtOpport_Selection, "#,0"), Format(_MtOpport_Pondere_Selection, "#,0"), g_AppLayer.Pref_Serveur.Symb_Devise)

        End Select


        ' ----------------------------------------------------------------------------------------------------------

        Select Case l_NbObjet

            ' The status wording depends on the count: nothing at -1, the index-0 text alone at 0,
            ' the count plus the index-1 text at exactly 1, and the count plus the index-2 text
            ' above that. For example, 5 contacts give '5 ' followed by Texte_Statut(2).
            Case -1
                bar_Statut_PanelListe.Text = ""

            Case 0
                bar_Statut_PanelListe.Text = _oBag.GlobalInfo.Texte_Statut(0)

            Case 1
                bar_Statut_PanelListe.Text = l_NbObjet.ToString & " " & _oBag.GlobalInfo.Texte_Statut(1)

            Case Else
                bar_Statut_PanelListe.Text = l_NbObjet.ToString & " " & _oBag.GlobalInfo.Texte_Statut(2)

        End Select

        ' The message panel is cleared on every screen except 12, because l_msg stays empty there.
        bar_Statut_PanelMsg.Text = l_msg

    End Sub

    ' --------------------------------------------------------------------------------
    Private Sub Navigation_First()

        ' The form is kept topmost while the save prompt and the reload run, and is released
        ' afterwards.
        Me.TopMost = True

        If _oNavigation.CanGoBackward Then

            ' Saving happens before the move. If validation or the save fails it returns False and
            ' the form stays on the current establishment. A 'No' to the confirmation cancels the
            ' edits and still returns True, so the move goes ahead.
            If Etablis_Saisie_Enregistrer(True) Then
                _oNavigation.First()
                ' Loading with False takes the key from element navigation and records the visit
                ' in the livre de bord.
                Etablis_Saisie_Charger(False)
            End If

        End If

        Me.TopMost = False

    End Sub

    ' --------------------------------------------------------------------------------
    Private Sub Navigation_Previous()

        ' Same save-then-move sequence as Navigation_First, but stepping back one key instead of
        ' jumping to the first.
        Me.TopMost = True

        If _oNavigation.CanGoBackward Then

            If Etablis_Saisie_Enregistrer(True) Then
                _oNavigation.Previous()
                Etablis_Saisie_Charger(False)
            End If

        End If

        Me.TopMost = False

    End Sub

    ' --------------------------------------------------------------------------------
    Private Sub Navigation_Next()

        ' Same save-then-move sequence, gated on the forward flag and stepping one key ahead.
        Me.TopMost = True

        If _oNavigation.CanGoForward Then

            If Etablis_Saisie_Enregistrer(True) Then
                _oNavigation.Next()
                Etablis_Saisie_Charger(False)
            End If

        End If

        Me.TopMost = False

    End Sub

    ' --------------------------------------------------------------------------------
    Private Sub Navigation_Last()

        ' Same save-then-move sequence, jumping to the last key when forward movement is possible.
        Me.TopMost = True

        If _oNavigation.CanGoForward Then

            If Etablis_Saisie_Enregistrer(True) Then
                _oNavigation.Last()
                Etablis_Saisie_Charger(False)
            End If

        End If

        Me.TopMost = False

    End Sub

    ' --------------------------------------------------------------------------------
    Private Sub Navigation_LivreBord_Previous()

        Me.TopMost = True

        ' Moving through the livre de bord uses its own position flags. It loads with True, so the
        ' key comes from the livre de bord and the visit is not written to it again.
        If _oNavigation.LivreBord_CanGoBackward Then

            If Etablis_Saisie_Enregistrer(True) Then

                _oNavigation.LivreBord_Previous()
                Etablis_Saisie_Charger(True)

            End If

        End If

        Me.TopMost = False

    End Sub

    ' --------------------------------------------------------------------------------
    Private Sub Navigation_LivreBord_Next()

        Me.TopMost = True

        ' Mirror of Navigation_LivreBord_Previous, gated on the livre de bord forward flag.
        If _oNavigation.LivreBord_CanGoForward Then

            If Etablis_Saisie_Enregistrer(True) Then

                _oNavigation.LivreBord_Next()
                Etablis_Saisie_Charger(True)

            End If

        End If

        Me.TopMost = False

    End Sub

    ' --------------------------------------------------------------------------------
    Private Sub Navigation_Agencer()

        ' A record still being created has no navigation key yet, so every navigation button stays
        ' disabled until the first save switches to Modification.
        If _ModeSaisie = eModeSaisie.Creation Then

            btn_ts_Outils_Element_Premier.Enabled = False
            btn_ts_Outils_Element_Precedent.Enabled = False
            btn_ts_Outils_Element_Suivant.Enabled = False
            btn_ts_Outils_Element_Dernier.Enabled = False

            btn_ts_Outils_LivreBord_Precedent.Enabled = False
            btn_ts_Outils_LivreBord_Suivant.Enabled = False

        Else

            ' Navigation sur l'élément
            If _oNavigation.IsNavigationKey Then
                ' First and Previous share the backward flag, and Next and Last share the forward
                ' flag. When the current key is not a navigation key, all four are disabled.
                btn_ts_Outils_Element_Premier.Enabled = _oNavigation.CanGoBackward
                btn_ts_Outils_Element_Precedent.Enabled = _oNavigation.CanGoBackward
                btn_ts_Outils_Element_Suivant.Enabled = _oNavigation.CanGoForward
                btn_ts_Outils_Element_Dernier.Enabled = _oNavigation.CanGoForward
            Else
                btn_ts_Outils_Element_Premier.Enabled = False
                btn_ts_Outils_Element_Precedent.Enabled = False
                btn_ts_Outils_Element_Suivant.Enabled = False
                btn_ts_Outils_Element_Dernier.Enabled = False
            End If

            ' Navigation sur le livre de bord
            btn_ts_Outils_LivreBord_Precedent.Enabled = _oNavigation.LivreBord_CanGoBackward
            btn_ts_Outils_LivreBord_Suivant.Enabled = _oNavigation.LivreBord_CanGoForward


        End If

        ' Synchro menu navigation
        mnu_Element_Premier.Enabled = btn_ts_Outils_Element_Premier.Enabled
        ' The element menu entries copy the toolbar states after both branches, so menu and
        ' toolbar stay in step. The livre de bord buttons have no menu entries synchronised here.
        mnu_Element_Precedent.Enabled = btn_ts_Outils_Element_Precedent.Enabled
        mnu_Element_Suivant.Enabled = btn_ts_Outils_Element_Suivant.Enabled
        mnu_Element_Dernier.Enabled = btn_ts_Outils_Element_Dernier.Enabled


    End Sub

    ' --------------------------------------------------------------------------------
    Private Sub EtatCheckBoxesAction_Memoriser(p_iVoirAction As Int16)

        ' Snapshots the eleven action filter checkboxes (four states, six families and the late
        ' flag) into the slot for p_iVoirAction.
        _EtatCheckBoxesAction(p_iVoirAction).Etat0_Checked = chk_FiltreAction_Etat0.Checked
        _EtatCheckBoxesAction(p_iVoirAction).Etat1_Checked = chk_FiltreAction_Etat1.Checked
        _EtatCheckBoxesAction(p_iVoirAction).Etat2_Checked = chk_FiltreAction_Etat2.Checked
        _EtatCheckBoxesAction(p_iVoirAction).Etat3_Checked = chk_FiltreAction_Etat3.Checked

        _EtatCheckBoxesAction(p_iVoirAction).Famille1_Checked = chk_FiltreAction_Famille1.Checked
        _EtatCheckBoxesAction(p_iVoirAction).Famille2_Checked = chk_FiltreAction_Famille2.Checked
        _EtatCheckBoxesAction(p_iVoirAction).Famille3_Checked = chk_FiltreAction_Famille3.Checked
        _EtatCheckBoxesAction(p_iVoirAction).Famille4_Checked = chk_FiltreAction_Famille4.Checked
        _EtatCheckBoxesAction(p_iVoirAction).Famille5_Checked = chk_FiltreAction_Famille5.Checked
        _EtatCheckBoxesAction(p_iVoirAction).Famille6_Checked = chk_FiltreAction_Famille6.Checked

        _EtatCheckBoxesAction(p_iVoirAction).Retard_Checked = chk_FiltreAction_Retard.Checked

    End Sub

    ' --------------------------------------------------------------------------------
    Private Sub EtatCheckBoxesAction_Restaurer(p_iVoirAction As Int16)

        ' Exact mirror of EtatCheckBoxesAction_Memoriser: the same eleven flags flow back from the
        ' slot to the checkboxes, so restoring an index shows what was memorised under it.
        chk_FiltreAction_Etat0.Checked = _EtatCheckBoxesAction(p_iVoirAction).Etat0_Checked
        chk_FiltreAction_Etat1.Checked = _EtatCheckBoxesAction(p_iVoirAction).Etat1_Checked
        chk_FiltreAction_Etat2.Checked = _EtatCheckBoxesAction(p_iVoirAction).Etat2_Checked
        chk_FiltreAction_Etat3.Checked = _EtatCheckBoxesAction(p_iVoirAction).Etat3_Checked

        chk_FiltreAction_Famille1.Checked = _EtatCheckBoxesAction(p_iVoirAction).Famille1_Checked
        chk_FiltreAction_Famille2.Checked = _EtatCheckBoxesAction(p_iVoirAction).Famille2_Checked
        chk_FiltreAction_Famille3.Checked = _EtatCheckBoxesAction(p_iVoirAction).Famille3_Checked
        chk_FiltreAction_Famille4.Checked = _EtatCheckBoxesAction(p_iVoirAction).Famille4_Checked
        chk_FiltreAction_Famille5.Checked = _EtatCheckBoxesAction(p_iVoirAction).Famille5_Checked
        chk_FiltreAction_Famille6.Checked = _EtatCheckBoxesAction(p_iVoirAction).Famille6_Checked

        chk_FiltreAction_Retard.Checked = _EtatCheckBoxesAction(p_iVoirAction).Retard_Checked

    End Sub

    ' --------------------------------------------------------------------------------
    Private Function Etablis_Saisie_Initialiser() As Boolean

        ' The wait cursor and suspended layout bracket the whole rebuild and are restored at the
        ' end.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Me.SuspendLayout()

        ' The flag is held False while the new record is built and bound, and set True only after
        ' the lists are filtered and the mode is Creation.
        _FormulaireCharge = False

        ' -------------------------------------------------------------------------------------------------------------
        ' ------------------- Chargement en AppLayer de l'établissement principal de la société ----------------------
        ' -------------------------------------------------------------------------------------------------------------

        _App_Etablis.New_Detail_Etablis(ds_DetailEtablis, _Id_Societe_Parente)

        ' New_Detail_Etablis is expected to leave one row in each table under the parent company.
        ' Row 0 of both tables becomes the record the form edits.
        row_DetailEtablis = ds_DetailEtablis.crmd_etablissement(0)
        row_ComplementEtablis = ds_DetailEtablis.complement(0)

        ' --------------------------------------------------------------------------------------------
        ' MàJ des champs d'état
        row_DetailEtablis.cod_pays = g_AppLayer.Pref_Serveur.Pays_Defaut
        ' The default country is written before Formulaire_Agencer_Pays, so the country-dependent
        ' layout matches it.
        Formulaire_Agencer_Pays()

        ' --------------------------------------------------------------------------------------------
        ' MàJ du département & région
        Champs_Charger_DepartementRegion(False)

        Map_Charger_Geocodage()

        ' --------------------------------------------------------------------------------------------
        ' Création des listes avec filtres.
        Opport_Init_Liste()
        ' Lists are initialised here, whereas Etablis_Saisie_Charger loads them for an existing
        ' establishment id.
        _WinMemo.Init_Liste()

        ' Filtering runs after initialisation, so the contact, opportunity and memo views match
        ' the new record from the start.
        Contact_Filtrer_Liste()
        Opport_Filtrer_Liste()
        _WinMemo.Filtrer_Liste()

        ' --------------------------------------------------------------------------------------------

        _ModeSaisie = eModeSaisie.Creation
        ' Creation mode makes Etablis_Saisie_Enregistrer insert instead of update, and makes
        ' Navigation_Agencer disable navigation.
        _FormulaireCharge = True

        With Me.BindingContext

            ' Both currency managers are moved to row 0 so the bound controls show the new rows.
            .Item(ds_DetailEtablis.crmd_etablissement).Position = 0
            .Item(ds_DetailEtablis.complement).Position = 0

        End With

        Champs_Verrouiller_Picker()
        ChangementAffichage_Creation()
        Formulaire_Agencer()
        Navigation_Agencer()

        ' The title is set after layout and stays 'new' until Formulaire_Titrer runs after a
        ' successful save.
        Me.Text = _oLocal.GetText(IdRes, "_#0046", "Nouvel Etablissement")

        Me.ActiveControl = txt_Lib_Etablis
        txt_Lib_Etablis.Focus()

        ' Applied without force, so restrictions change only if _Formulaire_Type_Relation differs
        ' from the type last applied.
        Formulaire_Appliquer_Habilitations()

        Me.ResumeLayout()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        Return True

    End Function

    ' --------------------------------------------------------------------------------
    Private Function Etablis_Saisie_Charger(p_Depuis_LivreBord As Boolean) As Boolean

        ' As in Etablis_Saisie_Initialiser, the flag is held False while the rows are replaced.
        _FormulaireCharge = False

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Me.SuspendLayout()
        ' -------------------------------------------------------------------------------------------------------------
        ' --------------------------- Chargement en AppLayer du Etablissement neutre ----------------------------------
        ' -------------------------------------------------------------------------------------------------------------

        _App_Etablis.Fill_Detail_Etablis(ds_DetailEtablis, _oNavigation.GetCurrentKey(p_Depuis_LivreBord))

        ' An empty result means the key matches no establishment. The error is shown, the form is
        ' hidden, and layout and cursor are restored before returning False.
        If ds_DetailEtablis.crmd_etablissement.Rows.Count = 0 Then

            _WinBox.AffMsg_Erreur("Internal Error : 'Etablissement' Not Found", "")

            If Me.Visible Then
                Me.Hide()
            End If

            Me.ResumeLayout()
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

            Return False

        End If

        ' Row 0 of both tables is the edited record. The parent company id is taken from it so
        ' that later code uses the loaded establishment's company.
        row_DetailEtablis = ds_DetailEtablis.crmd_etablissement(0)
        row_ComplementEtablis = ds_DetailEtablis.complement(0)

        _Id_Societe_Parente = row_DetailEtablis.id_societe

        ' --------------------------------------------------------------------------------------------
        ' MàJ des champs d'état

        Formulaire_Agencer_Pays()

        ' --------------------------------------------------------------------------------------------
        ' MàJ du département & région
        Champs_Charger_DepartementRegion(True)


        Map_Charger_Geocodage()

        ' --------------------------------------------------------------------------------------------
        ' Chargement des listes
        If ds_ListeOpport_Soc Is Nothing Then
            ' The company opportunity list is fetched only while ds_ListeOpport_Soc is still
            ' Nothing. Once it exists, later loads reuse it through Opport_Plug_Liste instead of
            ' fetching again.
            Opport_Charger_Liste()
        Else
            Opport_Plug_Liste()
        End If

        ' Memos are loaded for the establishment id, then all three lists are filtered for it.
        _WinMemo.Charger_Liste(row_DetailEtablis.id_etablissement)

        Contact_Filtrer_Liste()
        Opport_Filtrer_Liste()
        _WinMemo.Filtrer_Liste()

        ' ------------------------------------------------------------------------------------------
        _ModeSaisie = IIf(_oBag.UserInfo.Modification_CRM_Autorisee, eModeSaisie.Modification, eModeSaisie.Consultation)
        ' Users without CRM modification rights get Consultation, in which
        ' Etablis_Saisie_Enregistrer only cancels edits and never saves.
        _FormulaireCharge = True

        ' Accepting changes after the country, department and region fields are set makes that
        ' state the baseline. DatasetTools.HasChanges then reports only the user's later edits.
        ds_DetailEtablis.AcceptChanges()

        With Me.BindingContext

            .Item(ds_DetailEtablis.crmd_etablissement).Position = 0
            .Item(ds_DetailEtablis.complement).Position = 0


        End With


        ' Only loads that do not come from the livre de bord append to it, so stepping through it
        ' does not rewrite its entries.
        If p_Depuis_LivreBord = False Then
            _oNavigation.LivreBord_Write()
        End If

        Recents_Basculer()

        ' -------------------------------------------------------------------------------------------------------------
        Champs_Verrouiller_Picker()
        Navigation_Agencer()
        Formulaire_Agencer()
        Formulaire_Agencer_Siret()
        Formulaire_Titrer()

        ' ----------------------------------------------------------
        ' FORMATAGE DES NUMEROS DE TELEPHONES
        txt_Teleph_princip.Format()
        txt_Teleph_second.Format()
        txt_FAx.Format()

        ' ----------------------------------------------------------------------------------------------------------
        '
        ' 1. Focus OK quand juste ENTER
        ' 2. Focus OK depuis le LivreBord
        '
        ' Pas de focus :
        ' - Depuis un SetFocus
        '
        If _EcranCourant = 2 Then
            Me.ActiveControl = txt_Lib_Etablis
            txt_Lib_Etablis.Focus()
        End If

        ' -----------------------------------------------------------------------------------
        ' CAS PARTICULIER POUR CHERCHER LA SOCIETE QUI CONTIENT CET ETABLISSEMENT ET APPLIQUER
        ' SES HABILITATIONS
        ' --------------------------------------------------------------------------------------
        If _blnChercheTypeRelation Then

            ' The parent company is fetched into local datasets only to read its relation type. If
            ' no company row comes back, _Formulaire_Type_Relation keeps its previous value.
            Dim l_AppLayer_Soc = New claAppSociete(_oBag)
            Dim l_ds_Societe = New dsSociete0
            Dim l_ds_Meta = New dsMetaData0

            l_AppLayer_Soc.Fill_Detail_Societe(l_ds_Societe, l_ds_Meta, row_DetailEtablis.id_societe)

            If l_ds_Societe.crmd_societe.Rows.Count > 0 Then

                _Formulaire_Type_Relation = CInt(l_ds_Societe.crmd_societe.Rows(0)("id_type_relation"))

            End If
        End If


        ' --------------------------------------------------------------------------------------

        Formulaire_Appliquer_Habilitations()

        '-----------------------------------------------------------------------------------------
        Me.ResumeLayout()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        Return True

    End Function

    ' --------------------------------------------------------------------------------
    Private Sub Etablis_Saisie_Basculer_Creation_Modif()

        ' In this file it runs only after Etablis_Data_Creer succeeds. The new id becomes the memo
        ' key and is added to element navigation and recorded in the livre de bord.
        _ModeSaisie = eModeSaisie.Modification
        _WinMemo.Id_Cle = row_DetailEtablis.id_etablissement

        Contact_Filtrer_Liste()
        Opport_Filtrer_Liste()
        _WinMemo.Filtrer_Liste()

        ' Add returns the position of the new key, which becomes the current index so
        ' Navigation_Agencer computes the button states from it.
        _oNavigation.Index = _oNavigation.Add(row_DetailEtablis.id_etablissement)
        _oNavigation.LivreBord_Write()

        Navigation_Agencer()

        ChangementAffichage_general()
        Formulaire_Agencer()

    End Sub

    ' --------------------------------------------------------------------------------
    Private Function Etablis_Saisie_Valider() As Boolean

        ' Only the VSTextBox controls inside the ong_General tab page are checked, and any failure
        ' blocks the save.
        If Not _oVSCtlManager.Valider_Saisie_VSTextBox(ong_General.Controls) Then
            Return False
        End If

        ' ----------------------------------------------------------------------------------------
        Return True

    End Function

    ' --------------------------------------------------------------------------------
    Private Function Etablis_Saisie_Enregistrer(p_Confirmer As Boolean) As Boolean

        ' Lecture and Encours have nothing to save, so callers such as the navigation methods
        ' proceed at once. Encours is the state Etablis_Saisie_Abandonner leaves behind.
        If _ModeSaisie = eModeSaisie.Lecture Or _ModeSaisie = eModeSaisie.Encours Then
            Return True
        End If

        If _ModeSaisie = eModeSaisie.Consultation Then
            ' In Consultation, pending edits are discarded rather than saved, and the caller is
            ' still allowed to continue.
            Etablis_Saisie_Abandonner()
            Return True
        End If

        If Not Etablis_Saisie_Valider() Then

            Return False

        End If

        ' Ending the current edit pushes values still held by bound controls into the rows.
        ' Without it, the last typed field would be missing from both the save and the change
        ' test.
        Me.BindingContext(ds_DetailEtablis.crmd_etablissement).EndCurrentEdit()
        Me.BindingContext(ds_DetailEtablis.complement).EndCurrentEdit()

        Dim blnOK As Boolean
        Dim l_Titre As String
        Dim l_msg As String

        If _ModeSaisie = eModeSaisie.Creation Then

            If p_Confirmer Then

                l_Titre = _oLocal.GetText(IdRes, "_#0063", "Création d'un établissement")
                l_msg = _oLocal.GetText(IdRes, "_#0068", "Voulez-vous enregistrer le nouvel établissement %1 ?", row_DetailEtablis.lib_etablis)

                ' Answering No discards the new record's edits and returns True, so a navigation
                ' caller still moves on without saving.
                If _WinBox.AffMsg_Question_YesNo(l_msg, l_Titre, MessageBoxIcon.Question) = DialogResult.No Then
                    Etablis_Saisie_Abandonner()
                    Return True
                End If

            End If

            ' ----------------------------------------------------------------
            ' Calcul de la position d'après le code postal
            Map_Calculer_Geocodage_Automatique()

            ' ----------------------------------------------------------------
            blnOK = Etablis_Data_Creer()
            ' After a successful insert the form switches to Modification and joins navigation. On
            ' failure it stays in Creation, so the user can correct the input and save again.
            If blnOK Then
                Etablis_Saisie_Basculer_Creation_Modif()
            End If

        Else

            ' ----------------------------------------------------------------
            ' Calcul de la position d'après le code postal
            Map_Calculer_Geocodage_Automatique()

            ' ----------------------------------------------------------------
            ' Rien de changé....on s'arrete là
            If Not DatasetTools.HasChanges(ds_DetailEtablis) Then
                ' With no changes, nothing is sent and True is returned, letting navigation
                ' proceed without a prompt. Geocoding runs just before this test, so any values it
                ' writes into the dataset count as changes.
                Return True
            End If

            If p_Confirmer Then

                l_Titre = _oLocal.GetText(IdRes, "_#0064", "Modification d'un établissement")
                l_msg = _oLocal.GetText(IdRes, "_#0048", "Voulez-vous enregistrer les modifications apportées à l'établissement %1 ?", row_DetailEtablis.lib_etablis)

                If _WinBox.AffMsg_Question_YesNo(l_msg, l_Titre, MessageBoxIcon.Question) = DialogResult.No Then
                    ' As for a creation, No cancels the edits and lets the caller continue.
                    Etablis_Saisie_Abandonner()
                    Return True
                End If
            End If

            blnOK = Etablis_Data_Modifier()

        End If

        If blnOK Then
            ' The title is refreshed only after a successful save, since the name may have
            ' changed.
            Formulaire_Titrer()
        End If

        ' False here means the create or update call failed, and its error has already been shown
        ' by Etablis_Data_Creer or Etablis_Data_Modifier.
        Return blnOK

    End Function

    ' --------------------------------------------------------------------------------
    Public Function Etablis_Externe_Supprimer(Id_Etablissement As Integer, Lib_Etablis As String) As Boolean

        ' When the requested id is the one open in this form, deletion goes through
        ' Etablis_Saisie_Supprimer, which reloads or hides the form afterwards. With no record
        ' loaded, any id takes the other path.
        Dim l_ModifEnCours As Boolean = False

        If row_DetailEtablis IsNot Nothing Then
            l_ModifEnCours = (Id_Etablissement = row_DetailEtablis.id_etablissement)
        End If

        If l_ModifEnCours Then

            Return Etablis_Saisie_Supprimer()

        Else

            Dim l_Titre As String
            Dim l_msg As String

            l_Titre = _oLocal.GetText(IdRes, "_#0050", "Suppression d'un établissement")
            l_msg = _oLocal.GetText(IdRes, "_#0049", "%1 va être supprimé de la liste des Etablissements.", Lib_Etablis) & vbCrLf & _oLocal.GetText(IdRes, "_#0044", "Confirmez-vous ?")
            If _WinBox.AffMsg_Question_YesNo(l_msg, l_Titre, MessageBoxIcon.Exclamation) = DialogResult.No Then
                Return False
            End If

            If Etablis_Data_Supprimer(Id_Etablissement) Then

                ' The deleted key is dropped from element navigation and the buttons are
                ' recomputed, while the open record stays displayed.
                _oNavigation.RemoveKey(Id_Etablissement)

                Navigation_Agencer()

                Return True
            Else
                Return False
            End If

        End If

    End Function

    ' --------------------------------------------------------------------------------
    Private Function Etablis_Saisie_Supprimer() As Boolean

        Dim l_Titre As String
        Dim l_msg As String

        ' Deletion requires the profile right for the current relation type. Without it an error
        ' is shown and nothing is deleted.
        If Not _oUser.Profil.TestRegistre_Suppression_Societe(_Formulaire_Type_Relation) Then

            l_Titre = _oLocal.GetText(IdRes, "_#0050", "Suppression d'un établissement")
            l_msg = _oLocal.GetText(IdRes, "_#0051", "Suppression impossible") & " : "
            l_msg = l_msg & vbCrLf & _oLocal.GetText(IdRes, "_#0360", "Vous n'êtes pas autorisé à effectuer cette opération.")

            _WinBox.AffMsg_Erreur(l_msg, l_Titre)
            Return False
        End If

        l_Titre = _oLocal.GetText(IdRes, "_#0050", "Suppression d'un établissement")
        l_msg = _oLocal.GetText(IdRes, "_#0049", "%1 va être supprimé de la liste des Etablissements.", row_DetailEtablis.lib_etablis) & vbCrLf & _oLocal.GetText(IdRes, "_#0044", "Confirmez-vous ?")

        If _WinBox.AffMsg_Question_YesNo(l_msg, l_Titre, MessageBoxIcon.Exclamation) = DialogResult.No Then
            Return False

        Else

            If Etablis_Data_Supprimer(row_DetailEtablis.id_etablissement) Then
                ' Pending edits on the deleted record are cancelled and the mode becomes Encours
                ' before anything else is loaded.
                Etablis_Saisie_Abandonner()

                ' When RemoveCurrentKey returns True, the new current key is loaded; otherwise the
                ' form is hidden.
                If _oNavigation.RemoveCurrentKey Then
                    Etablis_Saisie_Charger(False)
                Else
                    Me.Hide()
                End If

                Return True

            Else
                Return False
            End If

        End If

    End Function

    ' --------------------------------------------------------------------------------
    Private Function Etablis_Saisie_Reactiver() As Boolean

        ' After reactivation the edits are cancelled and the record is reloaded from _App_Etablis,
        ' so the form shows the updated state.
        If Not Etablis_Data_Reactiver(row_DetailEtablis.id_etablissement) Then
            Return False
        Else
            Etablis_Saisie_Abandonner()
            Etablis_Saisie_Charger(False)
            Return True
        End If

    End Function

    ' --------------------------------------------------------------------------------
    Private Sub Etablis_Saisie_Abandonner()

        With Me.BindingContext

            ' Cancelling the current edit drops bound values not yet committed to the rows.
            ' Encours then makes the next Etablis_Saisie_Enregistrer return True without saving.
            .Item(ds_DetailEtablis.crmd_etablissement).CancelCurrentEdit()
            .Item(ds_DetailEtablis.complement).CancelCurrentEdit()

        End With

        _ModeSaisie = eModeSaisie.Encours

    End Sub

    ' --------------------------------------------------------------------------------
    Private Function Etablis_Data_Creer() As Boolean

        ' The flag stays False during the create call and is set back to True on both outcomes.
        _FormulaireCharge = False

        If _App_Etablis.Add_Detail_Etablis(ds_DetailEtablis) Then
            ' Accepting changes after a successful insert makes the saved values the baseline for
            ' the next HasChanges test. On failure they stay pending, so a retry still sees them.
            ds_DetailEtablis.AcceptChanges()
            Etablis_Rafraichir_Liste_Update()
            _FormulaireCharge = True
            Return True

        Else
            Dim l_Titre As String
            Dim l_msg As String

            l_Titre = _oLocal.GetText(IdRes, "_#0063", "Création d'un établissement")
            ' The failure text appends the error message reported by _App_Etablis to the localised
            ' prefix.
            l_msg = _oLocal.GetText(IdRes, "_#0058", "Création impossible") & " : " & _App_Etablis.ErrorMsg
            _WinBox.AffMsg_Erreur(l_msg, l_Titre)
            _FormulaireCharge = True

            Return False

        End If

    End Function

    ' --------------------------------------------------------------------------------
    Private Function Etablis_Data_Modifier() As Boolean

        _FormulaireCharge = False

        ' Same pattern as Etablis_Data_Creer, with an update call and its own message texts.
        If _App_Etablis.Update_Detail_Etablis(ds_DetailEtablis) Then
            ds_DetailEtablis.AcceptChanges()
            Etablis_Rafraichir_Liste_Update()
            _FormulaireCharge = True
            Return True
        Else
            Dim l_Titre As String
            Dim l_msg As String

            l_Titre = _oLocal.GetText(IdRes, "_#0064", "Modification d'un établissement")
            l_msg = _oLocal.GetText(IdRes, "_#0059", "Modification impossible") & " : " & _App_Etablis.ErrorMsg
            _WinBox.AffMsg_Erreur(l_msg, l_Titre)
            _FormulaireCharge = True

            Return False
        End If

    End Function

    ' --------------------------------------------------------------------------------
    Private Function Etablis_Data_Supprimer(p_Id_Etablissement As Integer) As Boolean

        _FormulaireCharge = False

        ' 1- Suppression de l'Etablissement
        ' ---------------------------------

        If Not _App_Etablis.Remove_Etablis(p_Id_Etablissement) Then

            ' On failure, the error from _App_Etablis is shown and False is returned, so callers
            ' leave navigation and the form unchanged.
            Dim l_Titre As String
            Dim l_msg As String

            l_Titre = _oLocal.GetText(IdRes, "_#0050", "Suppression d'un établissement")
            l_msg = _oLocal.GetText(IdRes, "_#0051", "Suppression impossible") & " : " & _App_Etablis.ErrorMsg
            _WinBox.AffMsg_Erreur(l_msg, l_Titre)
            _FormulaireCharge = True

            Return False

        End If

        ' Mise à jour de l'interface
        Etablis_Rafraichir_Liste_Delete(p_Id_Etablissement)
        ' The list is updated for the deleted id only after a successful removal, then the flag is
        ' restored.
        _FormulaireCharge = True

        Return True

    End Function


End Class
