' Drives the opportunity detail form's data and lists: the current sales stage, the closing
' fields, deleting or reactivating the opportunity, the product-line grid and the sales-stage
' grid. All of it works on the form's shared state: row_DetailOpport, the typed datasets (ds_*),
' the DataViews bound to the grids (dv_*) and the _FormulaireCharge flag. Closing data goes one
' way through row_Cloture: Opport_Data_Lire_Cloture builds it from row_DetailOpport,
' Opport_Saisie_Charger_Cloture shows it, and Opport_Data_Collecter_Cloture copies it back.
' Opport_Data_Lire_Etape_courante must set row_EtapeCourante before Opport_Etape_Charger_Liste
' runs, because that method reads its id_etape_vente. Grid changes go through the service objects
' or the frmDialogOpportProd dialog, and after each one the list is reloaded from the service.
#Region "Imports"
Imports System.Windows.Forms
Imports VSCtl10
Imports VSWpf17
Imports ReflexClient
Imports ReflexClient.Common
#End Region

Partial Public Class frmDetailOpport
	Inherits System.Windows.Forms.Form

#Region "Formulaire - Etape courante"

	''' <summary>
	''' Fills ds_EtapeCourante for the current opportunity through the stage service. If the fill
	''' fails, or returns no rows, it shows an error and returns False. On success it sets
	''' row_EtapeCourante, which Opport_Etape_Charger_Liste needs later.
	''' </summary>
	Function Opport_Data_Lire_Etape_courante() As Boolean
		If Not _App_OpportEtape.Fill_Detail_Etape_courante(ds_EtapeCourante, row_DetailOpport.id_opport) Then
			_WinBox.AffMsg_Erreur(_App_OpportEtape.ErrorMsg, "")
			Return False
		End If
		' An empty result is reported as an internal error, and the form is hidden if it is
		' showing, so no row_EtapeCourante is assigned in this case.
		If ds_EtapeCourante.crmd_opport_etape.Rows.Count = 0 Then
			_WinBox.AffMsg_Erreur("Internal Error : 'Etape courante Not Found", "")
			If Me.Visible Then Me.Hide()
			Return False
		End If
		' Only the first returned row is used as the current stage; any further rows are ignored.
		row_EtapeCourante = DirectCast(ds_EtapeCourante.crmd_opport_etape.Rows(0), dsOpportEtape1.crmd_opport_etapeRow)
		Return True
	End Function
#End Region

#Region "Formulaire - Cloture"

	''' <summary>
	''' Copies row_Cloture into the display controls, so Opport_Data_Lire_Cloture must run first.
	''' The state label is looked up in the cache. A null closing date clears the date control and a
	''' null reason shows empty text. Always returns True.
	''' </summary>
	Function Opport_Saisie_Charger_Cloture() As Boolean
		txt_Etat_Opport.BoxText = _oCache.LibFix_EtatOpport(row_Cloture.id_etat_opport)
		If row_Cloture.Isdate_clotureNull Then
			dat_date_cloture.SetNullDate()
		Else
			dat_date_cloture.BoxDate = row_Cloture.date_cloture
		End If
		If row_Cloture.Isid_motif_clotureNull Then
			txt_Motif_cloture.BoxText = ""
		Else
			txt_Motif_cloture.BoxText = _oCache.Get_Lib_MotifCloture(row_Cloture.id_motif_cloture)
		End If
		Return True
	End Function

	''' <summary>
	''' Builds a fresh closing row from a new detail dataset and takes its first row. The id and
	''' state are always copied from row_DetailOpport, but the date and reason only when the state
	''' id is above zero. For example, state 2 copies both, while state 0 leaves them as the new row
	''' created them.
	''' </summary>
	Function Opport_Data_Lire_Cloture() As Boolean
		_App_Opport.New_Detail_Opport(ds_Cloture, ds_MetaCloture)
		row_Cloture = DirectCast(ds_Cloture.crmd_opport_info.Rows(0), dsOpport0.crmd_opport_infoRow)
		row_Cloture.id_opport = row_DetailOpport.id_opport
		row_Cloture.id_etat_opport = row_DetailOpport.id_etat_opport
		If row_DetailOpport.id_etat_opport > 0 Then
			row_Cloture.date_cloture = row_DetailOpport.date_cloture
			row_Cloture.id_motif_cloture = row_DetailOpport.id_motif_cloture
		End If
		Return True
	End Function

	''' <summary>
	''' Writes the closing row back into row_DetailOpport. The state is always copied, but the date
	''' and reason only when they are not null, so a null in row_Cloture leaves the detail row's
	''' previous value in place.
	''' </summary>
	Private Sub Opport_Data_Collecter_Cloture()
		With row_DetailOpport
			.id_etat_opport = row_Cloture.id_etat_opport
			If Not row_Cloture.Isdate_clotureNull Then .date_cloture = row_Cloture.date_cloture
			If Not row_Cloture.Isid_motif_clotureNull Then .id_motif_cloture = row_Cloture.id_motif_cloture
		End With
	End Sub

#End Region

#Region "Formulaire - Suppression / Reactivation"
	''' <summary>
	''' _FormulaireCharge stays False while the service call and refreshes run, and is set back to
	''' True on both the failure path and the success path. On failure the localized title and text
	''' are joined with the service's ErrorMsg. On success the opportunity is removed from the
	''' favorites, then the WPF lists and the open detail forms are refreshed.
	''' </summary>
	Private Function Opport_Data_Supprimer(ByVal p_Id_Opport As Integer) As Boolean
		_FormulaireCharge = False
		If _App_Opport.Remove_opport(p_Id_Opport) = False Then
			Dim msg_titre As String = _oLocal.GetText(Asy.IdRes, "_#0155", "Suppression d'une opportunité")
			Dim msg_ErrorSQL As String = _oLocal.GetText(Asy.IdRes, "_#0051", "Suppression impossible")
			Dim msg_texte As String = msg_ErrorSQL & " : " & _App_Opport.ErrorMsg
			_WinBox.AffMsg_Erreur(msg_texte, msg_titre)
			_FormulaireCharge = True
			Return False
		End If
		' Supprimer des favoris de l'utilisateur
		Favoris_Basculer(p_Id_Opport, False)
		' Rafraichir les listes
		Opport_Rafraichir_Liste_Update_WPF(p_Id_Opport)
		' Runs after the WPF notification, so both kinds of list see the deletion.
		Opport_Rafraichir_Liste_Delete(p_Id_Opport)
		_FormulaireCharge = True
		Return True
	End Function

	''' <summary>
	''' Follows the same pattern as deletion but calls UnRemove_opport. It clears the annule flag on
	''' the loaded row, when there is one, so the in-memory row agrees with the service. Favorites
	''' are not changed here.
	''' </summary>
	Private Function Opport_Data_Reactiver(ByVal p_Id_Opport As Integer) As Boolean
		_FormulaireCharge = False
		If _App_Opport.UnRemove_opport(p_Id_Opport) = False Then
			Dim msg_Titre As String = _oLocal.GetText(Asy.IdRes, "_#0361", "Réactiver une opportunité")
			Dim msg_ErrorSQL As String = _oLocal.GetText(Asy.IdRes, "_#0264", "Réactivation impossible")
			Dim msg_Texte As String = msg_ErrorSQL & " : " & _App_Opport.ErrorMsg
			_WinBox.AffMsg_Erreur(msg_Texte, msg_Titre)
			_FormulaireCharge = True
			Return False
		End If
		' row_DetailOpport can be Nothing here, so the flag is only reset when a row is loaded.
		If row_DetailOpport IsNot Nothing Then
			row_DetailOpport.annule = False
		End If
		Opport_Rafraichir_Liste_Update_WPF(p_Id_Opport)
		Opport_Rafraichir_Liste_UnDelete(p_Id_Opport)
		_FormulaireCharge = True
		Return True
	End Function

