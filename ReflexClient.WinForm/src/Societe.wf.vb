' Runs the subsidiaries diagram, the group's company list and the company's opportunities list on
' the company detail form. The edit mode in _ModeSaisie decides which actions are enabled;
' Consulter turns off every editing action, and diagram double clicks go to Relation_Nouveau,
' Relation_Recentrer or Relation_Modifier. Each grid is handled in the same order. Init builds the
' column styles and attaches a CellFormat handler to each column. Plug or Charger binds a new
' DataView over a typed dataset table. Filtrer then sets RowFilter and Sort, selects the first row
' and refreshes the status bar, and Deconnecter removes the CellFormat handlers again.
Imports CalreVo.Kernel
Imports ReflexClient_ccl
Imports CalreVo.Controls

Partial Public Class frmDetailSociete
	Inherits System.Windows.Forms.Form

#Region "Filiales"
	''' <summary>
	''' A clicked link selects a relation, so New, Modify and Delete are enabled unless the form is
	''' in Consulter mode. Recentrer is always turned off here, because it takes a box id and not a
	''' link.
	''' </summary>
	Private Sub dia_Filiale_LinkClick(ByVal sender As Object, ByVal e As VSDiagramLinkClicEventArgs) Handles dia_Filiale.LinkClick
		btn_ts_Filiale_Nouveau.Enabled = Not (_ModeSaisie = eModeSaisie.Consulter)
		btn_ts_Filiale_Modifier.Enabled = Not (_ModeSaisie = eModeSaisie.Consulter)
		btn_ts_Filiale_Supprimer.Enabled = Not (_ModeSaisie = eModeSaisie.Consulter)
		btn_ts_Filiale_Recentrer.Enabled = False

		' The menu items copy the toolbar buttons so that both entry points always allow the same
		' actions.
		mnu_NouveauFiliale.Enabled = btn_ts_Filiale_Nouveau.Enabled
		mnu_ModifierFiliale.Enabled = btn_ts_Filiale_Modifier.Enabled
		mnu_SupprimerFiliale.Enabled = btn_ts_Filiale_Supprimer.Enabled
		mnu_RecentrerFiliale.Enabled = False

		' A right click outside Consulter mode opens the diagram context menu with only Modify and
		' Delete visible, which fits a link being the target.
		If e.MouseButton = Windows.Forms.MouseButtons.Right And Not (_ModeSaisie = eModeSaisie.Consulter) Then
			pop_ts_NouveauFiliale.Visible = False
			pop_ts_ModifierFiliale.Visible = True
			pop_ts_SupprimerFiliale.Visible = True
			pop_ts_RecentrerFiliale.Visible = False
			If e.Link.IsTopLink Then
				Dim oPos As New Point(e.Link.Anchor1.X, e.Link.Anchor1.Y + (e.Link.Anchor2.Y - e.Link.Anchor1.Y) \ 2)
			Else
				Dim oPos As New Point(e.Link.Anchor2.X, e.Link.Anchor2.Y - (e.Link.Anchor2.Y - e.Link.Anchor1.Y) \ 2)
			End If
			' The menu opens at the click location given by the diagram event, relative to the
			' sender control.
			popr_ts_DiagramFiliale.Show(sender, e.Location)
		End If
	End Sub
	''' <summary>
	''' A click on an empty part of the diagram clears the link context. Only New can stay enabled,
	''' and only outside Consulter mode.
	''' </summary>
	Private Sub dia_Filiale_DiagramClick() Handles dia_Filiale.DiagramClick
		btn_ts_Filiale_Nouveau.Enabled = Not (_ModeSaisie = eModeSaisie.Consulter)
		btn_ts_Filiale_Modifier.Enabled = False
		btn_ts_Filiale_Supprimer.Enabled = False
		btn_ts_Filiale_Recentrer.Enabled = False

		mnu_NouveauFiliale.Enabled = btn_ts_Filiale_Nouveau.Enabled
		mnu_ModifierFiliale.Enabled = btn_ts_Filiale_Modifier.Enabled
		mnu_SupprimerFiliale.Enabled = btn_ts_Filiale_Supprimer.Enabled
		mnu_RecentrerFiliale.Enabled = btn_ts_Filiale_Recentrer.Enabled
	End Sub

	''' <summary>
	''' A click on the surrounding panel is passed on to the diagram through ClickInDiagram.
	''' </summary>
	Private Sub pan_Filiales_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pan_Filiales.Click
		dia_Filiale.ClickInDiagram()
	End Sub
	Private Sub dia_Filiale_BoxDoubleClick(ByVal sender As Object, ByVal e As CalreVo.Controls.VSDiagramBoxClicEventArgs) Handles dia_Filiale.BoxDoubleClick
		' A level 1 box in edit mode starts a new relation. Any other box, or any box in Consulter
		' mode, recentres the diagram on its Id_Box. For example, a level 1 box in Consulter mode
		' is recentred.
		If e.Box.Level = 1 And Not (_ModeSaisie = eModeSaisie.Consulter) Then
			Relation_Nouveau()
		Else
			Relation_Recentrer(e.Box.Id_Box)
		End If
	End Sub
	Private Sub dia_Filiale_LinkDoubleClick(ByVal sender As Object, ByVal e As CalreVo.Controls.VSDiagramLinkClicEventArgs) Handles dia_Filiale.LinkDoubleClick
		' In Consulter mode a link double click does nothing, so relations stay read-only.
		If _ModeSaisie = eModeSaisie.Consulter Then Exit Sub

		Relation_Modifier(e.Link.Id_Link)
	End Sub

