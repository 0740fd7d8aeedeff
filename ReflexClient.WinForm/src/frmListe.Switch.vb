' Connects the list window's controls to a cube object held in _App_Cube and handles saving the
' list document. Switch_Initialiser_Liste creates that cube; every other Switch_ method reads or
' writes through _App_Cube, so it must succeed first. The cube's field table (_dt_ChampRef) feeds
' the sort and page-break combos and is passed back to the cube to count and fill the list. Which
' tabs, panels, menus and filter buttons appear depends on three settings: _Contexte_TypeCube,
' _Contexte_AxeTemporel and the entry mode in _ModeSaisie. Before an extraction,
' Switch_Set_Filter_Options and the filter helpers copy the user's choices into the cube; the
' Base_ and Document_ methods ask for a name and then save.
Imports System.Windows.Forms.DataVisualization.Charting
Imports CalreVo.Kernel
Imports CalreVo.Controls
Imports CalreVo.Kernel.VSFieldDescriptors
Imports CalreVo.Kernel.enumMode
Imports ReflexClient.AppLayer
Imports ReflexClient.Common
Imports ReflexClient.Common.dsListeConfig

Partial Public Class frmListe
	Inherits System.Windows.Forms.Form

#Region " Methodes de FORMULAIRE "
#Region "(ExportsDoc) Agencer Export"
	''' <summary>
	''' Copies the chosen export item's text, tooltip and image onto the toolbar export button, then
	''' mirrors them on the menu entry. Export type 0 shows the item text alone; any other type
	''' prefixes the localised "Export". A Nothing item leaves the button and the menu unchanged.
	''' </summary>
	Private Sub Formulaire_Agencer_Export(ByVal p_Id_Export As dicTypeExportFichier.eTypeExportFichier, ByVal p_Item As ToolStripItem)
		If (p_Item IsNot Nothing) Then
			btn_ts_Actions_Export.Text = p_Item.Text
			btn_ts_Actions_Export.ToolTipText = p_Item.ToolTipText
			btn_ts_Actions_Export.Image = p_Item.Image
			If (p_Id_Export = 0) Then
				mnu_ExportTableur.Text = btn_ts_Actions_Export.Text
			Else
				mnu_ExportTableur.Text = _oLocal.GetText(Asy.IdRes, "_#1736", "Export", New String() {}) & " " & btn_ts_Actions_Export.Text
			End If
			mnu_ExportTableur.Image = btn_ts_Actions_Export.Image
		End If
	End Sub
#End Region

#Region "Initialisation"
	Private Sub Formulaire_Localiser()
		' The labels numbered 1 to 5 and the probability marks are fixed strings, not localised.
		' The "50 %" caption matches the middle mark of the 0 to 100 scale.
		lbl_Publi4desc.Text = _oLocal.GetText(Asy.IdRes, "_#0102", "Rédiger la lettre dans votre modèle de publipostage%/(les champs insérables sont automatiquement disponibles).", New String() {})
		lbl_Publi1.Text = "1."
		lbl_Publi2.Text = "2."
		lbl_Publi3.Text = "3."
		lbl_Publi4.Text = "4."
		lbl_Publi5.Text = "5."
		lbl_Opport_Probabilite.Text = "50 %"
		lbl_Opport_0.Text = "0"
		lbl_Opport_50.Text = "50"
		lbl_Opport_100.Text = "100"
	End Sub

	Public Sub Formulaire_Afficher()
		' Differs from Formulaire_CalculerEtAfficher only in the flag passed to Grille_Charger;
		' both load the grid before the form is shown.
		Grille_Charger(True)
		Me.Show()
	End Sub

	''' <summary>
	''' Alimentation des datas et affichage du formulaire
	''' </summary>
	Public Sub Formulaire_CalculerEtAfficher()
		Grille_Charger(False)
		Me.Show()
	End Sub

	Private Sub Formulaire_Agencer()
		mnu_Renommer.Visible = False
		' The bound is inclusive, so _ctMaxFiltre + 1 filter boxes are handled. A box whose Tag is
		' empty becomes read-only and both of its side buttons are disabled.
		For i = 0 To _ctMaxFiltre
			_tab_txt_Filtre(i).ReadOnly = String.IsNullOrEmpty(_tab_txt_Filtre(i).Tag)
			_tab_txt_Filtre(i).RbtnEnabled = Not _tab_txt_Filtre(i).ReadOnly
			_tab_txt_Filtre(i).Rbtn2Enabled = Not _tab_txt_Filtre(i).ReadOnly
		Next

		' The warning icon appears only when the SQL complement is switched on and also holds
		' text. Switching it on with an empty string shows no icon.
		If _Activer_ComplementSQL AndAlso (_Filtre_ComplementSQL.Length > 0) Then
			btn_FiltreAvance.Image = My.Resources.resImages.Warning
		Else
			btn_FiltreAvance.Image = Nothing
		End If
	End Sub

	Private Sub Formulaire_Charger_Combobox_Statiques()
		' The item order fixes the indexes: 0 is years, then quarters, months and weeks, and 4 is
		' days. Formulaire_Retablir_Defaut relies on index 0 being years.
		If _Contexte_AxeTemporel Then
			cbo_AxeTemporel_Periode.Items.Add(_oLocal.GetText(Asy.IdRes, "_#0575", "Années", New String() {}))
			cbo_AxeTemporel_Periode.Items.Add(_oLocal.GetText(Asy.IdRes, "_#0686", "Trimestres", New String() {}))
			cbo_AxeTemporel_Periode.Items.Add(_oLocal.GetText(Asy.IdRes, "_#0687", "Mois", New String() {}))
			cbo_AxeTemporel_Periode.Items.Add(_oLocal.GetText(Asy.IdRes, "_#0753", "Semaines", New String() {}))
			cbo_AxeTemporel_Periode.Items.Add(_oLocal.GetText(Asy.IdRes, "_#0792", "Jours", New String() {}))
		End If

	End Sub

	Private Function Formulaire_Charger_ComboBox_Datasets() As Boolean
		Dim l_ChampRow As DataRow = Nothing
		Dim l_ChampPickerRows() As DataRow = Nothing
		Dim l_Table As DataTable = Nothing
		Dim l_Row As DataRow = Nothing

		' Both tables come from _App_Cube, so Switch_Initialiser_Liste must have run first.
		' _dt_ChampRef has to be loaded before the Select below reads it.
		Switch_Get_Table_Groupes()
		Switch_Get_Table_Champs()

		' Only fields marked GridEnabled are offered for sorting, ordered by their PickerPosition.
		l_ChampPickerRows = _dt_ChampRef.Select("GridEnabled=true", "PickerPosition")

		'######################################################################################################################
		' SORT Order
		'######################################################################################################################
		_dt_Sort(0) = New DataTable
		' The template table has only FieldName and LongName. Its first row is a "<Tri inactif>"
		' placeholder with value "0", so a combo can mean "no sort".
		l_Table = _dt_Sort(0)
		l_Table.Columns.Add("FieldName", Type.GetType("System.String"))
		l_Table.Columns.Add("LongName", Type.GetType("System.String"))

		l_Row = l_Table.NewRow()
		l_Row("FieldName") = "0"
		l_Row("LongName") = "<" & _oLocal.GetText(Asy.IdRes, "_#0678", "Tri inactif", New String() {}) & ">"
		l_Table.Rows.Add(l_Row)

		For Each l_ChampRow In l_ChampPickerRows
			l_Table.ImportRow(l_ChampRow)
		Next
		l_Table = Nothing

		' Every sort combo after the first receives a copy made while the placeholder is still
		' present. The placeholder is then removed from table 0 only, so the primary sort always
		' names a field and cannot be set to inactive.
		For j = 1 To _tab_cbo_Sort.GetUpperBound(0)
			_dt_Sort(j) = _dt_Sort(0).Copy()
		Next j
		_dt_Sort(0).Rows.RemoveAt(0)

		' Index 0 selects the placeholder in combos 1 and up, but the first picker field in combo
		' 0. With three GridEnabled fields, combo 0 lists 3 rows and each other combo lists 4.
		' Index 0 in combo 0 exists only when at least one field is GridEnabled.
		For j = 0 To _tab_cbo_Sort.GetUpperBound(0)
			With _tab_cbo_Sort(j)
				.DataSource = _dt_Sort(j)
				.ValueMember = "FieldName"
				.DisplayMember = "LongName"
				.SelectedIndex = 0
			End With
		Next j

		'######################################################################################################################
		' Page BreakUps
		'######################################################################################################################
		_dt_PageBreak = _dt_Sort(0).Copy()

		With cbo_PageBreak
			.DataSource = _dt_PageBreak
			.ValueMember = "FieldName"
			.DisplayMember = "LongName"
			.SelectedIndex = 0
		End With

		Return True
	End Function

	Private Sub Formulaire_Demande_Recalcul()
		' Only raises the flag; the recalculation itself is done by whatever code reads
		' _RecalculerListe.
		_RecalculerListe = True
	End Sub
