' Drives the opportunity, appointment and task tabs of the company detail form. Opportunities are
' listed from a filtered view, with totals computed over that filter, and are created, edited or
' deleted through a shared detail form that receives a navigation list of ids. Appointments are
' reloaded per company into a new DataSet, filtered in memory, and passed as requests on the
' messenger to whatever handles the agenda contexts. Loading must come before filtering, and
' filtering before totals and the status bar, because each step reads the view the previous one
' produced. Grid styles and their cell-format handlers are attached at setup and detached by the
' matching Deconnecter methods.
Imports CalreVo.Kernel
Imports CalreVo.Controls
Imports ReflexClient.Common
Imports ReflexClient.Common.dsOpport1
Imports ReflexClient.AppLayer
Imports CalreVo.Wpf

Partial Public Class frmDetailSociete
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sums amounts over the same RowFilter as the visible view, so the totals match what the grid
    ''' shows rather than the whole table.
    ''' </summary>
    Private Sub Opport_Comptage_Total()

        ' DataTable.Compute returns DBNull when no row matches, and that cannot be stored as a
        ' number, so an empty view sets both totals to zero directly.
        If dv_ListeOpport.Count = 0 Then
            _MtOpport_Total = 0
            _MtOpport_Pondere_Total = 0
            Return
        End If
        '-----------------------------------------------
        ' calcul du montant total des opportunités
        '-----------------------------------------------
        _MtOpport_Total = ds_ListeOpport_Soc.crmd_opport_info.Compute("SUM(montant)", dv_ListeOpport.RowFilter)
        _MtOpport_Pondere_Total = ds_ListeOpport_Soc.crmd_opport_info.Compute("SUM(montant_pondere)", dv_ListeOpport.RowFilter)

    End Sub

    ''' <summary>
    ''' Recomputes the selection totals from scratch by walking the grid's selection chain; with
    ''' nothing selected the first index is -1 and both totals stay zero.
    ''' </summary>
    Private Sub Opport_Comptage_Selection()

        Dim l_i_RowIndex As Integer
        Dim l_oRow As crmd_opport_infoRow

        _MtOpport_Selection = 0
        _MtOpport_Pondere_Selection = 0
        'Parcours de toutes les lignes selectionnées
        l_i_RowIndex = gri_ListeOpport.GetSelection_FirstRowIndex

        While l_i_RowIndex > -1

            ' Selection indexes are view positions, so the row is taken from dv_ListeOpport and
            ' not from the underlying table, whose order can differ once filtering or sorting
            ' applies.
            l_oRow = dv_ListeOpport.Item(l_i_RowIndex).Row
            _MtOpport_Selection += l_oRow.montant
            _MtOpport_Pondere_Selection += l_oRow.montant_pondere

            l_i_RowIndex = gri_ListeOpport.GetSelection_NextRowIndex(l_i_RowIndex)
        End While

    End Sub

    ''' <summary>
    ''' Entry point for other windows after an opportunity changes; a company id of -1 reloads
    ''' whatever company is displayed.
    ''' </summary>
    Public Sub Opport_Externe_Rafraichir_Liste(ByVal p_Id_Societe As Integer, ByVal p_id_Opport As Integer)

        ' Skips the refresh when no company is loaded or the form is hidden; only Consultation and
        ' Modification modes go further.
        If Row_DetailSociete Is Nothing Or Not Me.Visible Then Return

        '---Sort si ce n'est pas le bon mode de saisie---------------------
        If _ModeSaisie <> eModeSaisie.Consultation AndAlso _ModeSaisie <> eModeSaisie.Modification Then Return

        If p_Id_Societe = Row_DetailSociete.id_societe OrElse p_Id_Societe = -1 Then

            ' Order matters: load, then filter, then total, because Opport_Comptage_Total reads
            ' the RowFilter set by filtering.
            Opport_Charger_Liste()
            Opport_Filtrer_Liste()
            Opport_Comptage_Total()
            Formulaire_Rafraichir_Bar_Statut()

        End If

        ' Runs even when the company did not match, so a positive id is searched for in the list
        ' currently shown.
        If p_id_Opport > 0 Then Opport_Selectionner(p_id_Opport)

    End Sub

    ''' <summary>
    ''' Linear scan of the filtered view; the first matching id replaces the whole selection, and an
    ''' id not present leaves the selection as it was.
    ''' </summary>
    Public Sub Opport_Selectionner(ByVal p_id_Opport As Integer)

        Dim I As Integer

        For I = 0 To dv_ListeOpport.Count - 1
            If dv_ListeOpport.Item(I).Item("id_opport") = p_id_Opport Then
                gri_ListeOpport.UnSelectAllRows()
                gri_ListeOpport.Select(I)
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Creates and initialises the detail form only when no shared instance exists, then passes it
    ''' this form's company and contact datasets on every call so it works on the same data.
    ''' </summary>
    Public Sub Opport_plug_formulaire_detail()

        If frmDetailOpport.DefInstance Is Nothing Then
            Dim ofrm As New frmDetailOpport
            ofrm.Formulaire_Initialiser(_oBag, _oUser, _oBaseCliente)
        End If
        With frmDetailOpport.DefInstance
            .ds_ListeSociete = ds_ListeSociete
            .ds_ListeContact = ds_ListeContact

        End With

    End Sub

    ''' <summary>
    ''' A minimized window is restored instead of shown again; in both cases it is brought to the
    ''' front.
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
    ''' Opens the detail form in Creation mode with an empty navigation list and the current company
    ''' preset; establishment and contact are cleared so no earlier preset carries over.
    ''' </summary>
    Private Sub Opport_Nouveau()

        Opport_plug_formulaire_detail()

        ' Show form
        With frmDetailOpport.DefInstance
            '------------------------------
            ' Reinitialiser les Tables de navigation
            '------------------------------
            ._oNavigation.Reset(0)
            '------------------------------
            ' Préaffectation de la société
            '------------------------------
            ._Id_Societe_Forcee = Row_DetailSociete.id_societe
            ._Id_Etablis_Force = 0
            ._Id_Contact_Force = 0
            '------------------------------
            ' Affichage du formulaire
            '------------------------------
            If .Formulaire_Configurer(eModeSaisie.Creation) Then
                Opport_show_formulaire_detail()
            End If

        End With


    End Sub

    ''' <summary>
    ''' Fills the detail form's navigator before opening it in Modification mode, so the user can
    ''' step between opportunities without going back to the list.
    ''' </summary>
    Private Sub Opport_Modifier()

        Dim i As Integer
        Dim l_Row As crmd_opport_infoRow
        Dim l_Idx As Integer
        Dim l_nb_sel As Integer

        '----- Création de l'affichage
        Opport_plug_formulaire_detail()

        ' Show form
        With frmDetailOpport.DefInstance

            l_nb_sel = gri_ListeOpport.GetSelection_Count
            If l_nb_sel = 0 Then Exit Sub

            ' With a single selected row the navigator holds every visible opportunity, positioned
            ' on the current row; for example, a view of 8 rows with row 3 current gives 8 ids and
            ' index 3.
            If l_nb_sel = 1 Then

                ' Load current opportunities in navigator 
                l_nb_sel = dv_ListeOpport.Count

                ' l_nb_sel is reused here as the view count and sizes the navigator.
                If l_nb_sel = 0 Then Exit Sub

                ._oNavigation.Reset(l_nb_sel)
                ._oNavigation.Index = gri_ListeOpport.CurrentRowIndex
                For Each drv As DataRowView In dv_ListeOpport
                    l_Row = drv.Row
                    ._oNavigation.Add(l_Row.id_opport)
                Next
            Else
                ' Load selected opportunities in navigator 
                ._oNavigation.Reset(l_nb_sel)

                '--- Chargement de la liste de navigation ---
                i = gri_ListeOpport.GetSelection_FirstRowIndex
                While i > -1
                    l_Row = dv_ListeOpport.Item(i).Row
                    l_Idx = ._oNavigation.Add(l_Row.id_opport)

                    ' The navigator index is set only when the current row is among the selected
                    ' ones; otherwise it keeps whatever value Reset left.
                    If i = gri_ListeOpport.CurrentRowIndex Then ._oNavigation.Index = l_Idx

                    '------ On va à la prochaine ligne sélectionnée 
                    i = gri_ListeOpport.GetSelection_NextRowIndex(i)

                End While
            End If

            '------------------------------
            ' Pas de préaffectation
            '------------------------------
            ._Id_Societe_Forcee = 0
            ._Id_Etablis_Force = 0
            ._Id_Contact_Force = 0

            '------------------------------
            ' Affichage du formulaire
            '------------------------------
            If .Formulaire_Configurer(eModeSaisie.Modification) Then
                Opport_show_formulaire_detail()
            End If

        End With

    End Sub

    Private Sub ds_ListeOpport_RowDeleted(ByVal sender As Object, ByVal e As System.Data.DataRowChangeEventArgs)
        gri_ListeOpport.UnSelectAllRows()
    End Sub

    ''' <summary>
    ''' Deletes every selected opportunity through the detail form, one confirmation call per id.
    ''' </summary>
    Private Sub Opport_Supprimer()

        Dim i_RowIndex As Integer
        Dim Row As crmd_opport_infoRow
        Dim l_Ids_prev_mark() As Integer
        Dim l_Rows_Indexes() As Integer
        Dim l_Rows_Libelles() As String
        Dim nb_sel As Integer
        Dim idx_sel As Integer
        Dim nb_supp As Integer = 0
        Opport_plug_formulaire_detail()
        With frmDetailOpport.DefInstance()
            nb_sel = gri_ListeOpport.GetSelection_Count
            If nb_sel <> 0 Then
                ReDim l_Ids_prev_mark(nb_sel - 1)
                ReDim l_Rows_Indexes(nb_sel - 1)
                ReDim l_Rows_Libelles(nb_sel - 1)
                ' Ids, labels and view positions are copied before any delete, because each
                ' removal changes the view and the selection the chain walks.
                idx_sel = -1

                '--- Construit le tableau ---
                i_RowIndex = gri_ListeOpport.GetSelection_FirstRowIndex
                While i_RowIndex > -1
                    Row = dv_ListeOpport.Item(i_RowIndex).Row
                    idx_sel += 1
                    l_Rows_Indexes(idx_sel) = i_RowIndex
                    l_Ids_prev_mark(idx_sel) = Row.id_opport
                    l_Rows_Libelles(idx_sel) = Row.objet
                    i_RowIndex = gri_ListeOpport.GetSelection_NextRowIndex(i_RowIndex)
                End While
                '--- Parcourt toutes les opportunités sélectionnées ---
                For idx_sel = 0 To nb_sel - 1
                    ' Opport_Externe_Supprimer returns True when the row was removed; only then is
                    ' the grid told and the shift counter raised.
                    If .Opport_Externe_Supprimer(l_Ids_prev_mark(idx_sel), l_Rows_Libelles(idx_sel)) Then
                        ' Each successful removal moves later rows up one place, so the saved
                        ' position is reduced by the number already removed. For rows 2, 5 and 7
                        ' with all three deleted, the grid gets 2, then 4, then 5; if 5 is
                        ' refused, 7 becomes 6.
                        gri_ListeOpport.UnselectRemovedRow(l_Rows_Indexes(idx_sel) - nb_supp)
                        nb_supp += 1
                    End If
                Next

            End If
        End With

    End Sub

    ''' <summary>
    ''' All four opportunity filter boxes share one handler that reapplies the full filter.
    ''' </summary>
    Private Sub chk_FiltreOpport_CheckBoxes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_FiltreOpport_Societe.Click, chk_FiltreOpport_Cloture.Click, chk_FiltreOpport_Conc.Click, chk_FiltreOpport_Part.Click
        Opport_Filtrer_Liste()
    End Sub

    ''' <summary>
    ''' The three cube radio buttons refilter both cube lists.
    ''' </summary>
    Private Sub chk_FiltreCube_CheckBoxes_Click(sender As Object, e As EventArgs) Handles rad_CubesReference.Click,
                                                                                          rad_CubesPerso.Click,
                                                                                          rad_CubesPartage.Click
        Cube_Filtrer_Liste()
        ListeCube_Filtrer_Liste()
    End Sub

    Private Sub btn_ts_Opport_Nouveau_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Opport_Nouveau.Click
        Opport_Nouveau()
    End Sub

    Private Sub btn_ts_Opport_Modifier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Opport_Modifier.Click
        Opport_Modifier()
    End Sub

    Private Sub btn_ts_Opport_Supprimer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Opport_Supprimer.Click
        Opport_Supprimer()
    End Sub

    ''' <summary>
    ''' Ignored until _FormulaireCharge is set, so filling the combo during loading does not trigger
    ''' filtering early.
    ''' </summary>
    Private Sub cbo_VoirOpport_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbo_VoirOpport.SelectedIndexChanged
        If Not _FormulaireCharge Then Return
        Opport_Filtrer_Liste()
    End Sub
#Region "RDV"
    ''' <summary>
    ''' Builds the six-column read-only style for the appointment grid, with every column wired to
    ''' the shared cell-format handler.
    ''' </summary>
    Private Sub Rdv_Init_Grille()

        Dim nCol As Integer
        Dim style_grille_Rdv As New DataGridTableStyle
        Dim maCol_Rdv(5) As VSDataGridTextBoxColumn

        ' Column objects are indexed 0 to 5, matching the six settings blocks below; adding a
        ' column means raising both bounds and adding a block.
        For nCol = 0 To 5
            maCol_Rdv(nCol) = New VSDataGridTextBoxColumn(nCol)
            AddHandler maCol_Rdv(nCol).CellFormat, AddressOf Rdv_Formatter_Cellules
        Next

        '-----------------------------------------------
        ' Libelle
        '-----------------------------------------------
        lbl_ts_Rdv_Titre.Text = _
            _oLocal.GetText(Asy.IdRes, "_#2109", "Liste des rendez-vous", New String() {})

        '-----------------------------------------------
        ' Format Grille Rdv
        '-----------------------------------------------
        gri_ListeRdv.TableStyles.Add(style_grille_Rdv)
        With style_grille_Rdv
            .GridColumnStyles.AddRange(CType(maCol_Rdv, System.Windows.Forms.DataGridColumnStyle()))
            .GridLineStyle = System.Windows.Forms.DataGridLineStyle.None
            .HeaderForeColor = System.Drawing.SystemColors.ControlText
            ' The style applies only to a bound table named dt_liste, so the table filled by
            ' Fill_Liste must carry that name or the grid falls back to default columns.
            .MappingName = "dt_liste"
            .ReadOnly = True
            .RowHeadersVisible = False
            .AllowSorting = True

            With maCol_Rdv(0)
                .HeaderText = _
                    _oLocal.GetText(Asy.IdRes, "_#2110", "Organisateur", New String() {})
                .MappingName = "nom_user_agenda"
                .Width = 180
            End With

            With maCol_Rdv(1)
                .HeaderText = _
                    _oLocal.GetText(Asy.IdRes, "_#0028", "Titre", New String() {})
                .MappingName = "titre"
                .Width = 100
                .Autosize = True
            End With

            With maCol_Rdv(2)
                .HeaderText = _
                    _oLocal.GetText(Asy.IdRes, "_#1845", "Lieu", New String() {})
                .MappingName = "lieu"
                .Width = 100
            End With

            With maCol_Rdv(3)
                .HeaderText = _
                    _oLocal.GetText(Asy.IdRes, "_#0164", "Début", New String() {})
                .MappingName = "date_debut"
                .ColumnType = eTextBoxColumnType.DateTime
                .Width = 70
            End With

            With maCol_Rdv(4)
                .HeaderText = _
                    _oLocal.GetText(Asy.IdRes, "_#1846", "Fin", New String() {})
                .MappingName = "date_fin"
                .ColumnType = eTextBoxColumnType.DateTime
                .Width = 70
            End With

            With maCol_Rdv(5)
                .HeaderText = _
                    _oLocal.GetText(Asy.IdRes, "_#2111", "Validé", New String() {})
                .MappingName = "confirme"
                .ColumnType = eTextBoxColumnType.Boolean
                .Width = 50
            End With
        End With
        ' Run after all widths and the Autosize flag on the title column are set, so sizing uses
        ' the final layout.
        gri_ListeRdv.CalcAutosize()
    End Sub

    ''' <summary>
    ''' Detaches the CellFormat handlers added in Rdv_Init_Grille, so the column styles no longer
    ''' refer back to this form; any error here is ignored.
    ''' </summary>
    Private Sub Rdv_Deconnecter_Evenements()
        Try
            'Deconnecter le format des colonnes et cellules
            If gri_ListeRdv.TableStyles.Count > 0 Then
                ' Only the first table style is inspected, which is the only one Rdv_Init_Grille
                ' adds.
                For Each c As DataGridColumnStyle In gri_ListeRdv.TableStyles.Item(0).GridColumnStyles
                    If TypeOf c Is VSDataGridTextBoxColumn Then
                        RemoveHandler DirectCast(c, VSDataGridTextBoxColumn).CellFormat, AddressOf Rdv_Formatter_Cellules
                    End If
                Next
            End If

        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Every cell of every column passes through here, so row colouring stays the same across the
    ''' grid.
    ''' </summary>
    Private Sub Rdv_Formatter_Cellules(ByVal sender As Object, ByVal e As VSFormatCellEventArgs)
        gri_ListeRdv.SetRowBrushes(e)
    End Sub

    Private Sub gri_ListeRdv_DoubleClick(ByVal sender As Object, ByVal e As VSCellPositionEventArgs) Handles gri_ListeRdv.DoubleClick
        Me.Rdv_Modifier()
    End Sub

    ''' <summary>
    ''' Uses the menu's Enabled state as the permission check, so double-clicking empty space never
    ''' creates an appointment the menu would refuse.
    ''' </summary>
    Private Sub gri_ListeRdv_BackgroundDoubleClick() Handles gri_ListeRdv.BackgroundDoubleClick
        ' Nouveau Rdv
        If mnu_NouveauRdv.Enabled Then Rdv_Nouveau()
    End Sub

    Private Sub gri_ListeRdv_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles gri_ListeRdv.KeyDown
        ' Delete is subject to the same menu permission as the toolbar and popup commands.
        If e.KeyCode = Keys.Delete AndAlso mnu_SupprimerRdv.Enabled Then Rdv_Supprimer()
    End Sub

    Private Sub btn_ts_Rdv_Nouveau_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Rdv_Nouveau.Click, mnu_NouveauRdv.Click, pop_ts_NouveauRdv.Click
        Rdv_Nouveau()
    End Sub

    Private Sub btn_ts_Rdv_Modifier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Rdv_Modifier.Click, mnu_ModifierRdv.Click, pop_ts_ModifierRdv.Click
        Me.Rdv_Modifier()
    End Sub

    Private Sub btn_ts_Rdv_Supprimer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Rdv_Supprimer.Click, mnu_SupprimerRdv.Click, pop_ts_SupprimerRdv.Click
        Rdv_Supprimer()
    End Sub

    ''' <summary>
    ''' Prepares the list configuration: the field table is copied so removing the company column
    ''' does not change the shared configuration, and that column is dropped because the list always
    ''' belongs to one company.
    ''' </summary>
    Public Sub Rdv_Init_Document()

        _App_ListeParam_Rdv = New claAppListeParamRdv(_oBag, _oBaseCliente)
        _App_ListeParam_Rdv.Initialiser()
        _oXmldoc_Rdv = _App_ListeParam_Rdv.Get_New_ListeParam()
        dt_ChampRef_Rdv = _App_ListeParam_Rdv.dsListeConfig.dtListeChamp.Copy()
        dt_ChampRef_Rdv.DeselectField("lib_societe")
        _App_ListeParam_Rdv.Liste_Positionner_Champs(dt_ChampRef_Rdv, _oXmldoc_Rdv.Tableau_Champs, 0)

    End Sub

    ''' <summary>
    ''' Binds the grid to a freshly filled set filtered on company id -1, before any company has
    ''' been loaded.
    ''' </summary>
    Public Sub Rdv_Init_Liste()

        ' The grid is detached first so it never stays bound to the old view while the DataView
        ' and DataSet are replaced.
        gri_ListeRdv.DataSource = Nothing
        dv_ListeRdv = New DataView
        ds_ListeRdv = New DataSet
        _App_Rdv.Filtre_DataBase = "rv.id_societe = -1"
        _App_Rdv.Fill_Liste(ds_ListeRdv, dt_ChampRef_Rdv, eDemandeRequeteSQL.Standard)

        dv_ListeRdv.Table = ds_ListeRdv.Tables(0)
        gri_ListeRdv.DataSource = dv_ListeRdv
        gri_ListeRdv.DataMember = ""

    End Sub

    ''' <summary>
    ''' Reloads this company's appointments into a new DataSet and view; the id is an Integer, so
    ''' formatting it into the filter gives a plain number.
    ''' </summary>
    Public Sub Rdv_Charger_Liste()

        gri_ListeRdv.DataSource = Nothing

        dv_ListeRdv = New DataView
        ds_ListeRdv = New DataSet

        _App_Rdv.Filtre_DataBase = _
            String.Format("rv.id_societe = {0}", Row_DetailSociete.id_societe)
        _App_Rdv.Fill_Liste(ds_ListeRdv, dt_ChampRef_Rdv, eDemandeRequeteSQL.Standard)
        'rdv journée entière :
        'on affiche le jour de la date de fin = on enlève un jour à la date de fin dans le DS (pas de conséquence en base)
        For Each r As DataRow In ds_ListeRdv.Tables(0).Rows
            ' An all-day appointment ending at midnight of day D+1 is shown ending on day D; only
            ' the loaded copy is changed.
            If r.Item("journee_entiere") = True Then
                r.Item("date_fin") = CDate(r.Item("date_fin")).AddDays(-1)
            End If
        Next
        dv_ListeRdv.Table = ds_ListeRdv.Tables(0)
        gri_ListeRdv.DataSource = dv_ListeRdv
        gri_ListeRdv.DataMember = ""

    End Sub

    ''' <summary>
    ''' Rebuilds the appointment RowFilter from all four controls, joined with AND; a combo value of
    ''' -1 means no restriction on that field.
    ''' </summary>
    Private Sub Rdv_Filtrer_Liste()

        Dim l_si_Filter As String
        Dim l_i_idx_user As Short
        Dim l_i_idx_fam_rdv As Integer

        l_si_Filter = ""

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        gri_ListeRdv.UnSelectAllRows()

        '-----------------------------------------------
        ' Filtre sur l'id_user_agenda
        '-----------------------------------------------
        l_i_idx_user = CShort(cbo_RdvOrganisateur.SelectedValueMember)
        ' CShort limits the user id to the Short range; larger values would throw during the
        ' conversion.
        If l_i_idx_user > -1 Then
            SqlTools.addAnd(l_si_Filter, String.Format("id_user_agenda = {0}", l_i_idx_user))
        End If

        '-----------------------------------------------
        ' Filtre sur le type de RDV
        '-----------------------------------------------
        l_i_idx_fam_rdv = CShort(cbo_RdvFamRdv.SelectedValueMember)
        If l_i_idx_fam_rdv > -1 Then
            SqlTools.addAnd(l_si_Filter, String.Format("id_fam_rdv = {0}", l_i_idx_fam_rdv))
        End If

        If chk_FiltreRdv_Mes.Checked Then
            SqlTools.addAnd(l_si_Filter, "filtre_mes = 1")
        End If

        ' Past appointments are hidden unless requested. With the all-day adjustment, an all-day
        ' event from yesterday now ends yesterday and is hidden, while one for today ends today
        ' and stays.
        If Not chk_FiltreRdv_Passe.Checked Then
            SqlTools.addAnd(l_si_Filter, String.Format("date_fin >= {0}", DateTimeTools.DateToLitteral(Date.Today)))
        End If

        ' A filter the view rejects is replaced by an empty one, so the list shows every row and
        ' the error is reported instead of thrown.
        Try
            dv_ListeRdv.Table.CaseSensitive = False
            dv_ListeRdv.RowFilter = l_si_Filter
        Catch ex As Exception
            dv_ListeRdv.RowFilter = ""
            _WinBox.AffMsg_Erreur("Internal error in filtering Rdv : " & ex.Message, "")
        End Try

        '----- Sort by start date
        dv_ListeRdv.Sort = "date_debut"

        '----- Raffraichit la Bar de status
        Formulaire_Rafraichir_Bar_Statut()

        '----- Sélectionne la première ligne
        If dv_ListeRdv.Count > 0 Then
            gri_ListeRdv.Select(0)
        End If

        System.Windows.Forms.Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Called by other windows after an agenda change; same guards as the opportunity refresh, then
    ''' reload before filtering because filtering works on the new view.
    ''' </summary>
    Public Sub Rdv_Externe_Rafraichir_Liste()

        If Row_DetailSociete Is Nothing Or Not Me.Visible Then Return

        '---Sort si ce n'est pas le bon mode de saisie---------------------
        If _ModeSaisie <> eModeSaisie.Consultation AndAlso _ModeSaisie <> eModeSaisie.Modification Then Return

        Rdv_Charger_Liste()
        Rdv_Filtrer_Liste()
        Formulaire_Rafraichir_Bar_Statut()

    End Sub

    ''' <summary>
    ''' Sends a create request rather than opening a form here; it carries the current company with
    ''' its town, an id of -1, and a range from today to tomorrow.
    ''' </summary>
    Private Sub Rdv_Nouveau()

        Dim l_oRequestInfo As New AgendaRequestEventArgs(eActionRequest.CreateNew, eSchemaTable.crmd_rdv, -1)
        l_oRequestInfo.Init_societe = New claElementSociete(Row_DetailSociete.id_societe, Row_DetailSociete.lib_societe, False)
        l_oRequestInfo.Init_societe.Ville = Row_DetailSociete.ville
        l_oRequestInfo.Init_dates = New Tuple(Of Date, Date)(Date.Today, Date.Today.AddDays(1))

        l_oRequestInfo.Parent_Window = Me
        Messenger.Default.Send(l_oRequestInfo, eMessengerContext.AgendaEvent)

    End Sub

    ''' <summary>
    ''' Edits only the current row, not the whole selection, sending its id and title on the agenda
    ''' context.
    ''' </summary>
    Private Sub Rdv_Modifier()

        If gri_ListeRdv.CurrentRowIndex = -1 Then Exit Sub

        Dim dr As DataRow = dv_ListeRdv.Item(gri_ListeRdv.CurrentRowIndex).Row

        Dim ar As New ActionRequestEventArgs(eActionRequest.Modify, CInt(dr("id_rdv")), CStr(dr("titre")))
        ar.Id_SchemaTable = eSchemaTable.crmd_rdv
        ar.Parent_Window = Me
        Messenger.Default.Send(ar, eMessengerContext.AgendaEvent)

    End Sub

    ''' <summary>
    ''' The guard checks the current row, but the request lists every selected appointment; all ids
    ''' go out in one message on the delete context.
    ''' </summary>
    Private Sub Rdv_Supprimer()

        If gri_ListeRdv.CurrentRowIndex = -1 Then Exit Sub

        Dim dr As System.Data.DataRow
        Dim RowIndex As Integer

        Dim ar As New ActionRequestEventArgs(eActionRequest.Delete, -1, "")

        RowIndex = gri_ListeRdv.GetSelection_FirstRowIndex

        '----------- Création de la liste ----------
        While RowIndex > -1
            dr = dv_ListeRdv.Item(RowIndex).Row
            ar.ItemList.Add(dr("id_rdv"), dr("titre"), False)
            RowIndex = gri_ListeRdv.GetSelection_NextRowIndex(RowIndex)
        End While

        ar.Id_SchemaTable = eSchemaTable.crmd_rdv

        Messenger.Default.Send(ar, eMessengerContext.AgendaDeleteEvent)

        ' Brings this form forward again once the request has been sent.
        Me.BringToFront()

    End Sub

    ''' <summary>
    ''' Both combos are ignored until the form has finished loading, like the opportunity combo.
    ''' </summary>
    Private Sub cbo_FiltreRdv_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbo_RdvOrganisateur.SelectedIndexChanged, cbo_RdvFamRdv.SelectedIndexChanged
        If Not _FormulaireCharge Then Return
        Rdv_Filtrer_Liste()
    End Sub

    Private Sub chk_FiltreRdv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_FiltreRdv_Mes.Click, chk_FiltreRdv_Passe.Click
        Rdv_Filtrer_Liste()
    End Sub
#End Region

#Region "Tache"
    ''' <summary>
    ''' Same grid setup pattern as appointments, with six task columns; the two date columns also
    ''' set a MinDate on the column.
    ''' </summary>
    Private Sub Tache_Init_Grille()

        Dim nCol As Integer
        Dim style_grille_Tache As New DataGridTableStyle
        Dim maCol_Tache(5) As VSDataGridTextBoxColumn

        For nCol = 0 To 5
            maCol_Tache(nCol) = New VSDataGridTextBoxColumn(nCol)
            AddHandler maCol_Tache(nCol).CellFormat, AddressOf Tache_Formatter_Cellules
        Next

        '-----------------------------------------------
        ' Libelle
        '-----------------------------------------------
        lbl_ts_Tache_Titre.Text = _
            _oLocal.GetText(Asy.IdRes, "_#2114", "Liste des tâches", New String() {})

        '-----------------------------------------------
        ' Format Grille Tache
        '-----------------------------------------------
        gri_ListeTache.TableStyles.Add(style_grille_Tache)
        With style_grille_Tache
            .GridColumnStyles.AddRange(CType(maCol_Tache, System.Windows.Forms.DataGridColumnStyle()))
            .GridLineStyle = System.Windows.Forms.DataGridLineStyle.None
            .HeaderForeColor = System.Drawing.SystemColors.ControlText
            .MappingName = "dt_liste"
            .ReadOnly = True
            .RowHeadersVisible = False
            .AllowSorting = True

            With maCol_Tache(0)
                .HeaderText = _
                    _oLocal.GetText(Asy.IdRes, "_#2115", "Affecté à", New String() {})
                .MappingName = "nom_user_agenda"
                .Width = 130
            End With

            With maCol_Tache(1)
                .HeaderText = _
                    _oLocal.GetText(Asy.IdRes, "_#1161", "Créé par", New String() {})
                .MappingName = "nom_user_creation"
                .Width = 130
            End With

            With maCol_Tache(2)
                .HeaderText = _
                    _oLocal.GetText(Asy.IdRes, "_#0028", "Titre", New String() {})
                .MappingName = "titre"
                .Width = 100
                .Autosize = True
            End With

            With maCol_Tache(3)
                .HeaderText = _
                    _oLocal.GetText(Asy.IdRes, "_#2116", "Statut", New String() {})
                .MappingName = "lib_statut_tache"
                .Width = 100
            End With

            With maCol_Tache(4)
                .HeaderText = _
                    _oLocal.GetText(Asy.IdRes, "_#2117", "Planifié le", New String() {})
                .MappingName = "date_planif"
                .ColumnType = eTextBoxColumnType.DateTime
                .MinDate = New Date(1900, 1, 1)
                .Width = 70
            End With

            With maCol_Tache(5)
                .HeaderText = _
                    _oLocal.GetText(Asy.IdRes, "_#0362", "Echéance", New String() {})
                .MappingName = "date_echeance"
                .ColumnType = eTextBoxColumnType.DateTime
                .MinDate = New Date(1900, 1, 1)
                .Width = 70
            End With
            
        End With
        gri_ListeTache.CalcAutosize()

    End Sub

    ''' <summary>
    ''' Removes the Tache_Formatter_Cellules handlers from the first table style, ignoring any
    ''' error, mirroring Rdv_Deconnecter_Evenements.
    ''' </summary>
    Private Sub Tache_Deconnecter_Evenements()
        Try
            'Deconnecter le format des colonnes et cellules
            If gri_ListeTache.TableStyles.Count > 0 Then
                For Each c As DataGridColumnStyle In gri_ListeTache.TableStyles.Item(0).GridColumnStyles
                    If TypeOf c Is VSDataGridTextBoxColumn Then
                        RemoveHandler DirectCast(c, VSDataGridTextBoxColumn).CellFormat, AddressOf Tache_Formatter_Cellules
                    End If
                Next
            End If

        Catch
        End Try

    End Sub

    Private Sub Tache_Formatter_Cellules(ByVal sender As Object, ByVal e As VSFormatCellEventArgs)
        gri_ListeTache.SetRowBrushes(e)
    End Sub

    Private Sub gri_ListeTache_DoubleClick(ByVal sender As Object, ByVal e As VSCellPositionEventArgs) Handles gri_ListeTache.DoubleClick
        Me.Tache_Modifier()
    End Sub

    ''' <summary>
    ''' Creation from empty space follows the task menu's Enabled state.
    ''' </summary>
    Private Sub gri_ListeTache_BackgroundDoubleClick() Handles gri_ListeTache.BackgroundDoubleClick
        ' Nouvelle Tache
        If mnu_NouveauTache.Enabled Then Tache_Nouveau()
    End Sub

    Private Sub gri_ListeTache_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles gri_ListeTache.KeyDown
        If e.KeyCode = Keys.Delete AndAlso mnu_SupprimerTache.Enabled Then Tache_Supprimer()
    End Sub

    Private Sub btn_ts_Tache_Nouveau_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_NouveauTache.Click, btn_ts_Tache_Nouveau.Click, pop_ts_NouveauTache.Click
        Tache_Nouveau()
    End Sub

    Private Sub btn_ts_Tache_Modifier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_ModifierTache.Click, btn_ts_Tache_Modifier.Click, pop_ts_ModifierTache.Click
        Me.Tache_Modifier()
    End Sub

    Private Sub btn_ts_Tache_Supprimer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_SupprimerTache.Click, btn_ts_Tache_Supprimer.Click, pop_ts_SupprimerTache.Click
        Tache_Supprimer()
    End Sub

    ''' <summary>
    ''' Same configuration steps as Rdv_Init_Document, using the task list configuration and again
    ''' removing the company column from a private copy.
    ''' </summary>
    Public Sub Tache_Init_Document()

        _App_ListeParam_Tache = New claAppListeParamTaches(_oBag, _oBaseCliente)
        _App_ListeParam_Tache.Initialiser()
        _oXmldoc_Tache = _App_ListeParam_Tache.Get_New_ListeParam()
        dt_ChampRef_Tache = _App_ListeParam_Tache.dsListeConfig.dtListeChamp.Copy()
        dt_ChampRef_Tache.DeselectField("lib_societe")
        _App_ListeParam_Tache.Liste_Positionner_Champs(dt_ChampRef_Tache, _oXmldoc_Tache.Tableau_Champs, 0)

    End Sub
#End Region

End Class
