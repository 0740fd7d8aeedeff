' Manages the competitor and partnership tabs of the opportunity detail form, plus navigation to
' company, contact and establishment forms, favorite and recent messages, and the company picker.
' Each tab follows the same sequence. Init_Grille builds the grid's column styles once. Init_Liste
' binds an empty list, and Charger_Liste fills the typed dataset for row_DetailOpport.id_opport.
' Both rebind a fresh DataView and finish in Filtrer_Liste, which sorts by company name and
' selects the first row. Create, edit and delete go through modal dialogs or the app layer; on
' success the list is reloaded and any open company or group detail form is asked to refresh its
' own list.
#Region "Imports"
Imports System.Drawing.Drawing2D
Imports ReflexClient.AppLayer
Imports ReflexClient.Common

#End Region

Partial Public Class frmDetailOpport
    Inherits System.Windows.Forms.Form

#Region "Onglet Liste de la concurrence (gri_ListeOpportConc)"
    ''' <summary>
    ''' Builds one DataGridTableStyle with five custom text columns, each wired to
    ''' Opport_conc_Formatter_Cellules through CellFormat. These are the handlers that
    ''' Opport_conc_Deconnecter_Evenements later detaches by walking TableStyles.Item(0).
    ''' </summary>
    Private Sub Opport_conc_Init_Grille()

        Dim l_TableStyle As DataGridTableStyle
        Dim l_ColStyle() As CalreVo.Controls.VSDataGridTextBoxColumn ' Re-Dim car index varie de 0 à nbr de colonnes
        Dim iColumn As Integer

        ' Création style de table
        l_TableStyle = New DataGridTableStyle

        ' ReDim l_ColStyle(5) yields indices 0 to 5; slot 0 stays Nothing and only 1 to 5 are
        ' filled and added to the style.
        ReDim l_ColStyle(5)

        For iColumn = 1 To 5
            l_ColStyle(iColumn) = New CalreVo.Controls.VSDataGridTextBoxColumn(iColumn)
            AddHandler l_ColStyle(iColumn).CellFormat, AddressOf Opport_conc_Formatter_Cellules
        Next iColumn

        ' New String(-1) {} is a zero-length array, meaning the localized text has no %1
        ' placeholders to substitute; the third argument is the fallback text for key _#0171.
        lbl_ts_Concurrent_Titre.Text = _oLocal.GetText(Asy.IdRes, "_#0171", "Liste de la concurrence", New String(-1) {})


        ' The style is added before its columns and properties are set; this works because the
        ' grid holds a reference to the same object, so the later assignments still take effect.
        gri_ListeOpportConc.TableStyles.Add(l_TableStyle)

        With l_TableStyle
            .GridColumnStyles.AddRange(New CalreVo.Controls.VSDataGridTextBoxColumn() {l_ColStyle(1), _
                                                                                        l_ColStyle(2), _
                                                                                        l_ColStyle(3), _
                                                                                        l_ColStyle(4), _
                                                                                        l_ColStyle(5)})
            .GridLineStyle = DataGridLineStyle.None
            .HeaderForeColor = System.Drawing.SystemColors.ControlText
            ' The grid uses this style only when MappingName matches the bound table, which
            ' Opport_conc_Init_Liste and Opport_conc_Charger_Liste set to
            ' ds_ListeOpportConc.crmd_opport_conc.
            .MappingName = "crmd_Opport_conc"
            ' Cells cannot be edited in place; every change goes through frmDialogOpportConc and a
            ' reload of the list.
            .ReadOnly = True
            .RowHeadersVisible = False
            ' Clicking a header re-sorts the view, replacing the lib_societe order applied by
            ' Opport_conc_Filtrer_Liste until the next reload.
            .AllowSorting = True
        End With

        With l_ColStyle(1)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0172", "Concurrent", New String(-1) {})
            .MappingName = "lib_societe"
            .Width = 120
        End With

        With l_ColStyle(2)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0129", "Objet", New String(-1) {})
            .MappingName = "objet_conc"
            .Width = 120
        End With

        With l_ColStyle(3)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0173", "Niveau", New String(-1) {})
            .MappingName = "lib_niv_concur"
            .Width = 80
        End With

        With l_ColStyle(4)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0174", "Montant estimé", New String(-1) {})
            .MappingName = "montant_eval"
            ' Shows the estimated amount as a decimal with thousands separators, right-aligned
            ' through StringAlignment.Far, followed by the currency symbol from the server
            ' preferences.
            .ColumnType = CalreVo.Controls.eTextBoxColumnType.[Decimal]
            .ThousandsVisible = True
            .ZeroValue = CalreVo.Controls.eTextBoxZero.ZeroYesHide
            .TextAlignment = StringAlignment.Far
            .RightUnit = g_AppLayer.Pref_Serveur.Symb_Devise
            .Width = 90
        End With

        With l_ColStyle(5)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0158", "Commentaire", New String(-1) {})
            .MappingName = "memo_conc"
            .Width = 220
        End With

    End Sub

    ''' <summary>
    ''' Empties the dataset and binds a new empty view, using the same binding steps as
    ''' Opport_conc_Charger_Liste but without loading anything.
    ''' </summary>
    Public Sub Opport_conc_Init_Liste()

        ' DataSet.Clear removes the rows of every table in ds_ListeOpportConc, not just the
        ' competitor table.
        ds_ListeOpportConc.Clear()

        ' A new view is created each time, so any filter or sort left on the previous one is
        ' dropped and is then reapplied by Opport_conc_Filtrer_Liste.
        dv_ListeOpportConc = New DataView()
        dv_ListeOpportConc.Table = ds_ListeOpportConc.crmd_opport_conc()
        gri_ListeOpportConc.DataSource = dv_ListeOpportConc
        ' DataMember is empty because the source is the DataView itself rather than a DataSet that
        ' would need a table name.
        gri_ListeOpportConc.DataMember = ""

        Opport_conc_Filtrer_Liste()

    End Sub

    ''' <summary>
    ''' Loads the competitors of the current opportunity and rebinds the grid; row_DetailOpport must
    ''' already be set, because its id_opport is dereferenced here.
    ''' </summary>
    Public Sub Opport_conc_Charger_Liste()

        _App_OpportConc.Fill_Liste_Opport_Conc(Me.ds_ListeOpportConc, Me.row_DetailOpport.id_opport)

        dv_ListeOpportConc = New DataView()
        dv_ListeOpportConc.Table = ds_ListeOpportConc.crmd_opport_conc()
        gri_ListeOpportConc.DataSource = dv_ListeOpportConc
        gri_ListeOpportConc.DataMember = ""

        Opport_conc_Filtrer_Liste()

    End Sub

    ''' <summary>
    ''' Resets the view to no filter and company-name order, then selects the first row. For
    ''' example, with the rows Beta, Alpha and Gamma, row 0 becomes Alpha. The Count guard means an
    ''' empty list is left with no selection, and the status bar is refreshed in both cases.
    ''' </summary>
    Private Sub Opport_conc_Filtrer_Liste()
        dv_ListeOpportConc.RowFilter = ""
        dv_ListeOpportConc.Sort = "lib_societe"
        If dv_ListeOpportConc.Count > 0 Then gri_ListeOpportConc.Select(0)
        Formulaire_Rafraichir_Bar_Statut()
    End Sub

    ''' <summary>
    ''' Detaches the CellFormat handlers from the columns of the first table style only. The empty
    ''' Catch swallows any error so that teardown carries on.
    ''' </summary>
    Private Sub Opport_conc_Deconnecter_Evenements()
        Dim lColStyle As DataGridColumnStyle

        Try
            If gri_ListeOpportConc.TableStyles.Count > 0 Then
                For Each lColStyle In gri_ListeOpportConc.TableStyles.Item(0).GridColumnStyles
                    ' The type test skips column styles of other classes, since only
                    ' VSDataGridTextBoxColumn exposes CellFormat.
                    If TypeOf (lColStyle) Is CalreVo.Controls.VSDataGridTextBoxColumn Then
                        RemoveHandler CType(lColStyle, CalreVo.Controls.VSDataGridTextBoxColumn).CellFormat, AddressOf Opport_conc_Formatter_Cellules

                    End If
                Next
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Passes every cell-format event to the grid's SetRowBrushes, so row coloring is decided by
    ''' the grid and not by this form.
    ''' </summary>
    Private Sub Opport_conc_Formatter_Cellules(ByVal sender As Object, ByVal e As CalreVo.Controls.VSFormatCellEventArgs)
        gri_ListeOpportConc.SetRowBrushes(e)
    End Sub


    Private Sub gri_ListeOpportconc_DoubleClick(ByVal sender As System.Object, ByVal e As CalreVo.Controls.VSCellPositionEventArgs) Handles gri_ListeOpportConc.DoubleClick
        Opport_conc_Modifier()
    End Sub

    ''' <summary>
    ''' A double-click on empty grid space creates an entry only when the New menu item is enabled,
    ''' which uses the menu state as the permission check.
    ''' </summary>
    Private Sub gri_ListeOpportConc_BackgroundDoubleClick() Handles gri_ListeOpportConc.BackgroundDoubleClick
        If mnu_NouveauConcurrent.Enabled = True Then
            Opport_conc_Nouveau()
        End If
    End Sub

    ''' <summary>
    ''' Shows the clicked cell's value as a tooltip. DBNull cells are skipped because converting
    ''' DBNull to the string that SetToolTip expects would throw.
    ''' </summary>
    Private Sub gri_ListeOpportconc_LeftClick(ByVal sender As System.Object, ByVal e As CalreVo.Controls.VSCellPositionEventArgs) Handles gri_ListeOpportConc.LeftClick
        If Not IsDBNull(gri_ListeOpportConc.Item(e.Row, e.Column)) Then
            _ToolTip.SetToolTip(gri_ListeOpportConc, gri_ListeOpportConc.Item(e.Row, e.Column))
        End If
    End Sub

    ''' <summary>
    ''' The Delete key deletes the selected entry only when the Delete menu item is enabled, the
    ''' same check as the menu itself.
    ''' </summary>
    Private Sub gri_ListeOpportconc_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles gri_ListeOpportConc.KeyDown
        If e.KeyCode = Windows.Forms.Keys.Delete Then
            If mnu_SupprimerConcurrent.Enabled = True Then
                Opport_conc_Supprimer()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the competitor dialog in creation mode. On OK the list is reloaded and any open
    ''' company and group detail forms are refreshed. On OK or Ignore the dialog's zoom request is
    ''' followed. The dialog is disposed on every path, including when configuration fails.
    ''' </summary>
    Public Sub Opport_conc_Nouveau()

        Dim l_Return As DialogResult
        Dim local_frmSaisieOpportConc As frmDialogOpportConc
        Dim l_Row_Societe As dsSociete1.crmd_societeRow

        local_frmSaisieOpportConc = New frmDialogOpportConc

        local_frmSaisieOpportConc._Id_Opport = row_DetailOpport.id_opport
        ' An id of 0 together with eModeSaisie.Creation tells the dialog there is no existing
        ' record to load.
        local_frmSaisieOpportConc._Id_Opport_conc = 0
        ' The dialog receives this form's contact and company datasets rather than loading its
        ' own.
        local_frmSaisieOpportConc.ds_ListeContact = ds_ListeContact
        local_frmSaisieOpportConc.ds_ListeSociete = ds_ListeSociete
        local_frmSaisieOpportConc.StartPosition = FormStartPosition.CenterParent

        ' The dialog is shown only if Formulaire_Configurer returns True; otherwise it is disposed
        ' without ever being displayed.
        If local_frmSaisieOpportConc.Formulaire_Configurer(_oBag, eModeSaisie.Creation) = True Then
            l_Return = local_frmSaisieOpportConc.ShowDialog()

            If l_Return = DialogResult.OK Then
                Opport_conc_Charger_Liste()

                ' The company form is refreshed for this opportunity's company. BringToFront
                ' afterwards puts this form back on top, since the refresh may have raised the
                ' other window.
                If Not frmDetailSociete.DefInstance Is Nothing Then
                    frmDetailSociete.DefInstance.Opport_Conc_Externe_Rafraichir_Liste(row_DetailOpport.id_societe)
                    Me.BringToFront()
                End If

                If Not frmDetailGroupe.DefInstance Is Nothing Then
                    ' The group id comes from the company row in the local ds_ListeSociete. If
                    ' that company is not in the dataset, 0 is passed instead.
                    l_Row_Societe = ds_ListeSociete.crmd_societe.FindByid_societe(row_DetailOpport.id_societe)
                    If Not l_Row_Societe Is Nothing Then
                        frmDetailGroupe.DefInstance.Opport_Conc_Externe_Rafraichir_Liste(l_Row_Societe.id_groupe)
                    Else
                        frmDetailGroupe.DefInstance.Opport_Conc_Externe_Rafraichir_Liste(0)
                    End If
                    Me.BringToFront()
                End If
            End If
            ' Zoom requests are handled after both OK and Ignore, so a zoom can happen without a
            ' reload. When both ids are above 0, only the company form opens, because the company
            ' test comes first.
            If l_Return = DialogResult.OK Or l_Return = DialogResult.Ignore Then
                If local_frmSaisieOpportConc._Id_Societe_Zoom > 0 Then
                    Formulaire_Zoom_Societe(local_frmSaisieOpportConc._Id_Societe_Zoom)
                ElseIf local_frmSaisieOpportConc._Id_Contact_Zoom > 0 Then
                    Formulaire_Zoom_Contact(local_frmSaisieOpportConc._Id_Contact_Zoom)
                End If
            End If

        End If

        ' A form shown with ShowDialog is not disposed when it closes, so it is released
        ' explicitly here.
        local_frmSaisieOpportConc.Dispose()
        local_frmSaisieOpportConc = Nothing

    End Sub

    ''' <summary>
    ''' Edits the selected competitor. CurrentRowIndex is -1 when nothing is selected, and the
    ''' method then does nothing. After OK only this list is reloaded; the company and group forms
    ''' are not refreshed.
    ''' </summary>
    Public Sub Opport_conc_Modifier()

        Dim l_Return As DialogResult
        Dim local_frmSaisieOpportConc As New frmDialogOpportConc
        Dim local_rowOpportConc As dsOpportConc1.crmd_opport_concRow

        If gri_ListeOpportConc.CurrentRowIndex <> -1 Then
            ' CurrentRowIndex is a position in the sorted DataView that the grid is bound to, so
            ' dv.Item(index).Row returns the typed row actually displayed at that position.
            local_rowOpportConc = CType(dv_ListeOpportConc.Item(gri_ListeOpportConc.CurrentRowIndex).Row(), dsOpportConc1.crmd_opport_concRow)

            With local_frmSaisieOpportConc
                ._Id_Opport = Me.row_DetailOpport.id_opport
                ._Id_Opport_conc = local_rowOpportConc.id_opport_conc
                .ds_ListeContact = ds_ListeContact
                .ds_ListeSociete = ds_ListeSociete
                .StartPosition = FormStartPosition.CenterParent

                If .Formulaire_Configurer(_oBag, eModeSaisie.Modification) = True Then
                    l_Return = .ShowDialog()

                    If l_Return = DialogResult.OK Then
                        Opport_conc_Charger_Liste()

                    End If

                    If l_Return = DialogResult.OK Or l_Return = DialogResult.Ignore Then
                        If ._Id_Societe_Zoom > 0 Then
                            Formulaire_Zoom_Societe(._Id_Societe_Zoom)
                        ElseIf ._Id_Contact_Zoom > 0 Then
                            Formulaire_Zoom_Contact(._Id_Contact_Zoom)
                        End If
                    End If

                End If
            End With
            local_frmSaisieOpportConc.Dispose()
            local_frmSaisieOpportConc = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Deletes the selected competitor after a Yes/No confirmation. On success it reloads the list
    ''' and refreshes the company and group forms; on failure it shows the app layer's ErrorMsg.
    ''' </summary>
    Public Sub Opport_conc_Supprimer()

        Dim p_msg As String
        Dim p_titre As String
        Dim local_rowOpportConc As dsOpportConc1.crmd_opport_concRow
        Dim p_Row_Soc As dsSociete1.crmd_societeRow

        If gri_ListeOpportConc.CurrentRowIndex = -1 Then Exit Sub

        local_rowOpportConc = CType(dv_ListeOpportConc.Item(gri_ListeOpportConc.CurrentRowIndex).Row(), dsOpportConc1.crmd_opport_concRow)
        ' The company row is looked up before the deletion, so that its id_groupe can be passed to
        ' the group form afterwards.
        p_Row_Soc = ds_ListeSociete.crmd_societe.FindByid_societe(row_DetailOpport.id_societe)

        p_titre = _oLocal.GetText(Asy.IdRes, "_#0175", "Suppression d'une concurrence", New String(-1) {})
        ' The %1 in the localized text is replaced by the competitor's company name from the
        ' string array, and the confirmation question is joined on a new line with vbCrLf.
        p_msg = _oLocal.GetText(Asy.IdRes, "_#0176", "%1 va être supprimé de la liste de la concurrence.", New String() {local_rowOpportConc.lib_societe}) & vbCrLf & _oLocal.GetText(Asy.IdRes, "_#0044", "Confirmez-vous ?", New String(-1) {})


        ' Only an explicit No stops the deletion; any other result continues to the Remove call.
        If _WinBox.AffMsg_Question_YesNo(p_msg, p_titre, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.No Then Exit Sub

        If _App_OpportConc.Remove_opport_conc(local_rowOpportConc.id_opport_conc, row_DetailOpport.id_opport) Then

            Opport_conc_Charger_Liste()

            If Not frmDetailSociete.DefInstance Is Nothing Then
                ' Here -1 is passed rather than the company id used after a creation, and the
                ' group form also receives -1 when the company row was not found.
                frmDetailSociete.DefInstance.Opport_Conc_Externe_Rafraichir_Liste(-1)
                Me.BringToFront()
            End If

            If Not frmDetailGroupe.DefInstance Is Nothing Then
                If Not p_Row_Soc Is Nothing Then
                    frmDetailGroupe.DefInstance.Opport_Conc_Externe_Rafraichir_Liste(p_Row_Soc.id_groupe)
                Else
                    frmDetailGroupe.DefInstance.Opport_Conc_Externe_Rafraichir_Liste(-1)
                End If
                Me.BringToFront()

            End If
        Else
            p_titre = _oLocal.GetText(Asy.IdRes, "_#0175", "Suppression d'une concurrence", New String(-1) {})
            p_msg = _oLocal.GetText(Asy.IdRes, "_#0051", "Suppression impossible", New String(-1) {}) & " : " & _App_OpportConc.ErrorMsg
            _WinBox.AffMsg_Erreur(p_msg, p_titre)
        End If

    End Sub

    ''' <summary>
    ''' The toolbar buttons call the same routines as the grid gestures, but without checking
    ''' whether the menu item is enabled.
    ''' </summary>
    Private Sub btn_ts_Concurrent_Nouveau_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Concurrent_Nouveau.Click
        Opport_conc_Nouveau()
    End Sub

    Private Sub btn_ts_Concurrent_Modifier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Concurrent_Modifier.Click
        Opport_conc_Modifier()
    End Sub

    Private Sub btn_ts_Concurrent_Supprimer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Concurrent_Supprimer.Click
        Opport_conc_Supprimer()
    End Sub

#End Region

#Region "Onglet Liste des partenariats (gri_ListeOpportPart)"
    ''' <summary>
    ''' Mirrors Opport_conc_Init_Grille for partnerships, with three columns mapped to
    ''' crmd_Opport_part and CellFormat wired to Opport_part_Formatter_Cellules.
    ''' Opport_part_Deconnecter_Evenements removes those handlers.
    ''' </summary>
    Private Sub Opport_part_Init_Grille()

        Dim l_TableStyle As DataGridTableStyle
        Dim l_ColStyle() As CalreVo.Controls.VSDataGridTextBoxColumn
        Dim iColumn As Integer

        ' Création style de table
        l_TableStyle = New DataGridTableStyle

        ' Indices 1 to 3 are used and slot 0 stays Nothing, the same layout as the competitor
        ' grid.
        ReDim l_ColStyle(3)

        For iColumn = 1 To 3
            l_ColStyle(iColumn) = New CalreVo.Controls.VSDataGridTextBoxColumn(iColumn)
            AddHandler l_ColStyle(iColumn).CellFormat, AddressOf Opport_part_Formatter_Cellules
        Next iColumn


        lbl_ts_Partenaire_Titre.Text = _oLocal.GetText(Asy.IdRes, "_#0177", "Liste des partenariats", New String(-1) {})

        gri_ListeOpportPart.TableStyles.Add(l_TableStyle)

        With l_TableStyle
            .GridColumnStyles.AddRange(New CalreVo.Controls.VSDataGridTextBoxColumn() {l_ColStyle(1), _
                                                                                        l_ColStyle(2), _
                                                                                        l_ColStyle(3)})
            .GridLineStyle = DataGridLineStyle.None
            .HeaderForeColor = System.Drawing.SystemColors.ControlText
            ' Must match the table bound in Opport_part_Init_Liste and Opport_part_Charger_Liste,
            ' ds_ListeOpportPart.crmd_opport_part, or the grid falls back to its default layout.
            .MappingName = "crmd_Opport_part"
            .ReadOnly = True
            .RowHeadersVisible = False
            .AllowSorting = True
        End With

        With l_ColStyle(1)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0178", "Partenaire", New String(-1) {})
            .MappingName = "lib_societe"
            .Width = 120
        End With

        With l_ColStyle(2)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0129", "Objet", New String(-1) {})
            .MappingName = "objet_part"
            .Width = 120
        End With

        With l_ColStyle(3)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0158", "Commentaire", New String(-1) {})
            .MappingName = "memo_part"
            .Width = 350
        End With

    End Sub

    ''' <summary>
    ''' Clears the partnership dataset and binds an empty view, then applies the standard sort and
    ''' selection.
    ''' </summary>
    Public Sub Opport_part_Init_Liste()

        ds_ListeOpportPart.Clear()

        dv_ListeOpportPart = New DataView()
        dv_ListeOpportPart.Table = ds_ListeOpportPart.crmd_opport_part()
        gri_ListeOpportPart.DataSource = dv_ListeOpportPart
        gri_ListeOpportPart.DataMember = ""

        Opport_part_Filtrer_Liste()

    End Sub

    ''' <summary>
    ''' Loads the partnerships for row_DetailOpport.id_opport from the app layer and rebinds the
    ''' grid through a new DataView.
    ''' </summary>
    Public Sub Opport_part_Charger_Liste()

        _App_Opportpart.Fill_Liste_Opport_Part(Me.ds_ListeOpportPart, row_DetailOpport.id_opport)
        dv_ListeOpportPart = New DataView()
        dv_ListeOpportPart.Table = ds_ListeOpportPart.crmd_opport_part()
        gri_ListeOpportPart.DataSource = dv_ListeOpportPart
        gri_ListeOpportPart.DataMember = ""

        Opport_part_Filtrer_Liste()

    End Sub

    ''' <summary>
    ''' Clears the filter, sorts by company name and selects row 0 only when at least one row
    ''' exists, then refreshes the status bar.
    ''' </summary>
    Private Sub Opport_part_Filtrer_Liste()
        dv_ListeOpportPart.RowFilter = ""
        dv_ListeOpportPart.Sort = "lib_societe"
        If dv_ListeOpportPart.Count > 0 Then gri_ListeOpportPart.Select(0)
        Formulaire_Rafraichir_Bar_Statut()
    End Sub

    ''' <summary>
    ''' Detaches the partnership CellFormat handlers from the first table style. Any error is
    ''' swallowed so that form teardown continues.
    ''' </summary>
    Private Sub Opport_part_Deconnecter_Evenements()
        Dim lColStyle As DataGridColumnStyle

        Try
            If gri_ListeOpportPart.TableStyles.Count > 0 Then
                For Each lColStyle In gri_ListeOpportPart.TableStyles.Item(0).GridColumnStyles
                    If TypeOf (lColStyle) Is CalreVo.Controls.VSDataGridTextBoxColumn Then
                        RemoveHandler CType(lColStyle, CalreVo.Controls.VSDataGridTextBoxColumn).CellFormat, AddressOf Opport_part_Formatter_Cellules
                    End If
                Next
            End If
        Catch
        End Try
    End Sub

    Private Sub Opport_part_Formatter_Cellules(ByVal sender As Object, ByVal e As CalreVo.Controls.VSFormatCellEventArgs)
        gri_ListeOpportPart.SetRowBrushes(e)
    End Sub

    Private Sub gri_ListeOpportpart_DoubleClick(ByVal sender As System.Object, ByVal e As CalreVo.Controls.VSCellPositionEventArgs) Handles gri_ListeOpportPart.DoubleClick
        Opport_part_Modifier()
    End Sub

    ''' <summary>
    ''' Creates a partnership on a background double-click only while the matching menu item is
    ''' enabled.
    ''' </summary>
    Private Sub gri_ListeOpportpart_BackgroundDoubleClick() Handles gri_ListeOpportPart.BackgroundDoubleClick
        If mnu_NouveauPartenaire.Enabled = True Then
            Opport_part_Nouveau()
        End If
    End Sub

    ''' <summary>
    ''' Shows the clicked cell's value as a tooltip, skipping DBNull values, which cannot be
    ''' converted to text.
    ''' </summary>
    Private Sub gri_ListeOpportpart_LeftClick(ByVal sender As System.Object, ByVal e As CalreVo.Controls.VSCellPositionEventArgs) Handles gri_ListeOpportPart.LeftClick
        If Not IsDBNull(gri_ListeOpportPart.Item(e.Row, e.Column)) Then
            _ToolTip.SetToolTip(gri_ListeOpportPart, gri_ListeOpportPart.Item(e.Row, e.Column))
        End If
    End Sub

    Private Sub gri_ListeOpportpart_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles gri_ListeOpportPart.KeyDown
        If e.KeyCode = Windows.Forms.Keys.Delete Then
            If mnu_SupprimerPartenaire.Enabled = True Then
                Opport_part_Supprimer()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same flow as Opport_conc_Nouveau, using frmDialogOpportPart: the dialog runs in creation
    ''' mode with id 0, OK triggers a reload and external refreshes, and OK or Ignore triggers any
    ''' requested zoom.
    ''' </summary>
    Public Sub Opport_part_Nouveau()

        Dim l_Return As DialogResult
        Dim local_frmSaisieOpportpart As frmDialogOpportPart
        Dim l_Row_Societe As dsSociete1.crmd_societeRow

        local_frmSaisieOpportpart = New frmDialogOpportPart

        local_frmSaisieOpportpart._Id_Opport = row_DetailOpport.id_opport
        local_frmSaisieOpportpart._Id_Opport_Part = 0

        local_frmSaisieOpportpart.ds_ListeContact = ds_ListeContact
        local_frmSaisieOpportpart.ds_ListeSociete = ds_ListeSociete
        local_frmSaisieOpportpart.StartPosition = FormStartPosition.CenterParent

        If local_frmSaisieOpportpart.Formulaire_Configurer(_oBag, eModeSaisie.Creation) = True Then
            l_Return = local_frmSaisieOpportpart.ShowDialog()

            If l_Return = DialogResult.OK Then
                Opport_part_Charger_Liste()

                If Not frmDetailSociete.DefInstance Is Nothing Then
                    frmDetailSociete.DefInstance.Opport_Part_Externe_Rafraichir_Liste(row_DetailOpport.id_societe)
                    Me.BringToFront()
                End If

                If Not frmDetailGroupe.DefInstance Is Nothing Then
                    ' If the opportunity's company is missing from ds_ListeSociete, group 0 is
                    ' passed to the group form.
                    l_Row_Societe = ds_ListeSociete.crmd_societe.FindByid_societe(row_DetailOpport.id_societe)
                    If Not l_Row_Societe Is Nothing Then
                        frmDetailGroupe.DefInstance.Opport_Part_Externe_Rafraichir_Liste(l_Row_Societe.id_groupe)
                    Else
                        frmDetailGroupe.DefInstance.Opport_Part_Externe_Rafraichir_Liste(0)
                    End If
                    Me.BringToFront()
                End If
            End If

            If l_Return = DialogResult.OK Or l_Return = DialogResult.Ignore Then
                If local_frmSaisieOpportpart._Id_Societe_Zoom > 0 Then
                    Formulaire_Zoom_Societe(local_frmSaisieOpportpart._Id_Societe_Zoom)
                ElseIf local_frmSaisieOpportpart._Id_Contact_Zoom > 0 Then
                    Formulaire_Zoom_Contact(local_frmSaisieOpportpart._Id_Contact_Zoom)
                End If
            End If
        End If

        local_frmSaisieOpportpart.Dispose()
        local_frmSaisieOpportpart = Nothing

    End Sub

    ''' <summary>
    ''' Edits the selected partnership through frmDialogOpportPart in modification mode. Only this
    ''' list is reloaded after OK, and zoom requests follow OK or Ignore.
    ''' </summary>
    Public Sub Opport_part_Modifier()

        Dim l_Return As DialogResult
        Dim local_frmSaisieOpportpart As New frmDialogOpportPart
        Dim local_rowOpportpart As dsOpportPart1.crmd_opport_partRow

        If gri_ListeOpportPart.CurrentRowIndex <> -1 Then
            ' The grid position maps to the sorted DataView, so the typed row fetched is the one
            ' the user sees selected.
            local_rowOpportpart = CType(dv_ListeOpportPart.Item(gri_ListeOpportPart.CurrentRowIndex).Row(), dsOpportPart1.crmd_opport_partRow)
            With local_frmSaisieOpportpart
                ._Id_Opport = Me.row_DetailOpport.id_opport
                ._Id_Opport_Part = local_rowOpportpart.id_opport_part

                .ds_ListeContact = ds_ListeContact
                .ds_ListeSociete = ds_ListeSociete
                .StartPosition = FormStartPosition.CenterParent

                If .Formulaire_Configurer(_oBag, eModeSaisie.Modification) = True Then
                    l_Return = .ShowDialog()

                    If l_Return = DialogResult.OK Then
                        Opport_part_Charger_Liste()
                    End If
                    If l_Return = DialogResult.OK Or l_Return = DialogResult.Ignore Then
                        If ._Id_Societe_Zoom > 0 Then
                            Formulaire_Zoom_Societe(._Id_Societe_Zoom)
                        ElseIf ._Id_Contact_Zoom > 0 Then
                            Formulaire_Zoom_Contact(._Id_Contact_Zoom)
                        End If
                    End If

                End If
            End With
            local_frmSaisieOpportpart.Dispose()
            local_frmSaisieOpportpart = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Opens the company detail form on one company. The plug call prepares the shared instance,
    ''' the navigation list is reset and given only this id, and the form is shown only if
    ''' configuration in modification mode succeeds.
    ''' </summary>
    Private Sub Formulaire_Zoom_Societe(ByVal p_Id_Societe As Integer)

        Dim p_frm As frmDetailSociete
        Societe_plug_formulaire_detail()
        p_frm = frmDetailSociete.DefInstance

        p_frm._oNavigation.Reset(0)
        p_frm._oNavigation.Add(p_Id_Societe)
        If p_frm.Formulaire_Configurer(eModeSaisie.Modification, eSchemaTypeRelation.Liens, False) Then
            Societe_show_formulaire_detail()

        End If

    End Sub

    ''' <summary>
    ''' Same pattern as Formulaire_Zoom_Societe, applied to the contact detail form.
    ''' </summary>
    Private Sub Formulaire_Zoom_Contact(ByVal p_Id_contact As Integer)
        Dim p_frm As frmDetailContact

        Contact_plug_formulaire_detail()
        p_frm = frmDetailContact.DefInstance

        p_frm._oNavigation.Reset(0)
        p_frm._oNavigation.Add(p_Id_contact)
        If p_frm.Formulaire_Configurer(eModeSaisie.Modification, False) Then
            Contact_show_formulaire_detail()
        End If

    End Sub

    ''' <summary>
    ''' Deletes the selected partnership after confirmation. Unlike the competitor version, the
    ''' group form always receives -1 and no company row is looked up.
    ''' </summary>
    Public Sub Opport_part_Supprimer()

        Dim p_msg As String
        Dim p_titre As String
        Dim local_rowOpportPart As dsOpportPart1.crmd_opport_partRow

        If gri_ListeOpportPart.CurrentRowIndex = -1 Then Exit Sub

        local_rowOpportPart = CType(dv_ListeOpportPart.Item(gri_ListeOpportPart.CurrentRowIndex).Row(), dsOpportPart1.crmd_opport_partRow)
        p_titre = _oLocal.GetText(Asy.IdRes, "_#0179", "Suppression d'un partenariat", New String(-1) {})
        ' %1 is filled with the partner's company name, and the confirmation question is appended
        ' after a line break.
        p_msg = _oLocal.GetText(Asy.IdRes, "_#0180", "%1 va être supprimé de la liste des partenariats.", New String() {local_rowOpportPart.lib_societe}) & vbCrLf & _oLocal.GetText(Asy.IdRes, "_#0044", "Confirmez-vous ?", New String(-1) {})

        If _WinBox.AffMsg_Question_YesNo(p_msg, p_titre, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.No Then Exit Sub

        ' The app layer returns False on failure, and its ErrorMsg is then appended to the
        ' localized error message.
        If _App_Opportpart.Remove_Opport_Part(local_rowOpportPart.id_opport_part, row_DetailOpport.id_opport) Then

            Opport_part_Charger_Liste()

            If Not frmDetailSociete.DefInstance Is Nothing Then
                frmDetailSociete.DefInstance.Opport_Part_Externe_Rafraichir_Liste(-1)
                Me.BringToFront()
            End If

            If Not frmDetailGroupe.DefInstance Is Nothing Then
                frmDetailGroupe.DefInstance.Opport_Part_Externe_Rafraichir_Liste(-1)
                Me.BringToFront()
            End If
        Else
            p_titre = _oLocal.GetText(Asy.IdRes, "_#0179", "Suppression d'un partenariat", New String(-1) {})
            p_msg = _oLocal.GetText(Asy.IdRes, "_#0051", "Suppression impossible", New String(-1) {}) & " : " & _App_Opportpart.ErrorMsg
            _WinBox.AffMsg_Erreur(p_msg, p_titre)
        End If

    End Sub

    Private Sub btn_ts_Partenaire_Nouveau_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Partenaire_Nouveau.Click
        Opport_part_Nouveau()
    End Sub

    Private Sub btn_ts_Partenaire_Modifier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Partenaire_Modifier.Click
        Opport_part_Modifier()
    End Sub

    Private Sub btn_ts_Partenaire_Supprimer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Partenaire_Supprimer.Click
        Opport_part_Supprimer()
    End Sub

#End Region

#Region "Etablissement (pour Actions)"
    ''' <summary>
    ''' Creates the establishment detail form if no instance exists, then hands it this form's
    ''' contact and company datasets and clears its establishment and company-opportunity lists.
    ''' DefInstance is read right after, so the creation branch must leave it set.
    ''' </summary>
    Public Sub Etablis_plug_formulaire_detail()

        If frmDetailEtablis.DefInstance Is Nothing Then
            Dim p_frm As New frmDetailEtablis()
            p_frm.Formulaire_Initialiser(_oBag, _oUser, _oBaseCliente)
        End If
        With frmDetailEtablis.DefInstance
            .ds_ListeEtablis = Nothing
            .ds_ListeContact = Me.ds_ListeContact
            .ds_ListeSociete = Me.ds_ListeSociete
            .ds_ListeOpport_Soc = Nothing
        End With

    End Sub

    ''' <summary>
    ''' A minimized window is restored rather than shown again; in either case it is brought to the
    ''' front.
    ''' </summary>
    Public Sub Etablis_show_formulaire_detail()
        With frmDetailEtablis.DefInstance
            If .WindowState = FormWindowState.Minimized Then
                .WindowState = FormWindowState.Normal
            Else
                .Show()
            End If
            .BringToFront()
        End With

    End Sub

#End Region

#Region "Favoris"

    ''' <summary>
    ''' Broadcasts a favorite toggle for one opportunity through the WPF Messenger. Checked carries
    ''' p_Ajouter, so True adds the favorite and False removes it.
    ''' </summary>
    Private Sub Favoris_Basculer(ByVal p_Id_Opport As Integer, ByVal p_Ajouter As Boolean)

        Dim oMsg As New claMessengerSelection(0, -1)
        oMsg.Id_Table = eSchemaTable.crmv_Opport
        oMsg.Checked = p_Ajouter
        oMsg.ItemList.Add(p_Id_Opport, "", False)
        CalreVo.Wpf.Messenger.Default.Send(oMsg, eMessengerContext.BasculerFavoris)

    End Sub

    ''' <summary>
    ''' Records the consultation date in the app layer first, then broadcasts the opportunity on the
    ''' recents channel with Checked set to True.
    ''' </summary>
    Private Sub Recents_Basculer()
        _App_Opport.Update_Date_consultation(row_DetailOpport.id_opport)
        Dim oMsg As New claMessengerSelection(0, -1)
        oMsg.Id_Table = eSchemaTable.crmv_Opport
        oMsg.Checked = True
        oMsg.ItemList.Add(Me.row_DetailOpport.id_opport, "", False)
        CalreVo.Wpf.Messenger.Default.Send(oMsg, eMessengerContext.BasculerRecents)


    End Sub

#End Region

#Region "Double-Clic Champ LibSociete"

    ''' <summary>
    ''' Opens the detail form of the opportunity's own company. It does nothing until the form has
    ''' finished loading, or when id_societe is 0 or negative, meaning no company is linked.
    ''' </summary>
    Private Sub txt_lib_societe_LeftButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Lib_Societe.LeftButtonClick
        ' Zoom vers la société

        Dim p_frmDetailSociete As frmDetailSociete

        If Me._FormulaireCharge = False Then Exit Sub
        If row_DetailOpport.id_societe <= 0 Then Exit Sub

        Societe_plug_formulaire_detail()

        p_frmDetailSociete = frmDetailSociete.DefInstance

        p_frmDetailSociete._oNavigation.Reset(0)
        p_frmDetailSociete._oNavigation.Add(row_DetailOpport.id_societe)
        If p_frmDetailSociete.Formulaire_Configurer(eModeSaisie.Modification, eSchemaTypeRelation.Liens, False) Then
            Societe_show_formulaire_detail()

        End If

    End Sub

    ''' <summary>
    ''' Lets the user pick a company. If the choice differs from the current one, the establishment
    ''' and contact are reset to 0 and their labels refreshed, because they belonged to the previous
    ''' company. The group label is then taken from the new company's element.
    ''' </summary>
    Private Sub txt_Lib_Societe_RightButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Lib_Societe.RightButtonClick

        Dim l_frmPickerSociete As frmPickerSociete
        Dim l_Return As DialogResult

        If Me._FormulaireCharge = False Then Exit Sub

        l_frmPickerSociete = New frmPickerSociete
        l_frmPickerSociete.ds_ListeSociete = Me.ds_ListeSociete
        l_frmPickerSociete.StartPosition = FormStartPosition.CenterParent
        l_frmPickerSociete.Formulaire_Configurer()

        l_Return = l_frmPickerSociete.ShowDialog()

        If l_Return = DialogResult.OK Then

            ' For example, if the current company is 12 and the user picks 15, the establishment
            ' and contact are cleared. Picking 12 again keeps them.
            If Me.row_DetailOpport.id_societe <> l_frmPickerSociete._Id_Choisi Then
                row_DetailOpport.id_etablissement = 0
                ' The label for id 0 is fetched from the app layer rather than simply blanked, so
                ' the box shows whatever text the app layer gives for no establishment.
                txt_Lib_Etablis.BoxText = _App_Etablis.Get_Lib_Etablis(row_DetailOpport.id_etablissement)
                row_DetailOpport.id_contact = 0
                txt_Lib_Contact.BoxText = _App_Contact.Get_Nom_Prenom_Contact(ds_ListeContact, row_DetailOpport.id_contact)
            End If

            row_DetailOpport.id_societe = l_frmPickerSociete._Id_Choisi
            txt_Lib_Societe.BoxText = l_frmPickerSociete._Lib_Choisi
            ' _ElementSociete is refreshed for the new company so that its group label, and any
            ' later use of it, match the chosen id.
            Me._ElementSociete = _App_Societe.Get_Element_Societe(row_DetailOpport.id_societe)

            txt_Lib_Groupe.BoxText = Me._ElementSociete.Lib_groupe
            Formulaire_Verrouiller_Picker()

            Me.Select(True, True)

        End If
        ' The picker is disposed whether or not the user confirmed a choice.
        l_frmPickerSociete.Dispose()
        l_frmPickerSociete = Nothing
    End Sub

#End Region

End Class