#End Region
#Region "Informations générales / Groupe"
	'========================================================================================
	Public Sub Groupe_plug_formulaire_detail()
		' An existing DefInstance is reused. Otherwise a new group form is built and initialised
		' with this form's bag, user and client base, and the assignments below read DefInstance
		' after that call.
		If Not frmDetailGroupe.DefInstance Is Nothing Then
		Else
			Call New frmDetailGroupe().Formulaire_Initialiser(_oBag, _oUser, _oBaseCliente)
		End If

		' The group form gets this form's own dataset references, so both forms work on the same
		' company and contact data.
		frmDetailGroupe.DefInstance.ds_ListeSociete = ds_ListeSociete
		frmDetailGroupe.DefInstance.ds_ListeContact = ds_ListeContact
	End Sub
	'========================================================================================
	Public Sub Groupe_show_formulaire_detail()
		' This reads DefInstance directly, so Groupe_plug_formulaire_detail must have run first. A
		' minimised window is restored rather than shown again, and in both cases it is brought to
		' the front.
		If frmDetailGroupe.DefInstance.WindowState = FormWindowState.Minimized Then
			frmDetailGroupe.DefInstance.WindowState = FormWindowState.Normal
		Else
			frmDetailGroupe.DefInstance.Show()
		End If
		frmDetailGroupe.DefInstance.BringToFront()
	End Sub
	'========================================================================================
	Private Sub Groupe_Init_Grille_Societes()
		' Slot 0 of the array is never filled; only columns 1 to 9 are built and added. Column 1
		' therefore sits at grid position 0, column 4 at position 3, and so on, which is why the
		' formatter reads positions that are one lower.
		Dim gridTable As New DataGridTableStyle
		Dim cols(9) As VSDataGridTextBoxColumn
		For intCol = 1 To 9
			cols(intCol) = New VSDataGridTextBoxColumn(intCol)
			AddHandler cols(intCol).CellFormat, AddressOf Groupe_FormatterCellules_Liste_Societes
		Next
		lbl_ts_Groupe_Titre.Text = _oLocal.GetText(Asy.IdRes, "_#0097", "Liste des sociétés du groupe")
		gri_ListeSocietesGroupe.TableStyles.Add(gridTable)

		With gridTable
			' The order of the columns in this array sets their grid positions, which the
			' formatter reads by number.
			.GridColumnStyles.AddRange(New DataGridColumnStyle() {cols(1), cols(2), cols(3), cols(4), cols(5), cols(6), cols(7), cols(8), cols(9)})
			.GridLineStyle = DataGridLineStyle.None
			.HeaderForeColor = System.Drawing.SystemColors.ControlText
			.MappingName = "crmd_societe"
			.ReadOnly = True
			.RowHeadersVisible = False
			.AllowSorting = True
		End With

		' The favori column has zero width, so it is hidden, but its value at grid position 0
		' decides the blue text in the formatter.
		With cols(1)
			.HeaderText = ""
			.MappingName = "favori"
			.Width = 0
		End With

		With cols(2)
			.HeaderText = _oLocal.GetText(Asy.IdRes, "_#0015", "Dénomination sociale")
			.MappingName = "lib_societe"
			.Width = 170
		End With

		With cols(3)
			.HeaderText = _oLocal.GetText(Asy.IdRes, "_#0017", "Relation")
			.MappingName = "lib_type_relation"
			.Width = 50
		End With

		With cols(4)
			.HeaderText = _oLocal.GetText(Asy.IdRes, "_#0018", "Potentiel")
			.MappingName = "id_potentiel"
			' The column is exactly one image wide because id_potentiel is shown as an index into
			' ima_Potentiel.
			.Width = ima_Potentiel.ImageSize.Width
			.ImageList = ima_Potentiel
		End With

		With cols(5)
			.HeaderText = _oLocal.GetText(Asy.IdRes, "_#0019", "Dernier état")
			.MappingName = "lib_dern_etat"
			.Width = 85
		End With

		With cols(6)
			.HeaderText = _oLocal.GetText(Asy.IdRes, "_#0020", "Activité")
			.MappingName = "lib_sect_activite"
			.Width = 90
		End With

		With cols(7)
			.HeaderText = _oLocal.GetText(Asy.IdRes, "_#0021", "Secteur")
			.MappingName = "lib_sect_geo"
			.Width = 70
		End With

		With cols(8)
			.HeaderText = _oLocal.GetText(Asy.IdRes, "_#0022", "Ville")
			.MappingName = "ville"
			.Width = 80
		End With

		With cols(9)
			.HeaderText = _oLocal.GetText(Asy.IdRes, "_#0023", "C.Postal")
			.MappingName = "code_postal"
			.Width = 50
		End With
	End Sub
	'========================================================================================
	Public Sub Groupe_Plug_Liste_Societes()

		' The view is built over crmd_societe in ds_ListeSociete, the same table passed to the
		' group form. DataMember stays empty because the view itself is the data source.
		dv_ListeSocietesGroupe = New DataView()
		dv_ListeSocietesGroupe.Table = ds_ListeSociete.crmd_societe
		gri_ListeSocietesGroupe.DataSource = dv_ListeSocietesGroupe
		gri_ListeSocietesGroupe.DataMember = ""

	End Sub
	'========================================================================================
	Private Sub Groupe_Filtrer_Liste_societes()
		Dim strFiltre As String
		strFiltre = ""
		txt_ts_Groupe_Nom.Text = txt_Groupe.BoxText
		gri_ListeSocietesGroupe.UnSelectAllRows()

		' A company with no group (id_groupe 0) gets the filter 1=2, which no row meets, so the
		' list is empty and Zoom is turned off. With id_groupe 12 the filter keeps rows with
		' id_groupe = 12 that are also marked filtre_visible.
		If Row_DetailSociete.id_groupe = 0 Then
			SqlTools.addAnd(strFiltre, "1=2")
			btn_ts_Groupe_Zoom.Enabled = False
		Else
			SqlTools.addAnd(strFiltre, "id_groupe = " & Row_DetailSociete.id_groupe)
			btn_ts_Groupe_Zoom.Enabled = True
		End If

		SqlTools.addAnd(strFiltre, "filtre_visible = true")

		' A bad filter expression makes the view throw. The filter is then cleared, so every row
		' shows, and an error message is displayed.
		Try
			dv_ListeSocietesGroupe.Table.CaseSensitive = False
			dv_ListeSocietesGroupe.RowFilter = strFiltre
		Catch
			dv_ListeSocietesGroupe.RowFilter = ""
			_WinBox.AffMsg_Erreur("Internal error : Invalid Filter String : Societe Groupe", "")
		End Try

		' The sort by company name is set after the filter, so it also applies when the filter was
		' reset.
		dv_ListeSocietesGroupe.Sort = "lib_societe"

		' The first row is selected so that Modify has a target; an empty list turns Modify off.
		If dv_ListeSocietesGroupe.Count > 0 Then
			gri_ListeSocietesGroupe.Select(0)
			btn_ts_Groupe_Modifier_Societe.Enabled = True
		Else
			btn_ts_Groupe_Modifier_Societe.Enabled = False
		End If
		Formulaire_Rafraichir_Bar_Statut()

	End Sub
	'========================================================================================
	Private Sub Groupe_Deconnecter_Evenements()
		' Removing the handlers stops the column styles from calling back into this form. Any
		' error while doing so is ignored.
		Try
			If gri_ListeSocietesGroupe.TableStyles.Count > 0 Then
				For Each oCol As DataGridColumnStyle In gri_ListeSocietesGroupe.TableStyles.Item(0).GridColumnStyles
					If TypeOf (oCol) Is VSDataGridTextBoxColumn Then
						RemoveHandler DirectCast(oCol, VSDataGridTextBoxColumn).CellFormat, AddressOf Groupe_FormatterCellules_Liste_Societes
					End If
				Next
			End If
		Catch
		End Try
	End Sub
	'========================================================================================
	Private Sub Groupe_FormatterCellules_Liste_Societes(ByVal sender As Object, ByVal e As VSFormatCellEventArgs)

		' SetRowBrushes first sets the default brushes for the row state; the checks below only
		' override them.
		gri_ListeSocietesGroupe.SetRowBrushes(e)
		' The potentiel cell draws the image whose index is the id_potentiel value held at grid
		' position 3.
		If e.Column = 4 Then
			e.ImageIndex = gri_ListeSocietesGroupe.Item(e.Row, 3)
		End If

		' A favourite company (grid position 0 true) gets blue text, but only when the row is not
		' in the Normal state.
		If gri_ListeSocietesGroupe.Item(e.Row, 0) = True And e.RowState <> eDataGridRowState.Normal Then
			e.ForeBrush = New System.Drawing.SolidBrush(System.Drawing.Color.Blue)
		End If
	End Sub

	'========================================================================================
	Private Sub btn_ts_societesGroupe_Modifier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Groupe_Modifier_Societe.Click
		Societe_Modifier_Depuis_grille(gri_ListeSocietesGroupe)
	End Sub
	'========================================================================================
	Private Sub gri_ListeSocietesGroupe_DoubleClick(ByVal sender As Object, ByVal e As VSCellPositionEventArgs) Handles gri_ListeSocietesGroupe.DoubleClick
		Societe_Modifier_Depuis_grille(gri_ListeSocietesGroupe)
	End Sub
	'========================================================================================
	Private Sub gri_ListeSocietesGroupe_LeftClick(ByVal sender As Object, ByVal e As VSCellPositionEventArgs) Handles gri_ListeSocietesGroupe.LeftClick
		' The tooltip shows the full text of the clicked cell, which may be cut off by the column
		' width. Null cells keep the previous tooltip.
		If Not IsDBNull(gri_ListeSocietesGroupe.Item(e.Row, e.Column)) Then
			_ToolTip.SetToolTip(gri_ListeSocietesGroupe, CStr(gri_ListeSocietesGroupe.Item(e.Row, e.Column)))
		End If
	End Sub
	'========================================================================================
	Private Sub gri_ListeSocietesGroupe_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles gri_ListeSocietesGroupe.KeyDown

	End Sub