#End Region
#Region "(Options) Retablir Defaut"
	Private Sub Formulaire_Retablir_Defaut()
		' Starts at 1 because combo 0 has no inactive entry. A secondary sort left inactive has
		' its direction reset to ascending.
		For j = 1 To _tab_cbo_Sort.GetUpperBound(0)
			If _tab_cbo_Sort(j).SelectedIndex = 0 Then
				_tab_rad_SortAsc(j).Checked = True
			End If
		Next j

		If _Contexte_AxeTemporel = True Then
			' Each time-axis mode resets only the inputs of the mode that is not selected: the
			' relative period goes back to one year without the current period, and the date range
			' is emptied. The selected mode's values are kept.
			If rad_AxeTemporel_cbo.Checked = False Then
				cbo_AxeTemporel_Periode.SelectedIndex = 0
				upd_AxeTemporel_NbPeriodes.Value = 1
				chk_AxeTemporel_PeriodeEnCours.Checked = False
			End If

			If rad_AxeTemporel_Plage.Checked = False Then
				dat_AxeTemporel_du.SetNullDate()
				dat_AxeTemporel_au.SetNullDate()
			End If
		End If
	End Sub
#End Region
	Private Function Formulaire_Controler_Saisie() As Boolean
		Dim l_strMsg As String
		Dim l_strTitre As String

		'#####################################################################################################################
		' controle axe temporel = au moins une date
		'#####################################################################################################################
		If _Contexte_AxeTemporel Then
			' Only the date-range mode is checked. At least one bound must be set. When both are
			' set, the start may equal the end but not come after it; a single open bound is
			' accepted.
			If rad_AxeTemporel_Plage.Checked Then
				If dat_AxeTemporel_du.IsNullDate AndAlso dat_AxeTemporel_au.IsNullDate Then
					l_strMsg = _oLocal.GetText(Asy.IdRes, "_#0679", "La date de début ou la date de fin doit être renseignée.", New String() {})
					l_strTitre = _oLocal.GetText(Asy.IdRes, "_#0680", "Période selectionnée", New String() {})
					MsgBox(l_strMsg, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, l_strTitre)
					Return False
				ElseIf (Not (dat_AxeTemporel_du.IsNullDate OrElse dat_AxeTemporel_au.IsNullDate)) AndAlso dat_AxeTemporel_du.BoxDate > dat_AxeTemporel_au.BoxDate Then
					l_strMsg = _oLocal.GetText(Asy.IdRes, "_#0681", "La date de fin doit être supérieure à la date de début.", New String() {})
					l_strTitre = _oLocal.GetText(Asy.IdRes, "_#0680", "Période selectionnée", New String() {})
					MsgBox(l_strMsg, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, l_strTitre)
					Return False
				End If
			End If
		End If

		'#####################################################################################################################
		' controle cube commande = au moins un type de commande
		'#####################################################################################################################
		If _Contexte_TypeCube = eTypeCube.CUBE_COMMANDE OrElse _Contexte_TypeCube = eTypeCube.CUBE_PREVISION Then
			' Order and forecast cubes need at least one order type; otherwise focus moves to the
			' first checkbox and validation fails.
			If chk_Cde_commerciale.Checked = False AndAlso chk_Cde_production.Checked = False AndAlso chk_Cde_Autre.Checked = False Then
				MsgBox(_oLocal.GetText(Asy.IdRes, "_#0572", "Il faut cocher au moins un type de commande", New String() {}), MsgBoxStyle.Exclamation, Me.Text)
				chk_Cde_commerciale.Select()
				Return False
			End If

		End If

		Return True
	End Function
	Private Sub Formulaire_Afficher_Commentaires()

	End Sub

	Private Sub Formulaire_Afficher_MessageAttente(ByVal p_Message As String)
		lbl_MessageAttente.Text = p_Message
		' Centres the panel over the mail-merge tab using integer division. For a tab 600 high and
		' a panel 100 high, the panel goes 250 below the tab's top.
		Pan_MessageAttente.Top = ong_Publipostage.Top + (ong_Publipostage.Height - Pan_MessageAttente.Height) \ 2
		Pan_MessageAttente.Left = ong_Publipostage.Left + (ong_Publipostage.Width - Pan_MessageAttente.Width) \ 2
		Pan_MessageAttente.Visible = True
		Pan_MessageAttente.BringToFront()
		' Processes pending messages so the panel is painted before the caller starts its long
		' task.
		Application.DoEvents()
	End Sub
