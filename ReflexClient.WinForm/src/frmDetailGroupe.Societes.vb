' Manages the list of companies shown on a group's detail form, and sets up the grid of the
' group's opportunities. Societe_Init_Grille defines the company columns and attaches a CellFormat
' handler to each one, Societe_Plug_Liste binds a DataView over ds_ListeSociete.crmd_societe, and
' Societe_Filtrer_Liste limits that view to the current group. Toolbar buttons, grid double-click
' and the Delete key all route to the edit, delete, favourite, include and exclude routines, which
' work on the grid's current selection. Include and exclude first write through
' _App_Societe.Update_Groupe, then patch the local company and contact rows, refilter the list and
' reload both opportunity lists. The Deconnecter methods remove the CellFormat handlers that the
' Init methods attached.
Option Explicit On

Imports CalreVo.Kernel
Imports CalreVo.Wpf
Imports CalreVo.Controls

Imports ReflexClient.Common
Imports ReflexClient.AppLayer

Partial Public Class frmDetailGroupe
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
#End Region

#Region "Variables & Objets privés"

#End Region

#Region "Traitements Sociétés"

	''' <summary>
	''' Opens the company detail form in UPDATE mode with a navigation list of company ids. With one
	''' selected row, or with row selection disabled, every row of the view goes into that list.
	''' Otherwise only the selected rows go in.
	''' </summary>
	Public Sub Societe_Modifier()

        Dim vDataView As DataView = CType(gri_ListeSociete.DataSource, DataView)

		Societe_plug_formulaire_detail()

		Dim vNbSelect As Integer = gri_ListeSociete.GetSelection_Count
		' And binds tighter than OrElse, so the check fails in two cases: nothing is selected
		' while row selection is on, or there is no current row while row selection is off.
		If vNbSelect = 0 And gri_ListeSociete.RowSelectionEnabled OrElse gri_ListeSociete.CurrentRowIndex = -1 And gri_ListeSociete.RowSelectionEnabled = False Then
			_WinBox.AffMsg_Selectionner_ligne()
			Exit Sub
		End If

		If vNbSelect = 1 OrElse gri_ListeSociete.RowSelectionEnabled = False Then
			' From here vNbSelect holds the number of rows in the view, not the selection count.
			' An empty view exits without any message.
			vNbSelect = vDataView.Count
			If vNbSelect = 0 Then Exit Sub
			frmDetailSociete.DefInstance._oNavigation.Reset(vNbSelect)
			' Ids are added in view order, so a view row index equals its position in the
			' navigation list. For example, current row 3 opens on the fourth id.
			frmDetailSociete.DefInstance._oNavigation.Index = gri_ListeSociete.CurrentRowIndex
			For Each vDataRowView As DataRowView In vDataView
				Dim vDataRow As DataRow = vDataRowView.Row
				frmDetailSociete.DefInstance._oNavigation.Add(CType(vDataRow.Item("id_societe"), Integer))
			Next
		Else
			Dim vPos As Integer = -1
			frmDetailSociete.DefInstance._oNavigation.Reset(vNbSelect)
			Dim vLigne As Integer = gri_ListeSociete.GetSelection_FirstRowIndex
			' Only selected rows are added. Index is set only when the current row is one of them,
			' using the position returned by Add.
			Do While vLigne > -1
				Dim vDataRow As DataRow = vDataView.Item(vLigne).Row
				vPos = frmDetailSociete.DefInstance._oNavigation.Add(CType(vDataRow.Item("id_societe"), Integer))
				If vLigne = gri_ListeSociete.CurrentRowIndex Then
					frmDetailSociete.DefInstance._oNavigation.Index = vPos
				End If
				vLigne = gri_ListeSociete.GetSelection_NextRowIndex(vLigne)
			Loop
		End If

		If frmDetailSociete.DefInstance.Formulaire_Configurer(eModeSaisie.UPDATE, eSchemaTypeRelation.Contact, False) = True Then
			Societe_show_formulaire_detail()
		End If

	End Sub

	''' <summary>
	''' Deletes the selected companies one at a time through the detail form. Ids, labels and row
	''' indexes are collected before any deletion, because each deletion changes the view the
	''' indexes refer to.
	''' </summary>
	Public Sub Societe_Supprimer()

        Dim vDataView As DataView = CType(gri_ListeSociete.DataSource, DataView)
        Dim vRowView As DataRowView
        Dim vDataRow As dsSociete1.crmd_societeRow
		Dim vNbSelect As Integer
		Dim vRowSelec_id() As Integer
		Dim vSocieteId() As Integer
		Dim vSocieteLib() As String
		Dim vPos As Integer = -1
		Dim I As Integer
		Dim vNbLignesSupprimees As Integer = 0

		Societe_plug_formulaire_detail()

		vNbSelect = gri_ListeSociete.GetSelection_Count
		If vNbSelect = 0 Then
			_WinBox.AffMsg_Selectionner_ligne()
			Exit Sub
		End If

		ReDim vRowSelec_id(vNbSelect - 1)
		ReDim vSocieteId(vNbSelect - 1)
		ReDim vSocieteLib(vNbSelect - 1)
		vPos = -1
		Dim vLigne As Integer = gri_ListeSociete.GetSelection_FirstRowIndex
		Do While vLigne > -1
			vRowView = vDataView.Item(vLigne)
			vDataRow = CType(vRowView.Row, dsSociete1.crmd_societeRow)
			vPos = vPos + 1
			vRowSelec_id(vPos) = vLigne
			vSocieteId(vPos) = vDataRow.id_societe
			vSocieteLib(vPos) = vDataRow.lib_societe
			vLigne = gri_ListeSociete.GetSelection_NextRowIndex(vLigne)
		Loop

		For I = 0 To vNbSelect - 1
            ' A deletion that returns False leaves its row in place and does not advance the
            ' removed-row counter.
            If frmDetailSociete.DefInstance.Societe_Externe_Supprimer(vSocieteId(I), vSocieteLib(I)) Then
                ' Each earlier removal above a stored row shifts it up by one. For example, with
                ' rows 2 and 5 selected, once row 2 is gone, row 5 is unselected at 5 - 1 = 4.
                gri_ListeSociete.UnselectRemovedRow(vRowSelec_id(I) - vNbLignesSupprimees)
                vNbLignesSupprimees = vNbLignesSupprimees + 1
            End If
        Next I

	End Sub

	''' <summary>
	''' Sets or clears the favourite flag on every selected company and sends the same ids in one
	''' selection message, with Checked equal to p_Ajouter.
	''' </summary>
	Public Sub Societe_Basculer_Favoris(ByVal p_Ajouter As Boolean)

        Dim vDataView As DataView = CType(gri_ListeSociete.DataSource, DataView)
		Dim vRowView As DataRowView
        Dim vDataRow As dsSociete1.crmd_societeRow

        ' The messenger is built with csOpport1 and -1, but Id_Table is then set to crmd_societe
        ' before any id is added.
        Dim vMessengerSelection As claMessengerSelection = New claMessengerSelection(eSchemaTable.csOpport1, -1)
        vMessengerSelection.Id_Table = eSchemaTable.crmd_societe
        vMessengerSelection.Checked = p_Ajouter
        Dim vLigne As Integer = gri_ListeSociete.GetSelection_LastRowIndex
        ' Walks the selection from the last row back to the first. Each id is added to ItemList
        ' and the row's favori column is set.
        Do While vLigne > -1
			vRowView = vDataView.Item(vLigne)
			vDataRow = CType(vRowView.Row, dsSociete1.crmd_societeRow)
            vMessengerSelection.ItemList.Add(vDataRow.id_societe, "", False)
            vDataRow.favori = p_Ajouter
            vLigne = gri_ListeSociete.GetSelection_PrevRowIndex(vLigne)
        Loop
        ' Commits every pending change in ds_ListeSociete, not only the favori edits, so the flags
        ' do not show as modified rows.
        ds_ListeSociete.AcceptChanges()

        'On averti la barre du présélection actuel.
        Messenger.Default.Send(Of claMessengerSelection)(vMessengerSelection, eMessengerContext.ContactSelection)

    End Sub

    ''' <summary>
    ''' Slot 0 of the ten-slot array stays empty. Columns 1 to 9 are built with their own index and
    ''' each one gets the Societe_Formatter_Cellules handler.
    ''' </summary>
    Private Sub Societe_Init_Grille()

        Dim vTableStyle As New DataGridTableStyle

        Dim vColStyle(9) As VSDataGridTextBoxColumn
        Dim I As Integer

        For I = 1 To 9
            vColStyle(I) = New VSDataGridTextBoxColumn(I)
            AddHandler vColStyle(I).CellFormat, AddressOf Societe_Formatter_Cellules
        Next I
        lbl_ts_Societe_Titre.Text = _oLocal.GetText(Asy.IdRes, "_#0097", "Liste des sociétés du groupe")

        gri_ListeSociete.TableStyles.Add(vTableStyle)

        With vTableStyle
            .GridColumnStyles.AddRange(New DataGridColumnStyle() {vColStyle(1), vColStyle(2), vColStyle(3), vColStyle(4), vColStyle(5), vColStyle(6), vColStyle(7), vColStyle(8), vColStyle(9)})
            .GridLineStyle = DataGridLineStyle.None
            .HeaderForeColor = System.Drawing.SystemColors.ControlText
            .MappingName = "crmd_societe"
            .ReadOnly = True
            .RowHeadersVisible = False
            .AllowSorting = True
        End With

		With vColStyle(1)
			.HeaderText = ""
			.MappingName = "favori"
			' The favori column has zero width but stays in the grid, so the formatter can read it
			' at grid column 0.
			.Width = 0
		End With

		With vColStyle(2)
			.HeaderText = _oLocal.GetText(Asy.IdRes, "_#0015", "Dénomination sociale")
			.MappingName = "lib_societe"
			.Width = 170
		End With

		With vColStyle(3)
			.HeaderText = _oLocal.GetText(Asy.IdRes, "_#0017", "Relation")
			.MappingName = "lib_type_relation"
			.Width = 50
		End With

		With vColStyle(4)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0018", "Potentiel")
            .MappingName = "id_potentiel"
            ' The column is as wide as one image, because the formatter draws the potential as an
            ' image from ima_Potentiel.
            .Width = ima_Potentiel.ImageSize.Width
            .ImageList = ima_Potentiel
        End With

        With vColStyle(5)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0019", "Dernier état")
            .MappingName = "lib_dern_etat"
            .Width = 85
        End With

        With vColStyle(6)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0020", "Activité")
            .MappingName = "lib_sect_activite"
            .Width = 90
        End With

        With vColStyle(7)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0021", "Secteur")
            .MappingName = "lib_sect_geo"
            .Width = 70
        End With

        With vColStyle(8)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0022", "Ville")
            .MappingName = "ville"
            .Width = 80
        End With

        With vColStyle(9)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0023", "C.Postal")
            .MappingName = "code_postal"
            .Width = 50
        End With

    End Sub

    Public Sub Societe_Plug_Liste()

        ' A fresh DataView replaces any earlier one. The grid is bound to the view itself, which
        ' is why DataMember is empty.
        dv_ListeSociete = New DataView
        dv_ListeSociete.Table = ds_ListeSociete.crmd_societe

        gri_ListeSociete.DataSource = dv_ListeSociete
        gri_ListeSociete.DataMember = ""
    End Sub

    ''' <summary>
    ''' Shows only visible, non-cancelled companies of the current group, sorted by name, and
    ''' selects the first one.
    ''' </summary>
    Private Sub Societe_Filtrer_Liste()

        Dim vFiltre As String = ""

        ' Clears the selection before the filter changes, so stale row indexes are not kept.
        gri_ListeSociete.UnSelectAllRows()

        ' For group 12 this adds the condition "id_groupe = 12". The next two lines add the
        ' visibility and cancellation conditions through the same addAnd call.
        addAnd(vFiltre, "id_groupe = " & CStr(Me.row_DetailGroupe.id_groupe))
        addAnd(vFiltre, "filtre_visible = true")
		addAnd(vFiltre, "annule = false")                         'On retire les sociétés annulés de la liste

        Try
            Me.dv_ListeSociete.Table.CaseSensitive = False
            Me.dv_ListeSociete.RowFilter = vFiltre
        Catch ex As Exception
            ' If the filter string is rejected, the filter is cleared, which shows every row of
            ' the table, and the error is reported.
            Me.dv_ListeSociete.RowFilter = ""
            _WinBox.AffMsg_Erreur("Internal error : Invalid Filter String 'Societe' : " & ex.Message, "")
        End Try

		Me.dv_ListeSociete.Sort = "lib_societe"

		If dv_ListeSociete.Count > 0 Then
			gri_ListeSociete.Select(0)
		End If

		Formulaire_Rafraichir_Bar_Statut()

	End Sub

	''' <summary>
	''' Looks only at TableStyles(0), the single style added by Societe_Init_Grille. Any exception
	''' during handler removal is ignored.
	''' </summary>
	Private Sub Societe_Deconnecter_Evenements()

		Try
			If gri_ListeSociete.TableStyles.Count > 0 Then
				For Each col As DataGridColumnStyle In gri_ListeSociete.TableStyles(0).GridColumnStyles
					If TypeOf (col) Is VSDataGridTextBoxColumn Then
						RemoveHandler CType(col, VSDataGridTextBoxColumn).CellFormat, AddressOf Societe_Formatter_Cellules
					End If
				Next
			End If
		Catch
		End Try

	End Sub

	''' <summary>
	''' Applies the grid's row brushes, draws the potential image and turns favourite rows blue when
	''' their state is not Normal.
	''' </summary>
	Private Sub Societe_Formatter_Cellules(ByVal sender As Object, ByVal e As CalreVo.Controls.VSFormatCellEventArgs)

		gri_ListeSociete.SetRowBrushes(e)

		If e.Column = 4 Then
			' Reads grid column 3, which is id_potentiel counting from favori at 0, and uses that
			' value as the image index into ima_Potentiel.
			e.ImageIndex = CType(gri_ListeSociete.Item(e.Row, 3), Integer)
		End If

		' Grid column 0 is the hidden favori flag.
		If CBool(gri_ListeSociete.Item(e.Row, 0) = True And e.RowState <> eDataGridRowState.Normal) Then
			e.ForeBrush = New System.Drawing.SolidBrush(System.Drawing.Color.Blue)
		End If
	End Sub

	Private Sub btn_ts_societe_inclure_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_ts_Societe_Inclure.Click
		Societe_Inclure_Liste()
	End Sub

	Private Sub btn_ts_societe_Exclure_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_ts_Societe_Exclure.Click
		Societe_Exclure_Liste()
	End Sub

	Private Sub btn_ts_societe_Nouveau_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_ts_Societe_Nouveau.Click
        Societe_Nouveau(eSchemaTypeRelation.Contact, Me.row_DetailGroupe.id_groupe)
	End Sub

	Private Sub btn_ts_societe_Modifier_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_ts_Societe_Modifier.Click
		Societe_Modifier()
	End Sub

	Private Sub btn_ts_societe_Supprimer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_ts_Societe_Supprimer.Click
		Societe_Supprimer()
	End Sub

	Private Sub btn_ts_societe_Favoris_Ajouter_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_ts_Societe_Favoris_Ajouter.Click
		Societe_Basculer_Favoris(True)
	End Sub

	Private Sub btn_ts_societe_Favoris_Retirer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_ts_Societe_Favoris_Retirer.Click
		Societe_Basculer_Favoris(False)
	End Sub

	Private Sub gri_ListeSociete_DoubleClick(ByVal sender As Object, ByVal e As VSCellPositionEventArgs) Handles gri_ListeSociete.DoubleClick
		Societe_Modifier()
	End Sub

	Private Sub gri_ListeSociete_LeftClick(ByVal sender As Object, ByVal e As VSCellPositionEventArgs) Handles gri_ListeSociete.LeftClick
		' Null cells do not change the tooltip. Any other value is shown as text.
		If Not IsDBNull(gri_ListeSociete.Item(e.Row, e.Column)) Then
			_ToolTip.SetToolTip(gri_ListeSociete, CStr(gri_ListeSociete.Item(e.Row, e.Column)))
		End If
	End Sub

	Private Sub gri_ListeSociete_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles gri_ListeSociete.KeyDown
		If e.KeyCode = System.Windows.Forms.Keys.Delete Then
			' The Delete key follows the same enabled state as the delete menu entry.
			If mnu_SupprimerSociete.Enabled = True Then Societe_Supprimer()
		End If
	End Sub

