' Fills and drives three read-only grids on the group detail form: the group's opportunities, its
' competitors and its partners. Each grid is bound to a DataView over a typed dataset table. For
' each list, an Init routine clears the dataset and binds an empty view, and a Charger routine
' fills the dataset for row_DetailGroupe.id_groupe and binds a fresh view. Both end in a Filtrer
' routine that sets RowFilter and Sort, selects the first row and refreshes the status bar.
' Opportunity amounts for the filtered view and for the current selection are kept in form fields
' that are recomputed before Formulaire_Rafraichir_Bar_Statut is called. Editing and deleting
' opportunities go through the shared frmDetailOpport.DefInstance, which
' Opport_plug_formulaire_detail creates and wires before each use.
#Region "Imports"
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports RC_Common_BSO
Imports RC_Common_DATA
Imports RC_Data_BSO
Imports RC_Data_Utilitaire
Imports RC_MetaInfo_BSO
Imports CalreVo.Kernel
Imports CalreVo.Controls
Imports ReflexClient.Common
Imports Microsoft.VisualBasic
#End Region

Partial Public Class frmDetailGroupe
    Inherits System.Windows.Forms.Form

#Region "Procedures, méthodes, fonctions du programme"

#Region "Opportunites"

  ''' <summary>
  ''' Formats the opportunity grid. Columns 0 and 2 draw the image whose index is the cell's own
  ''' value. Text colour is then chosen from grid columns 8 and 11. For example, column 8 at 0 and
  ''' column 11 at 2 gives red text, or light pink when the row is selected.
  ''' </summary>
  Private Sub Opport_Formatter_Cellules(ByVal sender As Object, ByVal e As CalreVo.Controls.VSFormatCellEventArgs)
    gri_ListeOpport.SetRowBrushes(e)
    Select Case e.Column
      Case 0
        e.ImageIndex = gri_ListeOpport.Item(e.Row, 0)
      Case 2
        e.ImageIndex = gri_ListeOpport.Item(e.Row, 2)
    End Select
    ' Column 8 is tested first, so any positive value there gives gray text whatever column 11
    ' holds. Column 11 values other than 1 or 2 keep the brush set by SetRowBrushes.
    If gri_ListeOpport.Item(e.Row, 8) > 0 Then
      e.ForeBrush = IIf(e.RowState = eDataGridRowState.Selected, New SolidBrush(Color.LightGray), New SolidBrush(Color.Gray))
    Else
      If gri_ListeOpport.Item(e.Row, 11) = 1 Then
        e.ForeBrush = IIf(e.RowState = eDataGridRowState.Selected, New SolidBrush(Color.LightPink), New SolidBrush(Color.Orange))
      ElseIf gri_ListeOpport.Item(e.Row, 11) = 2 Then
        e.ForeBrush = IIf(e.RowState = eDataGridRowState.Selected, New SolidBrush(Color.LightPink), New SolidBrush(Color.Red))
      End If
    End If
  End Sub

  Private Sub gri_Listeopport_DoubleClick(ByVal sender As Object, ByVal e As CalreVo.Controls.VSCellPositionEventArgs) Handles gri_ListeOpport.DoubleClick
    Opport_Modifier()
  End Sub

  Private Sub gri_Listeopport_LeftClick(ByVal sender As Object, ByVal e As CalreVo.Controls.VSCellPositionEventArgs) Handles gri_ListeOpport.LeftClick
    ' Shows the clicked cell's value as the grid tooltip. DBNull cells are skipped, so the tooltip
    ' keeps its previous text.
    If IsDBNull(gri_ListeOpport.Item(e.Row, e.Column)) = False Then _ToolTip.SetToolTip(gri_ListeOpport, gri_ListeOpport.Item(e.Row, e.Column))
  End Sub

  Private Sub gri_Listeopport_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles gri_ListeOpport.KeyDown
    ' The Delete key only deletes when the menu entry is enabled, so the key obeys the same
    ' enabling as the menu.
    If e.KeyCode = Keys.Delete Then If mnu_SupprimerOpportunite.Enabled = True Then Opport_Supprimer()
  End Sub

  ''' <summary>
  ''' Selection totals are recomputed before the status bar refresh so the bar shows the new
  ''' selection.
  ''' </summary>
  Private Sub gri_ListeOpport_SelectionChanged() Handles gri_ListeOpport.SelectionChanged
    Opport_Comptage_Selection()
    Formulaire_Rafraichir_Bar_Statut()
  End Sub

  ''' <summary>
  ''' Rebuilds the opportunity filter from the checkbox and the combo box. Selection is cleared
  ''' first because view positions change once the filter changes.
  ''' </summary>
  Private Sub Opport_Filtrer_Liste()
    Dim sFiltre As String = ""
    Cursor.Current = Cursors.WaitCursor
    gri_ListeOpport.UnSelectAllRows()
    ' addAnd joins clauses with AND. With the checkbox ticked and a combo value other than
    ' _iVoirOpport_Mes, the filter stays empty and every row is shown.
    If chk_FiltreOpport_Cloture.Checked = False Then SqlTools.addAnd(sFiltre, " id_etat_opport = 0")
    Select Case CShort(cbo_VoirOpport.SelectedValueMember)
      Case _iVoirOpport_Mes
        SqlTools.addAnd(sFiltre, " filtre_mes = true")
    End Select
    Try
      ' Makes string comparisons in the filter ignore case.
      dv_ListeOpport.Table.CaseSensitive = False
      dv_ListeOpport.RowFilter = sFiltre
    Catch ex As Exception
      ' A filter the DataView rejects is replaced by no filter, so the full list shows while the
      ' error is reported.
      dv_ListeOpport.RowFilter = ""
      _WinBox.AffMsg_Erreur("Internal error : Invalid Filter String 'Opport' : " & ex.Message, "")
    End Try
    ' Totals must run after RowFilter is set, because Opport_Comptage_Total reuses that filter
    ' string.
    Opport_Comptage_Total()
    Formulaire_Rafraichir_Bar_Statut()
    dv_ListeOpport.Sort = "objet"
    ' Selects the first row of the sorted view only when the filter leaves at least one row.
    If dv_ListeOpport.Count > 0 Then gri_ListeOpport.Select(0)
    Cursor.Current = Cursors.Default
  End Sub

  Private Sub Opport_Comptage_Total()

    ' DataTable.Compute returns DBNull for SUM over no matching rows, which would not convert to
    ' an amount, so an empty view sets both totals to zero directly.
    If dv_ListeOpport.Count = 0 Then
      _MtOpport_Total = 0
      _MtOpport_Pondere_Total = 0
    Else
      ' Sums run on the table with the view's filter string, so they cover exactly the visible
      ' rows; sorting does not change them.
      _MtOpport_Total = ds_ListeOpport.crmd_opport_info.Compute("SUM(montant)", dv_ListeOpport.RowFilter)
      _MtOpport_Pondere_Total = ds_ListeOpport.crmd_opport_info.Compute("SUM(montant_pondere)", dv_ListeOpport.RowFilter)
    End If

  End Sub

  ''' <summary>
  ''' Sums montant and montant_pondere over the selected rows. It walks selection indexes from
  ''' GetSelection_FirstRowIndex until NextRowIndex returns -1. The indexes are view positions, so
  ''' dv_ListeOpport(iLig) gives the sorted and filtered row. For example, selected rows with
  ''' montant 100 and 250 give a selection total of 350.
  ''' </summary>
  Private Sub Opport_Comptage_Selection()
    Dim iLig As Integer
    Dim row As dsOpport1.crmd_opport_infoRow

    _MtOpport_Selection = 0
    _MtOpport_Pondere_Selection = 0
    iLig = gri_ListeOpport.GetSelection_FirstRowIndex
    Do While iLig > -1
      row = dv_ListeOpport(iLig).Row
      _MtOpport_Selection += row.montant
      _MtOpport_Pondere_Selection += row.montant_pondere
      iLig = gri_ListeOpport.GetSelection_NextRowIndex(iLig)
    Loop
  End Sub

  ''' <summary>
  ''' Called from outside this form to refresh the totals after opportunities change. It does
  ''' nothing unless a group is loaded, the form is visible and the mode is Creation or Saisie. It
  ''' recomputes totals only and does not reload the list.
  ''' </summary>
  Public Sub Opport_Externe_Rafraichir_Liste()
    If row_DetailGroupe Is Nothing Or Me.Visible = False Then Exit Sub
    If _ModeSaisie <> eModeSaisie.Creation AndAlso _ModeSaisie <> eModeSaisie.Saisie Then Exit Sub
    Opport_Comptage_Total()
    Formulaire_Rafraichir_Bar_Statut()
  End Sub

  ''' <summary>
  ''' Creates the shared detail form when none exists. The next lines then read DefInstance, so they
  ''' rely on the new form being registered there during construction or initialisation. The company
  ''' and contact datasets are handed over on every call, not only at creation.
  ''' </summary>
  Public Sub Opport_plug_formulaire_detail()
    If frmDetailOpport.DefInstance Is Nothing Then
      Dim frmDet As frmDetailOpport = New frmDetailOpport()
      frmDet.Formulaire_Initialiser(_oBag, _oUser, _oBaseCliente)
    End If
    frmDetailOpport.DefInstance.ds_ListeSociete = ds_ListeSociete
    frmDetailOpport.DefInstance.ds_ListeContact = ds_ListeContact
  End Sub

  ''' <summary>
  ''' Restores the detail form if it is minimized, otherwise shows it. In both cases it is brought
  ''' to the front.
  ''' </summary>
  Public Sub Opport_show_formulaire_detail()
    If frmDetailOpport.DefInstance.WindowState = FormWindowState.Minimized Then
      frmDetailOpport.DefInstance.WindowState = FormWindowState.Normal
    Else
      frmDetailOpport.DefInstance.Show()
    End If
    frmDetailOpport.DefInstance.BringToFront()
  End Sub

  ''' <summary>
  ''' Opens the shared detail form in Saisie mode with a navigation list of opportunity ids.
  ''' </summary>
  Private Sub Opport_Modifier()
    Dim iLig As Integer
    Dim rowOpport As dsOpport1.crmd_opport_infoRow
    Dim iCount As Integer
    Dim iNavLig As Integer
    Dim frmDet As frmDetailOpport

    Opport_plug_formulaire_detail()
    frmDet = frmDetailOpport.DefInstance

    iCount = gri_ListeOpport.GetSelection_Count
    If iCount = 0 Then Exit Sub
    ' With a single selected row, the navigation list holds every row of the view in view order,
    ' and Index points at the current row. This lets the detail form step through the whole
    ' filtered list.
    If iCount = 1 Then
      iCount = dv_ListeOpport.Count
      If iCount = 0 Then Exit Sub
      frmDet._oNavigation.Reset(iCount)
      frmDet._oNavigation.Index = gri_ListeOpport.CurrentRowIndex
      For Each oDataView As DataRowView In dv_ListeOpport
        rowOpport = oDataView.Row
        frmDet._oNavigation.Add(rowOpport.id_opport)
      Next
    Else
      ' With several selected rows, only those rows are added. Index becomes the position Add
      ' returned for the grid's current row, so the detail form opens on the row the user was on.
      frmDet._oNavigation.Reset(iCount)
      iLig = gri_ListeOpport.GetSelection_FirstRowIndex
      Do While iLig > -1
        rowOpport = dv_ListeOpport(iLig).Row
        iNavLig = frmDet._oNavigation.Add(rowOpport.id_opport)
        If iLig = gri_ListeOpport.CurrentRowIndex Then frmDet._oNavigation.Index = iNavLig
        iLig = gri_ListeOpport.GetSelection_NextRowIndex(iLig)
      Loop
    End If

    ' Clears the forced company, establishment and contact ids. The form instance is shared, so
    ' values set by an earlier caller would otherwise stay in place.
    frmDet._Id_Societe_Forcee = 0
    frmDet._Id_Etablis_Force = 0
    frmDet._Id_Contact_Force = 0
    ' The form is shown only when Formulaire_Configurer succeeds. Setting frmDet to Nothing only
    ' drops this local reference.
    If frmDet.Formulaire_Configurer(eModeSaisie.Saisie) = True Then
      frmDet = Nothing
      Opport_show_formulaire_detail()
    End If

  End Sub

  ''' <summary>
  ''' Deletes the selected opportunities through the detail form.
  ''' </summary>
  Private Sub Opport_Supprimer()
    Dim iLig As Integer
    Dim rowOpport As dsOpport1.crmd_opport_infoRow
    Dim iCount As Integer
    Dim tiLig() As Integer
    Dim tId_Opport() As Integer
    Dim tLib_Opport() As String
    Dim iInd As Integer
    Dim iOrd As Integer = 0
    Dim frmDet As frmDetailOpport

    Opport_plug_formulaire_detail()
    frmDet = frmDetailOpport.DefInstance

    iCount = gri_ListeOpport.GetSelection_Count
    If iCount = 0 Then Exit Sub
    ' Ids, labels and view positions are all copied before any deletion, because each deletion
    ' changes the view the selection indexes refer to.
    ReDim tiLig(iCount - 1)
    ReDim tId_Opport(iCount - 1)
    ReDim tLib_Opport(iCount - 1)
    iInd = -1
    iLig = gri_ListeOpport.GetSelection_FirstRowIndex
    Do While iLig > -1
      rowOpport = dv_ListeOpport(iLig).Row
      iInd += 1
      tiLig(iInd) = iLig
      tId_Opport(iInd) = rowOpport.id_opport
      tLib_Opport(iInd) = rowOpport.objet
      iLig = gri_ListeOpport.GetSelection_NextRowIndex(iLig)
    Loop

    ' Each deletion is decided by frmDetailOpport.Opport_Externe_Supprimer. On success, the grid
    ' unselects the removed row. The stored position is reduced by iOrd, the number of rows
    ' removed so far, because each earlier removal shifts later rows up by one. For example, if
    ' rows 2 and 5 are both deleted, the second call uses 5 minus 1, which is 4. The offset
    ' matches when the selection is walked in ascending order.
    For iInd = 0 To iCount - 1
      If frmDet.Opport_Externe_Supprimer(tId_Opport(iInd), tLib_Opport(iInd)) = True Then
        gri_ListeOpport.UnselectRemovedRow(tiLig(iInd) - iOrd)
        iOrd += 1
      End If
    Next

    frmDet = Nothing
  End Sub

  Private Sub chk_FiltreOpport_CheckBoxes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_FiltreOpport_Cloture.Click
    Opport_Filtrer_Liste()
  End Sub

  Private Sub btn_ts_Opport_Modifier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Opport_Modifier.Click
    Opport_Modifier()
  End Sub

  Private Sub btn_ts_Opport_Supprimer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Opport_Supprimer.Click
    Opport_Supprimer()
  End Sub

  Private Sub cbo_VoirOpport_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbo_VoirOpport.SelectedIndexChanged
    ' Ignores changes made while the form is still loading, so the list is filtered only once
    ' _FormulaireCharge is set.
    If Not _FormulaireCharge Then Exit Sub
    Opport_Filtrer_Liste()
  End Sub

#End Region

#Region "Concurrents"
  ''' <summary>
  ''' Builds the competitor grid style. Slot 0 of col is left unused, and each of the nine columns
  ''' gets its constructor number and the shared cell formatter.
  ''' </summary>
  Private Sub Opport_conc_Init_Grille()
    Dim tab As DataGridTableStyle = New DataGridTableStyle()
    Dim col(9) As VSDataGridTextBoxColumn
    Dim c As Integer

    For c = 1 To 9
      col(c) = New VSDataGridTextBoxColumn(c)
      AddHandler col(c).CellFormat, AddressOf Opport_conc_Formatter_Cellules
    Next

    lbl_ts_Concurrent_Titre.Text = _oLocal.GetText(Asy.IdRes, "_#0136", "Liste de nos concurrents pour ce groupe")

    ' MappingName must equal the bound table's name, crmd_societe, for the DataGrid to use this
    ' style.
    gri_ListeConc.TableStyles.Add(tab)
    With tab
      .GridColumnStyles.AddRange(New DataGridColumnStyle() {col(1), col(2), col(3), col(4), col(5), col(6), col(7), col(8), col(9)})
      .GridLineStyle = DataGridLineStyle.None
      .HeaderForeColor = SystemColors.ControlText
      .MappingName = "crmd_societe"
      .ReadOnly = True
      .RowHeadersVisible = False
      .AllowSorting = True
    End With

    With col(1)
      .HeaderText = ""
      .MappingName = "favori"
      ' Width 0 hides favori, but its value stays readable at grid position 0 by the formatter.
      .Width = 0
    End With
    With col(2)
      .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0015", "Dénomination sociale")
      .MappingName = "lib_societe"
      .Width = 170
    End With
    With col(3)
      .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0016", "Groupe")
      .MappingName = "lib_groupe"
      .Width = 70
    End With
    With col(4)
      .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0018", "Potentiel")
      .MappingName = "id_potentiel"
      ' The potentiel column is exactly one image wide and draws from ima_Potentiel.
      .Width = ima_Potentiel.ImageSize.Width
      .ImageList = ima_Potentiel
    End With
    With col(5)
      .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0019", "Dernier état")
      .MappingName = "lib_dern_etat"
      .Width = 85
    End With
    With col(6)
      .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0020", "Activité")
      .MappingName = "lib_sect_activite"
      .Width = 85
    End With
    With col(7)
      .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0021", "Secteur")
      .MappingName = "lib_sect_geo"
      .Width = 65
    End With
    With col(8)
      .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0022", "Ville")
      .MappingName = "ville"
      .Width = 75
    End With
    With col(9)
      .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0023", "C.Postal")
      .MappingName = "code_postal"
      .Width = 50
    End With
  End Sub

  ''' <summary>
  ''' Removes the CellFormat handlers attached in Opport_conc_Init_Grille from the first table
  ''' style's columns. Any exception is ignored.
  ''' </summary>
  Private Sub Opport_conc_Deconnecter_Evenements()
    Dim tab As DataGridTableStyle
    Dim col As DataGridColumnStyle
    Try
      If gri_ListeConc.TableStyles.Count > 0 Then
        tab = gri_ListeConc.TableStyles(0)
        For Each col In tab.GridColumnStyles
          If TypeOf (col) Is VSDataGridTextBoxColumn Then
            RemoveHandler CType(col, VSDataGridTextBoxColumn).CellFormat, AddressOf Opport_conc_Formatter_Cellules
          End If
        Next
      End If
    Catch
    End Try
  End Sub

  ''' <summary>
  ''' Grid Item takes zero-based positions in the style, so position 3 is id_potentiel and position
  ''' 0 is favori. Rows marked favori are drawn blue unless selected, so the selection colours stay
  ''' readable.
  ''' </summary>
  Private Sub Opport_conc_Formatter_Cellules(ByVal sender As Object, ByVal e As CalreVo.Controls.VSFormatCellEventArgs)
    gri_ListeConc.SetRowBrushes(e)
    Select Case e.Column
      Case 4
        e.ImageIndex = gri_ListeConc.Item(e.Row, 3)
    End Select
    If gri_ListeConc.Item(e.Row, 0) = True And Not e.RowState = eDataGridRowState.Selected Then e.ForeBrush = New SolidBrush(Color.Blue)
  End Sub

  ''' <summary>
  ''' Empties the competitor dataset and binds an empty view, so the grid is cleared before any
  ''' group is loaded.
  ''' </summary>
  Public Sub Opport_conc_Init_Liste()
    ds_ListeConc.Clear()
    dv_ListeConc = New DataView()
    dv_ListeConc.Table = ds_ListeConc.crmd_societe
    gri_ListeConc.DataSource = dv_ListeConc
    gri_ListeConc.DataMember = ""
    Opport_conc_Filtrer_Liste()
  End Sub

  Public Sub Opport_conc_Charger_Liste()
    ' Each load binds a new DataView, which starts without a filter or sort. That is why
    ' Opport_conc_Filtrer_Liste runs afterwards.
    _App_Societe.Fill_Liste_Concurrents_Groupe(ds_ListeConc, row_DetailGroupe.id_groupe)
    dv_ListeConc = New DataView()
    dv_ListeConc.Table = ds_ListeConc.crmd_societe
    gri_ListeConc.DataSource = dv_ListeConc
    gri_ListeConc.DataMember = ""
    Opport_conc_Filtrer_Liste()
  End Sub

  Private Sub Opport_conc_Filtrer_Liste()
    ' Shows only rows whose filtre_visible is true, sorted by company name.
    dv_ListeConc.RowFilter = "filtre_visible = true"
    dv_ListeConc.Sort = "lib_societe"

    If dv_ListeConc.Count > 0 Then gri_ListeConc.Select(0)
    Formulaire_Rafraichir_Bar_Statut()
  End Sub

  ''' <summary>
  ''' Reloads competitors when the changed group is the one displayed. Passing -1 matches any group.
  ''' </summary>
  Public Sub Opport_Conc_Externe_Rafraichir_Liste(ByVal p_Id_Groupe As Integer)
    If row_DetailGroupe Is Nothing Then Exit Sub
    If _ModeSaisie <> eModeSaisie.Creation AndAlso _ModeSaisie <> eModeSaisie.Saisie Then Exit Sub
    If p_Id_Groupe = row_DetailGroupe.id_groupe Or p_Id_Groupe = -1 Then
      Opport_conc_Charger_Liste()
      Opport_conc_Filtrer_Liste()
    End If
  End Sub

  Private Sub Opport_conc_Modifier()
  End Sub

  Private Sub gri_ListeConc_DoubleClick(ByVal sender As Object, ByVal e As CalreVo.Controls.VSCellPositionEventArgs) Handles gri_ListeConc.DoubleClick
    Opport_conc_Modifier()
  End Sub

  Private Sub gri_ListeConc_LeftClick(ByVal sender As Object, ByVal e As CalreVo.Controls.VSCellPositionEventArgs) Handles gri_ListeConc.LeftClick
    If IsDBNull(gri_ListeConc.Item(e.Row, e.Column)) = False Then _ToolTip.SetToolTip(gri_ListeConc, gri_ListeConc.Item(e.Row, e.Column))
  End Sub

  Private Sub btn_ts_Concurrent_Modifier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Concurrent_Modifier.Click
    Opport_conc_Modifier()
  End Sub

#End Region

#Region "Partenaires"
  ''' <summary>
  ''' Builds the partner grid with the same nine-column layout as the competitor grid.
  ''' </summary>
  Private Sub Opport_part_Init_Grille()
    Dim tab As DataGridTableStyle = New DataGridTableStyle()
    Dim col(9) As VSDataGridTextBoxColumn
    Dim c As Integer

    For c = 1 To 9
      col(c) = New VSDataGridTextBoxColumn(c)
      AddHandler col(c).CellFormat, AddressOf Opport_part_Formatter_Cellules
    Next

    lbl_ts_Partenaire_Titre.Text = _oLocal.GetText(Asy.IdRes, "_#0137", "Liste de nos partenaires pour ce groupe")

    gri_ListePart.TableStyles.Add(tab)
    With tab
      .GridColumnStyles.AddRange(New DataGridColumnStyle() {col(1), col(2), col(3), col(4), col(5), col(6), col(7), col(8), col(9)})
      .GridLineStyle = DataGridLineStyle.None
      .HeaderForeColor = SystemColors.ControlText
      .MappingName = "crmd_societe"
      .ReadOnly = True
      .RowHeadersVisible = False
      .AllowSorting = True
    End With

    With col(1)
      .HeaderText = ""
      .MappingName = "favori"
      .Width = 0
    End With
    With col(2)
      .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0015", "Dénomination sociale")
      .MappingName = "lib_societe"
      .Width = 170
    End With
    With col(3)
      .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0016", "Groupe")
      .MappingName = "lib_groupe"
      .Width = 70
    End With
    With col(4)
      .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0018", "Potentiel")
      .MappingName = "id_potentiel"
      .Width = ima_Potentiel.ImageSize.Width
      .ImageList = ima_Potentiel
    End With
    With col(5)
      .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0019", "Dernier état")
      .MappingName = "lib_dern_etat"
      .Width = 85
    End With
    With col(6)
      .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0020", "Activité")
      .MappingName = "lib_sect_activite"
      .Width = 85
    End With
    With col(7)
      .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0021", "Secteur")
      .MappingName = "lib_sect_geo"
      .Width = 65
    End With
    With col(8)
      .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0022", "Ville")
      .MappingName = "ville"
      .Width = 75
    End With
    With col(9)
      .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0023", "C.Postal")
      .MappingName = "code_postal"
      .Width = 50
    End With
  End Sub

  ''' <summary>
  ''' Removes the CellFormat handlers added in Opport_part_Init_Grille from the partner grid's first
  ''' style. Any exception is ignored.
  ''' </summary>
  Private Sub Opport_part_Deconnecter_Evenements()
    Dim tab As DataGridTableStyle
    Dim col As DataGridColumnStyle
    Try
      If gri_ListePart.TableStyles.Count > 0 Then
        tab = gri_ListePart.TableStyles(0)
        For Each col In tab.GridColumnStyles
          If TypeOf (col) Is VSDataGridTextBoxColumn Then
            RemoveHandler CType(col, VSDataGridTextBoxColumn).CellFormat, AddressOf Opport_part_Formatter_Cellules
          End If
        Next
      End If
    Catch
    End Try
  End Sub

  Private Sub Opport_part_Formatter_Cellules(ByVal sender As Object, ByVal e As CalreVo.Controls.VSFormatCellEventArgs)
    gri_ListePart.SetRowBrushes(e)
    Select Case e.Column
      Case 4
        e.ImageIndex = gri_ListePart.Item(e.Row, 3)
    End Select
    If gri_ListePart.Item(e.Row, 0) = True And Not e.RowState = eDataGridRowState.Selected Then e.ForeBrush = New SolidBrush(Color.Blue)
  End Sub

  ''' <summary>
  ''' Resets the opportunity list to empty and reapplies the opportunity filter, which also zeroes
  ''' the totals.
  ''' </summary>
  Public Sub Opport_Groupe_Init_Liste()
    ds_ListeOpport.Clear()
    dv_ListeOpport = New DataView()
    dv_ListeOpport.Table = ds_ListeOpport.crmd_opport_info
    gri_ListeOpport.DataSource = dv_ListeOpport
    gri_ListeOpport.DataMember = ""
    Opport_Filtrer_Liste()
  End Sub

  Public Sub Opport_Groupe_Charger_Liste()
    ' Loads the group's opportunities, then binds a fresh view and reapplies the filter, totals
    ' and first-row selection.
    _App_Opport.Fill_Opport_Groupe(ds_ListeOpport, row_DetailGroupe.id_groupe)
    dv_ListeOpport = New DataView()
    dv_ListeOpport.Table = ds_ListeOpport.crmd_opport_info
    gri_ListeOpport.DataSource = dv_ListeOpport
    gri_ListeOpport.DataMember = ""
    Opport_Filtrer_Liste()
  End Sub

  ''' <summary>
  ''' Clears the partner dataset and binds an empty filtered view.
  ''' </summary>
  Public Sub Opport_part_Init_Liste()
    ds_ListePart.Clear()
    dv_ListePart = New DataView()
    dv_ListePart.Table = ds_ListePart.crmd_societe
    gri_ListePart.DataSource = dv_ListePart
    gri_ListePart.DataMember = ""
    Opport_part_Filtrer_Liste()
  End Sub

  Public Sub Opport_part_Charger_Liste()
    ' Loads the group's partners into ds_ListePart, then binds a fresh view and reapplies the
    ' visibility filter and sort.
    _App_Societe.Fill_Liste_Partenaires_Groupe(ds_ListePart, row_DetailGroupe.id_groupe)
    dv_ListePart = New DataView()
    dv_ListePart.Table = ds_ListePart.crmd_societe
    gri_ListePart.DataSource = dv_ListePart
    gri_ListePart.DataMember = ""
    Opport_part_Filtrer_Liste()
  End Sub

#End Region

#End Region

#Region "Gestion des événements des composants Windows"
#End Region

End Class