#Region "OPERATION ASYNCHRONE"
	''' <summary>
	''' The Object parameter matches a parameterised thread start. ShowDialog blocks this thread
	''' until the wait window closes, after which the shared reference is cleared.
	''' </summary>
	Private Sub Thread_Fenetre_Attente(ByVal p_Titre As Object)
		_frmAttente = New frmSynchro
		With _frmAttente
			.Top = Me.Top + (Me.Height - .Height) \ 2
			.Left = Me.Left + (Me.Width - .Width) \ 2
			' The wait window receives the form's shared _EventHandle and shows a cancel button.
			.EventHandle = _EventHandle
			.AfficherBoutonAnnuler = True
			.TitreProgression = CType(p_Titre, String)
			.EtatProgression = ""
			.PourcentageProgression = 0
			.Formulaire_Configurer()
			.ShowDialog()
		End With

		_frmAttente = Nothing
	End Sub
#End Region

#End Region

#Region "Methodes d'Aiguillage"
	''' <summary>Comportement versionné : crée le cube du type de la liste (Contexte_TypeCube) et note s'il a
	''' un axe temporel. Faux quand le cube ne peut pas être créé.</summary>
	Private Function Switch_Initialiser_Liste() As Boolean
		_App_Cube = ReflexCube.claAppCubeProvider.NewCube(_oBag, _Contexte_TypeCube, False, _Contexte_AppelDepuisFicheSociete)
		If _App_Cube Is Nothing Then Return False
		Switch_Get_Table_AxesTemporels()
		' True only when the cube returns a non-empty time-axis table. This flag later decides
		' whether the time-axis combos, filter box and validation are used.
		_Contexte_AxeTemporel = _dt_AxeTemporel IsNot Nothing AndAlso _dt_AxeTemporel.Rows.Count > 0
		Return True
	End Function

	''' <summary>Comportement versionné : Renvoie le dernier select SQL utilisé</summary>
	Private Function Switch_Get_LastRequest() As String
		Return _App_Cube.LastExtractorRequest
	End Function

	Private Sub Switch_Get_Table_Groupes()
		_dt_Groupe = _App_Cube.ListeParam_Get_table_Groupes()
	End Sub

	Private Sub Switch_Get_Table_Champs()
		_dt_ChampRef = _App_Cube.ListeParam_Get_table_Champs()
	End Sub

	Private Sub Switch_Init_Table_Champs()
		_App_Cube.ListeParam_Init_table_Champs(_dt_ChampRef)
	End Sub

	Private Function Switch_Get_SelectFieldName() As String()
		Return _App_Cube.ListeParam_Get_SelectFieldName()
	End Function

	Private Sub Switch_Get_Table_AxesTemporels()
		_dt_AxeTemporel = _App_Cube.Get_table_AxeTemporel()
	End Sub

	Private Function Switch_Get_Liste_RowCount() As Integer
		Try
			' Any exception is turned into 0, so a failed count cannot be told apart from an empty
			' list.
			Return _App_Cube.ListeParam_Get_RowCount(_dt_ChampRef)
		Catch
			Return 0
		End Try
	End Function

	Private Sub Switch_Fill_Liste()
		_App_Cube.ListeParam_Fill_Liste(_ds_Liste, _dt_ChampRef, eDemandeRequeteSQL.NORMAL)
	End Sub
	Private Function Switch_Simulation_Liste(ByVal p_Demande_Requete As eDemandeRequeteSQL) As Boolean
		' Cleared first. After the call it holds either the exception message (result False) or
		' the cube's last SQL request (result True). No dataset is passed, so nothing is filled on
		' screen.
		_Msg_Test_Syntaxe = ""
		Try
			_App_Cube.ListeParam_Fill_Liste(Nothing, _dt_ChampRef, p_Demande_Requete)
		Catch ex As Exception
			_Msg_Test_Syntaxe = ex.Message
			Return False
		End Try
		_Msg_Test_Syntaxe = _App_Cube.LastExtractorRequest
		Return True
	End Function

	Private Sub Switch_Ouvrir_Picker_Generique(ByVal p_txt_Filtre As VSFilterTextBox, _
											   ByVal p_ChampRef As dtListeChampRow, _
											   ByVal p_filtre_picker As String)
		Filtres_Ouvrir_Picker_Generique(p_txt_Filtre, p_ChampRef, p_filtre_picker)
	End Sub

	Private Function Switch_Fill_Picker_Generique(ByRef ds As DataSet _
												, ByVal p_ChampRef As dtListeChampRow _
												, ByVal p_Filtre As String) As Boolean
		_Msg_Erreur = ""
		' The result is returned through the function name; the cube's ErrorMsg is read afterwards
		' so _Msg_Erreur reflects this call.
		Switch_Fill_Picker_Generique = _App_Cube.Fill_Liste_CodeLibelle(ds, p_ChampRef.FieldName, p_ChampRef.JoinTable, p_Filtre)
		_Msg_Erreur = Me._App_Cube.ErrorMsg
	End Function

	''' <summary>Get_Devise</summary>
	Private Function Switch_Get_Devise() As String
		Return _App_Cube.Parametre_Devise
	End Function

	Private Sub Switch_Clear_Filter()
		' Empties the database filter and replaces the date criteria with a new object. This
		' should precede the Add_Filter and Set_Filter_Dates calls that build the next filter.
		_App_Cube.ListParam_Filtre_Database = ""
		_App_Cube.Criteres_Date = New claStrCriteresDate()
	End Sub

	Private Sub Switch_Add_Filter_DataBase(ByVal p_Filtre As String)
		' Hands the cube's current database filter and the new clause to SqlTools.addAnd;
		' Switch_Clear_Filter is what empties that filter before a new set of clauses.
		CalreVo.Kernel.SqlTools.addAnd(_App_Cube.ListParam_Filtre_Database, p_Filtre)
	End Sub

	Private Sub Switch_Add_Filter_DataSet(ByVal p_Filtre As String)
	End Sub

	Private Sub Switch_Set_Filter_Dates(ByVal p_NomChampAxeTemporel As String, ByVal p_DateDeb As DateTime, ByVal p_DateFin As DateTime)
		' A blank field name only selects the cube's default time field and returns early, leaving
		' the criteria's dates as they were, for instance as set by Switch_Clear_Filter.
		If String.IsNullOrWhiteSpace(p_NomChampAxeTemporel) Then
			_App_Cube.Criteres_Date.NomChamp_AxeTemporel = _App_Cube.Info.Def_Time_FieldName
			Return
		End If
		_App_Cube.Criteres_Date.NomChamp_AxeTemporel = p_NomChampAxeTemporel
		_App_Cube.Criteres_Date.Filtre_DateDeb = p_DateDeb
		_App_Cube.Criteres_Date.Filtre_DateFin = p_DateFin
	End Sub

	Private Function Switch_Get_SortFieldName() As String()
		Return _App_Cube.ListeParam_Get_SortFieldName()
	End Function

	Private Function Switch_Get_BreakFieldName() As String
		Return _App_Cube.ListeParam_Get_BreakFieldName()
	End Function

	Private Function Switch_Definir_ModeSaisie_Creation() As Boolean
		' Without cube-modification rights the form falls back to read-only and returns False, so
		' the caller knows creation was refused.
		If _oBag.UserInfo.Modification_CUBE_Autorisee Then
			_ModeSaisie = eModeSaisie.CREATION
		Else
			_ModeSaisie = eModeSaisie.LECTURE
			Return False
		End If

		Return True
	End Function

	Private Sub Switch_Definir_ModeSaisie_Modification()
		If _oBag.UserInfo.Modification_CUBE_Autorisee Then
			_ModeSaisie = eModeSaisie.MODIFICATION
		Else
			_ModeSaisie = eModeSaisie.LECTURE
		End If
	End Sub
