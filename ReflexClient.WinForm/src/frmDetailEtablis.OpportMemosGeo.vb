' Runs the secondary parts of the establishment detail form: the opportunity list, the memo list,
' the country-dependent field layout, SIRET colouring, picker-button enabling, Google Maps links,
' the proximity map window, clipboard commands and tab switching. Opportunities are loaded for the
' whole company into ds_ListeOpport_Soc, narrowed to this establishment by a DataView RowFilter,
' and totalled with that same filter. Creation, modification and deletion all go through the
' shared frmDetailOpport.DefInstance, which receives a navigation list or forced ids before
' Formulaire_Configurer is called. Memo actions are delegated to _WinMemo. Most handlers do
' nothing until _FormulaireCharge is True, and tab changes run through the _EcranCourant code,
' which is 0 while a switch is under way.
#Region "Imports"
Option Strict Off
Option Explicit On

Imports ReflexClient.Common
Imports ReflexClient.AppLayer

Imports CalreVo.Kernel
Imports CalreVo.Controls
#End Region

Partial Public Class frmDetailEtablis
    Inherits System.Windows.Forms.Form


#Region "PRIVE - Opportunites"
    ''' <summary>
    ''' Fetches every opportunity of the establishment's company (id_societe), not just this
    ''' establishment's, into a new dataset. It then binds the grid to a new unfiltered DataView, so
    ''' Opport_Filtrer_Liste must run afterwards to narrow the list again.
    ''' </summary>
    Private Sub Opport_Charger_Liste()

        ds_ListeOpport_Soc = New dsOpport1
        _App_Opport.Fill_Xref_Societe(ds_ListeOpport_Soc, row_DetailEtablis.id_societe)

        dv_ListeOpport = New DataView
        dv_ListeOpport.Table = ds_ListeOpport_Soc.crmd_opport_info
        Me.gri_ListeOpport.DataSource = dv_ListeOpport
        Me.gri_ListeOpport.DataMember = ""

    End Sub
    ''' <summary>
    ''' Rebinds the grid to a new view over the already loaded dataset without fetching again. Any
    ''' previous RowFilter is lost, and ds_ListeOpport_Soc must already be filled.
    ''' </summary>
    Public Sub Opport_Plug_Liste()

        dv_ListeOpport = New DataView
        dv_ListeOpport.Table = ds_ListeOpport_Soc.crmd_opport_info
        Me.gri_ListeOpport.DataSource = Me.dv_ListeOpport
        Me.gri_ListeOpport.DataMember = ""

    End Sub
    Private Sub gri_Listeopport_DoubleClick(ByVal sender As Object, ByVal e As VSCellPositionEventArgs) Handles gri_ListeOpport.DoubleClick
        Opport_Modifier()
    End Sub
    ''' <summary>
    ''' The Enabled state of the menu item is the permission gate here, as it is for the Delete key
    ''' below.
    ''' </summary>
    Private Sub gri_Listeopport_BackgroundDoubleClick() Handles gri_ListeOpport.BackgroundDoubleClick

        If mnu_NouveauOpportunite.Enabled Then
            Opport_Nouveau()
        End If

    End Sub
    Private Sub gri_Listeopport_LeftClick(ByVal sender As Object, ByVal e As VSCellPositionEventArgs) Handles gri_ListeOpport.LeftClick
        ' DBNull cells are skipped because converting DBNull to String with CType throws.
        If Not IsDBNull(Me.gri_ListeOpport.Item(e.Row, e.Column)) Then
            _ToolTip.SetToolTip(Me.gri_ListeOpport, CType(Me.gri_ListeOpport.Item(e.Row, e.Column), String))
        End If

    End Sub
    Private Sub gri_Listeopport_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles gri_ListeOpport.KeyDown
        If e.KeyCode = System.Windows.Forms.Keys.Delete Then
            If mnu_SupprimerOpportunite.Enabled Then
                Opport_Supprimer()
            End If
        End If
    End Sub
    ''' <summary>
    ''' The selection sums are recomputed before the status bar refresh so that the bar shows the
    ''' updated amounts.
    ''' </summary>
    Private Sub gri_ListeOpport_SelectionChanged() Handles gri_ListeOpport.SelectionChanged

        Opport_Comptage_Selection()
        Formulaire_Rafraichir_Bar_Statut()

    End Sub
    ''' <summary>
    ''' Builds the RowFilter through SqlTools.addAnd. For establishment 42, with the closed box
    ''' unchecked, the filter holds id_opport &gt; 0, id_etablissement = 42 and id_etat_opport = 0,
    ''' plus filtre_mes = true when "mine" is chosen. The filter then drives the totals and the
    ''' first-row selection.
    ''' </summary>
    Private Sub Opport_Filtrer_Liste()

        Dim v_Filtre As String
        v_Filtre = ""

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        ' Grid selection indexes are positions in the view, and those positions change when the
        ' filter changes, so the selection is cleared first.
        Me.gri_ListeOpport.UnSelectAllRows()

        SqlTools.addAnd(v_Filtre, " id_opport > 0")
        SqlTools.addAnd(v_Filtre, " id_etablissement = " + row_DetailEtablis.id_etablissement.ToString)

        If Me.chk_FiltreOpport_Cloture.Checked = False Then
            SqlTools.addAnd(v_Filtre, " id_etat_opport = 0")
        End If

        ' Only the _iVoirOpport_Mes choice adds a condition. Any other value of the combo leaves
        ' the list unrestricted by user.
        Dim v_id_util As Short = CShort(Me.cbo_VoirOpport.SelectedValueMember)
        Select Case v_id_util
            Case _iVoirOpport_Mes 'Mes opportunites
                SqlTools.addAnd(v_Filtre, " filtre_mes = true")
        End Select

        Try
            'le try catch semble OK
            Me.dv_ListeOpport.Table.CaseSensitive = False
            Me.dv_ListeOpport.RowFilter = v_Filtre
        Catch ex As Exception
            ' If the expression is rejected, the view falls back to no filter, which shows every
            ' opportunity loaded for the company, and the error is reported.
            Me.dv_ListeOpport.RowFilter = ""
            _WinBox.AffMsg_Erreur("Internal error in filtering Opportunites : " + ex.Message, "")
        End Try

        ' Must come after the RowFilter is set, because the totals reuse that filter string.
        Opport_Comptage_Total()
        Formulaire_Rafraichir_Bar_Statut()

        If dv_ListeOpport.Count > 0 Then
            Me.gri_ListeOpport.Select(0)
        End If

        System.Windows.Forms.Cursor.Current = Cursors.Default

    End Sub
    ''' <summary>
    ''' Totals are computed on the underlying table with the view's RowFilter as the Compute filter,
    ''' so they match the visible rows. The empty-view branch avoids converting the DBNull that SUM
    ''' returns over no rows, a conversion to Integer that would throw.
    ''' </summary>
    Private Sub Opport_Comptage_Total()
        If Me.dv_ListeOpport.Count = 0 Then
            _MtOpport_Total = 0
            _MtOpport_Pondere_Total = 0
        Else
            _MtOpport_Total = CType(ds_ListeOpport_Soc.crmd_opport_info.Compute("SUM(montant)", Me.dv_ListeOpport.RowFilter), Integer)
            _MtOpport_Pondere_Total = CType(ds_ListeOpport_Soc.crmd_opport_info.Compute("SUM(montant_pondere)", Me.dv_ListeOpport.RowFilter), Integer)
        End If
    End Sub
    ''' <summary>
    ''' Walks the grid selection as a chain: the first index, then each next index until -1. Each
    ''' index is a view position mapped to its row through dv_ListeOpport.Item.
    ''' </summary>
    Private Sub Opport_Comptage_Selection()
        Dim v_Ligne As dsOpport1.crmd_opport_infoRow
        Dim v_Indice_Sel As Integer

        _MtOpport_Selection = 0
        _MtOpport_Pondere_Selection = 0
        v_Indice_Sel = gri_ListeOpport.GetSelection_FirstRowIndex

        Do While v_Indice_Sel > -1
            v_Ligne = dv_ListeOpport.Item(v_Indice_Sel).Row
            _MtOpport_Selection += v_Ligne.montant
            _MtOpport_Pondere_Selection += v_Ligne.montant_pondere
            v_Indice_Sel = gri_ListeOpport.GetSelection_NextRowIndex(v_Indice_Sel)
        Loop

    End Sub
    ''' <summary>
    ''' Called from outside this form. It does nothing when no establishment row is loaded or the
    ''' form is hidden, and it reloads only in consultation or modification mode. Loading must come
    ''' before filtering because Opport_Charger_Liste installs an unfiltered view.
    ''' </summary>
    Public Sub Opport_Externe_Rafraichir_Liste(ByVal p_Id_Societe As Integer)
        If row_DetailEtablis Is Nothing Or Not Me.Visible Then Exit Sub

        If Me._ModeSaisie = eModeSaisie.eConsult Or Me._ModeSaisie = eModeSaisie.eModif Then
            Opport_Charger_Liste()
            Opport_Filtrer_Liste()
            Opport_Comptage_Total()
            Formulaire_Rafraichir_Bar_Statut()
        End If
    End Sub
    ''' <summary>
    ''' Prepares the shared detail form for creation: an empty navigation list, and the company and
    ''' establishment forced to the current ones so that the new opportunity is attached here, with
    ''' no forced contact.
    ''' </summary>
    Private Sub Opport_Nouveau()
        Dim v_Detail_Opport As frmDetailOpport = frmDetailOpport.DefInstance

        v_Detail_Opport._oNavigation.Reset(0)
        v_Detail_Opport._Id_Societe_Forcee = row_DetailEtablis.id_societe
        v_Detail_Opport._Id_Etablis_Force = row_DetailEtablis.id_etablissement
        v_Detail_Opport._Id_Contact_Force = 0  'Pas de contact force dans le module Opportunite

        If v_Detail_Opport.Formulaire_Configurer(eModeSaisie.eCreation) = False Then Exit Sub
    End Sub
    ''' <summary>
    ''' With one selected row, the navigation list covers every row of the filtered view in view
    ''' order, and Index starts at the grid's current row, so the detail form can step through the
    ''' whole visible list. With several selected rows, only those rows are added, and Index is set
    ''' to the value Add returned for the row that is current in the grid.
    ''' </summary>
    Private Sub Opport_Modifier()
        Dim v_Ligne As dsOpport1.crmd_opport_infoRow
        Dim v_Index_Opport As Integer
        Dim v_Nb_Selection As Integer
        Dim v_Detail_Opport As frmDetailOpport

        v_Detail_Opport = frmDetailOpport.DefInstance

        v_Nb_Selection = Me.gri_ListeOpport.GetSelection_Count
        If v_Nb_Selection = 0 Then Exit Sub

        If v_Nb_Selection = 1 Then
            v_Nb_Selection = Me.dv_ListeOpport.Count
            If v_Nb_Selection = 0 Then Exit Sub

            v_Detail_Opport._oNavigation.Reset(v_Nb_Selection)
            ' Index is set before the ids are added. It relies on CurrentRowIndex being a view
            ' position that matches the For Each order below.
            v_Detail_Opport._oNavigation.Index = Me.gri_ListeOpport.CurrentRowIndex
            For Each vDataRowView As DataRowView In Me.dv_ListeOpport
                v_Ligne = CType(vDataRowView.Row, dsOpport1.crmd_opport_infoRow)
                v_Detail_Opport._oNavigation.Add(v_Ligne.id_opport)
            Next
        Else
            v_Detail_Opport._oNavigation.Reset(v_Nb_Selection)

            v_Index_Opport = Me.gri_ListeOpport.GetSelection_FirstRowIndex
            Do While v_Index_Opport > -1
                v_Ligne = dv_ListeOpport.Item(v_Index_Opport).Row
                Dim v_Index_Sauve As Integer = v_Detail_Opport._oNavigation.Add(v_Ligne.id_opport)

                If v_Index_Opport = Me.gri_ListeOpport.CurrentRowIndex Then
                    v_Detail_Opport._oNavigation.Index = v_Index_Sauve
                End If

                v_Index_Opport = Me.gri_ListeOpport.GetSelection_NextRowIndex(v_Index_Opport)
            Loop

        End If

        ' The detail form is a shared instance, so forced ids left from an earlier creation are
        ' reset to 0 before it opens in modification mode.
        v_Detail_Opport._Id_Societe_Forcee = 0
        v_Detail_Opport._Id_Etablis_Force = 0
        v_Detail_Opport._Id_Contact_Force = 0

        If v_Detail_Opport.Formulaire_Configurer(eModeSaisie.eModif) = False Then Exit Sub

        v_Detail_Opport = Nothing
    End Sub
    ''' <summary>
    ''' Clears the grid selection when a row is deleted, because the stored selection indexes would
    ''' otherwise point at shifted positions.
    ''' </summary>
    Private Sub ds_ListeOpport_soc_RowDeleted(ByVal sender As Object, ByVal e As System.Data.DataRowChangeEventArgs)
        Me.gri_ListeOpport.UnSelectAllRows()
    End Sub
    ''' <summary>
    ''' First takes a snapshot of the selection (grid index, id, objet label) into arrays, because
    ''' each deletion changes the view and the selection. It then asks the detail form to delete
    ''' each opportunity and unselects the grid row only when that call returns True.
    ''' </summary>
    Private Sub Opport_Supprimer()
        Dim v_Ligne As dsOpport1.crmd_opport_infoRow
        Dim v_Idx_Gril As Integer
        Dim v_Nb_Selection As Integer
        Dim v_Compteur_Suppr As Integer = 0
        Dim v_Tbl_IdxGril() As Integer
        Dim v_Tbl_IdOpport() As Integer
        Dim v_Tbl_LibOpport() As String
        Dim v_Idx_Tbl As Integer
        Dim v_NbSupp As Integer

        Dim v_Detail_Opport As frmDetailOpport = frmDetailOpport.DefInstance

        v_Nb_Selection = Me.gri_ListeOpport.GetSelection_Count
        If v_Nb_Selection = 0 Then Exit Sub


        'Memo des lignes a traiter
        ReDim v_Tbl_IdxGril(v_Nb_Selection - 1)
        ReDim v_Tbl_IdOpport(v_Nb_Selection - 1)
        ReDim v_Tbl_LibOpport(v_Nb_Selection - 1)
        ' Starts at -1 because the loop increments it before each write.
        v_Idx_Tbl = -1

        v_Idx_Gril = Me.gri_ListeOpport.GetSelection_FirstRowIndex

        Do While v_Idx_Gril > -1

            v_Ligne = dv_ListeOpport.Item(v_Idx_Gril).Row

            v_Idx_Tbl += 1
            v_Tbl_IdxGril(v_Idx_Tbl) = v_Idx_Gril
            v_Tbl_IdOpport(v_Idx_Tbl) = v_Ligne.id_opport
            v_Tbl_LibOpport(v_Idx_Tbl) = v_Ligne.objet

            v_Idx_Gril = Me.gri_ListeOpport.GetSelection_NextRowIndex(v_Idx_Gril)
        Loop

        For v_NbSupp = 0 To (v_Nb_Selection - 1)
            If v_Detail_Opport.Opport_Externe_Supprimer(v_Tbl_IdOpport(v_NbSupp), v_Tbl_LibOpport(v_NbSupp)) Then
                ' Each successful deletion shifts the later rows up by one, so the stored index is
                ' reduced by the count already removed. For example, if rows 3 and 7 are both
                ' deleted, the calls receive 3 and then 6. This assumes the stored indexes run in
                ' ascending order.
                Me.gri_ListeOpport.UnselectRemovedRow(v_Tbl_IdxGril(v_NbSupp) - v_Compteur_Suppr)
                v_Compteur_Suppr += 1
            End If
        Next v_NbSupp

        v_Detail_Opport = Nothing

    End Sub
    Private Sub chk_FiltreOpport_CheckBoxes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_FiltreOpport_Cloture.Click
        Opport_Filtrer_Liste()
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

#End Region

#Region "PRIVE - Memos"
    ''' <summary>
    ''' Memo work is delegated to _WinMemo. Every new or modify path sets Id_Societe from the
    ''' current establishment first; the delete paths do not set it.
    ''' </summary>
    Private Sub gri_ListeMemo_DoubleClick(ByVal sender As Object, ByVal e As VSCellPositionEventArgs) Handles gri_ListeMemo.DoubleClick
        _WinMemo.Id_Societe = row_DetailEtablis.id_societe
        _WinMemo.Memo_Modifier()
    End Sub
    Private Sub gri_Listememo_BackgroundDoubleClick() Handles gri_ListeMemo.BackgroundDoubleClick
        If Me.mnu_NouveauMemo.Enabled Then
            _WinMemo.Id_Societe = row_DetailEtablis.id_societe
            _WinMemo.Memo_Nouveau()
        End If
    End Sub
    Private Sub gri_ListeMemo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles gri_ListeMemo.KeyDown
        If e.KeyCode = System.Windows.Forms.Keys.Delete Then
            If Me.mnu_SupprimerMemo.Enabled Then
                _WinMemo.Memo_Supprimer()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Both filter combos share this handler. The _FormulaireCharge guard stops filtering while the
    ''' form is still filling the combos during loading.
    ''' </summary>
    Private Sub cbo_CategorieMemo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbo_CategorieMemo.SelectedIndexChanged, cbo_UserCreationMemo.SelectedIndexChanged
        If _FormulaireCharge Then
            _WinMemo.Filtrer_Liste()
        End If
    End Sub
    ''' <summary>
    ''' A double-click is detected in MouseDown as a left button press with Clicks = 2.
    ''' </summary>
    Protected Sub Txt_VisuMemo_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txt_VisuMemo.MouseDown
        If e.Button = System.Windows.Forms.MouseButtons.Left And e.Clicks = 2 Then
            _WinMemo.Id_Societe = row_DetailEtablis.id_societe
            _WinMemo.Memo_Modifier()
        End If
    End Sub
    Private Sub btn_ts_Memo_Nouveau_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Memo_Nouveau.Click
        _WinMemo.Id_Societe = row_DetailEtablis.id_societe
        _WinMemo.Memo_Nouveau()
    End Sub
    Private Sub btn_ts_Memo_Modifier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Memo_Modifier.Click
        _WinMemo.Id_Societe = row_DetailEtablis.id_societe
        _WinMemo.Memo_Modifier()
    End Sub
    Private Sub btn_ts_Memo_Supprimer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Memo_Supprimer.Click
        _WinMemo.Memo_Supprimer()
    End Sub
    Private Sub mnu_NouveauMemo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pop_ts_nouveauMemo.Click, mnu_NouveauMemo.Click
        _WinMemo.Id_Societe = row_DetailEtablis.id_societe
        _WinMemo.Memo_Nouveau()
    End Sub
    Private Sub mnu_ModifierMemo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pop_ts_ModifierMemo.Click, mnu_ModifierMemo.Click
        _WinMemo.Id_Societe = row_DetailEtablis.id_societe
        _WinMemo.Memo_Modifier()
    End Sub
    Private Sub mnu_SupprimerMemo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pop_ts_SupprimerMemo.Click, mnu_SupprimerMemo.Click
        _WinMemo.Memo_Supprimer()
    End Sub
    ''' <summary>
    ''' Memos are loaded by establishment id, whereas opportunities are loaded by company id.
    ''' </summary>
    Public Sub Memo_Externe_Rafraichir_Liste()
        'Il faut 2 tests (1 pour voir si on a une ligne chargee + 1 autre pour voir si le superviseur est visible)

        If row_DetailEtablis Is Nothing Or Not Me.Visible Then Exit Sub

        If Me._ModeSaisie = eModeSaisie.eConsult Or Me._ModeSaisie = eModeSaisie.eModif Then
            _WinMemo.Charger_Liste(row_DetailEtablis.id_etablissement)
            _WinMemo.Filtrer_Liste()
            Formulaire_Rafraichir_Bar_Statut()
        End If
    End Sub
#End Region

#Region "PRIVE - Geocodage"
    Private Sub Map_Calculer_Geocodage_Automatique()
    End Sub
    Private Sub Map_Charger_Geocodage()
    End Sub
    Private Function Map_Data_Modifier_Geocodage() As Boolean
        Return True
    End Function
#End Region

#Region "PRIVE - Formulaire"
    ''' <summary>
    ''' A French country shows the department and region fields and hides state/province; any other
    ''' country, or a null one, does the reverse. The visibility of txt_Departement stands for all
    ''' three fields, so they are toggled only when the layout must change, or always while the form
    ''' is still loading.
    ''' </summary>
    Private Sub Formulaire_Agencer_Pays()

        If Not (IsDBNull(row_DetailEtablis.cod_pays)) AndAlso claAppGeo.EstUnPaysFrancais(row_DetailEtablis.cod_pays) Then
            If Me.txt_Departement.Visible = False Or _FormulaireCharge = False Then
                Me.txt_Departement.Visible = True
                Me.txt_Region.Visible = True
                Me.txt_Etat_Province.Visible = False
            End If
        Else
            If Me.txt_Departement.Visible = True Or _FormulaireCharge = False Then
                Me.txt_Departement.Visible = False
                Me.txt_Region.Visible = False
                Me.txt_Etat_Province.Visible = True
            End If
        End If

        'Indicatif international sur les numeros de telephone pour le champ telephone
        If Not IsDBNull(row_DetailEtablis.cod_pays) Then
            ' Phone fields use the establishment's country as their default dialing country
            ' whenever a country is set.
            Me.txt_Teleph_princip.DefaultCountryCode = row_DetailEtablis.cod_pays
            Me.txt_Teleph_second.DefaultCountryCode = row_DetailEtablis.cod_pays
            Me.txt_FAx.DefaultCountryCode = row_DetailEtablis.cod_pays
        End If

    End Sub
    ''' <summary>
    ''' Forms the full SIRET from the company SIREN in the complement row followed by the
    ''' establishment's suffix, and turns the suffix text red when NormTools.Validate_Siret rejects
    ''' it. An empty or null suffix stays black.
    ''' </summary>
    Private Sub Formulaire_Agencer_Siret()
        If row_DetailEtablis Is Nothing OrElse row_ComplementEtablis Is Nothing Then Exit Sub

        If Not (row_DetailEtablis.Iscod_fin_siretNull) AndAlso row_DetailEtablis.cod_fin_siret.Trim.Length > 0 Then
            Dim v_Siret As String
            v_Siret = row_ComplementEtablis.cod_siren + row_DetailEtablis.cod_fin_siret

            If Not NormTools.Validate_Siret(v_Siret) Then
                Me.txt_Cod_fin_siret.BoxForeColor = Color.Red
            Else
                Me.txt_Cod_fin_siret.BoxForeColor = Color.Black
            End If
        Else
            Me.txt_Cod_fin_siret.BoxForeColor = Color.Black
        End If

    End Sub
    ''' <summary>
    ''' Each picker button is enabled only when it has something to open: a contact id above 0, a
    ''' non-empty email, a department or region code other than "0", or a sector id above 0.
    ''' row_ComplementEtablis must be set before this runs.
    ''' </summary>
    Private Sub Champs_Verrouiller_Picker()
        Dim v_Ligne_Etablis As dsEtablissement0.crmd_etablissementRow

        v_Ligne_Etablis = row_DetailEtablis

        'Controles
        txt_Contact_Principal_Societe.LbtnEnabled = row_ComplementEtablis.id_contact_societe > 0
        txt_Contact_Principal_Etablis.LbtnEnabled = row_ComplementEtablis.id_contact_etablis > 0
        txt_email.LbtnEnabled = Not v_Ligne_Etablis.IsemailNull AndAlso v_Ligne_Etablis.email.Length > 0
        txt_Departement.LbtnEnabled = v_Ligne_Etablis.code_departem_fr <> "0"
        txt_Region.LbtnEnabled = v_Ligne_Etablis.code_region_fr <> "0"
        Me.cbo_Sect_geo.LbtnButtonEnabled = v_Ligne_Etablis.id_sect_geo > 0

        v_Ligne_Etablis = Nothing

    End Sub
    ''' <summary>
    ''' For a French country, _App_Geo looks up the department, the region and the neighbouring
    ''' departments from the postal code; otherwise it clears them. The codes and labels are then
    ''' copied into the row and the text boxes only where they differ, and the picker buttons are
    ''' re-evaluated because the codes may have changed.
    ''' </summary>
    Private Sub Champs_Charger_DepartementRegion(ByVal p_Chargement_Etablis As Boolean)
        Dim v_Geo As claAppGeo = _App_Geo
        If Not (IsDBNull(row_DetailEtablis.cod_pays)) AndAlso claAppGeo.EstUnPaysFrancais(row_DetailEtablis.cod_pays) Then
            v_Geo.Get_DepartementRegion(row_DetailEtablis.code_postal)
            v_Geo.Get_DepartementsVoisins(row_DetailEtablis.code_postal)
        Else
            v_Geo.Clear_DepartementRegion()
        End If
        With v_Geo
            If row_DetailEtablis.code_departem_fr <> .Cod_departem_fr Then row_DetailEtablis.code_departem_fr = .Cod_departem_fr
            If row_DetailEtablis.code_region_fr <> .Cod_region_fr Then row_DetailEtablis.code_region_fr = .Cod_region_fr
            If Me.txt_Departement.Text <> .Lib_departem_fr Then Me.txt_Departement.BoxText = .Lib_departem_fr
            If Me.txt_Region.Text <> .Lib_region_fr Then Me.txt_Region.BoxText = .Lib_region_fr
        End With
        v_Geo = Nothing

        'Mise a jour de l'affichage des controles Picker
        Champs_Verrouiller_Picker()
    End Sub
#End Region

#Region "PRIVE - EVENTS GENERAUX FORMULAIRES"
    ''' <summary>
    ''' When the country changes, the layout is switched first and the department and region are
    ''' then recomputed for the new country.
    ''' </summary>
    Private Sub cbo_Pays_Changed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbo_Pays.Validated
        If Not _FormulaireCharge Then Exit Sub
        Formulaire_Agencer_Pays()
        Champs_Charger_DepartementRegion(False)
    End Sub
    ''' <summary>
    ''' Opens the contact detail form in modification mode on a one-entry navigation list that holds
    ''' the company's main contact.
    ''' </summary>
    Private Sub txt_Contact_Principal_Societe_LeftButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Contact_Principal_Societe.LeftButtonClick
        If Not _FormulaireCharge Then Exit Sub
        If row_ComplementEtablis.id_contact_societe <= 0 Then Exit Sub

        Dim v_Form As frmDetailContact = frmDetailContact.DefInstance
        v_Form._oNavigation.Reset(0)
        v_Form._oNavigation.Add(row_ComplementEtablis.id_contact_societe)
        If v_Form.Formulaire_Configurer(eModeSaisie.eModif, False) = False Then Exit Sub
    End Sub
    Private Sub txt_Contact_Principal_Etablis_LeftButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Contact_Principal_Etablis.LeftButtonClick
        If Not _FormulaireCharge Then Exit Sub
        If row_ComplementEtablis.id_contact_etablis <= 0 Then Exit Sub

        Dim v_Form As frmDetailContact = frmDetailContact.DefInstance
        v_Form._oNavigation.Reset(0)
        v_Form._oNavigation.Add(row_ComplementEtablis.id_contact_etablis)
        If v_Form.Formulaire_Configurer(eModeSaisie.eModif, False) = False Then Exit Sub
    End Sub
    Private Sub txt_email_LeftButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_email.LeftButtonClick
        If Not _FormulaireCharge Then Exit Sub
        ' Starts a new mail message to the typed address, and only when the address box is not
        ' empty.
        If txt_email.BoxText.Length > 0 Then
            claMailService.Nouveau_Message(txt_email.BoxText)
        End If
    End Sub
#End Region

#Region "PRIVE - Google Maps"
    Private Sub lnk_google_maps_adresse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnk_google_maps_adresse.Click
        If Not _FormulaireCharge Then Exit Sub

        Acces_Google_Maps_Adresses(False, False)
    End Sub
    Private Sub lnk_google_maps_entreprise_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnk_google_maps_entreprise.Click
        If Not _FormulaireCharge Then Exit Sub

        Acces_Google_Maps_Entreprises()
    End Sub
    ''' <summary>
    ''' Runs only when a postal code or a city is present. The query is the cleaned street (unless
    ''' p_VilleOnly is set), followed by ", " when a street remains, then the cleaned city, "," and
    ''' the postal code. For example, "12 Rue X. BP 5", "Lyon Cedex 03" and "69003" give "12 rue x ,
    ''' lyon,69003" before escaping. p_VueSatellite appends the hybrid view parameter.
    ''' </summary>
    Private Sub Acces_Google_Maps_Adresses(Optional ByVal p_VilleOnly As Boolean = False, Optional ByVal p_VueSatellite As Boolean = False)
        Dim v_Url As String
        Dim v_Adresse_Url As String
        Dim v_Adresse As String = ""

        If txt_Code_postal.BoxText.Length > 0 OrElse txt_Ville.BoxText.Length > 0 Then
            If Not p_VilleOnly Then
                v_Adresse = ValideAdresse(txt_Adresse_1.BoxText) + " " + ValideAdresse(txt_Adresse_2.BoxText)
                If v_Adresse.Trim.Length > 0 Then
                    v_Adresse += ", "
                End If
            End If

            v_Adresse_Url = FormatUrl(v_Adresse + ValideVille(txt_Ville.BoxText) + "," + txt_Code_postal.BoxText)
            v_Url = "http://maps.google.fr/maps?f=q&hl=fr&q=" + v_Adresse_Url + "&om=1"
            If p_VueSatellite Then
                v_Url += "&t=h"
            End If

            claWebClient.Atteindre_URL(v_Url)
        End If
    End Sub
    ''' <summary>
    ''' Needs a name plus a postal code or city. The name is cut at its first "(", so "Garage
    ''' Central (Nord)" becomes "Garage Central", and it is sent as the query with the city and
    ''' postal code as the near= location.
    ''' </summary>
    Private Sub Acces_Google_Maps_Entreprises()
        Dim v_Entreprise_Url As String
        Dim v_Ville_Url As String
        Dim v_Entreprise As String = txt_Lib_Etablis.BoxText

        If txt_Lib_Etablis.BoxText.Length > 0 Then
            If txt_Code_postal.BoxText.Length > 0 OrElse txt_Ville.BoxText.Length > 0 Then
                If v_Entreprise.Contains("(") Then
                    v_Entreprise = v_Entreprise.Substring(0, v_Entreprise.IndexOf("("))
                End If

                v_Entreprise_Url = FormatUrl(v_Entreprise)
                v_Ville_Url = FormatUrl(ValideVille(txt_Ville.BoxText) + "," + txt_Code_postal.BoxText)

                claWebClient.Atteindre_URL("http://maps.google.fr/maps?f=l&hl=fr&q=" + v_Entreprise_Url + "&near=" + v_Ville_Url + "&om=1")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Trims the text, percent-encodes it, then turns encoded spaces into "+" in form style.
    ''' </summary>
    Private Function FormatUrl(ByVal p_chaine As String) As String
        Return Uri.EscapeDataString(p_chaine.Trim).Replace("%20", "+")
    End Function
    ''' <summary>
    ''' Lowercases the text, trims it and removes dots, then drops postal-box and industrial-zone
    ''' parts. Text starting with "bp" or "zi" becomes empty. Text is cut before " bp", before
    ''' "route de" (empty if that phrase starts it) and before " zi ". For example, "12 rue x bp 5"
    ''' gives "12 rue x".
    ''' </summary>
    Private Function ValideAdresse(ByVal p_Adresse As String) As String
        Dim v_Pos As Integer

        p_Adresse = p_Adresse.TrimStart.ToLower
        p_Adresse = p_Adresse.TrimEnd
        p_Adresse = p_Adresse.Replace(".", "")

        If p_Adresse.StartsWith("bp") OrElse p_Adresse.StartsWith("zi") Then
            p_Adresse = ""
        End If

        v_Pos = p_Adresse.IndexOf(" bp")
        If v_Pos > -1 Then
            If v_Pos > 0 Then
                p_Adresse = p_Adresse.Substring(0, v_Pos).TrimEnd
            Else
                p_Adresse = ""
            End If
        End If

        v_Pos = p_Adresse.IndexOf("route de")
        If v_Pos > -1 Then
            p_Adresse = p_Adresse.Substring(0, v_Pos).TrimEnd
        End If

        v_Pos = p_Adresse.IndexOf(" zi ")
        If v_Pos > -1 Then
            p_Adresse = p_Adresse.Substring(0, v_Pos).TrimEnd
        End If

        Return p_Adresse
    End Function
    ''' <summary>
    ''' Lowercases the city and replaces each digit and "cedex" with a space, then trims the ends.
    ''' "Lyon Cedex 03" gives "lyon", although inner spaces between words are kept.
    ''' </summary>
    Private Function ValideVille(ByVal p_ville As String) As String
        p_ville = p_ville.TrimStart.ToLower
        p_ville = p_ville.TrimEnd
        p_ville = p_ville.Replace("0", " ")
        p_ville = p_ville.Replace("1", " ")
        p_ville = p_ville.Replace("2", " ")
        p_ville = p_ville.Replace("3", " ")
        p_ville = p_ville.Replace("4", " ")
        p_ville = p_ville.Replace("5", " ")
        p_ville = p_ville.Replace("6", " ")
        p_ville = p_ville.Replace("7", " ")
        p_ville = p_ville.Replace("8", " ")
        p_ville = p_ville.Replace("9", " ")
        p_ville = p_ville.Replace("cedex", " ")
        p_ville = p_ville.TrimStart

        Return p_ville.TrimEnd
    End Function
#End Region

#Region "MENU POP UP"
#Region "INFORMATIONS GENERALES"
    Private Sub txt_Cod_fin_siret_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Cod_fin_siret.Validated
        If Not _FormulaireCharge Then Exit Sub
        Formulaire_Agencer_Siret()
    End Sub
#End Region
#End Region

#Region "ACCUEIL - GEOLOCALISATION"
    ''' <summary>
    ''' Creates and initialises the proximity form only when no instance exists. It then hands it
    ''' the same company and contact dataset objects this form uses.
    ''' </summary>
    Public Sub Geo_plug_formulaire()
        If frmGeoProxi.DefInstance Is Nothing Then
            Dim v_Nouveau As frmGeoProxi = New frmGeoProxi
            v_Nouveau.Formulaire_Initialiser(_oBag, _oUser, _oBaseCliente)
        End If

        ' The form is read back through DefInstance, not through the local v_Nouveau created above.
        Dim v_Form As frmGeoProxi = frmGeoProxi.DefInstance

        v_Form.ds_ListeSociete = ds_ListeSociete
        v_Form.ds_ListeContact = ds_ListeContact
    End Sub

    Public Sub Geo_show_formulaire()
        Dim v_Form As frmGeoProxi = frmGeoProxi.DefInstance

        ' A minimized window is restored rather than shown again, and it is brought to the front
        ' in both cases.
        If v_Form.WindowState = FormWindowState.Minimized Then
            v_Form.WindowState = FormWindowState.Normal
        Else
            v_Form.Show()
        End If

        v_Form.BringToFront()

        v_Form = Nothing
    End Sub

    ''' <summary>
    ''' Does nothing when the department label is empty, even for the region and sector buttons. It
    ''' writes the country ("" when null) and the sector onto the shared _App_Geo object and passes
    ''' that same object to the proximity form, so both forms see these values. The form is shown
    ''' only when Formulaire_Configurer accepts the criterion column name.
    ''' </summary>
    Private Sub Geo_Zoom_Proximite(ByVal p_proximite As String)
        If Me.txt_Departement.Text.Length = 0 Then
            Exit Sub
        End If

        Call Geo_plug_formulaire()

        Dim v_Form As frmGeoProxi = frmGeoProxi.DefInstance

        'initialisation du centre de geolocalisation sur la fiche d'etablissement
        'la fiche societe est initialisee par plugFormulaire (ci-dessus)
        If IsDBNull(row_DetailEtablis.cod_pays) Then
            _App_Geo.Cod_pays = ""
        Else
            _App_Geo.Cod_pays = row_DetailEtablis.cod_pays
        End If
        _App_Geo.Id_Sect_Geo = row_DetailEtablis.id_sect_geo

        v_Form._App_Geo = _App_Geo
        v_Form._id_societe = row_DetailEtablis.id_societe
        v_Form._id_etablissement = row_DetailEtablis.id_etablissement

        If v_Form.Formulaire_Configurer(p_proximite) Then
            Call Geo_show_formulaire()
        End If
    End Sub
    Private Sub txt_departement_LeftButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Departement.LeftButtonClick
        If Not _FormulaireCharge Then Exit Sub

        Call Geo_Zoom_Proximite("code_departem_fr")
    End Sub
    Private Sub txt_region_LeftButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Region.LeftButtonClick
        If Not _FormulaireCharge Then Exit Sub

        Call Geo_Zoom_Proximite("code_region_fr")
    End Sub
    Private Sub cbo_sect_geo_LeftButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbo_Sect_geo.LeftButtonClick
        If Not _FormulaireCharge Then Exit Sub

        Call Geo_Zoom_Proximite("id_sect_geo")
    End Sub
    ''' <summary>
    ''' A changed email or sector can enable or disable its picker button, so the buttons are
    ''' re-evaluated.
    ''' </summary>
    Private Sub txt_xxx_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_email.Validated, cbo_Sect_geo.Validated
        If Not _FormulaireCharge Then Exit Sub

        Champs_Verrouiller_Picker()
    End Sub
    Private Sub txt_statut_geocod_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_statut_geocod.RightButtonClick
    End Sub
#End Region

#Region "PRIVE - Affichage"
    ''' <summary>
    ''' Acts only when the focused control is a VSTextBox or a standard TextBox; any other control
    ''' is ignored. The copy, paste and select-all helpers below follow the same rule.
    ''' </summary>
    Private Sub Edition_Couper()
        Dim v_Ctrl As Control
        v_Ctrl = ActiveControl

        If TypeOf v_Ctrl Is VSTextBox Then
            CType(v_Ctrl, VSTextBox).Cut()

        ElseIf TypeOf v_Ctrl Is System.Windows.Forms.TextBox Then
            CType(v_Ctrl, System.Windows.Forms.TextBox).Cut()

        End If
    End Sub
    Private Sub Edition_Copier()
        Dim v_Ctrl As Control
        v_Ctrl = ActiveControl

        If TypeOf v_Ctrl Is VSTextBox Then
            CType(v_Ctrl, VSTextBox).Copy()

        ElseIf TypeOf v_Ctrl Is System.Windows.Forms.TextBox Then
            CType(v_Ctrl, System.Windows.Forms.TextBox).Copy()

        End If
    End Sub
    Private Sub Edition_Coller()
        Dim v_Ctrl As Control
        v_Ctrl = ActiveControl

        If TypeOf v_Ctrl Is VSTextBox Then
            CType(v_Ctrl, VSTextBox).Paste()

        ElseIf TypeOf v_Ctrl Is System.Windows.Forms.TextBox Then
            CType(v_Ctrl, System.Windows.Forms.TextBox).Paste()

        End If
    End Sub
    Private Sub Edition_SelectionnerTout()
        Dim v_Ctrl As Control
        v_Ctrl = ActiveControl

        If TypeOf v_Ctrl Is VSTextBox Then
            CType(v_Ctrl, VSTextBox).SelectAll()

        ElseIf TypeOf v_Ctrl Is System.Windows.Forms.TextBox Then
            CType(v_Ctrl, System.Windows.Forms.TextBox).SelectAll()

        End If
    End Sub
    'Gestion de l'affichage des tabcontrol
    Private Sub ChangementAffichage_Init()
        ' Unchecks every navigation item and hides every section menu, so that each
        ' ChangementAffichage_* method can then mark only its own.
        Me.mnu_AllerGeneral.Checked = False
        Me.mnu_AllerContacts.Checked = False
        Me.mnu_AllerActions.Checked = False
        Me.mnu_AllerOpportunites.Checked = False
        Me.ts_btn_General.Checked = False
        Me.ts_btn_ListeContact.Checked = False
        Me.ts_btn_ListeOpportunites.Checked = False
        Me.ts_btn_ListeActions.Checked = False
        Me.mnut_Contacts.Visible = False
        Me.mnut_Actions.Visible = False
        Me.mnut_Opportunites.Visible = False
        mnut_Memo.Visible = False

    End Sub
    ''' <summary>
    ''' _EcranCourant codes are 2 for general, 14 for creation, 3 for contacts and 12 for
    ''' opportunities, and 0 while a switch is running. Every switch method exits on 0, so a nested
    ''' call during a switch does nothing. When the general view is already built, only its tab is
    ''' reselected, because the view also holds the Notes tab.
    ''' </summary>
    Private Sub ChangementAffichage_general()
        If _EcranCourant = 0 Then Exit Sub

        If _EcranCourant = 2 Then
            Me.ongr_Etablis.SelectedTab = Me.ong_General
            Exit Sub
        End If

        _EcranCourant = 0

        With Me.ongr_Etablis
            ' The tab pages are rebuilt with layout suspended, and the new code is stored only
            ' after the pages and menus are set, before the status bar refresh.
            .SuspendLayout()
            .TabPages.Clear()
            .TabPages.Add(Me.ong_General)
            .TabPages.Add(ong_Notes)
            .SelectedTab = Me.ong_General
            .ResumeLayout()
        End With

        Call ChangementAffichage_Init()

        Me.mnu_AllerGeneral.Checked = True
        Me.mnut_Memo.Visible = True

        _EcranCourant = 2

        Formulaire_Rafraichir_Bar_Statut()

        Me.ts_btn_General.Checked = True
    End Sub
    ''' <summary>
    ''' The creation view shows only the General tab, without Notes or the memo menu.
    ''' </summary>
    Private Sub ChangementAffichage_Creation()
        If _EcranCourant = 14 Then Exit Sub
        If _EcranCourant = 0 Then Exit Sub

        _EcranCourant = 0

        With Me.ongr_Etablis
            .SuspendLayout()
            .TabPages.Clear()
            .TabPages.Add(Me.ong_General)
            .SelectedTab = Me.ong_General
            .ResumeLayout()
        End With
        Call ChangementAffichage_Init()

        Me.mnu_AllerGeneral.Checked = True
        Me.ts_btn_General.Checked = True

        _EcranCourant = 14

        Formulaire_Rafraichir_Bar_Statut()

    End Sub
    Private Sub ChangementAffichage_Contacts()
        If _EcranCourant = 3 Then Exit Sub
        If _EcranCourant = 0 Then Exit Sub

        _EcranCourant = 0

        With Me.ongr_Etablis
            .SuspendLayout()
            .TabPages.Clear()
            .TabPages.Add(Me.ong_ListeContacts)
            .SelectedTab = Me.ong_ListeContacts
            .ResumeLayout()
        End With

        Call ChangementAffichage_Init()

        Me.mnu_AllerContacts.Checked = True
        Me.mnut_Contacts.Visible = True
        Me.ts_btn_ListeContact.Checked = True

        ' Selects the first contact row on arrival; the opportunities view below does the same
        ' with its grid.
        Me.gri_ListeContact.Select(0)

        _EcranCourant = 3

        Formulaire_Rafraichir_Bar_Statut()

    End Sub
    Private Sub ChangementAffichage_Opportunités()
        If _EcranCourant = 12 Then Exit Sub
        If _EcranCourant = 0 Then Exit Sub

        _EcranCourant = 0

        With Me.ongr_Etablis
            .SuspendLayout()
            .TabPages.Clear()
            .TabPages.Add(Me.ong_ListeOpportunites)
            .SelectedTab = Me.ong_ListeOpportunites
            .ResumeLayout()
        End With

        Call ChangementAffichage_Init()

        Me.mnu_AllerOpportunites.Checked = True
        Me.mnut_Opportunites.Visible = True
        Me.ts_btn_ListeOpportunites.Checked = True

        Me.gri_ListeOpport.Select(0)

        _EcranCourant = 12

        Formulaire_Rafraichir_Bar_Statut()
    End Sub
#End Region

End Class