#End Region
#Region "Opportunités"
	'========================================================================================
	Private Sub Opport_Init_Grille()

		Dim gridTable As New DataGridTableStyle
		' Here all 13 slots, 0 to 12, are built, so each array index equals its grid position. The
		' formatter relies on this for columns 0, 2, 5, 9 and 12.
		Dim cols(12) As VSDataGridTextBoxColumn

		For intCol = 0 To 12
			cols(intCol) = New VSDataGridTextBoxColumn(intCol)
			AddHandler cols(intCol).CellFormat, AddressOf Opport_Formatter_Cellules
		Next
		lbl_ts_Opport_Titre.Text = _oLocal.GetText(Asy.IdRes, "_#0138", "Liste des opportunités de la société")

		gri_ListeOpport.TableStyles.Add(gridTable)

		With gridTable
			.GridColumnStyles.AddRange(cols)
			.GridLineStyle = DataGridLineStyle.None
			.HeaderForeColor = System.Drawing.SystemColors.ControlText
			.MappingName = "crmd_opport_info"
			.ReadOnly = True
			.RowHeadersVisible = False
			.AllowSorting = True
		End With

		With cols(0)
			.HeaderText = ""
			' The value of rang is used directly as the image index into ima_Led.
			.MappingName = "rang"
			.Width = 52
			.ImageList = ima_Led
		End With

		With cols(1)
			.HeaderText = "%"
			.MappingName = "probabilite"
			.ColumnType = eTextBoxColumnType.[Integer]
			.TextAlignment = System.Drawing.StringAlignment.Far
			.ZeroValue = eTextBoxZero.ZeroYes
			.RightUnit = "%"
			.Width = 35
		End With

		With cols(2)
			.HeaderText = _oLocal.GetText(Asy.IdRes, "_#0127", "Pri")
			.MappingName = "id_priorite"
			.Width = 20
			.ImageList = ima_priorite
		End With

		With cols(3)
			.HeaderText = _oLocal.GetText(Asy.IdRes, "_#0128", "Etape de vente")
			.MappingName = "lib_etape_vente"
			.Width = 110
			.Autosize = True
		End With

		With cols(4)
			.HeaderText = _oLocal.GetText(Asy.IdRes, "_#0129", "Objet")
			.MappingName = "objet"
			.Width = 100
			.Autosize = True
		End With

		With cols(5)
			.HeaderText = _oLocal.GetText(Asy.IdRes, "_#0130", "Rel")
			.MappingName = "id_type_relation"
			.Width = 25
			.ImageList = ima_Type_Relation
		End With

		With cols(6)
			.HeaderText = _oLocal.GetText(Asy.IdRes, "_#0026", "Société")
			.MappingName = "lib_societe"
			.Width = 100
		End With

		With cols(7)
			.HeaderText = _oLocal.GetText(Asy.IdRes, "_#0165", "Montant")
			.MappingName = "montant"
			.ColumnType = eTextBoxColumnType.[Integer]
			.TextAlignment = System.Drawing.StringAlignment.Far
			' Both amount columns take the currency symbol from the server preferences.
			.RightUnit = _oBaseCliente.Pref_Serveur.Symb_Devise
			.ThousandsVisible = True
			.Width = 70
		End With

		With cols(8)
			.HeaderText = _oLocal.GetText(Asy.IdRes, "_#0131", "Mt pondéré")
			.MappingName = "montant_pondere"
			.ColumnType = eTextBoxColumnType.[Integer]
			.TextAlignment = System.Drawing.StringAlignment.Far
			.RightUnit = _oBaseCliente.Pref_Serveur.Symb_Devise
			.ThousandsVisible = True
			.Width = 70
		End With

		' The state id is hidden with zero width but is read by the formatter to grey out rows.
		With cols(9)
			.HeaderText = ""
			.MappingName = "id_etat_opport"
			.Width = 0
		End With

		With cols(10)
			.HeaderText = _oLocal.GetText(Asy.IdRes, "_#0132", "Etat")
			.MappingName = "lib_etat_opport"
			.Width = 60
		End With

		With cols(11)
			.HeaderText = _oLocal.GetText(Asy.IdRes, "_#0133", "Signature")
			.MappingName = "date_sign_prevue"
			.ColumnType = eTextBoxColumnType.[Date]
			.Width = 70
		End With

		' The retard column is hidden and carries the lateness level that picks the text colour.
		With cols(12)
			.HeaderText = ""
			.MappingName = "retard"
			.Width = 0
		End With
		' CalcAutosize runs after all columns are set up, so that the Autosize columns can share
		' out the width.
		gri_ListeOpport.CalcAutosize()
	End Sub
	'========================================================================================
	Private Sub Opport_Deconnecter_Evenements()
		Try
			If gri_ListeOpport.TableStyles.Count > 0 Then
				For Each oCol As DataGridColumnStyle In gri_ListeOpport.TableStyles.Item(0).GridColumnStyles
					If TypeOf (oCol) Is VSDataGridTextBoxColumn Then
						RemoveHandler DirectCast(oCol, VSDataGridTextBoxColumn).CellFormat, AddressOf Opport_Formatter_Cellules
					End If
				Next
			End If
		Catch
		End Try
	End Sub
	'========================================================================================
	Private Sub Opport_Formatter_Cellules(ByVal sender As Object, ByVal e As VSFormatCellEventArgs)

		gri_ListeOpport.SetRowBrushes(e)
		Select Case e.Column
			Case 0
				' For the three image columns the cell value is used as the image index into that
				' column's ImageList.
				e.ImageIndex = gri_ListeOpport.Item(e.Row, 0)
			Case 2
				e.ImageIndex = gri_ListeOpport.Item(e.Row, 2)
			Case 5
				e.ImageIndex = gri_ListeOpport.Item(e.Row, 5)
		End Select

		' A non-zero id_etat_opport marks a closed opportunity, as the filter shows by keeping
		' only state 0 when closed ones are hidden. Such rows are LightGray in the Normal state
		' and Gray otherwise.
		If (gri_ListeOpport.Item(e.Row, 9) > 0) Then
			e.ForeBrush = CType(IIf((e.RowState = eDataGridRowState.Normal), New System.Drawing.SolidBrush(System.Drawing.Color.LightGray), New System.Drawing.SolidBrush(System.Drawing.Color.Gray)), System.Drawing.Brush)
		Else
			' Open opportunities are coloured by retard: 1 gives LightPink or Orange, and 2 gives
			' LightPink or Red. Any other value keeps the brush from SetRowBrushes.
			Select Case gri_ListeOpport.Item(e.Row, 12)
				Case 1
					e.ForeBrush = CType(IIf((e.RowState = eDataGridRowState.Normal), New System.Drawing.SolidBrush(System.Drawing.Color.LightPink), New System.Drawing.SolidBrush(System.Drawing.Color.Orange)), System.Drawing.Brush)
				Case 2
					e.ForeBrush = CType(IIf((e.RowState = eDataGridRowState.Normal), New System.Drawing.SolidBrush(System.Drawing.Color.LightPink), New System.Drawing.SolidBrush(System.Drawing.Color.Red)), System.Drawing.Brush)
			End Select
		End If

	End Sub
	'========================================================================================
	Private Sub Opport_Init_Liste()
		' Créer la dataview et la lier à la grille
		ds_ListeOpport_Soc.Clear()
		' The grid is bound to the emptied table, so it shows no rows until Opport_Charger_Liste
		' fills the dataset.
		dv_ListeOpport = New DataView()
		dv_ListeOpport.Table = ds_ListeOpport_Soc.crmd_opport_info
		gri_ListeOpport.DataSource = dv_ListeOpport
		gri_ListeOpport.DataMember = ""
	End Sub
	'========================================================================================
	Private Sub Opport_Charger_Liste()
		' The dataset is filled for the current company and then rebound to a new view. A new view
		' has no RowFilter or Sort, so Opport_Filtrer_Liste has to run again afterwards.
		_App_Opport.Fill_Xref_Societe(ds_ListeOpport_Soc, Row_DetailSociete.id_societe)
		dv_ListeOpport = New DataView()
		dv_ListeOpport.Table = ds_ListeOpport_Soc.crmd_opport_info
		gri_ListeOpport.DataSource = dv_ListeOpport
		gri_ListeOpport.DataMember = ""
	End Sub
	'========================================================================================
	Private Sub gri_Listeopport_DoubleClick(ByVal sender As Object, ByVal e As VSCellPositionEventArgs) Handles gri_ListeOpport.DoubleClick
		Opport_Modifier()
	End Sub
	'========================================================================================
	Private Sub gri_Listeopport_BackgroundDoubleClick() Handles gri_ListeOpport.BackgroundDoubleClick
		' The state of the New menu item acts as the permission check, so a double click on the
		' background obeys the same rules as the menu.
		If mnu_NouveauOpportunite.Enabled Then Opport_Nouveau()
	End Sub
	' ------------------------------------------------------------------------
	Private Sub gri_Listeopport_LeftClick(ByVal sender As Object, ByVal e As VSCellPositionEventArgs) Handles gri_ListeOpport.LeftClick
		If Not IsDBNull(gri_ListeOpport.Item(e.Row, e.Column)) Then
			_ToolTip.SetToolTip(gri_ListeOpport, CStr(gri_ListeOpport.Item(e.Row, e.Column)))
		End If
	End Sub
	'==================================================================================
	Private Sub gri_Listeopport_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles gri_ListeOpport.KeyDown
		If e.KeyCode = Keys.Delete Then
			' Delete follows the same rule and only works while the Delete menu item is enabled.
			If mnu_SupprimerOpportunite.Enabled Then Opport_Supprimer()
		End If
	End Sub
	'==================================================================================
	Private Sub gri_ListeOpport_SelectionChanged() Handles gri_ListeOpport.SelectionChanged
		' The selection count is updated before the status bar is redrawn, so the bar shows the
		' new count.
		Opport_Comptage_Selection()
		Formulaire_Rafraichir_Bar_Statut()
	End Sub
	'========================================================================================
	Private Sub Opport_Filtrer_Liste()

		' addCheckedFilter builds two parts, one per checked relation type (client, partner,
		' competitor). Both parts are then added to the total filter.
		Dim strFiltreTotal, strFiltreRelation, strFiltrePartTrait As String
		strFiltreTotal = "" : strFiltreRelation = "" : strFiltrePartTrait = ""
		Cursor.Current = Cursors.WaitCursor
		gri_ListeOpport.UnSelectAllRows()

		' Analyse du filtre visuel
		' ------------------------
		SqlTools.addCheckedFilter(strFiltreRelation, strFiltrePartTrait, chk_FiltreOpport_Societe.Checked, "id_type_relation", eSchemaTypeRelation.Client)
		SqlTools.addCheckedFilter(strFiltreRelation, strFiltrePartTrait, chk_FiltreOpport_Part.Checked, "id_type_relation", eSchemaTypeRelation.Partenaire)
		SqlTools.addCheckedFilter(strFiltreRelation, strFiltrePartTrait, chk_FiltreOpport_Conc.Checked, "id_type_relation", eSchemaTypeRelation.Concurrent)

		SqlTools.addAnd(strFiltreTotal, strFiltreRelation)
		SqlTools.addAnd(strFiltreTotal, strFiltrePartTrait)

		' Only rows with a positive id_opport are listed.
		SqlTools.addAnd(strFiltreTotal, " id_opport > 0")

		' intégration des opportunités non clôturées
		If chk_FiltreOpport_Cloture.Checked = False Then
			' When closed opportunities are not requested, only rows in state 0 are kept.
			SqlTools.addAnd(strFiltreTotal, " id_etat_opport = 0")
		End If

		' Only the Mes choice adds a filter, which keeps rows flagged filtre_mes. Any other choice
		' leaves the list unrestricted on this point.
		Select Case CType(cbo_VoirOpport.SelectedValueMember, Int16)
			Case _iVoirOpport_Mes
				SqlTools.addAnd(strFiltreTotal, " filtre_mes = true")
		End Select

		' A bad expression clears the filter, so all rows show, and the exception message is
		' reported.
		Try
			dv_ListeOpport.Table.CaseSensitive = False
			dv_ListeOpport.RowFilter = strFiltreTotal
		Catch Ex As Exception
			dv_ListeOpport.RowFilter = ""
			_WinBox.AffMsg_Erreur("Internal error in filtering Opport : " & Ex.Message, "")
		End Try

		' The total is counted after filtering, so the status bar shows the filtered count.
		dv_ListeOpport.Sort = "objet"
		Opport_Comptage_Total()
		Formulaire_Rafraichir_Bar_Statut()
		' Sélectionner la première ligne pour l'affichage
		If dv_ListeOpport.Count > 0 Then gri_ListeOpport.Select(0)
		' The wait cursor set at the start is put back only here at the end.
		Cursor.Current = Cursors.Default
	End Sub
#End Region

End Class