#Region "(Options) Agencer Onglets"
	Private Sub Switch_Agencer_Onglets()
		Dim l_Id_Export As Integer = 0

		' The tabs are removed and added back in a fixed order inside a suspended layout. The
		' criteria tab is added only outside read-only mode; advanced criteria, options and result
		' are always added.
		ongr_Liste.SuspendLayout()
		ongr_Liste.TabPages.Clear()

		' Onglet Critères
		If _ModeSaisie <> eModeSaisie.LECTURE Then
			ongr_Liste.TabPages.Add(ong_Criteres)
		End If

		' Onglets Critères avancés, Options et résultat (systématique, quel que soit le mode de saisie)
		ongr_Liste.TabPages.Add(ong_CriteresAvances)
		ongr_Liste.TabPages.Add(ong_Options)
		ongr_Liste.TabPages.Add(ong_Resultat)

		If l_Id_Export Then
			ongr_Liste.TabPages.Add(ong_Publipostage)
		End If

		ongr_Liste.ResumeLayout()
	End Sub
#End Region
#Region "(Options) Agencer Menus et Boutons"
	Private Sub Switch_Agencer_Menus_et_Boutons()
		Dim l_Vis_Geoloc As Boolean = False
		Dim l_Vis_Publi As Boolean = False

		''#####################################################################################################################
		'' menu Nouveau
		''#####################################################################################################################
		btn_ts_Actions_Nouveau.Visible = False
		mnu_Nouveau.Visible = False

		''#####################################################################################################################
		'' menu Enregistrer
		''#####################################################################################################################
		btn_ts_Actions_Ouvrir.Visible = False

		mnu_Ouvrir.Visible = False
		mnu_EnregistrerSous.Visible = False

		' Read-only mode hides saving and the advanced filter. In the other modes, saving depends
		' on Peut_modifier_document, checked against the document's owner and its sharing level.
		If _ModeSaisie = eModeSaisie.LECTURE Then
			btn_ts_Actions_Enregistrer.Visible = False
			mnu_Enregistrer.Visible = False
			btn_FiltreAvance.Visible = False

		Else
			If _oAppXmldoc.Peut_modifier_document(row_DetailDoc.id_user_prop, row_DetailDoc.niveau_part_enum) Then
				btn_ts_Actions_Enregistrer.Visible = True
				mnu_Enregistrer.Visible = True
			Else
				btn_ts_Actions_Enregistrer.Visible = False
				mnu_Enregistrer.Visible = False
			End If
			'#####################################################################################################################
			' Filtre avancé
			'#####################################################################################################################
			btn_FiltreAvance.Visible = True
		End If

		btn_ts_Actions_GeoLoc.Visible = l_Vis_Geoloc
		btn_ts_Actions_Publi.Visible = l_Vis_Publi
	End Sub