#Region "Societes : Liste de sociétés"

	Private Sub Societe_Inclure_Liste()

        'Affichage de la fiche de sélection, puis inclusion dans la liste

		Dim vTitre As String
		Dim vMsg1 As String
		' The picker receives the same ds_ListeSociete, so it works on the rows already loaded in
		' this form.
		Dim frm As frmPickerSociete = New frmPickerSociete

        frm.ds_ListeSociete = Me.ds_ListeSociete                     'Début de la sélection de société

		frm._Option_Voir_Id_zero = False
		frm.StartPosition = FormStartPosition.CenterParent
		frm.Formulaire_Configurer()

        If frm.ShowDialog() = Windows.Forms.DialogResult.OK Then

            ' A temporary view with the same filter, sorted on id_societe, lets Find look up the
            ' chosen id. Only a result of -1, meaning the company is not already listed, leads to
            ' an update. Otherwise nothing happens and no message is shown.
            If New DataView(dv_ListeSociete.Table, dv_ListeSociete.RowFilter, "id_societe", DataViewRowState.CurrentRows).Find(frm._Id_Choisi) = -1 Then
                If _App_Societe.Update_Groupe(frm._Id_Choisi, Me.row_DetailGroupe.id_groupe) Then
                    ' After the server update succeeds, the local row is moved to this group, then
                    ' the list is refiltered and the competitor and partner opportunity lists are
                    ' reloaded.
                    Me.Societe_Rafraichir_Liste_Update_1_societe(frm._Id_Choisi, Me.row_DetailGroupe.id_groupe, Me.row_DetailGroupe.lib_groupe)
                    Me.Societe_Filtrer_Liste()
                    Me.Opport_conc_Charger_Liste()
                    Me.Opport_part_Charger_Liste()
                Else
                    vTitre = _oLocal.GetText(Asy.IdRes, "_#0027", "Intégration d'une société dans un groupe")
                    vMsg1 = _oLocal.GetText(Asy.IdRes, "_#0059", "Modification impossible") & " : " & _App_Societe.ErrorMsg
                    _WinBox.AffMsg_Erreur(vMsg1, vTitre)
                End If
            End If
        End If

        frm.Dispose()
        frm = Nothing

    End Sub

    ''' <summary>
    ''' Moves each selected company to group 0 on the server, then patches its local rows.
    ''' </summary>
    Private Sub Societe_Exclure_Liste()

        'Suppression d'une société de la liste

        Dim vGrille As CalreVo.Controls.VSDataGrid = Me.gri_ListeSociete
        Dim vDataView As DataView = CType(vGrille.DataSource, DataView)

        Dim I As Integer
        Dim vTitre As String
        Dim vMsg1 As String
        Dim vRowView As DataRowView
        Dim vDataRow As dsSociete1.crmd_societeRow

        Dim vNbSelect As Integer = Me.gri_ListeSociete.GetSelection_Count
        Dim vSocieteId(vNbSelect - 1) As Integer
        ' With no selection, vNbSelect - 1 is -1, which declares an empty array, so the update
        ' loop below runs zero times.
        Dim vPos As Integer = -1

        'Je récupère le tableau des Id de Sociétés sélectionnées
        I = vGrille.GetSelection_FirstRowIndex
        ' Copies the id of each selected row before any update, because the refilter at the end
        ' changes which rows the view holds.
        Do While I > -1
            vRowView = vDataView.Item(I)
            vDataRow = CType(vRowView.Row, dsSociete1.crmd_societeRow)
            vPos = vPos + 1
            vSocieteId(vPos) = vDataRow.id_societe
            I = vGrille.GetSelection_NextRowIndex(I)
        Loop

        'Modif SQL
        For vPos = 0 To vNbSelect - 1
            ' Updates stop at the first failure. Companies updated before it stay moved, and the
            ' list is refiltered either way.
            If _App_Societe.Update_Groupe(vSocieteId(vPos), 0) = True Then
                ' Group 0 takes the label returned by Get_Lib_Societe(0). Both opportunity lists
                ' are reloaded after each successful company.
                Societe_Rafraichir_Liste_Update_1_societe(vSocieteId(vPos), 0, _App_Societe.Get_Lib_Societe(0))
                Opport_conc_Charger_Liste()
                Opport_part_Charger_Liste()
            Else
                vTitre = _oLocal.GetText(Asy.IdRes, "_#0103", "Exclusion d'une société d'un groupe")
                vMsg1 = _oLocal.GetText(Asy.IdRes, "_#0059", "Modification impossible") & " : " & _App_Societe.ErrorMsg
                _WinBox.AffMsg_Erreur(vMsg1, vTitre)
                Exit For
            End If
        Next vPos

        Societe_Filtrer_Liste()

    End Sub

    ''' <summary>
    ''' Copies the current group's label into every company row of the view and commits each row, so
    ''' no pending change is left.
    ''' </summary>
    Private Sub Societe_Rafraichir_Liste_Update()

        'Mise à jour des données de la liste aprés un [UPDATE] de la table

        Dim vRow As dsSociete1.crmd_societeRow
        Dim vRowView As DataRowView
        Dim vDataRow As dsSociete1.crmd_societeRow

        ' TopMost is raised during the update, then lowered, and the form is brought to the front.
        Me.TopMost = True

        If dv_ListeSociete.Count > 0 Then
            For Each vRowView In dv_ListeSociete
                vDataRow = CType(vRowView.Row, dsSociete1.crmd_societeRow)
                ' Looks the row up by its key in the same table that backs the view.
                vRow = Me.ds_ListeSociete.crmd_societe.FindByid_societe(vDataRow.id_societe)
                If vRow Is Nothing = False Then
                    vRow.lib_groupe = Me.row_DetailGroupe.lib_groupe
                    vRow.AcceptChanges()
                End If
            Next
        End If

        Me.TopMost = False
        Me.BringToFront()

    End Sub

    ''' <summary>
    ''' Sets the group id and label on one company row, and the group id on all of that company's
    ''' contacts, committing both so they do not appear as pending edits.
    ''' </summary>
    Private Sub Societe_Rafraichir_Liste_Update_1_societe(ByVal p_id_Societe As Integer, ByVal p_id_Groupe As Integer, ByVal p_lib_Groupe As String)

        'Mise à jour supplémentaire, suite au rafraichissement [UPDATE] de la liste

        Dim vRow As dsSociete1.crmd_societeRow
        Dim vDataView As DataView = New DataView

        Me.TopMost = True

        'Mise à jour de la ligne Société
        vRow = Me.ds_ListeSociete.crmd_societe.FindByid_societe(p_id_Societe)
        ' A company that is not in the local table is skipped, but its contacts are still updated.
        If vRow Is Nothing = False Then
            vRow.id_groupe = p_id_Groupe
            vRow.lib_groupe = p_lib_Groupe
            vRow.AcceptChanges()
        End If

        'Mise à jour des contacts de la Société
        vDataView.Table = Me.ds_ListeContact.crmd_contact
        ' For company 7 the filter is "id_societe = 7". AcceptChanges then commits the whole
        ' contact dataset.
        vDataView.RowFilter = "id_societe = " & CStr(p_id_Societe)
        If vDataView.Count > 0 Then
            For Each vRowView As DataRowView In vDataView
                CType(vRowView.Row, dsContact1.crmd_contactRow).id_groupe = p_id_Groupe
            Next
            Me.ds_ListeContact.AcceptChanges()
        End If

        Me.TopMost = False
        Me.BringToFront()

    End Sub

#End Region

#End Region

#Region "Traitements Opportunités"

	''' <summary>
	''' Builds twelve columns, indexes 0 to 11, all of them used, each with the
	''' Opport_Formatter_Cellules handler attached.
	''' </summary>
	Private Sub Opport_Init_Grille()

		Dim vTableStyle As New DataGridTableStyle

		Dim vColStyle(11) As VSDataGridTextBoxColumn
		Dim I As Integer

        For I = 0 To 11
            vColStyle(I) = New VSDataGridTextBoxColumn(I)
            AddHandler vColStyle(I).CellFormat, AddressOf Opport_Formatter_Cellules
        Next I
        lbl_ts_Opport_Titre.Text = _oLocal.GetText(Asy.IdRes, "_#0135", "Liste des opportunités du groupe")

        gri_ListeOpport.TableStyles.Add(vTableStyle)

		With vTableStyle
			.GridColumnStyles.AddRange(New DataGridColumnStyle() {vColStyle(0), vColStyle(1), vColStyle(2), vColStyle(3), vColStyle(4), vColStyle(5), vColStyle(6), vColStyle(7), vColStyle(8), vColStyle(9), vColStyle(10), vColStyle(11)})
			.GridLineStyle = DataGridLineStyle.None
			.HeaderForeColor = System.Drawing.SystemColors.ControlText
			.MappingName = "crmd_opport_info"
			.ReadOnly = True
			.RowHeadersVisible = False
			.AllowSorting = True
		End With

		With vColStyle(0)
			.HeaderText = ""
			.MappingName = "rang"
			' Fits four images from ima_Led, 13 * 4 = 52 pixels.
			.Width = 13 * 4
			.ImageList = ima_Led
		End With

		With vColStyle(1)
			.HeaderText = "%"
			.MappingName = "probabilite"
			.ColumnType = eTextBoxColumnType.[Integer]
			.TextAlignment = StringAlignment.Far
			' Zero probabilities are hidden instead of being shown as 0%.
			.ZeroValue = eTextBoxZero.ZeroYesHide
			.RightUnit = "%"
			.Width = 7 * 5
		End With

		With vColStyle(2)
			.HeaderText = _oLocal.GetText(Asy.IdRes, "_#0127", "Pri")
			.MappingName = "id_priorite"
			.Width = 10 * 2
			.ImageList = ima_priorite
		End With

		With vColStyle(3)
			.HeaderText = _oLocal.GetText(Asy.IdRes, "_#0128", "Etape de vente")
			.MappingName = "lib_etape_vente"
			.Width = 10 * 6
		End With

		With vColStyle(4)
			.HeaderText = _oLocal.GetText(Asy.IdRes, "_#0129", "Objet")
			.MappingName = "objet"
			.Width = 10 * 6
			.Autosize = True
		End With

		With vColStyle(5)
			.HeaderText = _oLocal.GetText(Asy.IdRes, "_#0026", "Société")
			.MappingName = "lib_societe"
			.Width = 10 * 6
			.Autosize = True
		End With

		With vColStyle(6)
			.HeaderText = _oLocal.GetText(Asy.IdRes, "_#0165", "Montant")
			.MappingName = "montant"
			.ColumnType = eTextBoxColumnType.[Integer]
			.TextAlignment = StringAlignment.Far
			' The currency symbol comes from the server preferences at the time the grid is built.
			.RightUnit = g_AppLayer.Pref_Serveur.Symb_Devise
			.ThousandsVisible = True
			.Width = 10 * 7
		End With

		With vColStyle(7)
			.HeaderText = _oLocal.GetText(Asy.IdRes, "_#0131", "Mt pondéré")
			.MappingName = "montant_pondere"
			.ColumnType = eTextBoxColumnType.[Integer]
			.TextAlignment = StringAlignment.Far
			.RightUnit = g_AppLayer.Pref_Serveur.Symb_Devise
			.ThousandsVisible = True
			.Width = 10 * 7
		End With

		With vColStyle(8)
			.HeaderText = ""
			.MappingName = "id_etat_opport"
			' This column and retard are zero width, so their values stay in the grid without
			' being shown.
			.Width = 0
		End With

		With vColStyle(9)
			.HeaderText = _oLocal.GetText(Asy.IdRes, "_#0132", "Etat")
			.MappingName = "lib_etat_opport"
			.Width = 10 * 6
		End With

		With vColStyle(10)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0133", "Signature")
            .MappingName = "date_sign_prevue"
            .ColumnType = eTextBoxColumnType.Date
            .Width = 10 * 7
        End With

        With vColStyle(11)
            .HeaderText = ""
            .MappingName = "retard"
            .Width = 0
        End With

        ' Runs after all columns are defined, so the Autosize columns Objet and Société can be
        ' sized.
        Me.gri_ListeOpport.CalcAutosize()

    End Sub

    ''' <summary>
    ''' Same pattern as Societe_Deconnecter_Evenements, applied to the opportunities grid: only
    ''' TableStyles(0) is checked and exceptions are ignored.
    ''' </summary>
    Private Sub Opport_Deconnecter_Evenements()

        Try
            If gri_ListeOpport.TableStyles.Count > 0 Then
                For Each col As DataGridColumnStyle In gri_ListeOpport.TableStyles(0).GridColumnStyles
                    If TypeOf (col) Is VSDataGridTextBoxColumn Then
                        RemoveHandler CType(col, VSDataGridTextBoxColumn).CellFormat, AddressOf Opport_Formatter_Cellules
                    End If
                Next
            End If
        Catch
        End Try

    End Sub

#End Region

End Class
