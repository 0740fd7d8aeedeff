' Handles three side panels of the opportunity detail form: the sales-step grid, the contacts grid
' and the appointments grid. For steps, a selected row is made current by first creating or
' activating it through frmDialogOpportEtape if needed. The switch is then saved, and the current
' step, the step list and the opportunity lists are reloaded. Contact actions go through the
' single shared frmDetailContact.DefInstance, which receives this form's datasets and a navigation
' list of contact ids before it is configured and shown. All panels rely on shared form state such
' as row_DetailOpport, row_EtapeCourante, dv_ListeOpportEtape, dv_ListeContact and
' ds_ListeContact.
Option Explicit On

Imports System.Windows.Forms
Imports System.Data

Imports CalreVo.Controls

Imports ReflexClient.Common
Imports ReflexClient.AppLayer
Imports ReflexClient.GlobConst
Imports ReflexClient.AlCommon

Partial Public Class frmDetailOpport

    Inherits Form

#Region " opport - Gestion des étapes de vente "

    ' ==================================================================================================
    ' opport - Gestion des étapes de vente
    ' ==================================================================================================

    Private Sub gri_Listeopportetape_DoubleClick(ByVal sender As Object, ByVal e As VSCellPositionEventArgs) Handles gri_ListeOpportEtape.DoubleClick
        ' Opport_Etape_Modifier ignores a step that has never been started (null date_deb_etape),
        ' so double-clicking such a row does nothing.
        Opport_Etape_Modifier()
    End Sub

    ''' <summary>
    ''' A DBNull cell sets no tooltip, so the tooltip from an earlier click stays in place.
    ''' </summary>
    Private Sub gri_Listeopportetape_LeftClick(ByVal sender As Object, ByVal e As VSCellPositionEventArgs) Handles gri_ListeOpportEtape.LeftClick
        ' Affichage dans un tooltip du contenu de la cellule (utile si contenu tronqué dans la cellule)
        If (Not IsDBNull(gri_ListeOpportEtape.Item(e.Row, e.Column))) _
            Then _ToolTip.SetToolTip(gri_ListeOpportEtape, CStr(gri_ListeOpportEtape.Item(e.Row, e.Column)))
    End Sub

    Private Sub gri_Listeopportetape_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles gri_ListeOpportEtape.KeyDown
        ' The Delete key follows the same permission as the menu item: when mnu_SupprimerEtape is
        ' disabled, the key is ignored.
        If (e.KeyCode = Keys.Delete) AndAlso (mnu_SupprimerEtape.Enabled) Then Opport_Etape_Supprimer()
    End Sub

    ''' <summary>
    ''' Makes the selected step the current one. A row with a null id_opport_etape is not yet
    ''' stored, so the add-mode dialog creates it. A stored row with a null start date goes through
    ''' the modification-mode dialog instead. Cancelling either dialog stops here, before anything
    ''' is saved.
    ''' </summary>
    Public Sub Opport_Etape_Designer_Courante()
        Dim strMessage As String
        Dim strCaption As String
        Dim row_ListeOpportEtape As dsOpportEtape1.crmd_opport_etapeRow
        Dim drv_ListeOpportEtape As DataRowView
        Dim intRowIndex As Integer

        ' A CurrentRowIndex of -1 means the grid has no current row.
        If gri_ListeOpportEtape.CurrentRowIndex = -1 Then Exit Sub

        ' The grid index is resolved through dv_ListeOpportEtape, so it refers to the view's
        ' sorted and filtered order, not to the order of the underlying table.
        drv_ListeOpportEtape = dv_ListeOpportEtape.Item(gri_ListeOpportEtape.CurrentRowIndex)
        row_ListeOpportEtape = CType(drv_ListeOpportEtape.Row, dsOpportEtape1.crmd_opport_etapeRow)
        ' The position is kept so the same grid row can be reselected after the step list is
        ' reloaded below.
        intRowIndex = gri_ListeOpportEtape.CurrentRowIndex

        If row_ListeOpportEtape.Isid_opport_etapeNull Then
            If Not Opport_Etape_Nouveau(row_ListeOpportEtape) Then
                Exit Sub
            End If

        ElseIf row_ListeOpportEtape.Isdate_deb_etapeNull Then
            If Not Opport_Etape_Activer(row_ListeOpportEtape) Then
                Exit Sub
            End If

        End If

        ' Sauvegarde en base de la bascule de l'étape
        If _App_Opport.Update_Etape_courante(row_DetailOpport.id_opport, row_DetailOpport.id_etape_courante, row_ListeOpportEtape.id_etape_vente) Then

            ' The displays are refreshed only when the current step is reread successfully. On
            ' failure nothing is refreshed and no message is shown here.
            If Opport_Data_Lire_Etape_courante() Then
                ' Rafraichir l'affichage de l'etape courante 
                Opport_Saisie_Charger_Etape_courante()

                ' Rafraichir la liste des étapes
                Opport_Etape_Charger_Liste()

                ' Two opportunity lists are refreshed: the WPF one for this opportunity id, then
                ' the other one.
                Opport_Rafraichir_Liste_Update_WPF(row_DetailOpport.id_opport)
                Opport_Rafraichir_Liste_Update()

                ' Clearing any multi-selection first leaves exactly the saved position selected.
                gri_ListeOpportEtape.UnSelectAllRows()
                gri_ListeOpportEtape.Select(intRowIndex)
            End If
        Else
            ' En cas de problème de sauvegarde inattendue
            strCaption = _oLocal.GetText(Asy.IdRes, "_#0166", "Désignation de l'étape courante")
            ' The application layer's ErrorMsg is appended after the localized text, giving
            ' "Désignation impossible : " followed by that message.
            strMessage = _oLocal.GetText(Asy.IdRes, "_#0167", "Désignation impossible") & " : " & Me._App_Opport.ErrorMsg
            _WinBox.AffMsg_Erreur(strMessage, strCaption)
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when Formulaire_Configurer succeeds in add mode and the user closes the
    ''' dialog with OK. Otherwise it returns False. The dialog is disposed in every path before
    ''' returning.
    ''' </summary>
    Public Function Opport_Etape_Nouveau(ByVal p_Row_ListeOpportEtape As dsOpportEtape1.crmd_opport_etapeRow) As Boolean

        Dim l_Frm As New frmDialogOpportEtape
        Dim blnReussi As Boolean = False

        With l_Frm
            ._Id_Opport = row_DetailOpport.id_opport
            ._Row_ListeOpportEtape = p_Row_ListeOpportEtape
            ' The selected scenario's display text is passed to the dialog as a string label.
            ._Lib_Scenario_vente = CStr(cbo_scenario_vente.SelectedDisplayMember)
            .StartPosition = FormStartPosition.CenterParent

            ' If configuration fails, the dialog is never shown and the result stays False.
            If .Formulaire_Configurer(_oBag, eModeSaisie.eAjout) Then
                If .ShowDialog = DialogResult.OK Then
                    blnReussi = True
                End If
            End If
            .Dispose()
        End With

        Return blnReussi

    End Function

    ''' <summary>
    ''' Same flow as Opport_Etape_Nouveau but in modification mode. Opport_Etape_Designer_Courante
    ''' uses it for a stored step that has no start date yet.
    ''' </summary>
    Public Function Opport_Etape_Activer(ByVal p_Row_ListeOpportEtape As dsOpportEtape1.crmd_opport_etapeRow) As Boolean

        Dim l_Frm As New frmDialogOpportEtape
        Dim blnReussi As Boolean = False

        With l_Frm
            ._Id_Opport = row_DetailOpport.id_opport
            ._Row_ListeOpportEtape = p_Row_ListeOpportEtape
            ._Lib_Scenario_vente = CStr(cbo_scenario_vente.SelectedDisplayMember)
            .StartPosition = FormStartPosition.CenterParent

            If .Formulaire_Configurer(_oBag, eModeSaisie.eModification) Then
                If .ShowDialog = DialogResult.OK Then
                    blnReussi = True
                End If
            End If
            .Dispose()
        End With

        Return blnReussi

    End Function

    ''' <summary>
    ''' Edits a started step through the dialog. Steps with a null start date are skipped silently.
    ''' After OK it runs the same reload sequence as Opport_Etape_Designer_Courante, but makes no
    ''' Update_Etape_courante call.
    ''' </summary>
    Public Sub Opport_Etape_Modifier()
        Dim frmOpportEtape As frmDialogOpportEtape
        Dim drv_ListeOpportEtape As DataRowView
        Dim row_ListeOpportEtape As dsOpportEtape1.crmd_opport_etapeRow
        Dim intRowIndex As Integer

        If gri_ListeOpportEtape.CurrentRowIndex <> -1 Then

            drv_ListeOpportEtape = dv_ListeOpportEtape.Item(gri_ListeOpportEtape.CurrentRowIndex)
            row_ListeOpportEtape = CType(drv_ListeOpportEtape.Row, dsOpportEtape1.crmd_opport_etapeRow)
            intRowIndex = gri_ListeOpportEtape.CurrentRowIndex

            If Not row_ListeOpportEtape.Isdate_deb_etapeNull Then

                frmOpportEtape = New frmDialogOpportEtape
                With frmOpportEtape
                    ._Id_Opport = row_DetailOpport.id_opport
                    ' This is the same row object already held in row_ListeOpportEtape, cast
                    ' again.
                    ._Row_ListeOpportEtape = CType(drv_ListeOpportEtape.Row, dsOpportEtape1.crmd_opport_etapeRow)
                    ._Lib_Scenario_vente = CStr(cbo_scenario_vente.SelectedDisplayMember)
                    .StartPosition = FormStartPosition.CenterParent

                    If .Formulaire_Configurer(_oBag, eModeSaisie.eModification) Then
                        If .ShowDialog = DialogResult.OK Then

                            If Opport_Data_Lire_Etape_courante() Then
                                ' Rafraichir l'affichage de l'etape courante 
                                Opport_Saisie_Charger_Etape_courante()

                                ' Rafraichir la liste des étapes
                                Opport_Etape_Charger_Liste()

                                Opport_Rafraichir_Liste_Update_WPF(row_DetailOpport.id_opport)
                                Opport_Rafraichir_Liste_Update()

                                gri_ListeOpportEtape.UnSelectAllRows()
                                gri_ListeOpportEtape.Select(intRowIndex)
                            Else
                                'L'opportunité a été supprimé par un autre utilisateur
                                .Dispose()
                                ' Dispose is called just before, because Exit Sub skips the
                                ' Dispose at the end of the With block.
                                Exit Sub
                            End If
                        End If
                    End If
                    ' Reached when configuration failed, the user cancelled, or the refresh
                    ' succeeded.
                    .Dispose()
                End With
            End If
        End If
    End Sub

    ''' <summary>
    ''' Removes a started step after confirmation, but refuses the current step. It loads the stored
    ''' record by id_opport_etape into a fresh dsOpportEtape0 and passes it to
    ''' Desactivate_opport_etape. On success the step list is reloaded and the same position is
    ''' reselected. Rows with a null start date are ignored.
    ''' </summary>
    Public Sub Opport_Etape_Supprimer()
        Dim row_ListeOpportEtape As dsOpportEtape1.crmd_opport_etapeRow
        Dim drv_ListeOpportEtape As DataRowView
        Dim strMessage As String
        Dim strCaption As String
        Dim intRowIndex As Integer
        ' A new dataset is created on each call, so no data from an earlier deletion is carried
        ' over.
        Dim ds_ModifOpportEtape As New dsOpportEtape0

        If gri_ListeOpportEtape.CurrentRowIndex <> -1 Then
            drv_ListeOpportEtape = dv_ListeOpportEtape.Item(gri_ListeOpportEtape.CurrentRowIndex)
            row_ListeOpportEtape = CType(drv_ListeOpportEtape.Row, dsOpportEtape1.crmd_opport_etapeRow)
            intRowIndex = gri_ListeOpportEtape.CurrentRowIndex

            If Not row_ListeOpportEtape.Isdate_deb_etapeNull Then

                ' Steps are compared by id_etape_vente with row_EtapeCourante. A match shows the
                ' error and stops before any question is asked.
                If row_ListeOpportEtape.id_etape_vente = row_EtapeCourante.id_etape_vente Then
                    strCaption = _oLocal.GetText(Asy.IdRes, "_#0168", "Suppression d'une étape de vente")
                    strMessage = _oLocal.GetText(Asy.IdRes, "_#0169", "L'étape de vente courante ne peut pas être supprimée")
                    _WinBox.AffMsg_Erreur(strMessage, strCaption)
                    Exit Sub
                End If

                strCaption = _oLocal.GetText(Asy.IdRes, "_#0168", "Suppression d'une étape de vente")

                strMessage = _oLocal.GetText(Asy.IdRes, "_#0170", "Les informations de %1 vont être effacées.", row_ListeOpportEtape.lib_etape_vente) _
                    & ControlChars.NewLine & _oLocal.GetText(Asy.IdRes, "_#0044", "Confirmez-vous ?")

                ' The test is "not No", so only an explicit No cancels the deletion.
                If _WinBox.AffMsg_Question_YesNo(strMessage, strCaption, MessageBoxIcon.Exclamation) <> DialogResult.No Then

                    ds_ModifOpportEtape.crmd_opport_etape.IdentifyColumns()

                    ' Charge un ds avec les données à supprimer (en lecture)
                    If Not _App_OpportEtape.Fill_Detail_opport_etape(ds_ModifOpportEtape, _
                                    row_ListeOpportEtape.id_opport_etape) Then
                        ' When loading fails, only the application layer message is shown, under
                        ' the deletion caption.
                        _WinBox.AffMsg_Erreur(_App_OpportEtape.ErrorMsg, strCaption)
                        Exit Sub
                    End If

                    ' The local list row is not removed directly. The list is reloaded from
                    ' Opport_Etape_Charger_Liste after the deactivation succeeds.
                    If _App_OpportEtape.Desactivate_opport_etape(ds_ModifOpportEtape) Then

                        ' Rafraichir la liste des étapes
                        Opport_Etape_Charger_Liste()

                        gri_ListeOpportEtape.UnSelectAllRows()
                        gri_ListeOpportEtape.Select(intRowIndex)
                    Else
                        strCaption = _oLocal.GetText(Asy.IdRes, "_#0168", "Suppression d'une étape de vente")
                        strMessage = _oLocal.GetText(Asy.IdRes, "_#0051", "Suppression impossible") & " : " & Me._App_OpportEtape.ErrorMsg
                        _WinBox.AffMsg_Erreur(strMessage, strCaption)
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub btn_ts_EtapeVente_Courante_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_ts_EtapeVente_Courante.Click
        Opport_Etape_Designer_Courante()
    End Sub

    Private Sub btn_ts_EtapeVente_Modifier_Click(ByVal sender As Object, ByVal e As EventArgs) _
        Handles btn_ts_EtapeVente_Modifier.Click
        Opport_Etape_Modifier()
    End Sub

    Private Sub btn_ts_EtapeVente_Supprimer_Click(ByVal sender As Object, ByVal e As EventArgs) _
        Handles btn_ts_EtapeVente_Supprimer.Click
        Opport_Etape_Supprimer()
    End Sub

#End Region


#Region " contact - Gestion des contacts dans le bloc de liste de droite "

    ' ==================================================================================================
    ' contact - Gestion des contacts dans le bloc de liste de droite
    ' ==================================================================================================


    Public Sub Contact_plug_formulaire_detail()
        ' --------------------------------------------------------------
        ' Grace aux datalists chargé localement, plugue au formulaire
        ' détail les datalists qu'ils utilise 
        '---------------------------------------------------------------

        If frmDetailContact.DefInstance Is Nothing Then  ' je ne crois pas que ce cas arrivera
            'ok, gros hack, je donne une valeur à un form qui est UNIQUE
            Dim l_Frm As New frmDetailContact
            ' The new form is not kept in any variable here. The lines below rely on
            ' frmDetailContact.DefInstance being available after this creation and initialization.
            l_Frm.Formulaire_Initialiser(_oBag, _oUser, _oBaseCliente)
        End If

        ' These datasets are assigned again on every call, so the single detail form receives this
        ' form's lists before each new, modify or delete action.
        frmDetailContact.DefInstance.ds_ListeSociete = ds_ListeSociete
        frmDetailContact.DefInstance.ds_ListeContact = ds_ListeContact
    End Sub

    Public Sub Contact_show_formulaire_detail()
        ' --------------------------------------------------------
        ' Affichage du formulaire de détail d'un contact
        ' --------------------------------------------------------

        If (frmDetailContact.DefInstance.WindowState = FormWindowState.Minimized) Then
            ' A minimized form is restored instead of shown again. In both cases it is then
            ' brought to the front.
            frmDetailContact.DefInstance.WindowState = FormWindowState.Normal
        Else
            frmDetailContact.DefInstance.Show()
        End If

        frmDetailContact.DefInstance.BringToFront()

    End Sub

    ''' <summary>
    ''' Opens the shared contact form on a blank contact. The navigation list is reset to zero
    ''' entries, and the forced company and establishment ids are stored. Formulaire_Configurer
    ''' receives True as its second argument only when the forced company id is above 0. The toolbar
    ''' passes row_DetailOpport.id_societe and 0, so the establishment is left unforced.
    ''' </summary>
    Public Sub Contact_Nouveau(ByVal p_Id_Societe_Forcee As Integer, ByVal p_Id_Etablis_Force As Integer)
        ' --------------------------------------------------------------------------------------
        ' Création d'un nouveau contact
        ' --------------------------------------------------------------------------------------

        Contact_plug_formulaire_detail()

        ' Créer une nouvelle entité (vierge) 
        frmDetailContact.DefInstance._oNavigation.Reset(0)
        frmDetailContact.DefInstance._Id_Societe_Forcee = p_Id_Societe_Forcee
        frmDetailContact.DefInstance._Id_Etablis_Force = p_Id_Etablis_Force

        If frmDetailContact.DefInstance.Formulaire_Configurer(eModeSaisie.eAjout, p_Id_Societe_Forcee > 0) Then
            Contact_show_formulaire_detail()
        End If

    End Sub

    ''' <summary>
    ''' Builds the list of contact ids the detail form can step through. With one selected row, or
    ''' with row selection disabled, every row of the view is added and Index is set to the current
    ''' row. With several selected rows, only those rows are added.
    ''' </summary>
    Public Sub Contact_Modifier()
        ' --------------------------------------------------------------------------------------
        ' Modification d'une contact
        ' --------------------------------------------------------------------------------------

        Dim intI, intNewIndex, intCount As Integer
        Dim row_ListeContact As DataRow

        Dim dv_ListeContact As DataView = CType(gri_ListeContact.DataSource, DataView)

        Contact_plug_formulaire_detail()
        intCount = gri_ListeContact.GetSelection_Count

        ' Each selection mode has its own empty case: with row selection enabled, nothing selected
        ' is an error; with it disabled, having no current row is the error.
        If (intCount = 0 And gri_ListeContact.RowSelectionEnabled = True) _
        OrElse (gri_ListeContact.CurrentRowIndex = -1 And gri_ListeContact.RowSelectionEnabled = False) Then
            _WinBox.AffMsg_Selectionner_ligne()
            Exit Sub
        End If

        If (intCount = 1) OrElse Not gri_ListeContact.RowSelectionEnabled Then
            ' 1 seule ligne sélectionée (ou aucune): le résultat est on ne peut plus simple
            intCount = dv_ListeContact.Count
            If intCount = 0 Then Exit Sub  ' cas normalement impossible
            frmDetailContact.DefInstance._oNavigation.Reset(intCount)
            ' Index is set before the ids are added. It still points to the right id because the
            ' loop adds them in view order, the same order the grid indexes use.
            frmDetailContact.DefInstance._oNavigation.Index = gri_ListeContact.CurrentRowIndex
            For Each drv_ListeContact As DataRowView In dv_ListeContact
                row_ListeContact = drv_ListeContact.Row
                frmDetailContact.DefInstance._oNavigation.Add(CInt(row_ListeContact("id_contact")))
            Next
        Else
            ' Plusieurs lignes sélectionnées, et gestion de sélection activée
            frmDetailContact.DefInstance._oNavigation.Reset(intCount)
            ' Selected rows are walked with FirstRowIndex and NextRowIndex, and the loop ends once
            ' the index drops to -1 or below.
            intI = gri_ListeContact.GetSelection_FirstRowIndex
            While intI > -1
                row_ListeContact = dv_ListeContact.Item(intI).Row
                intNewIndex = frmDetailContact.DefInstance._oNavigation.Add(CInt(row_ListeContact("id_contact")))
                ' If the current row is not among the selected rows, Index is not set here and
                ' keeps whatever value Reset left.
                If (intI = gri_ListeContact.CurrentRowIndex) Then
                    frmDetailContact.DefInstance._oNavigation.Index = intNewIndex
                End If

                intI = gri_ListeContact.GetSelection_NextRowIndex(intI)
            End While
        End If

        ' False is passed because no company is forced in modify mode.
        If frmDetailContact.DefInstance.Formulaire_Configurer(eModeSaisie.eModification, False) Then
            Contact_show_formulaire_detail()
        End If

    End Sub

    ''' <summary>
    ''' All selected positions, ids and names are collected first, before any deletion. Each contact
    ''' is then passed to the detail form's Contact_Externe_Supprimer with its name.
    ''' </summary>
    Public Sub Contact_Supprimer()

        Dim intI, intCount As Integer
        Dim dv_ListeContact As DataView = CType(gri_ListeContact.DataSource, DataView)

        Dim row_ListeContact As dsContact1.crmd_contactRow
        Dim tabRowI As Integer()
        Dim tabContactId As Integer()
        Dim tabLabel As String()
        Dim intPos, intDel As Integer

        intDel = 0

        Contact_plug_formulaire_detail()
        intCount = gri_ListeContact.GetSelection_Count

        If intCount = 0 Then
            _WinBox.AffMsg_Selectionner_ligne()
            Exit Sub
        End If

        ' Each array holds one slot per selected row, filled in the order the grid returns the
        ' selection.
        ReDim tabRowI(intCount - 1)
        ReDim tabContactId(intCount - 1)
        ReDim tabLabel(intCount - 1)

        intPos = -1

        intI = gri_ListeContact.GetSelection_FirstRowIndex
        While intI > -1
            row_ListeContact = CType(dv_ListeContact.Item(intI).Row, dsContact1.crmd_contactRow)

            intPos += 1
            tabRowI(intPos) = intI
            tabContactId(intPos) = row_ListeContact.id_contact
            tabLabel(intPos) = row_ListeContact.nom_prenom_contact

            intI = gri_ListeContact.GetSelection_NextRowIndex(intI)
        End While

        ' intDel counts the deletions that have succeeded so far, and each stored position is
        ' reduced by it. Example: with positions 2 and 5 both deleted, the calls receive 2 and
        ' then 5-1=4. A failed deletion is not counted and its row stays selected.
        For intPos = 0 To intCount - 1
            If frmDetailContact.DefInstance.Contact_Externe_Supprimer(_oBag, tabContactId(intPos), tabLabel(intPos)) Then
                gri_ListeContact.UnselectRemovedRow(tabRowI(intPos) - intDel)
                intDel += 1
            End If
        Next intPos

    End Sub

    ''' <summary>
    ''' Sets favori on every selected contact, from the last selected row back to the first. It
    ''' collects their ids into one selection message whose Checked flag carries the add or remove
    ''' choice.
    ''' </summary>
    Public Sub Contact_Basculer_Favoris(ByVal p_Ajouter As Boolean)
        Dim intI As Integer
        Dim row_ListeContact As dsContact1.crmd_contactRow

        Dim dv_ListeContact As DataView = CType(gri_ListeContact.DataSource, DataView)

        ' Construire le msg de sélection et l'envoyer
        Dim oSelection As New claMessengerSelection(eSchemaTable.Sélection, -1)
        oSelection.Id_Table = eSchemaTable.crmd_contact
        oSelection.Checked = p_Ajouter

        intI = gri_ListeContact.GetSelection_LastRowIndex()

        While intI > -1
            row_ListeContact = CType(dv_ListeContact.Item(intI).Row, dsContact1.crmd_contactRow)
            oSelection.ItemList.Add(row_ListeContact.id_contact, "", False)
            row_ListeContact.favori = p_Ajouter
            intI = gri_ListeContact.GetSelection_PrevRowIndex(intI)
        End While

        ' AcceptChanges marks the favori edits as unchanged, so ds_ListeContact does not hold them
        ' as pending modifications.
        ds_ListeContact.AcceptChanges()

        ' One message is sent for the whole selection, after the local rows have been updated.
        CalreVo.Wpf.Messenger.Default.Send(oSelection, eMessengerContext.Global)

    End Sub


    Private Sub Contact_Init_Grille()
        Dim aTableStyle As New DataGridTableStyle
        ' The array runs from 0 to 9, but only indices 1 to 9 are created, and each column
        ' receives its own index in its constructor.
        Dim cols(9) As VSDataGridTextBoxColumn
        Dim I As Integer

        For I = 1 To 9
            cols(I) = New VSDataGridTextBoxColumn(I)
            AddHandler cols(I).CellFormat, AddressOf Contact_FormatterCellules
        Next

        ' Columns 6 to 9 are the flag columns (principal, principal_etablis, decideur,
        ' signataire), so they are shown as booleans.
        For I = 6 To 9
            cols(I).ColumnType = eTextBoxColumnType.[Boolean]
        Next

        lbl_ts_Contact_Titre.Text = _oLocal.GetText(Asy.IdRes, "_#0095", "Liste des contacts dans la société")

        With gri_ListeContact
            ' The grid is bound to dv_ListeContact before the style is added. The style's
            ' MappingName "crmd_contact" must equal the bound table's name for a DataGrid to apply
            ' it.
            .DataSource = dv_ListeContact
            .DataMember = ""
            .TableStyles.Add(aTableStyle)
        End With

        With aTableStyle
            .GridColumnStyles.AddRange(New DataGridColumnStyle() _
                {cols(1), cols(2), cols(3), cols(4), cols(5), _
                cols(6), cols(7), cols(8), cols(9)})
            .GridLineColor = System.Drawing.Color.White
            .GridLineStyle = DataGridLineStyle.None
            .HeaderForeColor = System.Drawing.SystemColors.ControlText
            .MappingName = "crmd_contact"
            .ReadOnly = True
            .RowHeadersVisible = False
            .AllowSorting = True
        End With

        With cols(1)
            .HeaderText = ""
            .MappingName = "favori"
            .ReadOnly = True
            ' A width of 0 hides favori but keeps it as the grid's column 0, which
            ' Contact_FormatterCellules reads to colour favourite rows.
            .Width = 0
        End With

        With cols(2)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0052", "Civilité") 'civilité
            .MappingName = "lib_civilite"
            .ReadOnly = True
            .Width = 40
        End With

        With cols(3)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0025", "Nom, prénom")
            .MappingName = "nom_prenom_contact"
            .ReadOnly = True
            .Width = 180
        End With

        With cols(4)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0028", "Titre") ' Titre
            .MappingName = "lib_titre"
            .ReadOnly = True
            .Width = 120
        End With

        With cols(5)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0047", "Etablissement") 'etab
            .MappingName = "lib_etablis"
            .ReadOnly = True
            .Width = 120
        End With

        With cols(6)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0053", "Ppal Soc.") ' principal
            .MappingName = "principal"
            .ReadOnly = True
            .Width = 50
        End With

        With cols(7)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0054", "Ppal Etab.") 'ppal_etablis
            .MappingName = "principal_etablis"
            .ReadOnly = True
            .Width = 50
        End With

        With cols(8)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0055", "Déci") 'decideur
            .MappingName = "decideur"
            .ReadOnly = True
            .Width = 32
        End With

        With cols(9)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0056", "Sign") 'signataire
            .MappingName = "signataire"
            .ReadOnly = True
            .Width = 32
        End With
    End Sub

    Public Sub Contact_Plug_Liste()
        ' A new DataView replaces dv_ListeContact on each call and starts with no filter or sort.
        ' Contact_Filtrer_Liste applies them afterwards.
        dv_ListeContact = New DataView

        dv_ListeContact.Table = ds_ListeContact.crmd_contact
        gri_ListeContact.DataSource = dv_ListeContact
        gri_ListeContact.DataMember = ""
    End Sub

    Private Sub Contact_Filtrer_Liste()

        ' For a company id of 42, the filter becomes "id_societe = 42 AND annule = false", sorted
        ' by name.
        dv_ListeContact.RowFilter = "id_societe = " & CStr(row_DetailOpport.id_societe)
        dv_ListeContact.RowFilter &= " AND annule = false"
        dv_ListeContact.Sort = "nom_prenom_contact"

        gri_ListeContact.UnSelectAllRows()
        ' The first row is selected only when the filtered view is not empty.
        If dv_ListeContact.Count > 0 Then
            gri_ListeContact.Select(0)
        End If

        ' The status bar is refreshed after the filter changes which rows are visible.
        Formulaire_Rafraichir_Bar_Statut()
    End Sub

    Private Sub Contact_FormatterCellules(ByVal sender As Object, ByVal e As VSFormatCellEventArgs)
        ' --------------------------------------------------------------------
        ' Mise en forme des cellules de la grille en fonction de la valeur
        ' --------------------------------------------------------------------

        gri_ListeContact.SetRowBrushes(e)

        ' Column 0 holds favori. Favourite rows get blue text unless they are selected, so the
        ' selection colours from SetRowBrushes stay unchanged.
        If (gri_ListeContact.Item(e.Row, 0) = True) _
            And (e.RowState <> eDataGridRowState.Selected) Then

            e.ForeBrush = New SolidBrush(Color.Blue)
        End If
    End Sub

    Private Sub btn_ts_Contact_Nouveau_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Contact_Nouveau.Click
        ' A contact created from the toolbar is forced to the opportunity's company, with no
        ' establishment (0).
        Contact_Nouveau(row_DetailOpport.id_societe, 0)
    End Sub

    Private Sub btn_ts_Contact_Modifier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Contact_Modifier.Click
        Contact_Modifier()
    End Sub

    Private Sub btn_ts_Contact_Supprimer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Contact_Supprimer.Click
        Contact_Supprimer()
    End Sub

    Private Sub btn_ts_Contact_Favoris_Ajouter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Contact_Favoris_Ajouter.Click
        Contact_Basculer_Favoris(True)
    End Sub

    Private Sub btn_ts_Contact_Favoris_Retirer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Contact_Favoris_Retirer.Click
        Contact_Basculer_Favoris(False)

    End Sub

    Private Sub gri_ListeContact_DoubleClick(ByVal sender As System.Object, ByVal e As CalreVo.Controls.VSCellPositionEventArgs) Handles gri_ListeContact.DoubleClick
        Contact_Modifier()
    End Sub

    Private Sub gri_Listecontact_BackgroundDoubleClick() Handles gri_ListeContact.BackgroundDoubleClick
        ' Like the Delete key, the background double-click follows the menu permission and creates
        ' a contact only when mnu_NouveauContact is enabled.
        If mnu_NouveauContact.Enabled Then Contact_Nouveau(row_DetailOpport.id_societe, 0)
    End Sub

    Private Sub gri_ListeContact_LeftClick(ByVal sender As Object, ByVal e As VSCellPositionEventArgs) Handles gri_ListeContact.LeftClick
        ' Affichage dans un tooltip du contenu de la cellule (utile si contenu tronqué dans la cellule)
        If (Not IsDBNull(gri_ListeContact.Item(e.Row, e.Column))) _
            Then _ToolTip.SetToolTip(gri_ListeContact, CStr(gri_ListeContact.Item(e.Row, e.Column)))
    End Sub

    Private Sub gri_ListeContact_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles gri_ListeContact.KeyDown
        If (e.KeyCode = Keys.Delete) AndAlso (mnu_SupprimerContact.Enabled) Then Contact_Supprimer()
    End Sub

#End Region

#Region " rdv - Gestion des rendez-vous dans le bloc de liste de droite "

    ' ==================================================================================================
    ' rdv - Gestion des rendez-vous dans le bloc de liste de droite
    ' ==================================================================================================


    Private Sub Rdv_Init_Grille()
        ' Creates six columns, indices 0 to 5, and attaches Rdv_Formatter_Cellules to each. No
        ' DataSource is set here. The style's MappingName "dt_liste" applies it only to a bound
        ' table with that name.
        Dim aTableStyle As New DataGridTableStyle
        Dim cols(5) As CalreVo.Controls.VSDataGridTextBoxColumn
        Dim intI As Integer

        For intI = 0 To 5
            cols(intI) = New VSDataGridTextBoxColumn(intI)
            AddHandler cols(intI).CellFormat, AddressOf Rdv_Formatter_Cellules
        Next

        lbl_ts_Rdv_Titre.Text = _oLocal.GetText(Asy.IdRes, "_#2109", "Liste des rendez-vous")

        With gri_ListeRdv
            .TableStyles.Add(aTableStyle)
        End With

        With aTableStyle
            .GridColumnStyles.AddRange(cols)
            .GridLineStyle = System.Windows.Forms.DataGridLineStyle.None
            .HeaderForeColor = System.Drawing.SystemColors.ControlText
            .MappingName = "dt_liste"
            .ReadOnly = True
            .RowHeadersVisible = False
            .AllowSorting = True
        End With

        With cols(0)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#2110", "Organisateur")
            .MappingName = "nom_user_agenda"
            .Width = 180
        End With

        With cols(1)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0028", "Titre")
            .MappingName = "titre"
            .Width = 100
            .Autosize = True
        End With

        With cols(2)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#1845", "Lieu")
            .MappingName = "lieu"
            .Width = 100
        End With

        With cols(3)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0164", "Début")
            .MappingName = "date_debut"
            .ColumnType = eTextBoxColumnType.[DateTime]
            .Width = 70
        End With

        With cols(4)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#1846", "Fin")
            .MappingName = "date_fin"
            .ColumnType = eTextBoxColumnType.[DateTime]
            .Width = 70
        End With

        With cols(5)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#2111", "Validé")
            .MappingName = "confirme"
            .ColumnType = eTextBoxColumnType.[Boolean]
            .Width = 50
        End With

        ' CalcAutosize runs last, after every width is set and the title column is flagged
        ' Autosize.
        gri_ListeRdv.CalcAutosize()
    End Sub

    Private Sub Rdv_Deconnecter_Evenements()

        ' Removes the CellFormat handlers that Rdv_Init_Grille attached, but only on columns of
        ' the first table style. Any exception raised while doing so is ignored.
        Try
            ' Déconnecte les events de la grille
            If gri_ListeRdv.TableStyles.Count > 0 Then
                For Each curColumnStyle As DataGridColumnStyle In gri_ListeRdv.TableStyles.Item(0).GridColumnStyles
                    If TypeOf curColumnStyle Is CalreVo.Controls.VSDataGridTextBoxColumn Then
                        RemoveHandler CType(curColumnStyle, CalreVo.Controls.VSDataGridTextBoxColumn).CellFormat, AddressOf Rdv_Formatter_Cellules
                    End If
                Next
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Unlike the contact grid, appointment rows only receive the standard row brushes, with no
    ''' colouring based on cell values.
    ''' </summary>
    Private Sub Rdv_Formatter_Cellules(ByVal sender As Object, ByVal e As VSFormatCellEventArgs)
        ' --------------------------------------------------------------------
        ' Mise en forme des cellules de la grille en fonction de la valeur
        ' --------------------------------------------------------------------

        gri_ListeRdv.SetRowBrushes(e)

    End Sub

    Private Sub gri_ListeRdv_DoubleClick(ByVal sender As System.Object, ByVal e As CalreVo.Controls.VSCellPositionEventArgs) Handles gri_ListeRdv.DoubleClick
        ' --------------------------------------------------------------------
        ' Ouverture directe de la fiche du Rdv selectionné dans la grille
        '---------------------------------------------------------------------
        Rdv_Modifier()
    End Sub

#End Region

End Class