#End Region
#Region "(Options) Charger Combos Options"
	Private Sub Switch_Charger_Combos_Options()
		If _Contexte_AxeTemporel = True Then
			' Reloads the time-axis table from the cube before binding. Values are field names;
			' the text shown is DisplayName.
			Switch_Get_Table_AxesTemporels()
			With cbo_AxeTemporel
				.DataSource = _dt_AxeTemporel
				.ValueMember = "FieldName"
				.DisplayMember = "DisplayName"
			End With
		End If

		Select Case _Contexte_TypeCube

			Case eTypeCube.CUBE_OPPORTUNITE
				' For opportunities, the sales-stage combo is bound to the client cache, showing
				' lib_etape_vente and storing num_ordre.
				With cbo_Opport_Etape
					.DataSource = _oBaseCliente.Cache.ds_EtapeVente.crmp_etape_vente
					.DisplayMember = "lib_etape_vente"
					.ValueMember = "num_ordre"
					.Item0ForeColor = Color.Black
				End With
		End Select

	End Sub
#End Region
#Region "(Options) Agencer Options"
	Private Sub Switch_Agencer_Options()
		' Panels are stacked in one column at a left position scaled from 405. The result is
		' converted to Integer, so a scale of 1.5 gives 607.5, stored as 608. Each panel is placed
		' at l_y, and l_y then moves down by the panel's height plus a scaled gap of 6.
		Dim l_LeftMargin As Integer = 405 * _XScaleFactor
		Dim l_x As Integer = l_LeftMargin
		Dim l_y As Integer = box_Selection.Top
		Dim l_ySep As Integer = 6 * _YScaleFactor

		'#####################################################################################################################
		' Param temporels
		'#####################################################################################################################
		If _Contexte_AxeTemporel = True Then
			box_FiltreTemporel.Visible = True
			cbo_AxeTemporel.Visible = True

			box_FiltreTemporel.Left = l_x
			box_FiltreTemporel.Top = l_y

			' For example, with box_Selection at top 10, a filter box 120 high and a scale of 1,
			' the next panel starts at 136.
			l_y += box_FiltreTemporel.Height + l_ySep
		Else
			box_FiltreTemporel.Visible = False
			cbo_AxeTemporel.Visible = False
		End If

		'#####################################################################################################################
		' TypeRelation
		'#####################################################################################################################
		If _Contexte_TypeRelation = True Then
			pan_Selection_TypeRelation.Visible = True
			pan_Selection_TypeRelation.Left = l_x
			pan_Selection_TypeRelation.Top = l_y

			l_y += pan_Selection_TypeRelation.Height + l_ySep
		Else
			pan_Selection_TypeRelation.Visible = False
		End If

		'#####################################################################################################################
		' Raz Options spécifiques au type de cube
		'#####################################################################################################################
		chk_Sans_Societe.Visible = False

		'#####################################################################################################################
		' Raz Options spécifiques au type de cube
		'#####################################################################################################################
		box_FiltreRestriction.Visible = False

		pan_Selection_Options.Visible = False

		pan_Selection_Action.Visible = False
		pan_Selection_Contact.Visible = False
		pan_Selection_Opport.Visible = False
		grp_Selection_Commande.Visible = False
		pan_Selection_Devis.Visible = False
		grp_Selection_PrixRevient.Visible = False
		pan_Selection_Achat.Visible = False
		pan_Selection_Affretement.Visible = False

		Select Case _Contexte_TypeCube
			'#####################################################################################################################
			' Options spécifiques au type de cube
			'#####################################################################################################################
			Case eTypeCube.CUBE_DEVIS
				box_FiltreRestriction.Visible = True
				pan_Selection_Options.Visible = True
				pan_Selection_Options.Left = l_x
				pan_Selection_Options.Top = l_y
				l_y += pan_Selection_Options.Height + l_ySep
				pan_Selection_Devis.Visible = True
				pan_Selection_Devis.Left = l_x
				pan_Selection_Devis.Top = l_y
				l_y += pan_Selection_Devis.Height + l_ySep

			Case eTypeCube.CUBE_COMMANDE
				box_FiltreRestriction.Visible = True
				pan_Selection_Options.Visible = True
				pan_Selection_Options.Left = l_x
				pan_Selection_Options.Top = l_y
				l_y += pan_Selection_Options.Height + l_ySep
				grp_Selection_Commande.Visible = True
				grp_Selection_Commande.Left = l_x
				grp_Selection_Commande.Top = l_y
				l_y += grp_Selection_Commande.Height + l_ySep

			Case eTypeCube.CUBE_PREVISION
				box_FiltreRestriction.Visible = True
				pan_Selection_Options.Visible = True
				pan_Selection_Options.Left = l_x
				pan_Selection_Options.Top = l_y
				l_y += pan_Selection_Options.Height + l_ySep
				grp_Selection_Commande.Visible = True
				grp_Selection_Commande.Left = l_x
				grp_Selection_Commande.Top = l_y
				l_y += grp_Selection_Commande.Height + l_ySep
				grp_Selection_PrixRevient.Visible = True
				grp_Selection_PrixRevient.Left = l_x
				grp_Selection_PrixRevient.Top = l_y
				l_y += grp_Selection_PrixRevient.Height + l_ySep

			Case eTypeCube.CUBE_ACHAT
				box_FiltreRestriction.Visible = True
				pan_Selection_Achat.Visible = True
				pan_Selection_Achat.Left = l_x
				pan_Selection_Achat.Top = l_y
				l_y += pan_Selection_Achat.Height + l_ySep
				pan_Selection_Options.Visible = True
				pan_Selection_Options.Left = l_x
				pan_Selection_Options.Top = l_y
				l_y += pan_Selection_Options.Height + l_ySep
			Case eTypeCube.CUBE_AFFRETEMENT
				box_FiltreRestriction.Visible = True
				pan_Selection_Affretement.Visible = True
				pan_Selection_Affretement.Left = l_x
				pan_Selection_Affretement.Top = l_y
				l_y += pan_Selection_Affretement.Height + l_ySep
				pan_Selection_Options.Visible = True
				pan_Selection_Options.Left = l_x
				pan_Selection_Options.Top = l_y
				l_y += pan_Selection_Options.Height + l_ySep
			Case eTypeCube.CUBE_OPPORTUNITE
				pan_Selection_Opport.Visible = True
				pan_Selection_Opport.Left = l_x
				pan_Selection_Opport.Top = l_y
				l_y += pan_Selection_Opport.Height + l_ySep
				pan_Selection_Options.Visible = True
				pan_Selection_Options.Left = l_x
				pan_Selection_Options.Top = l_y
				l_y += pan_Selection_Options.Height + l_ySep
			Case Else
				box_FiltreRestriction.Visible = True
				' Types not listed above show the generic options panel only when the cube's
				' configuration asks for it.
				If (_App_Cube.Config_frmListe_Options) Then
					pan_Selection_Options.Visible = True
					pan_Selection_Options.Left = l_x
					pan_Selection_Options.Top = l_y
					l_y += pan_Selection_Options.Height + l_ySep
				End If
		End Select
		'#####################################################################################################################
		' Raz loupes si impression (5)
		'#####################################################################################################################
		If _ModeSaisie = eModeSaisie.LECTURE Then
			' In read-only mode the lookup button of every filter box is hidden; in the other
			' modes it is shown.
			For i = 0 To _ctMaxFiltre
				_tab_txt_Filtre(i).LbtnVisible = False
			Next i
		Else
			For i = 0 To _ctMaxFiltre
				_tab_txt_Filtre(i).LbtnVisible = True
			Next
		End If
	End Sub