#End Region

#Region "Formulaire - Liste des Opportunités - ACTIONS DIVERSES"

	''' <summary>
	''' Sends one messenger message that names the opportunity table and carries this single id. It
	''' goes out in the opportunity context, so WPF lists subscribed there can update that item.
	''' Id_Table replaces the Aucun value given to the constructor.
	''' </summary>
	Private Sub Opport_Rafraichir_Liste_Update_WPF(ByVal p_Id_Opport As Integer)
		Dim l_Message As New claMessengerSelection(eSchemaTable.Aucun, -1)
		l_Message.Id_Table = eSchemaTable.Opportunite
		l_Message.ItemList.Add(p_Id_Opport, "", False)
		CalreVo.Wpf.Messenger.Default.Send(l_Message, eMessengerContext.ctxt_Opportunite)
	End Sub

	''' <summary>
	''' Asks each detail form that has a live DefInstance to refresh its opportunity list. The
	''' company form also gets the opportunity id, while the others get the company id or no
	''' argument. This form then drops TopMost and comes to the front, so it stays visible over the
	''' refreshed forms.
	''' </summary>
	Private Sub Opport_Rafraichir_Liste_Update()
		' On ferme la liste et on la rouvre sur cet Opport, 
		' sur l'onglet "Active"
		' qui deviendra le nouvel onglet courante lors de la fermeture du détail de cet Opport
		If frmDetailSociete.DefInstance IsNot Nothing Then frmDetailSociete.DefInstance.Opport_Externe_Rafraichir_Liste(row_DetailOpport.id_societe, row_DetailOpport.id_opport)
		If frmDetailEtablis.DefInstance IsNot Nothing Then frmDetailEtablis.DefInstance.Opport_Externe_Rafraichir_Liste(row_DetailOpport.id_societe)
		If frmDetailGroupe.DefInstance IsNot Nothing Then frmDetailGroupe.DefInstance.Opport_Externe_Rafraichir_Liste()
		If frmDetailContact.DefInstance IsNot Nothing Then frmDetailContact.DefInstance.Opport_Externe_Rafraichir_Liste(row_DetailOpport.id_societe)
		Me.TopMost = False
		Me.BringToFront()
	End Sub

	''' <summary>
	''' Same refresh as the update path, but it passes -1 instead of the current company and
	''' opportunity ids. The deleted opportunity is therefore never handed to the other forms.
	''' </summary>
	Private Sub Opport_Rafraichir_Liste_Delete(ByVal p_Id_opport As Integer)
		' On ferme la liste et on la rouvre sur l'onglet "Active"
		' par sécurité
		If frmDetailSociete.DefInstance IsNot Nothing Then frmDetailSociete.DefInstance.Opport_Externe_Rafraichir_Liste(-1, -1)
		If frmDetailEtablis.DefInstance IsNot Nothing Then frmDetailEtablis.DefInstance.Opport_Externe_Rafraichir_Liste(-1)
		If frmDetailGroupe.DefInstance IsNot Nothing Then frmDetailGroupe.DefInstance.Opport_Externe_Rafraichir_Liste()
		If frmDetailContact.DefInstance IsNot Nothing Then frmDetailContact.DefInstance.Opport_Externe_Rafraichir_Liste(-1)
		Me.TopMost = False
		Me.BringToFront()
	End Sub

	''' <summary>
	''' Makes the same calls with -1 as the delete path, so a reactivated opportunity is not passed
	''' to the other forms either.
	''' </summary>
	Private Sub Opport_Rafraichir_Liste_UnDelete(ByVal p_Id_opport As Integer)
		If frmDetailSociete.DefInstance IsNot Nothing Then frmDetailSociete.DefInstance.Opport_Externe_Rafraichir_Liste(-1, -1)
		If frmDetailEtablis.DefInstance IsNot Nothing Then frmDetailEtablis.DefInstance.Opport_Externe_Rafraichir_Liste(-1)
		If frmDetailGroupe.DefInstance IsNot Nothing Then frmDetailGroupe.DefInstance.Opport_Externe_Rafraichir_Liste()
		If frmDetailContact.DefInstance IsNot Nothing Then frmDetailContact.DefInstance.Opport_Externe_Rafraichir_Liste(-1)
		Me.TopMost = False
		Me.BringToFront()
	End Sub

#End Region

#Region "Formulaire - Liste des produits et services"
	''' <summary>
	''' These constants index aCol in Opport_prod_Init_Grille and match the index passed to each
	''' column's constructor, from 1 to 4.
	''' </summary>
	Private Const c_Colonne_Ordre As Integer = 1
	Private Const c_Colonne_Produit As Integer = 2
	Private Const c_Colonne_NivInteret As Integer = 3
	Private Const c_Colonne_Commentaire As Integer = 4

	''' <summary>
	''' aCol has slots 0 to 4; slot 0 is left unused so that the indices match the column constants.
	''' Each column is given the CellFormat handler that Opport_Prod_Deconnecter_Evenements removes
	''' later.
	''' </summary>
	Private Sub Opport_prod_Init_Grille()
		Dim aStyle As New DataGridTableStyle
		Dim aCol(4) As CalreVo.Controls.VSDataGridTextBoxColumn
		' --- Colonnes ---
		For Index As Integer = 1 To 4
			aCol(Index) = New CalreVo.Controls.VSDataGridTextBoxColumn(Index)
			AddHandler aCol(Index).CellFormat, AddressOf Opport_Prod_Formatter_Cellules
		Next
		lbl_ts_Produit_Titre.Text = _oLocal.GetText(Asy.IdRes, "_#0156", "Lignes de produit")
		' The style is added to the grid before its columns are configured; the settings below
		' change the same column objects, so they still apply.
		gri_ListeOpportProd.TableStyles.Add(aStyle)
		With aStyle
			.GridColumnStyles.AddRange(New DataGridColumnStyle() {aCol(1), aCol(2), aCol(3), aCol(4)})
			.GridLineStyle = Windows.Forms.DataGridLineStyle.None
			.HeaderForeColor = SystemColors.ControlText
			' The DataGrid uses this style only for a table whose name matches MappingName, here
			' the product table bound in Opport_Prod_Charger_Liste.
			.MappingName = "crmd_Opport_prod"
			.ReadOnly = True
			.RowHeadersVisible = False
			.AllowSorting = True
		End With
		With aCol(c_Colonne_Ordre)
			.HeaderText = "#"
			.MappingName = "ordre_interet"
			.Width = 20
		End With
		With aCol(c_Colonne_Produit)
			.HeaderText = _oLocal.GetText(Asy.IdRes, "_#0157", "Ligne de Produit")
			.MappingName = "lib_produit_serv"
			.Width = 120
		End With
		With aCol(c_Colonne_NivInteret)
			.HeaderText = _oLocal.GetText(Asy.IdRes, "_#0152", "Niveau d'intérêt")
			.MappingName = "lib_niv_interet"
			.Width = 120
		End With
		With aCol(c_Colonne_Commentaire)
			.HeaderText = _oLocal.GetText(Asy.IdRes, "_#0158", "Commentaire")
			.MappingName = "memo_prod"
			.Width = 350
		End With
	End Sub

	''' <summary>
	''' Empties the dataset and binds a new, empty view, which resets the grid without calling the
	''' service.
	''' </summary>
	Public Sub Opport_Prod_Init_Liste()
		ds_ListeOpportProd.Clear()
		dv_ListeOpportProd = New DataView()
		dv_ListeOpportProd.Table = ds_ListeOpportProd.crmd_opport_prod
		gri_ListeOpportProd.DataSource = dv_ListeOpportProd
		gri_ListeOpportProd.DataMember = String.Empty
		Opport_Prod_Filtrer_Liste()
	End Sub

	''' <summary>
	''' Reloads the product lines from the service and rebinds a new DataView each time.
	''' Opport_Prod_Filtrer_Liste then sorts the view and selects the first row, so the previous
	''' selection is lost.
	''' </summary>
	Public Sub Opport_Prod_Charger_Liste()
		_App_OpportProd.Fill_Liste_opport_prod(ds_ListeOpportProd, row_DetailOpport.id_opport)
		dv_ListeOpportProd = New DataView()
		dv_ListeOpportProd.Table = ds_ListeOpportProd.crmd_opport_prod
		gri_ListeOpportProd.DataSource = dv_ListeOpportProd
		gri_ListeOpportProd.DataMember = String.Empty
		Opport_Prod_Filtrer_Liste()
	End Sub

	''' <summary>
	''' Sorting on ordre_interet makes each grid row index match the priority order.
	''' Opport_Prod_Echanger_Ordre relies on this when it takes the neighbouring row at
	''' CurrentRowIndex plus or minus 1.
	''' </summary>
	Private Sub Opport_Prod_Filtrer_Liste()
		dv_ListeOpportProd.RowFilter = ""
		dv_ListeOpportProd.Sort = "ordre_interet"
		If dv_ListeOpportProd.Count > 0 Then gri_ListeOpportProd.Select(0)
	End Sub

	''' <summary>
	''' Walks the first table style and removes the CellFormat handlers added in
	''' Opport_prod_Init_Grille. Any exception is swallowed, so the call can run whatever state the
	''' grid is in.
	''' </summary>
	Private Sub Opport_Prod_Deconnecter_Evenements()
		Try
			If gri_ListeOpportProd.TableStyles.Count > 0 Then
				For Each l_GridColumnStyle As DataGridColumnStyle In gri_ListeOpportProd.TableStyles(0).GridColumnStyles
					If TypeOf l_GridColumnStyle Is CalreVo.Controls.VSDataGridTextBoxColumn Then
						RemoveHandler DirectCast(l_GridColumnStyle, CalreVo.Controls.VSDataGridTextBoxColumn).CellFormat, AddressOf Opport_Prod_Formatter_Cellules
					End If
				Next
			End If
		Catch
			' Silent exception
		End Try
	End Sub

	Private Sub Opport_Prod_Formatter_Cellules(ByVal sender As Object, ByVal e As CalreVo.Controls.VSFormatCellEventArgs)
		gri_ListeOpportProd.SetRowBrushes(e)
	End Sub

	Private Sub gri_ListeOpportProd_DoubleClick(ByVal sender As Object, ByVal e As CalreVo.Controls.VSCellPositionEventArgs) Handles gri_ListeOpportProd.DoubleClick
		Opport_Prod_Modifier()
	End Sub

	''' <summary>
	''' A double-click on empty grid space adds a line only while the product toolstrip is enabled,
	''' so it follows the same rule as the toolbar.
	''' </summary>
	Private Sub gri_ListeOpportprod_BackgroundDoubleClick() Handles gri_ListeOpportProd.BackgroundDoubleClick
		If ts_Produit.Enabled Then Opport_Prod_Nouveau()
	End Sub

	Private Sub gri_ListeOpportProd_LeftClick(ByVal sender As Object, ByVal e As CalreVo.Controls.VSCellPositionEventArgs) Handles gri_ListeOpportProd.LeftClick
		' DBNull cells are skipped because CStr cannot convert them; otherwise the cell text
		' becomes the grid's tooltip.
		If Not IsDBNull(gri_ListeOpportProd.Item(e.Row, e.Column)) Then _ToolTip.SetToolTip(gri_ListeOpportProd, CStr(gri_ListeOpportProd.Item(e.Row, e.Column)))
	End Sub

	Private Sub gri_ListeOpportProd_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles gri_ListeOpportProd.KeyDown
		' The Delete key obeys the same enabled state as the context-menu item.
		If e.KeyCode = Keys.Delete AndAlso mnu_SupprimerProduitService.Enabled Then
			Opport_Prod_Supprimer()
		End If
	End Sub

	''' <summary>
	''' Opens the dialog in creation mode with product id 0 and an order one past the current count;
	''' for example, with 3 lines the new line gets order 4. The list is reloaded only when the
	''' dialog returns OK, and the dialog is disposed either way.
	''' </summary>
	Public Sub Opport_Prod_Nouveau()
		Dim l_frmDialogOpportProd As New frmDialogOpportProd
		With l_frmDialogOpportProd
			._Id_Opport = row_DetailOpport.id_opport
			._Id_Opport_prod = 0
			._Ordre = dv_ListeOpportProd.Count + 1
			.StartPosition = FormStartPosition.CenterParent
			If .Formulaire_Configurer(_oBag, eModeSaisie.Creation) Then
				If (.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
					Opport_Prod_Charger_Liste()
				End If
			End If
		End With
		l_frmDialogOpportProd.Dispose()
		l_frmDialogOpportProd = Nothing
	End Sub

	''' <summary>
	''' CurrentRowIndex indexes the sorted DataView, so the row taken is the one shown at that
	''' position. The dialog opens in edit mode with order 0 and the existing product id, and the
	''' list is reloaded only on OK.
	''' </summary>
	Public Sub Opport_Prod_Modifier()
		Dim l_frmDialogOpportProd As New frmDialogOpportProd
		If gri_ListeOpportProd.CurrentRowIndex <> -1 Then
			Dim l_Row As dsOpportProd1.crmd_opport_prodRow = DirectCast(dv_ListeOpportProd.Item(gri_ListeOpportProd.CurrentRowIndex).Row, dsOpportProd1.crmd_opport_prodRow)
			With l_frmDialogOpportProd
				._Id_Opport = row_DetailOpport.id_opport
				._Id_Opport_prod = l_Row.id_opport_prod
				._Ordre = 0
				.StartPosition = FormStartPosition.CenterParent
				If .Formulaire_Configurer(_oBag, eModeSaisie.Modif) Then
					If (.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
						Opport_Prod_Charger_Liste()
					End If
				End If
			End With
			l_frmDialogOpportProd.Dispose()
			l_frmDialogOpportProd = Nothing
		End If
	End Sub

	''' <summary>
	''' Asks for confirmation with the product's label substituted into the message. It then asks
	''' the service to remove the line, passing its order and the opportunity id as well. On success
	''' the list is reloaded; on failure the service's ErrorMsg is shown.
	''' </summary>
	Public Sub Opport_Prod_Supprimer()
		If gri_ListeOpportProd.CurrentRowIndex <> -1 Then
			Dim l_Row As dsOpportProd1.crmd_opport_prodRow = DirectCast(dv_ListeOpportProd.Item(gri_ListeOpportProd.CurrentRowIndex).Row, dsOpportProd1.crmd_opport_prodRow)
			Dim msg_Titre As String = _oLocal.GetText(Asy.IdRes, "_#0159", "Suppression d'un produit ou service")
			Dim msg_Texte As String = _oLocal.GetText(Asy.IdRes, "_#0160", "%1 va être supprimé de la liste des produits et services.", l_Row.lib_produit_serv) + ChrW(13) + ChrW(10) +
									  _oLocal.GetText(Asy.IdRes, "_#0044", "Confirmez-vous ?")
			' Every answer except No goes on to delete the line.
			If _WinBox.AffMsg_Question_YesNo(msg_Texte, msg_Titre, MessageBoxIcon.Warning) <> DialogResult.No Then
				If _App_OpportProd.Remove_opport_prod(ds_ListeOpportProd, l_Row.id_opport_prod, l_Row.ordre_interet, row_DetailOpport.id_opport) Then
					Opport_Prod_Charger_Liste()
				Else
					msg_Titre = _oLocal.GetText(Asy.IdRes, "_#0159", "Suppression d'un produit ou service")
					msg_Texte = _oLocal.GetText(Asy.IdRes, "_#0051", "Suppression impossible") + " : " + _App_OpportProd.ErrorMsg
					_WinBox.AffMsg_Erreur(msg_Texte, msg_Titre)
				End If
			End If
		End If
	End Sub

	''' <summary>
	''' Swaps the selected line with the one below when p_Descendre is True, or with the one above
	''' when it is False. It does nothing when no row is selected, when the first row would move up
	''' or when the last row would move down. For example, with 3 rows and row 1 selected, moving
	''' down swaps it with row 2; with row 2 selected, moving down exits.
	''' </summary>
	Public Sub Opport_Prod_Echanger_Ordre(ByVal p_Descendre As Boolean)
		Dim msg_Titre, msg_Texte As String
		' Vérifications VB
		If gri_ListeOpportProd.CurrentRowIndex = -1 Then Exit Sub
		If gri_ListeOpportProd.CurrentRowIndex = 0 And p_Descendre = False Then Exit Sub
		If gri_ListeOpportProd.CurrentRowIndex = (dv_ListeOpportProd.Count - 1) And p_Descendre Then Exit Sub
		' Sources
		Dim l_Row As dsOpportProd1.crmd_opport_prodRow = DirectCast(dv_ListeOpportProd.Item(gri_ListeOpportProd.CurrentRowIndex).Row, dsOpportProd1.crmd_opport_prodRow)
		' Destination
		Dim l_RowPos As Integer = CInt(IIf(p_Descendre, gri_ListeOpportProd.CurrentRowIndex + 1, gri_ListeOpportProd.CurrentRowIndex - 1))
		' The neighbouring row is read from the same sorted view, so it is the line next to the
		' selection on screen.
		Dim l_Row2 As dsOpportProd1.crmd_opport_prodRow = DirectCast(dv_ListeOpportProd.Item(l_RowPos).Row, dsOpportProd1.crmd_opport_prodRow)
		' appel Services
		If _App_OpportProd.Echanger_Ordre(l_Row, l_Row2, row_DetailOpport.id_opport) Then
			Opport_Prod_Charger_Liste()
			' Opport_Prod_Charger_Liste selects row 0, so the moved line is selected again at its
			' new position.
			gri_ListeOpportProd.Select(l_RowPos)
		Else
			msg_Titre = _oLocal.GetText(Asy.IdRes, "_#0161", "Déplacement d'un produit ou service")
			msg_Texte = _oLocal.GetText(Asy.IdRes, "_#0162", "Déplacement impossible") + " : " + _App_OpportProd.ErrorMsg
			_WinBox.AffMsg_Erreur(msg_Texte, msg_Titre)
		End If
	End Sub

#Region "Formulaire - Liste des produits : accès Toolstrip et Menu contextuel"
	Private Sub btn_ts_Produit_Nouveau_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Produit_Nouveau.Click
		Opport_Prod_Nouveau()
	End Sub

	Private Sub btn_ts_Produit_Modifier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Produit_Modifier.Click
		Opport_Prod_Modifier()
	End Sub

	Private Sub btn_ts_Produit_Supprimer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Produit_Supprimer.Click
		Opport_Prod_Supprimer()
	End Sub

	''' <summary>
	''' Moving up passes False, so the line swaps with the previous row.
	''' </summary>
	Private Sub btn_ts_Produit_Monter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Produit_Monter.Click
		Opport_Prod_Echanger_Ordre(False)
	End Sub

	Private Sub btn_ts_Produit_Descendre_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Produit_Descendre.Click
		Opport_Prod_Echanger_Ordre(True)
	End Sub

#End Region

#End Region

#Region "Formulaire - Liste des étapes de vente de l'opportunité"
	''' <summary>
	''' Values 1 to 10 are the aCol indices, the numbers passed to each column's constructor, and
	''' the values that e.Column is compared with in Opport_Etape_Formatter_Cellules. Grid.Item
	''' takes a zero-based index, so code there subtracts 1, as in NumeroOrdre - 1.
	''' </summary>
	Private Enum eTableOpportEtape
		Courante = 1
		NumeroOrdre = 2
		DateDeb = 3
		DateEcheance = 4
		EtapeVente = 5
		Montant = 6
		Probabilite = 7
		MontantPondere = 8
		DateSignature = 9
		Commentaire = 10
	End Enum

	''' <summary>
	''' aCol has slots 0 to 10 with slot 0 unused. Unlike the product grid, sorting is off, so rows
	''' stay in the num_ordre order set by Opport_Etape_Charger_Liste.
	''' </summary>
	Private Sub Opport_Etape_Init_Grille()
		Dim aStyle As New DataGridTableStyle
		Dim aCol(10) As CalreVo.Controls.VSDataGridTextBoxColumn
		' --- Colonnes ---
		For Index As Integer = 1 To 10
			aCol(Index) = New CalreVo.Controls.VSDataGridTextBoxColumn(Index)
			AddHandler aCol(Index).CellFormat, AddressOf Opport_Etape_Formatter_Cellules
		Next
		lbl_ts_EtapeVente_Titre.Text = _oLocal.GetText(Asy.IdRes, "_#0163", "Etapes de vente")
		gri_ListeOpportEtape.TableStyles.Add(aStyle)
		With aStyle
			.GridColumnStyles.AddRange(New DataGridColumnStyle() {aCol(1), aCol(2), aCol(3), aCol(4), aCol(5), aCol(6), aCol(7), aCol(8), aCol(9), aCol(10)})
			.GridLineStyle = Windows.Forms.DataGridLineStyle.None
			.HeaderForeColor = SystemColors.ControlText
			.MappingName = "crmd_opport_etape"
			.ReadOnly = True
			.RowHeadersVisible = False
			.AllowSorting = False
		End With
		With aCol(eTableOpportEtape.Courante)
			.HeaderText = ""
			.MappingName = "etape_courante"
			' Opport_Etape_Formatter_Cellules picks an image from this list through ImageIndex.
			.ImageList = ima_Boutons
			.Width = 20
		End With
		With aCol(eTableOpportEtape.NumeroOrdre)
			.HeaderText = "#"
			.MappingName = "num_ordre"
			.Width = 25
		End With
		With aCol(eTableOpportEtape.DateDeb)
			.HeaderText = _oLocal.GetText(Asy.IdRes, "_#0164", "Début")
			.MappingName = "date_deb_etape"
			.ColumnType = CalreVo.Controls.eTextBoxColumnType.DateTime
			.Format = "dd/MM/yy"
			.Width = 55
		End With
		With aCol(eTableOpportEtape.DateEcheance)
			.HeaderText = _oLocal.GetText(Asy.IdRes, "_#0362", "Echéance")
			.MappingName = "date_echean_etape"
			.ColumnType = CalreVo.Controls.eTextBoxColumnType.DateTime
			.Format = "dd/MM/yy"
			.Width = 55
		End With
		With aCol(eTableOpportEtape.EtapeVente)
			.HeaderText = _oLocal.GetText(Asy.IdRes, "_#0128", "Etape de vente")
			.MappingName = "lib_etape_vente"
			.Width = 120
		End With
		With aCol(eTableOpportEtape.Montant)
			.HeaderText = _oLocal.GetText(Asy.IdRes, "_#0165", "Montant")
			.MappingName = "montant"
			.ColumnType = CalreVo.Controls.eTextBoxColumnType.Decimal
			.TextAlignment = StringAlignment.Far
			' The currency symbol comes from the server preferences, and the weighted-amount
			' column below uses the same symbol.
			.RightUnit = g_AppLayer.Pref_Serveur.Symb_Devise
			.ThousandsVisible = True
			.Width = 67
		End With
		With aCol(eTableOpportEtape.Probabilite)
			.HeaderText = "%"
			.MappingName = "probabilite"
			.ColumnType = CalreVo.Controls.eTextBoxColumnType.Decimal
			.RightUnit = "%"
			.ZeroValue = CalreVo.Controls.eTextBoxZero.ZeroYesHide
			.Width = 40
		End With
		With aCol(eTableOpportEtape.MontantPondere)
			.HeaderText = _oLocal.GetText(Asy.IdRes, "_#0131", "Mt pondéré")
			.MappingName = "montant_pondere"
			.ColumnType = CalreVo.Controls.eTextBoxColumnType.Decimal
			.TextAlignment = StringAlignment.Far
			.RightUnit = g_AppLayer.Pref_Serveur.Symb_Devise
			.ThousandsVisible = True
			.Width = 67
		End With
		With aCol(eTableOpportEtape.DateSignature)
			.HeaderText = _oLocal.GetText(Asy.IdRes, "_#0133", "Signature")
			.MappingName = "date_sign_prevue"
			.ColumnType = CalreVo.Controls.eTextBoxColumnType.DateTime
			.Format = "dd/MM/yy"
			.Width = 55
		End With
		With aCol(eTableOpportEtape.Commentaire)
			.HeaderText = _oLocal.GetText(Asy.IdRes, "_#0158", "Commentaire")
			.MappingName = "memo_etape"
			.Width = 170
		End With
	End Sub

	Private Sub Opport_Etape_Deconnecter_Evenements()
		Try
			If gri_ListeOpportEtape.TableStyles.Count > 0 Then
				For Each l_GridColumnStyle As DataGridColumnStyle In gri_ListeOpportEtape.TableStyles(0).GridColumnStyles
					If TypeOf l_GridColumnStyle Is CalreVo.Controls.VSDataGridTextBoxColumn Then
						RemoveHandler DirectCast(l_GridColumnStyle, CalreVo.Controls.VSDataGridTextBoxColumn).CellFormat, AddressOf Opport_Etape_Formatter_Cellules
					End If
				Next
			End If
		Catch
			' Silent exception
		End Try
	End Sub

	''' <summary>
	''' Applies the shared row brushes first. In the current-stage column it shows image 0 when the
	''' etape_courante cell (grid index 0) is True, and no image when it is False or DBNull. In
	''' every column, rows with a null num_ordre are drawn in gray, or light gray when selected.
	''' </summary>
	Private Sub Opport_Etape_Formatter_Cellules(ByVal sender As Object, ByVal e As CalreVo.Controls.VSFormatCellEventArgs)
		gri_ListeOpportEtape.SetRowBrushes(e)
		Select Case e.Column
			Case eTableOpportEtape.Courante
				If IsDBNull(gri_ListeOpportEtape.Item(e.Row, 0)) Then
					e.ImageIndex = -1
				ElseIf gri_ListeOpportEtape.Item(e.Row, 0) = True Then
					e.ImageIndex = 0
				Else
					e.ImageIndex = -1
				End If
		End Select
		' NumeroOrdre - 1 converts the one-based enum value into the grid's zero-based column
		' index 1, the num_ordre column.
		If IsDBNull(gri_ListeOpportEtape.Item(e.Row, eTableOpportEtape.NumeroOrdre - 1)) Then
			e.ForeBrush = DirectCast(IIf(e.RowState = CalreVo.Controls.eDataGridRowState.Selected, New SolidBrush(Color.LightGray), New SolidBrush(Color.Gray)), Brush)
		End If
	End Sub

	''' <summary>
	''' Empties the stage dataset and binds a new, empty view, which resets the grid without calling
	''' the service.
	''' </summary>
	Public Sub Opport_Etape_Init_Liste()
		ds_ListeOpportEtape.Clear()
		dv_ListeOpportEtape = New DataView()
		dv_ListeOpportEtape.Table = ds_ListeOpportEtape.crmd_opport_etape
		gri_ListeOpportEtape.DataSource = dv_ListeOpportEtape
		gri_ListeOpportEtape.DataMember = String.Empty
		Opport_Etape_Filtrer_Liste()
	End Sub

	''' <summary>
	''' The grid is unbound before the fill so that it is not bound to the dataset while the dataset
	''' is rewritten. The fill uses the opportunity, its sales scenario and row_EtapeCourante's
	''' stage, so Opport_Data_Lire_Etape_courante must have succeeded first.
	''' </summary>
	Public Sub Opport_Etape_Charger_Liste()
		gri_ListeOpportEtape.DataSource = Nothing
		_App_OpportEtape.Fill_Liste_opport_etape(ds_ListeOpportEtape, row_DetailOpport.id_opport, row_DetailOpport.id_scenario_vente, row_EtapeCourante.id_etape_vente)
		dv_ListeOpportEtape = New DataView()
		dv_ListeOpportEtape.Table = ds_ListeOpportEtape.crmd_opport_etape
		dv_ListeOpportEtape.RowFilter = ""
		dv_ListeOpportEtape.Sort = "num_ordre"
		gri_ListeOpportEtape.DataSource = dv_ListeOpportEtape
		gri_ListeOpportEtape.DataMember = String.Empty
		Opport_Etape_Filtrer_Liste()
	End Sub

	''' <summary>
	''' Clears any leftover selection, then selects the first row when the view is not empty.
	''' </summary>
	Private Sub Opport_Etape_Filtrer_Liste()
		gri_ListeOpportEtape.UnSelectAllRows()
		If dv_ListeOpportEtape.Count > 0 Then gri_ListeOpportEtape.Select(0)
	End Sub

#End Region

End Class
