' Loads, filters and totals the opportunities linked to the current contact, and sets up the
' appointment grid and its field configuration on the contact detail form. Opportunities are
' filled into ds_ListeOpport and shown through a DataView that is rebuilt on every load, then
' narrowed by a RowFilter built from the checkboxes and the view combo. After each filter or
' selection change, the visible and selected amounts are summed into form fields and the status
' bar is refreshed. Creating, editing and deleting opportunities all go through the shared
' frmDetailOpport instance, which is first plugged with this form's datasets and then configured
' before it is shown. Each grid column's CellFormat handler is attached when the grid is built and
' removed by the matching Deconnecter method.
Option Strict Off
Option Explicit On

Imports ReflexClient.Common
Imports ReflexClient.AppLayer

Imports CalreVo.Kernel
Imports CalreVo.Controls
Imports System.Runtime.InteropServices

Partial Public Class frmDetailContact
    Inherits System.Windows.Forms.Form

    ' ===========================================================================================================================================
    '   Gestion de la liste des opportunités
    ' ===========================================================================================================================================
    Private Sub Opport_Init_Grille()
        ' Builds the 13-column style for the opportunity grid. Each column gets its own position
        ' index, and its CellFormat event is routed to Opport_Formatter_Cellules, so that handler
        ' can style cells of any column.
        Dim oGridStyle As DataGridTableStyle
        Dim oCs(12) As VSDataGridTextBoxColumn
        Dim i As Integer

        oGridStyle = New DataGridTableStyle

        For i = 0 To 12
            oCs(i) = New VSDataGridTextBoxColumn(i)
            AddHandler oCs(i).CellFormat, AddressOf Me.Opport_Formatter_Cellules
        Next i

        ' The title and the headers come from the localisation resources, with the French text
        ' used as the fallback.
        lbl_ts_Opport_Titre.Text = _oLocal.GetText(Asy.IdRes, "_#0126", "Liste des opportunités du contact")

        '		::::::::: Paramétrage de la Grille ::::::::::::
        gri_ListeOpport.TableStyles.Add(oGridStyle)

        With oGridStyle
            .GridColumnStyles.AddRange(oCs)
            .GridLineStyle = DataGridLineStyle.None
            .HeaderForeColor = SystemColors.ControlText
            ' A DataGrid applies a table style only when its MappingName matches the bound table's
            ' name, here crmd_opport_info, the table that Opport_Init_Liste and
            ' Opport_Charger_Liste wrap in the DataView.
            .MappingName = "crmd_opport_info"
            .ReadOnly = True
            .RowHeadersVisible = False
            .AllowSorting = True
        End With

        ' The column positions set here are the indices the formatter reads with
        ' gri_ListeOpport.Item(e.Row, n). Columns 0, 2 and 5 hold image indices, 9 holds the state
        ' id and 12 the delay code, so reordering the columns would change what those lookups
        ' read.
        With oCs(0)
            .HeaderText = ""
            .MappingName = "rang"
            .Width = 52
            .ImageList = ima_Led
        End With

        With oCs(1)
            .HeaderText = "%"
            .MappingName = "probabilite"
            .ColumnType = eTextBoxColumnType.[Integer]
            .TextAlignment = StringAlignment.Far
            .ZeroValue = eTextBoxZero.ZeroYesHide
            .RightUnit = "%"
            .Width = 35
        End With

        With oCs(2)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0127", "Pri")
            .MappingName = "id_priorite"
            .Width = 20
            .ImageList = ima_priorite
        End With

        With oCs(3)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0128", "Etape de vente")
            .MappingName = "lib_etape_vente"
            .Width = 60
        End With

        With oCs(4)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0129", "Objet")
            .MappingName = "objet"
            .Width = 60
            .Autosize = True
        End With

        With oCs(5)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0130", "Rel")
            .MappingName = "id_type_relation"
            .Width = 25
            .ImageList = ima_Type_Relation
        End With

        With oCs(6)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0026", "Société")
            .MappingName = "lib_societe"
            .Width = 60
            .Autosize = True
        End With

        With oCs(7)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0165", "Montant")
            .MappingName = "montant"
            .ColumnType = eTextBoxColumnType.[Integer]
            .TextAlignment = StringAlignment.Far
            ' Both amount columns take the currency symbol from the server preferences, so the
            ' unit is fixed when the grid is built.
            .RightUnit = _oBaseCliente.Pref_Serveur.Symb_Devise
            .ThousandsVisible = True
            .Width = 70
        End With

        With oCs(8)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0131", "Mt pondéré")
            .MappingName = "montant_pondere"
            .ColumnType = eTextBoxColumnType.[Integer]
            .TextAlignment = StringAlignment.Far
            .RightUnit = _oBaseCliente.Pref_Serveur.Symb_Devise
            .ThousandsVisible = True
            .Width = 70
        End With

        With oCs(9)
            .HeaderText = ""
            .MappingName = "id_etat_opport"
            ' Width 0 hides the state id, but the formatter still reads it to grey out rows whose
            ' state is above 0. The filter lets those rows through only when the Clôturé box is
            ' checked.
            .Width = 0
        End With

        With oCs(10)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0132", "Etat")
            .MappingName = "lib_etat_opport"
            .Width = 60
        End With

        With oCs(11)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0133", "Signature")
            .MappingName = "date_sign_prevue"
            .ColumnType = eTextBoxColumnType.Date
            .Width = 70
        End With

        With oCs(12)
            .HeaderText = ""
            .MappingName = "retard"
            .Width = 0
        End With

        gri_ListeOpport.CalcAutosize()

    End Sub

    ''' <summary>
    ''' Undoes the AddHandler loop of Opport_Init_Grille by walking the columns of the first table
    ''' style. Any exception is swallowed, so the caller carries on whatever the grid's state.
    ''' </summary>
    Private Sub Opport_Deconnecter_Evenements()
        Try
            If gri_ListeOpport.TableStyles.Count > 0 Then
                For Each oColumn As DataGridColumnStyle In gri_ListeOpport.TableStyles(0).GridColumnStyles
                    If TypeOf oColumn Is VSDataGridTextBoxColumn Then
                        RemoveHandler DirectCast(oColumn, VSDataGridTextBoxColumn).CellFormat, AddressOf Me.Opport_Formatter_Cellules
                    End If
                Next
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' The standard row brushes are applied first, then this handler may override the image index
    ''' and the foreground brush. For columns 0, 2 and 5, the cell value is itself the index into
    ''' that column's ImageList, so a value of 3 shows the fourth image. Colour priority follows the
    ''' If order: a positive state in column 9 wins over the delay code in column 12, so a row with
    ''' state 1 and delay 2 is grey, not red. Selected rows get the lighter variant of each colour.
    ''' </summary>
    Private Sub Opport_Formatter_Cellules(sender As Object, e As VSFormatCellEventArgs)
        gri_ListeOpport.SetRowBrushes(e)

        Select Case e.Column
            Case 0
                e.ImageIndex = CInt(gri_ListeOpport.Item(e.Row, 0))
            Case 2
                e.ImageIndex = CInt(gri_ListeOpport.Item(e.Row, 2))
            Case 5
                e.ImageIndex = CInt(gri_ListeOpport.Item(e.Row, 5))
        End Select

        If gri_ListeOpport.Item(e.Row, 9) > 0 Then
            e.ForeBrush = IIf(e.RowState = eDataGridRowState.Selected, New SolidBrush(System.Drawing.Color.LightGray), New SolidBrush(System.Drawing.Color.Gray))
        ElseIf gri_ListeOpport.Item(e.Row, 12) = 1 Then
            e.ForeBrush = IIf(e.RowState = eDataGridRowState.Selected, New SolidBrush(System.Drawing.Color.LightPink), New SolidBrush(System.Drawing.Color.Orange))
        ElseIf gri_ListeOpport.Item(e.Row, 12) = 2 Then
            e.ForeBrush = IIf(e.RowState = eDataGridRowState.Selected, New SolidBrush(System.Drawing.Color.LightPink), New SolidBrush(System.Drawing.Color.Red))
        End If
    End Sub

    ''' <summary>
    ''' Empties the dataset and binds the grid to a fresh, unfiltered DataView over the empty
    ''' opportunity table.
    ''' </summary>
    Private Sub Opport_Init_Liste()
        ds_ListeOpport.Clear()
        dv_ListeOpport = New DataView
        dv_ListeOpport.Table = ds_ListeOpport.crmd_opport_info
        gri_ListeOpport.DataSource = dv_ListeOpport
        gri_ListeOpport.DataMember = ""
    End Sub

    ''' <summary>
    ''' Fills ds_ListeOpport with the opportunities for the current contact, then rebinds the grid
    ''' to a new DataView. The new view has no RowFilter or Sort, so Opport_Filtrer_Liste has to run
    ''' afterwards to restore filtering and ordering, as Opport_Externe_Rafraichir_Liste does.
    ''' </summary>
    Private Sub Opport_Charger_Liste()
        Call _App_Opport.Fill_Xref_Contact(ds_ListeOpport, row_DetailContact.id_contact)

        dv_ListeOpport = New DataView
        dv_ListeOpport.Table = ds_ListeOpport.crmd_opport_info
        gri_ListeOpport.DataSource = dv_ListeOpport
        gri_ListeOpport.DataMember = ""

    End Sub

    Private Sub gri_Listeopport_DoubleClick(ByVal sender As Object, ByVal e As VSCellPositionEventArgs) Handles gri_ListeOpport.DoubleClick
        Call Opport_Modifier()
    End Sub

    Private Sub gri_Listeopport_BackgroundDoubleClick() Handles gri_ListeOpport.BackgroundDoubleClick
        ' Creating from the grid background follows the same enabled state as the New menu item.
        If mnu_NouveauOpport.Enabled = True Then Call Opport_Nouveau()
    End Sub

    Private Sub gri_Listeopport_LeftClick(ByVal sender As Object, ByVal e As VSCellPositionEventArgs) Handles gri_ListeOpport.LeftClick
        ' Shows the clicked cell's value as the grid tooltip; a DBNull cell leaves the previous
        ' tooltip in place.
        If Not IsDBNull(gri_ListeOpport.Item(e.Row, e.Column)) Then
            _ToolTip.SetToolTip(gri_ListeOpport, gri_ListeOpport.Item(e.Row, e.Column))
        End If
    End Sub

    Private Sub gri_Listeopport_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles gri_ListeOpport.KeyDown
        ' The Delete key follows the enabled state of the delete menu item.
        If e.KeyCode = Keys.Delete AndAlso mnu_SupprimerOpportunite.Enabled = True Then
            Call Opport_Supprimer()
        End If
    End Sub

    ''' <summary>
    ''' Keeps the selection totals and the status bar in step with the grid selection.
    ''' </summary>
    Private Sub gri_ListeOpport_SelectionChanged() Handles gri_ListeOpport.SelectionChanged
        Call Opport_Comptage_Selection()
        Call Formulaire_Rafraichir_Bar_Statut()
    End Sub

    ''' <summary>
    ''' Rebuilds the RowFilter from scratch each time. It combines the relation-type checkboxes, the
    ''' fixed exclusion of ids 0 and below, the open-state restriction when Clôturé is unchecked,
    ''' and the restriction for the "mine" view. The selection is cleared first, since row positions
    ''' in the view change once the new filter applies.
    ''' </summary>
    Private Sub Opport_Filtrer_Liste()
        Dim strFilter As String = ""
        Dim strFilter_Mission As String = ""
        Dim strFilter_Type_Lien As String = ""
        Dim intVue As Short

        Cursor.Current = Cursors.WaitCursor

        gri_ListeOpport.UnSelectAllRows()

        ' Partie 1 : contruction du filtre pour les critères liés au composant
        ' --------------------------------------------------------------------
        Call SqlTools.addCheckedFilter(strFilter_Type_Lien, strFilter_Mission, chk_FiltreOpport_Societe.Checked, "id_type_relation", 3)
        ' The three checkboxes map to relation types 3, 5 and 6. SqlTools.addCheckedFilter
        ' receives both buffers, and the two results are then added to strFilter with addAnd.
        Call SqlTools.addCheckedFilter(strFilter_Type_Lien, strFilter_Mission, chk_FiltreOpport_Part.Checked, "id_type_relation", 5)
        Call SqlTools.addCheckedFilter(strFilter_Type_Lien, strFilter_Mission, chk_FiltreOpport_Conc.Checked, "id_type_relation", 6)

        ' Partie 2 : contruction du filtre pour les critères hors composant
        ' -----------------------------------------------------------------

        ' Ajout du filtre lié aux types de liens
        Call SqlTools.addAnd(strFilter, strFilter_Type_Lien)

        ' Ajout du filtre lié aux filtres complémentaires (hors sélecteur)
        Call SqlTools.addAnd(strFilter, strFilter_Mission)

        ' Exclusion des opportunités d'identifiant nul ou négatif
        Call SqlTools.addAnd(strFilter, " id_opport > 0")

        ' Ajout du filtre Clôturé
        If chk_FiltreOpport_Cloture.Checked = False Then Call SqlTools.addAnd(strFilter, " id_etat_opport = 0")

        ' Ajout du filtre de vues
        intVue = cbo_VoirOpport.SelectedValueMember
        ' Only the _iVoirOpport_Mes view adds a condition (filtre_mes = true); any other value
        ' adds no view restriction.
        Select Case intVue
            Case _iVoirOpport_Mes
                Call SqlTools.addAnd(strFilter, " filtre_mes = true")
        End Select

        ' Application des filtres de RowFilter
        Try
            ' Comparisons in the filter ignore case. If the filter string is rejected, the view
            ' falls back to no filter, so every loaded row shows, and an error message is
            ' displayed.
            dv_ListeOpport.Table.CaseSensitive = False
            dv_ListeOpport.RowFilter = strFilter
        Catch ex As Exception
            dv_ListeOpport.RowFilter = ""
            Call _WinBox.AffMsg_Erreur("Internal error : Invalid Filter String 'Opport' : " & ex.Message, "")
        End Try

        ' Rows are ordered by objet after each filtering.
        dv_ListeOpport.Sort = "objet"

        ' Rafraichissement du statut de sélection et du bar statut
        Call Opport_Comptage_Total()
        Call Formulaire_Rafraichir_Bar_Statut()

        ' Selection du premier enregistement si la liste n'est pas vide
        If dv_ListeOpport.Count > 0 Then
            ' An empty view leaves nothing selected; otherwise the first row is selected.
            gri_ListeOpport.Select(0)
        End If

        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Totals are computed on the underlying table with the view's current RowFilter, so they cover
    ''' the rows the grid shows. The empty-view branch sets 0 directly, because Compute returns
    ''' DBNull when no row matches and CInt cannot convert DBNull. For example, two visible rows
    ''' with montant 1000 and 2500 give _MtOpport_Total 3500.
    ''' </summary>
    Private Sub Opport_Comptage_Total()

        If dv_ListeOpport.Count = 0 Then
            _MtOpport_Total = 0
            _MtOpport_Pondere_Total = 0
        Else
            _MtOpport_Total = CInt(ds_ListeOpport.crmd_opport_info.Compute("SUM(montant)", dv_ListeOpport.RowFilter))
            _MtOpport_Pondere_Total = CInt(ds_ListeOpport.crmd_opport_info.Compute("SUM(montant_pondere)", dv_ListeOpport.RowFilter))
        End If
    End Sub

    ''' <summary>
    ''' Walks the selection with GetSelection_FirstRowIndex and GetSelection_NextRowIndex until -1.
    ''' Each index is a position in the DataView; it is mapped back to its typed row to add montant
    ''' and montant_pondere. With no selection, both totals stay 0.
    ''' </summary>
    Private Sub Opport_Comptage_Selection()
        Dim intIndice_Row As Integer
        Dim row_Detail As dsOpport1.crmd_opport_infoRow

        _MtOpport_Selection = 0
        _MtOpport_Pondere_Selection = 0

        intIndice_Row = gri_ListeOpport.GetSelection_FirstRowIndex

        While intIndice_Row > -1
            row_Detail = dv_ListeOpport.Item(intIndice_Row).Row
            _MtOpport_Selection += row_Detail.montant
            _MtOpport_Pondere_Selection += row_Detail.montant_pondere
            intIndice_Row = gri_ListeOpport.GetSelection_NextRowIndex(intIndice_Row)
        End While
    End Sub

    ''' <summary>
    ''' Public refresh. It runs only when a contact is loaded, the form is visible and the mode is
    ''' Consulter or Modifier. p_Id_Societe must match the contact's company, or be -1 to refresh
    ''' whatever the company.
    ''' </summary>
    Public Sub Opport_Externe_Rafraichir_Liste(p_Id_Societe As Integer)
        ' Contrôle que le formulaire est chargé et visible
        ' ------------------------------------------------
        If row_DetailContact Is Nothing Or Me.Visible = False Then Exit Sub

        ' Contrôle du mode saisie (contrôle utile car procédure générique)
        ' ----------------------------------------------------------------
        If _ModeSaisie <> eModeSaisie.Consulter And _ModeSaisie <> eModeSaisie.Modifier Then Exit Sub

        ' Contrôle du matching entre l'id societe concerné et le tiers qui gère les samples liés
        ' Test spécifique à écrire par composant.
        ' --------------------------------------------------------------------------------------
        If p_Id_Societe = row_DetailContact.id_societe Or p_Id_Societe = -1 Then
            ' Loading comes first because it replaces the DataView; filtering then restores the
            ' RowFilter, the sort and the totals on the new view.
            Call Opport_Charger_Liste()
            Call Opport_Filtrer_Liste()
            Call Opport_Comptage_Total()
            Call Formulaire_Rafraichir_Bar_Statut()
        End If

    End Sub

    ''' <summary>
    ''' Makes sure the shared frmDetailOpport instance exists, initialising a new one with this
    ''' form's bag, user and client base when DefInstance is Nothing. It then hands that instance
    ''' this form's company and contact datasets. Every opportunity action calls this before using
    ''' DefInstance.
    ''' </summary>
    Public Sub Opport_plug_formulaire_detail()

        If frmDetailOpport.DefInstance Is Nothing Then
            With New frmDetailOpport
                Call .Formulaire_Initialiser(_oBag, _oUser, _oBaseCliente)
            End With
        End If

        frmDetailOpport.DefInstance.ds_ListeSociete = ds_ListeSociete
        frmDetailOpport.DefInstance.ds_ListeContact = ds_ListeContact

    End Sub

    ''' <summary>
    ''' A minimised detail form is restored rather than shown again; in both cases it is brought to
    ''' the front.
    ''' </summary>
    Public Sub Opport_show_formulaire_detail()
        If frmDetailOpport.DefInstance.WindowState = System.Windows.Forms.FormWindowState.Minimized Then
            frmDetailOpport.DefInstance.WindowState = System.Windows.Forms.FormWindowState.Normal
        Else
            frmDetailOpport.DefInstance.Show()
        End If
        frmDetailOpport.DefInstance.BringToFront()
    End Sub

    ''' <summary>
    ''' Creation needs the contact to belong to a company, so nothing happens when id_societe is 0.
    ''' The navigation list is emptied, and the contact's company, establishment and contact ids are
    ''' passed as forced values. The form is shown only if configuring it in creation mode succeeds.
    ''' </summary>
    Private Sub Opport_Nouveau()

        If row_DetailContact.id_societe = 0 Then Exit Sub

        Call Opport_plug_formulaire_detail()

        With frmDetailOpport.DefInstance
            Call ._oNavigation.Reset(0)

            ._Id_Societe_Forcee = row_DetailContact.id_societe
            ._Id_Etablis_Force = row_DetailContact.id_etablissement
            ._Id_Contact_Force = row_DetailContact.id_contact

            If .Formulaire_Configurer(eModeSaisie.Creer) Then
                Call Opport_show_formulaire_detail()
            End If

        End With

    End Sub

    ''' <summary>
    ''' Builds the navigation list handed to the detail form. With one row selected, navigation
    ''' covers every row of the filtered view in display order and starts at the current row. With
    ''' several selected, it covers only the selected rows, and Index takes the value Add returned
    ''' for the current row. For example, with rows 1 and 4 selected and row 4 current, the list has
    ''' two ids and Index is what Add gave for row 4.
    ''' </summary>
    Private Sub Opport_Modifier()
        Dim intIndice_Row As Integer
        Dim intIndice_Nav As Integer
        Dim row_Detail As dsOpport1.crmd_opport_infoRow
        Dim Nb_Selection As Integer

        Call Opport_plug_formulaire_detail()

        With frmDetailOpport.DefInstance

            Nb_Selection = gri_ListeOpport.GetSelection_Count

            If Nb_Selection = 0 Then Exit Sub

            If Nb_Selection = 1 Then
                Nb_Selection = dv_ListeOpport.Count
                If Nb_Selection = 0 Then Exit Sub
                Call ._oNavigation.Reset(Nb_Selection)
                ._oNavigation.Index = gri_ListeOpport.CurrentRowIndex
                For Each LaLigne As DataRowView In dv_ListeOpport
                    row_Detail = LaLigne.Row
                    Call ._oNavigation.Add(row_Detail.id_opport)
                Next
            Else
                Call ._oNavigation.Reset(Nb_Selection)
                intIndice_Row = gri_ListeOpport.GetSelection_FirstRowIndex

                While intIndice_Row > -1
                    row_Detail = dv_ListeOpport.Item(intIndice_Row).Row
                    intIndice_Nav = ._oNavigation.Add(row_Detail.id_opport)
                    If intIndice_Row = gri_ListeOpport.CurrentRowIndex Then
                        ._oNavigation.Index = intIndice_Nav
                    End If
                    intIndice_Row = gri_ListeOpport.GetSelection_NextRowIndex(intIndice_Row)
                End While
            End If
            ' The forced ids are reset to 0 so values set by Opport_Nouveau do not carry into
            ' editing.
            ._Id_Societe_Forcee = 0
            ._Id_Etablis_Force = 0
            ._Id_Contact_Force = 0

            If .Formulaire_Configurer(eModeSaisie.Modifier) Then
                Call Opport_show_formulaire_detail()
            End If
        End With
    End Sub

    ''' <summary>
    ''' Deletion runs in two passes. First the selected view indices, ids and objet labels are
    ''' copied into arrays; then each id is passed to the detail form's Opport_Externe_Supprimer.
    ''' Collecting first means the selection walk finishes before any deletion call is made.
    ''' </summary>
    Private Sub Opport_Supprimer()
        Dim intIndice_Row As Integer
        Dim row_Detail As dsOpport1.crmd_opport_infoRow
        Dim Nb_Selection As Integer
        Dim p_list_idx_remove() As Integer
        Dim p_list_id_remove() As Integer
        Dim p_list_lib_remove() As String
        Dim i As Integer
        Dim decalage As Integer = 0

        Call Opport_plug_formulaire_detail()

        With frmDetailOpport.DefInstance

            Nb_Selection = gri_ListeOpport.GetSelection_Count
            If Nb_Selection = 0 Then Exit Sub

            ' Initialisation des tableaux de stockage des lignes à supprimer
            ' --------------------------------------------------------------
            ReDim p_list_idx_remove(Nb_Selection - 1)
            ReDim p_list_id_remove(Nb_Selection - 1)
            ReDim p_list_lib_remove(Nb_Selection - 1)

            ' Collecte des lignes à supprimer
            ' -------------------------------
            i = -1
            intIndice_Row = gri_ListeOpport.GetSelection_FirstRowIndex
            While intIndice_Row > -1
                row_Detail = dv_ListeOpport.Item(intIndice_Row).Row
                i += 1
                p_list_idx_remove(i) = intIndice_Row
                p_list_id_remove(i) = row_Detail.id_opport
                p_list_lib_remove(i) = row_Detail.objet
                intIndice_Row = gri_ListeOpport.GetSelection_NextRowIndex(intIndice_Row)
            End While

            ' Suppression de la liste des lignes à supprimer
            ' ----------------------------------------------
            For i = 0 To Nb_Selection - 1

                ' A deletion that returns False leaves the offset unchanged. For each successful
                ' one, the stored view index is lowered by the number of rows already deleted
                ' before it is unselected: with rows 2 and 5 selected and both deleted,
                ' UnselectRemovedRow receives 2 and then 4.
                If .Opport_Externe_Supprimer(p_list_id_remove(i), p_list_lib_remove(i)) Then

                    ' Désélection de la ligne supprimée dans la grille
                    ' ------------------------------------------------
                    gri_ListeOpport.UnselectRemovedRow(p_list_idx_remove(i) - decalage)
                    decalage += 1

                End If

            Next

        End With
    End Sub

    ''' <summary>
    ''' Any of the four filter checkboxes reruns the full filter.
    ''' </summary>
    Private Sub chk_FiltreOpport_CheckBoxes_Click(ByVal sender As Object, ByVal e As EventArgs) Handles chk_FiltreOpport_Societe.Click, chk_FiltreOpport_Part.Click, chk_FiltreOpport_Conc.Click, chk_FiltreOpport_Cloture.Click
        Call Opport_Filtrer_Liste()
    End Sub

    Private Sub btn_ts_Opport_Nouveau_Click(sender As Object, e As EventArgs) Handles btn_ts_Opport_Nouveau.Click
        Call Opport_Nouveau()
    End Sub

    Private Sub btn_ts_Opport_Modifier_Click(sender As Object, e As EventArgs) Handles btn_ts_Opport_Modifier.Click
        Call Opport_Modifier()
    End Sub

    Private Sub btn_ts_Opport_Supprimer_Click(sender As Object, e As EventArgs) Handles btn_ts_Opport_Supprimer.Click
        Call Opport_Supprimer()
    End Sub

    Private Sub cbo_VoirOpport_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbo_VoirOpport.SelectedIndexChanged
        ' Changes raised before _FormulaireCharge is set do not trigger filtering.
        If _FormulaireCharge Then
            Call Opport_Filtrer_Liste()
        End If
    End Sub

    ' ===========================================================================================================================================
    '   Gestion de la liste des rendez-vous
    ' ===========================================================================================================================================
    Private Sub Rdv_Init_Grille()
        ' Built the same way as the opportunity grid, with six columns on the dt_liste table.
        ' Rdv_Formatter_Cellules only applies the row brushes, so no column here carries images or
        ' colour codes.
        Dim oGridStyle As DataGridTableStyle
        Dim oCs(5) As VSDataGridTextBoxColumn
        Dim i As Integer

        oGridStyle = New DataGridTableStyle

        For i = 0 To 5
            oCs(i) = New VSDataGridTextBoxColumn(i)
            AddHandler oCs(i).CellFormat, AddressOf Me.Rdv_Formatter_Cellules
        Next i

        lbl_ts_Rdv_Titre.Text = _oLocal.GetText(Asy.IdRes, "_#2109", "Liste des rendez-vous")

        '		::::::::: Paramétrage de la Grille ::::::::::::
        gri_ListeRdv.TableStyles.Add(oGridStyle)

        With oGridStyle
            .GridColumnStyles.AddRange(oCs)
            .GridLineStyle = DataGridLineStyle.None
            .HeaderForeColor = SystemColors.ControlText
            .MappingName = "dt_liste"
            .ReadOnly = True
            .RowHeadersVisible = False
            .AllowSorting = True
        End With

        With oCs(0)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#2110", "Organisateur")
            .MappingName = "nom_user_agenda"
            .Width = 180
        End With

        With oCs(1)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0028", "Titre")
            .MappingName = "titre"
            .Width = 100
            .Autosize = True
        End With

        With oCs(2)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#1845", "Lieu")
            .MappingName = "lieu"
            .Width = 100
        End With


        With oCs(3)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0164", "Début")
            .MappingName = "date_debut"
            .ColumnType = eTextBoxColumnType.Date
            .Width = 70
        End With

        With oCs(4)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#1846", "Fin")
            .MappingName = "date_fin"
            .ColumnType = eTextBoxColumnType.Date
            .Width = 70
        End With

        With oCs(5)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#2111", "Validé")
            .MappingName = "confirme"
            .ColumnType = eTextBoxColumnType.Boolean
            .Width = 50
        End With

        gri_ListeRdv.CalcAutosize()

    End Sub

    ''' <summary>
    ''' Counterpart of the AddHandler loop in Rdv_Init_Grille, swallowing exceptions the same way as
    ''' Opport_Deconnecter_Evenements.
    ''' </summary>
    Private Sub Rdv_Deconnecter_Evenements()
        Try
            If gri_ListeRdv.TableStyles.Count > 0 Then
                For Each oColumn As DataGridColumnStyle In gri_ListeRdv.TableStyles(0).GridColumnStyles
                    If TypeOf oColumn Is VSDataGridTextBoxColumn Then
                        RemoveHandler DirectCast(oColumn, VSDataGridTextBoxColumn).CellFormat, AddressOf Me.Rdv_Formatter_Cellules
                    End If
                Next
            End If
        Catch
        End Try
    End Sub

    Private Sub Rdv_Formatter_Cellules(sender As Object, e As VSFormatCellEventArgs)
        gri_ListeRdv.SetRowBrushes(e)
    End Sub

    Private Sub gri_ListeRdv_DoubleClick(ByVal sender As Object, ByVal e As VSCellPositionEventArgs) Handles gri_ListeRdv.DoubleClick
        Call Rdv_Modifier()
    End Sub

    Private Sub gri_ListeRdv_BackgroundDoubleClick() Handles gri_ListeRdv.BackgroundDoubleClick
        If mnu_NouveauRdv.Enabled = True Then Call Rdv_Nouveau()
    End Sub

    Private Sub gri_ListeRdv_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles gri_ListeRdv.KeyDown
        If e.KeyCode = Keys.Delete AndAlso mnu_SupprimerRdv.Enabled = True Then
            Call Rdv_Supprimer()
        End If
    End Sub

    ''' <summary>
    ''' The button, main menu and popup entries share one handler for each appointment action.
    ''' </summary>
    Private Sub btn_ts_Rdv_Nouveau_Click(sender As Object, e As EventArgs) Handles btn_ts_Rdv_Nouveau.Click, mnu_NouveauRdv.Click, pop_ts_NouveauRdv.Click
        Call Rdv_Nouveau()
    End Sub

    Private Sub btn_ts_Rdv_Modifier_Click(sender As Object, e As EventArgs) Handles btn_ts_Rdv_Modifier.Click, mnu_ModifierRdv.Click, pop_ts_ModifierRdv.Click
        Call Rdv_Modifier()
    End Sub

    Private Sub btn_ts_Rdv_Supprimer_Click(sender As Object, e As EventArgs) Handles btn_ts_Rdv_Supprimer.Click, mnu_SupprimerRdv.Click, pop_ts_SupprimerRdv.Click
        Call Rdv_Supprimer()
    End Sub

    ''' <summary>
    ''' Prepares the appointment list configuration. A list-parameter object is created and
    ''' initialised, and a new parameter document is taken from it. The field reference table is
    ''' copied before lib_societe is deselected, so the change stays on the copy and the
    ''' dtListeChamp in dsListeConfig keeps its own selection. The copy is then positioned against
    ''' the document's field array.
    ''' </summary>
    Public Sub Rdv_Init_Document()
        _App_ListeParam_Rdv = New AppLayer.claAppListeParamRdv(_oBag, _oBaseCliente)
        _App_ListeParam_Rdv.Initialiser()
        _oXmldoc_Rdv = _App_ListeParam_Rdv.Get_New_ListeParam

        dt_ChampRef_Rdv = CType(_App_ListeParam_Rdv.dsListeConfig.dtListeChamp.Copy, dsListeConfig.dtListeChampDataTable)
        dt_ChampRef_Rdv.DeselectField("lib_societe")
        _App_ListeParam_Rdv.Liste_Positionner_Champs(dt_ChampRef_Rdv, _oXmldoc_Rdv.Tableau_Champs, 0)

    End Sub

End Class