#End Region
#Region "Actualiser les FiltreOptions de l'extracteur par rapport à l'interface"
	Private Sub Switch_Set_Filter_Options()
		' Copies the checkbox states into the cube before extraction. Every branch, Case Else
		' included, sets whether cancelled records are included.
		Select Case _Contexte_TypeCube
			Case eTypeCube.CUBE_DEVIS
				_App_Cube.FiltreInclureAnnules = chk_InclureAnnule.Checked
				_App_Cube.FiltreSpecif_Dev_Representatifs = chk_FiltreDevis_Representatif.Checked
				_App_Cube.FiltreSpecif_Dev_Acceptes = chk_FiltreDevis_Accepte.Checked
				_App_Cube.FiltreSpecif_Dev_Renouvellement = chk_FiltreDevis_Renouvellement.Checked
			Case eTypeCube.CUBE_COMMANDE
				_App_Cube.FiltreInclureAnnules = chk_InclureAnnule.Checked
				_App_Cube.FiltreSpecif_Cde_Commerciale = chk_Cde_commerciale.Checked
				_App_Cube.FiltreSpecif_Cde_Production = chk_Cde_production.Checked
				_App_Cube.FiltreSpecif_Cde_Autre = chk_Cde_Autre.Checked
			Case eTypeCube.CUBE_PREVISION
				_App_Cube.FiltreInclureAnnules = chk_InclureAnnule.Checked
				_App_Cube.FiltreSpecif_Cde_Commerciale = chk_Cde_commerciale.Checked
				_App_Cube.FiltreSpecif_Cde_Production = chk_Cde_production.Checked
				_App_Cube.FiltreSpecif_Cde_Autre = chk_Cde_Autre.Checked
				_App_Cube.FiltreSpecif_Prv_Dossier_Histo = chk_Cde_dossier_histo.Checked
				_App_Cube.FiltreSpecif_Prv_Dossier_Clos = chk_Cde_dossier_clos.Checked

			Case eTypeCube.CUBE_ACHAT
				_App_Cube.FiltreInclureAnnules = chk_InclureAnnule.Checked
				' Purchase granularity is 1 for orders, 2 for receptions, and 0 when neither
				' button is checked.
				If rad_Achat_Commande.Checked = True Then
					_App_Cube.Filtre_Granularite = 1
				ElseIf rad_Achat_Reception.Checked = True Then
					_App_Cube.Filtre_Granularite = 2
				Else
					_App_Cube.Filtre_Granularite = 0
				End If
			Case eTypeCube.CUBE_AFFRETEMENT
				_App_Cube.FiltreInclureAnnules = chk_InclureAnnule.Checked
				_App_Cube.FiltreSpecif_Aff_Definitif = chk_Aff_Definitif.Checked
			Case eTypeCube.CUBE_OPPORTUNITE
				_App_Cube.FiltreInclureAnnules = chk_InclureAnnule.Checked
			Case Else
				_App_Cube.FiltreInclureAnnules = chk_InclureAnnule.Checked
		End Select
	End Sub
#End Region
#Region "(Options) Agencer Permissions"
	Private Sub Switch_Agencer_Permissions()
		' Operations
		If (_App_Cube.Config_FiltreCommerciaux) Then
			txt_FiltreCommerciauxAcheteurs.LabelText = _oLocal.GetText(Asy.IdRes, "_#0839", "Commerciaux", New String() {})
			txt_FiltreCommerciauxAcheteurs.Visible = True
		End If
		If (_App_Cube.Config_FiltreAcheteurs) Then
			txt_FiltreCommerciauxAcheteurs.LabelText = _oLocal.GetText(Asy.IdRes, "_#0838", "Acheteurs", New String() {})
			txt_FiltreCommerciauxAcheteurs.Visible = True
		End If
		' An empty filter is shown as "<Tous>"; otherwise the cube's filter text is shown as it
		' is.
		If _App_Cube.Filtre_Commerciaux_ou_Acheteurs.Length = 0 Then
			txt_FiltreCommerciauxAcheteurs.BoxText = "<" & _oLocal.GetText(Asy.IdRes, "_#0515", "Tous", New String() {}) & ">"
		Else
			txt_FiltreCommerciauxAcheteurs.BoxText = _App_Cube.Filtre_Commerciaux_ou_Acheteurs
		End If
	End Sub
#End Region
#Region "(Criteres) DoubleClick Grille"
	Private Sub Switch_DoubleClick_Grille(ByVal e As VSCellPositionEventArgs)
		Dim l_FilterChanged As Integer = 0

		' The double-clicked cell is handed to Grille_Ajouter_Filtre_DoubleClic, which adds the
		' filter.
		Grille_Ajouter_Filtre_DoubleClic(e)

		If l_FilterChanged Then
			Grille_Charger(False)
		End If
	End Sub
#End Region
	Private Function Switch_Get_Libelle_Champ(ByVal p_FieldName As String) As String
		Return _App_Cube.Get_Libelle_Categorie(p_FieldName)
	End Function
	Public Function Switch_Get_NomTableBase() As String
		Return _App_Cube.NomTableCube
	End Function
	Public Function Switch_Get_ColumnList() As ArrayList
		Return _App_Cube.Get_Liste_Colonnes_TableCube
	End Function
	Public Function Switch_Ajouter_Alias(ByVal p_ColumnName As String) As String
		' Calls a shared method of the abstract cube class, so no cube instance is needed.
		Return claAppCubeAbstract.Ajouter_Alias_Table_Principale(p_ColumnName)
	End Function

#End Region

#Region "Methodes d'Actions de l'utilisateur"
	Private Sub Action_Ouvrir_Fichier()
		' Affichage de l'historique des listes déjà enregistré
		Dim l_frmDialogNomCubeListe As New frmDialogNomCubeListe
		Dim Res As DialogResult

		With l_frmDialogNomCubeListe
			.Icon = Me.Icon
			.Titre = _oLocal.GetText(Asy.IdRes, "_#0688", "Ouvrir la liste", New String() {})
			' The dialog opens with the current list name and the document helper, so it can list
			' the saved lists.
			l_frmDialogNomCubeListe.Formulaire_Configurer(False, False, _Nom_Liste, _oAppXmldoc)

			.ShowDialog()
			Res = .DialogResult
			.Dispose()

			If Res = Windows.Forms.DialogResult.OK Then
				' If the chosen document fails to load, the whole form is closed rather than left
				' half-loaded.
				If Not Formulaire_Charger_Document(.Id_doc) Then
					Me.Close()
				End If
			End If
		End With
	End Sub
	Private Sub Base_Enregistrer_Sous()
		' clé primaire
		row_DetailDoc.Change_status_to_Added()
		_ds_DetailDoc.crmd_xmldoc_part.Clear()
		_Nom_Liste &= " " & _oLocal.GetText(Asy.IdRes, "_#2086", "Copie", New String() {})
		If Document_Saisie_Nom() Then Base_Sauvegarder_Document()
	End Sub

	Private Sub Base_Enregistrer(Optional ByVal p_SilentMode As Boolean = True)
		' Saves directly only for an existing document in silent mode. Otherwise it asks for a
		' name: an existing document is first renamed to "Nouvelle liste", while a new one (id 0
		' or less) keeps its current name as the proposal.
		If _Id_doc > 0 And p_SilentMode Then
			Base_Sauvegarder_Document()
		Else
			If _Id_doc > 0 Then
				Me._Nom_Liste = _oLocal.GetText(Asy.IdRes, "_#0689", "Nouvelle liste", New String() {})
			End If

			If Document_Saisie_Nom() Then Base_Sauvegarder_Document()
		End If
	End Sub

	Private Function Document_Saisie_Nom() As Boolean
		Dim l_frmDialogNomCubeListe As frmDialogNomCubeListe
		Dim Res As DialogResult

		l_frmDialogNomCubeListe = New frmDialogNomCubeListe

		With l_frmDialogNomCubeListe
			.Icon = Me.Icon
			.Titre = _oLocal.GetText(Asy.IdRes, "_#0690", "Enregistrer la liste", New String() {})
			.LabelText = _oLocal.GetText(Asy.IdRes, "_#0691", "Enregistrer la liste sous le nom :", New String() {})
			.Formulaire_Configurer(True, False, _Nom_Liste, _oAppXmldoc)

			' The dialog is shown again as long as the result is Cancel. A name that already
			' exists is turned into Cancel after its warning, so the user must pick another. The
			' loop ends on any result other than Cancel, and only OK stores the name.
			Do
				.ShowDialog()
				Res = .DialogResult
				If Res = Windows.Forms.DialogResult.OK Then
					If l_frmDialogNomCubeListe.Liste_Contient_Nom Then
						MsgBox(_oLocal.GetText(Asy.IdRes, "_#0692", "La liste '%1' existe déjà.", New String() {.Nom}), MsgBoxStyle.Exclamation, l_frmDialogNomCubeListe.Titre)
						Res = Windows.Forms.DialogResult.Cancel
					End If
				End If
			Loop While Res = Windows.Forms.DialogResult.Cancel

			If Res = Windows.Forms.DialogResult.OK Then
				_Nom_Liste = .Nom
				.Dispose()

				Return True
			Else
				.Dispose()

				Return False
			End If
		End With
	End Function


	Public Sub Document_Renommer()
		' When the name prompt does not end with OK, nothing is saved.
		If Document_Saisie_Nom() Then
			' A save failure is reported to the user. The form is brought to front only when the
			' save succeeds.
			Try
				Base_Sauvegarder_Document()
			Catch ex As Exception
				MsgBox(ex.Message, MsgBoxStyle.Exclamation, Me.Text)
				Exit Sub
			End Try
			Me.BringToFront()
		Else
			Exit Sub
		End If
	End Sub


#End Region

End Class
