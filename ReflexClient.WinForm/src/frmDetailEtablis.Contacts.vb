' Holds the establishment detail form's business actions. Reactivating an establishment calls the
' server layer, then mirrors the change into the main list dataset `ds_ListeEtablis`. The sibling
' refresh routines copy an update or deletion into that list the same way, and a "recent" toggle
' is broadcast through the WPF messenger. The contacts grid is bound to `dv_ListeContact`,
' filtered on `row_DetailEtablis`. Create, edit and delete requests go to the shared
' `frmDetailContact.DefInstance`, which `Contact_plug_formulaire_detail` must prepare before any
' other call touches it. Both grids attach CellFormat handlers in their Init routines, and the
' matching Deconnecter routines detach them.
Imports System.Runtime.InteropServices
Imports ReflexCube
Imports ReflexClient.Common
Imports CalreVo.Controls
Partial Public Class frmDetailEtablis
    Inherits System.Windows.Forms.Form

#Region "Code Métier : Actions sur l'établissement"

    ' ........................................................
    ' Réactive un établissement 
    Private Function Etablis_Data_Reactiver(ByVal p_Id_Etablissement As Integer) As Boolean
        Dim _Msg_Titre As String
        Dim _Msg_Texte As String

        ' The flag is cleared for the whole call and set back to True on both the failure and the
        ' success branch, so any new early exit must also restore it.
        _FormulaireCharge = False

        ' `UnRemove_Etablis` returns False on failure, and its `ErrorMsg` is appended to the
        ' localized message shown to the user.
        If Not _App_Etablis.UnRemove_Etablis(p_Id_Etablissement) Then
            _Msg_Titre = _oLocal.GetText(Asy.IdRes, "_#0350", "Réactivation d'un établissement")
            _Msg_Texte = _oLocal.GetText(Asy.IdRes, "_#0264", "Réactivation impossible") & " : " & _App_Etablis.ErrorMsg
            _WinBox.AffMsg_Erreur(_Msg_Texte, _Msg_Titre)

            _FormulaireCharge = True
            Return False
        Else
            ' FormulaireState => "OK" : L'établissement n'est plus annulé
            If row_DetailEtablis IsNot Nothing Then row_DetailEtablis.annule = False

            ' The local detail row is updated first; the copy in the main list is then updated by
            ' id. A missing detail row only skips the local flag.
            Etablis_Rafraichir_Liste_UnDelete(p_Id_Etablissement)

            _FormulaireCharge = True
            Return True
        End If
    End Function

    ' ........................................................
    ' Rafraichi la liste des établissements (liste principale): suite à une modification 
    Private Sub Etablis_Rafraichir_Liste_Update()
        ' When no main list dataset has been supplied there is nothing to synchronize.
        If ds_ListeEtablis Is Nothing Then Exit Sub

        Dim _RowList As dsEtablissement1.crmd_etablissementRow

        ' Fusionner le dataset de détail avec la liste principale
        Me.TopMost = True

        ' With preserveChanges False, the incoming detail values overwrite rows with the same
        ' primary key. MissingSchemaAction.Ignore drops detail columns that the list schema does
        ' not have.
        ds_ListeEtablis.Merge(ds_DetailEtablis, False, System.Data.MissingSchemaAction.Ignore)

        ' `row_DetailEtablis` must be set here; unlike the reactivation path, this method does not
        ' test it for Nothing.
        _RowList = ds_ListeEtablis.crmd_etablissement.FindByid_etablissement(row_DetailEtablis.id_etablissement) 'NB ok
        If _RowList IsNot Nothing Then
            ' Remplir les données qui ne sont pas dans la formulaire de détail
            _RowList.lib_etablis = row_DetailEtablis.lib_etablis
            ' These fields are copied explicitly on top of the merge, and the type id is converted
            ' with CInt into the list's integer column.
            _RowList.id_type_etablis = CInt(row_DetailEtablis.id_type_etablis) 'NB ok
            _RowList.code_postal = row_DetailEtablis.code_postal
            _RowList.ville = row_DetailEtablis.ville

            ' The detail row carries only ids, so the display labels for the list are resolved
            ' through the cache and the geographic service.
            _RowList.lib_type_etablis = _oCache.Get_Lib_TypeEtablis(CInt(row_DetailEtablis.id_type_etablis))
            _RowList.lib_sect_geo = _App_Geo.Get_Lib_SectGeo(row_DetailEtablis.id_sect_geo)

            ' Accepting only this row leaves the list copy without a pending modification, while
            ' any other row's state is left as it was.
            _RowList.AcceptChanges()
        End If
        ' TopMost is raised for the duration of the list update, then lowered, and the form is
        ' brought to the front so it stays visible afterwards.
        Me.TopMost = False
        Me.BringToFront()
    End Sub

    ' ........................................................
    ' Rafraichi la liste des établissements (liste principale): Marquer un établissement comme "Supprimé"
    Private Sub Etablis_Rafraichir_Liste_Delete(ByVal p_Id_etablissement As Integer)
        If ds_ListeEtablis Is Nothing Then Exit Sub

        Dim _RowList As dsEtablissement1.crmd_etablissementRow

        Me.TopMost = True

        ' Unlike the update routine, this accepts changes on the whole list dataset, so any other
        ' pending edits in it are committed as well.
        _RowList = ds_ListeEtablis.crmd_etablissement.FindByid_etablissement(p_Id_etablissement) 'NB ok
        If _RowList IsNot Nothing Then
            _RowList.annule = True
            ds_ListeEtablis.AcceptChanges()
        End If
        Me.TopMost = False
        Me.BringToFront()
    End Sub

    ' ........................................................
    ' Rafraichi la liste des établissements (liste principale): Marquer un établissement comme "Réactivé"
    Private Sub Etablis_Rafraichir_Liste_UnDelete(ByVal p_Id_etablissement As Integer)
        If ds_ListeEtablis Is Nothing Then Exit Sub

        Dim _RowList As dsEtablissement1.crmd_etablissementRow

        Me.TopMost = True

        ' Mirror of the delete routine: the cancelled flag is cleared and the whole list dataset
        ' is accepted.
        _RowList = ds_ListeEtablis.crmd_etablissement.FindByid_etablissement(p_Id_etablissement) 'NB ok
        If _RowList IsNot Nothing Then
            _RowList.annule = False
            ds_ListeEtablis.AcceptChanges()
        End If
        Me.TopMost = False
        Me.BringToFront()
    End Sub


    ''' <summary>
    ''' Reads the principal contact from the server and rewrites the complement row only when its id
    ''' differs. The returned element is dereferenced without a Nothing check.
    ''' </summary>
    Public Sub Etablis_Recharger_Contact_Principal()
        Dim _oElem_ContactPrincipal As claElement

        _oElem_ContactPrincipal = _App_Etablis.Get_Contact_Principal(row_DetailEtablis.id_etablissement)
        If row_ComplementEtablis.id_contact_etablis <> _oElem_ContactPrincipal.Id Then
            row_ComplementEtablis.id_contact_etablis = _oElem_ContactPrincipal.Id
            row_ComplementEtablis.nom_prenom_contact_etablis = _oElem_ContactPrincipal.Libelle
        End If
    End Sub

    ''' <summary>
    ''' Stores the consultation date in the database, then broadcasts a selection message that
    ''' carries this establishment's id with Checked True in the `Basculer_Recent` context.
    ''' </summary>
    Private Sub Recents_Basculer()

        Dim _Msg_Selection As claMessengerSelection

        ' Mettre à jour la date de consultation dans la base
        _App_Etablis.Update_Date_consultation(row_DetailEtablis.id_etablissement)

        _Msg_Selection = New claMessengerSelection(0, -1)
        _Msg_Selection.Id_Table = eSchemaTable.t_etablis
        _Msg_Selection.Checked = True
        _Msg_Selection.ItemList.Add(row_DetailEtablis.id_etablissement, "", False)

        CalreVo.Wpf.Messenger.Default.Send(_Msg_Selection, eMessengerContext.Basculer_Recent)
    End Sub

#End Region

#Region "Code Métier : Contacts"

    ' 
    ' ........................................................
    Public Sub Contact_plug_formulaire_detail()
        ' When no shared instance exists, a new one is created and initialized. The lines below
        ' then read `DefInstance`, so they depend on that initialization having registered the
        ' instance.
        If frmDetailContact.DefInstance Is Nothing Then
            Dim _frmDetailContact As New frmDetailContact
            _frmDetailContact.Formulaire_Initialiser(_oBag, _oUser, _oBaseCliente)
        End If

        ' The datasets are reassigned on every call, so the detail form works on the same data
        ' this form displays.
        frmDetailContact.DefInstance.ds_ListeSociete = ds_ListeSociete
        frmDetailContact.DefInstance.ds_ListeContact = Me.ds_ListeContact

    End Sub

    ' ........................................................
    Public Sub Contact_show_formulaire_detail()
        ' A minimized window is restored instead of shown again; both paths end with BringToFront.
        If frmDetailContact.DefInstance.WindowState = FormWindowState.Minimized Then
            frmDetailContact.DefInstance.WindowState = FormWindowState.Normal
        Else
            frmDetailContact.DefInstance.Show()
        End If
        frmDetailContact.DefInstance.BringToFront()
    End Sub
    ' ........................................................
    Public Sub Contact_Nouveau(ByVal p_Id_Societe_Forcee As Integer, ByVal p_Id_Etablis_Force As Integer)
        Contact_plug_formulaire_detail()
        ' Reset(0) empties the navigation list, since a new contact has no existing ids to step
        ' through.
        frmDetailContact.DefInstance._oNavigation.Reset(0)

        frmDetailContact.DefInstance._Id_Societe_Forcee = p_Id_Societe_Forcee
        frmDetailContact.DefInstance._Id_Etablis_Force = p_Id_Etablis_Force

        ' The second argument is True only when a positive company id is forced. The form is shown
        ' only if `Formulaire_Configurer` returns True.
        If frmDetailContact.DefInstance.Formulaire_Configurer(eModeSaisie.WI_New, (p_Id_Societe_Forcee > 0)) Then Contact_show_formulaire_detail()
    End Sub

    ' ........................................................
    Public Sub Contact_Modifier()
        Dim dv_source As DataView
        Dim oRowView As DataRowView
        Dim oRow As DataRow

        Dim _nb_ligne As Integer
        Dim _new_index As Integer
        Dim index As Integer

        ' Récupérer la DataView de la grille
        dv_source = CType(gri_ListeContact.DataSource, DataView)

        ' Mettre à jour le contexte du formulaire de détail
        Contact_plug_formulaire_detail()

        ' Compter le nombre de lignes sélectionnées
        _nb_ligne = gri_ListeContact.GetSelection_Count

        ' Two grid modes: with row selection enabled, at least one selected row is required;
        ' without it, a current row (index not -1) is required.
        If (_nb_ligne = 0 And gri_ListeContact.RowSelectionEnabled = True) OrElse (gri_ListeContact.CurrentRowIndex = -1 And gri_ListeContact.RowSelectionEnabled = False) Then
            _WinBox.AffMsg_Selectionner_ligne()
            Exit Sub

        Else
            ' A single selection, or no row-selection mode, loads every row of the view so the
            ' user can step through the whole list. For example, 12 rows with the current row at 4
            ' give 12 ids and Index 4.
            If _nb_ligne = 1 OrElse gri_ListeContact.RowSelectionEnabled = False Then
                ' NAVBAR Mode : charger tous les éléments de la vue
                _nb_ligne = dv_source.Count
                If _nb_ligne = 0 Then Exit Sub

                frmDetailContact.DefInstance._oNavigation.Reset(_nb_ligne)
                ' Index is set before the ids are added, using the grid row position, which
                ' matches the order of the view enumeration below.
                frmDetailContact.DefInstance._oNavigation.Index = gri_ListeContact.CurrentRowIndex

                ' Ajouter tous les IDs à la navigation
                For Each oRowView In dv_source
                    oRow = oRowView.Row
                    frmDetailContact.DefInstance._oNavigation.Add(CInt(oRow("id_contact")))
                Next
            Else
                ' FancyRows : charger uniquement les lignes sélectionnées
                frmDetailContact.DefInstance._oNavigation.Reset(_nb_ligne)
                ' With several selected rows, only those rows are added, in grid order. The
                ' navigation Index becomes the position that Add returned for the current row; for
                ' example, with rows 2, 5 and 9 selected and row 5 current, it points at the
                ' second entry.
                index = gri_ListeContact.GetSelection_FirstRowIndex
                Do While index > -1
                    oRow = dv_source.Item(index).Row

                    _new_index = frmDetailContact.DefInstance._oNavigation.Add(CInt(oRow("id_contact")))
                    If index = gri_ListeContact.CurrentRowIndex Then
                        frmDetailContact.DefInstance._oNavigation.Index = _new_index
                    End If
                    index = gri_ListeContact.GetSelection_NextRowIndex(index)
                Loop
            End If
        End If
        ' Configurer le formulaire de détail en mode modif, puis l'afficher
        If frmDetailContact.DefInstance.Formulaire_Configurer(eModeSaisie.WI_Update, False) Then Contact_show_formulaire_detail()

    End Sub
    ' ........................................................
    Public Sub Contact_Supprimer()
        Dim dv_source As DataView
        Dim oRowView As DataRowView
        Dim oRow As dsContact1.crmd_contactRow

        Dim index As Integer
        Dim i As Integer

        Dim _nb_ligne As Integer
        Dim i_delta As Integer = 0

        Dim t_index() As Integer
        Dim t_Id() As Integer
        Dim t_Nom_prenom() As String

        ' Récupérer la DataView de la grille
        dv_source = CType(gri_ListeContact.DataSource, DataView)

        ' Mettre à jour le contexte du formulaire de détail
        Contact_plug_formulaire_detail()

        ' Compter le nb de lignes
        _nb_ligne = gri_ListeContact.GetSelection_Count
        ' Deletion needs an explicit selection; a current row alone is not enough, unlike in
        ' `Contact_Modifier`.
        If _nb_ligne = 0 Then

            _WinBox.AffMsg_Selectionner_ligne()
            Exit Sub

        Else
            ' Ajouter les contacts sélectionnés dans un tableau
            ReDim t_index(_nb_ligne - 1)
            ReDim t_Id(_nb_ligne - 1)
            ReDim t_Nom_prenom(_nb_ligne - 1)

            ' The counter starts at -1 and is incremented before use. The arrays are sized to the
            ' selection count, which the selection walk must not exceed.
            index = -1
            ' Row positions, ids and names are all captured before any deletion, because removals
            ' shift the positions in the view.
            i = gri_ListeContact.GetSelection_FirstRowIndex
            Do While i > -1
                oRowView = dv_source.Item(i)
                oRow = oRowView.Row

                index = index + 1
                t_index(index) = i
                t_Id(index) = oRow.id_contact
                t_Nom_prenom(index) = oRow.nom_prenom_contact
                i = gri_ListeContact.GetSelection_NextRowIndex(i)
            Loop
        End If

        ' Supprimer tous les contacts de la sélection
        For index = 0 To _nb_ligne - 1
            ' Each deletion is delegated to the detail form, which returns True only when the
            ' contact was actually removed.
            If frmDetailContact.DefInstance.Contact_Externe_Supprimer(_oBag, t_Id(index), t_Nom_prenom(index)) Then

                ' Every successful removal moves the later rows up by one, so the captured
                ' position is reduced by the number removed so far. For example, with rows 3 and 7
                ' selected and both deleted, the second call uses 7 - 1 = 6. This relies on the
                ' selection being captured in ascending order. A failed deletion does not increase
                ' the delta.
                gri_ListeContact.UnselectRemovedRow(t_index(index) - i_delta)

                i_delta = i_delta + 1
            End If

        Next


    End Sub
    ' ........................................................

    Public Sub Contact_Basculer_Favoris(ByVal p_Ajouter As Boolean)
        Dim dv_source As DataView
        Dim oRowView As DataRowView
        Dim oRow As dsContact1.crmd_contactRow

        Dim i As Integer
        Dim _Msg_Selection As New claMessengerSelection(0, -1)

        _Msg_Selection.Id_Table = eSchemaTable.t_contact
        _Msg_Selection.Checked = p_Ajouter

        dv_source = CType(gri_ListeContact.DataSource, DataView)
        ' The selection is walked from the last row to the first. Each row's favourite flag is set
        ' and its id is collected for the broadcast.
        i = gri_ListeContact.GetSelection_LastRowIndex
        Do While i > -1
            oRowView = dv_source.Item(i)
            oRow = oRowView.Row

            _Msg_Selection.ItemList.Add(oRow.id_contact, "", False)

            oRow.favori = p_Ajouter
            i = gri_ListeContact.GetSelection_PrevRowIndex(i)
        Loop

        ' The flag edits are accepted so they do not appear as pending changes. The message is
        ' sent even when nothing is selected, and then carries an empty item list.
        ds_ListeContact.AcceptChanges()
        CalreVo.Wpf.Messenger.Default.Send(_Msg_Selection, eMessengerContext.Basculer_Favori)

    End Sub

    ' ....................................................... GRILLE
    Private Sub Contact_Init_Grille()
        Dim tsDG_Liste As New DataGridTableStyle()
        Dim i As Integer

        ' Créer les colonnes ...
        Dim txtbox(9) As VSDataGridTextBoxColumn
        For i = 1 To 9
            txtbox(i) = New VSDataGridTextBoxColumn(i)
            AddHandler txtbox(i).CellFormat, AddressOf Contact_Formatter_Cellules
        Next

        ' Formater ....
        For i = 6 To 9
            ' Columns 6 to 9 map to the principal, principal_etablis, decideur and signataire
            ' flags and are rendered as booleans.
            txtbox(i).ColumnType = eTextBoxColumnType.[Boolean]
        Next

        lbl_ts_Contact_Titre.Text = _oLocal.GetText(Asy.IdRes, "_#0099", "Liste des contacts de l'établissement")
        ' Initialiser la grille, affecter le dataset(contactliste) ainsi que la datatable
        Dim gri As DataGrid = gri_ListeContact
        ' `dv_ListeContact` must already exist, as created by `Contact_Plug_Liste`, otherwise the
        ' grid is bound to Nothing.
        gri.DataSource = dv_ListeContact
        gri.DataMember = ""

        gri.TableStyles.Add(tsDG_Liste)
        With tsDG_Liste
            ' The display order differs from the array index: 1, 2, 5, 3, 4, then 6 to 9. As a
            ' result, grid column 0 is the favori column that `Contact_Formatter_Cellules` reads.
            .GridColumnStyles.AddRange(New System.Windows.Forms.DataGridColumnStyle() {txtbox(1), txtbox(2), txtbox(5), txtbox(3), txtbox(4), txtbox(6), txtbox(7), txtbox(8), txtbox(9)}) ' Création des colonnes
            .GridLineColor = Color.White
            .GridLineStyle = System.Windows.Forms.DataGridLineStyle.None
            .HeaderForeColor = System.Drawing.SystemColors.ControlText
            ' The style applies only while this matches the bound table's name.
            .MappingName = "crmd_contact" ' The datatable (row visible)
            .ReadOnly = True
            .RowHeadersVisible = False
            .AllowSorting = True
        End With

        ' Paramétrer les colonnes 
        With txtbox(1)
            .HeaderText = ""
            .MappingName = "favori"
            .ReadOnly = True
            ' Width 0 hides the favourite flag, but it remains readable as column 0 for
            ' formatting.
            .Width = 0
        End With
        ' Paramétrer les colonnes 
        With txtbox(2)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0025", "Nom, prénom")
            .MappingName = "nom_prenom_contact"
            .ReadOnly = True
            .Width = 160
        End With

        With txtbox(5)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0052", "Civilité")
            .MappingName = "lib_civilite"
            .ReadOnly = True
            .Width = 50
        End With

        With txtbox(3)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0028", "Titre")
            .MappingName = "lib_titre"
            .ReadOnly = True
            .Width = 100
        End With

        With txtbox(4)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0030", "Téléphone")
            .MappingName = "telephone_1"
            .ReadOnly = True
            .Width = 100
        End With

        With txtbox(6)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0053", "Ppal Soc.")
            .MappingName = "principal"
            .ReadOnly = True
            .Width = 50
        End With

        With txtbox(7)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0054", "Ppal Etab.")
            .MappingName = "principal_etablis"
            .ReadOnly = True
            .Width = 50
        End With
        With txtbox(8)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0055", "Déci")
            .MappingName = "decideur"
            .ReadOnly = True
            .Width = 32
        End With
        With txtbox(9)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0056", "Sign")
            .MappingName = "signataire"
            .ReadOnly = True
            .Width = 32
        End With


    End Sub

    ' .......................................................
    Public Sub Contact_Plug_Liste()
        ' Intialiser la dataview
        dv_ListeContact = New DataView
        ' A fresh view over `crmd_contact` replaces the previous one, and the grid is rebound to
        ' it. Any earlier filter or sort is lost until `Contact_Filtrer_Liste` runs again.
        dv_ListeContact.Table = ds_ListeContact.crmd_contact

        ' Valoriser la grille
        Dim gri As DataGrid = gri_ListeContact
        gri.DataSource = dv_ListeContact
        gri.DataMember = ""
    End Sub

    Private Sub Contact_Filtrer_Liste()
        ' The filter keeps this establishment's non-cancelled contacts. For id 42 it reads
        ' "id_etablissement = 42 and annule = 0 ", and rows are sorted by name.
        Const _TriDefaut As String = "nom_prenom_contact"
        ' Filtrer la dataview dv_Liste sur l'id_client
        dv_ListeContact.RowFilter = "id_etablissement = " & row_DetailEtablis.id_etablissement & " and annule = 0 "
        ' Trier
        dv_ListeContact.Sort = _TriDefaut

        ' The first row is selected only when the filter left at least one contact.
        If dv_ListeContact.Count > 0 Then gri_ListeContact.Select(0)
        Formulaire_Rafraichir_Bar_Statut()


    End Sub
    ' ........................................................
    Private Sub Contact_Deconnecter_Evenements()
        ' Detaches the handlers that `Contact_Init_Grille` attached, looking only at the first
        ' table style. Any exception is swallowed.
        Dim Colonne As DataGridColumnStyle
        Dim txtbox As VSDataGridTextBoxColumn
        Try
            If gri_ListeContact.TableStyles.Count > 0 Then
                For Each Colonne In gri_ListeContact.TableStyles(0).GridColumnStyles
                    If TypeOf Colonne Is VSDataGridTextBoxColumn Then
                        txtbox = CType(Colonne, VSDataGridTextBoxColumn)
                        RemoveHandler txtbox.CellFormat, AddressOf Contact_Formatter_Cellules
                    End If
                Next
            End If
        Catch
        End Try
    End Sub

    Private Sub Contact_Formatter_Cellules(ByVal sender As Object, ByVal e As CalreVo.Controls.VSFormatCellEventArgs)
        ' Default row brushes are applied first. A non-selected row whose column 0 (favori) is
        ' True then gets blue text.
        gri_ListeContact.SetRowBrushes(e)

        If CBool(gri_ListeContact.Item(e.Row, 0) = True And e.RowState <> eDataGridRowState.Selected) Then
            e.ForeBrush = New SolidBrush(Color.Blue)
        End If
    End Sub

    Private Sub btn_ts_Contact_Nouveau_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Contact_Nouveau.Click
        Contact_Nouveau(row_DetailEtablis.id_societe, row_DetailEtablis.id_etablissement)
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

    Private Sub gri_ListeContact_DoubleClick(ByVal sender As Object, ByVal e As CalreVo.Controls.VSCellPositionEventArgs) Handles gri_ListeContact.DoubleClick
        Contact_Modifier()
    End Sub

    Private Sub gri_Listecontact_BackgroundDoubleClick() Handles gri_ListeContact.BackgroundDoubleClick
        ' The menu item's enabled state acts as the permission check for creating a contact from
        ' the empty grid area.
        If mnu_NouveauContact.Enabled Then Contact_Nouveau(row_DetailEtablis.id_societe, row_DetailEtablis.id_etablissement)
    End Sub

    Private Sub gri_ListeContact_LeftClick(ByVal sender As Object, ByVal e As CalreVo.Controls.VSCellPositionEventArgs) Handles gri_ListeContact.LeftClick
        ' The tooltip shows the clicked cell's text; DBNull cells leave the previous tooltip in
        ' place.
        If Not IsDBNull(gri_ListeContact.Item(e.Row, e.Column)) Then
            _ToolTip.SetToolTip(gri_ListeContact, CStr(gri_ListeContact.Item(e.Row, e.Column)))
        End If
    End Sub

    Private Sub gri_ListeContact_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles gri_ListeContact.KeyDown
        Select Case e.KeyCode
            Case Keys.Delete
                ' The Delete key uses the same enabled state as the delete menu item.
                If mnu_SupprimerContact.Enabled Then Contact_Supprimer()
        End Select

    End Sub

#End Region

#Region "Code Métier : Opportunités"

    Private Sub Opport_Init_Grille()
        Dim tsDG_Liste As New DataGridTableStyle()
        ' Eleven columns, indices 0 to 10, are all added in index order, so grid position equals
        ' array index. `Opport_Formatter_Cellules` depends on this for columns 0, 2 and 8.
        Dim txtbox(10) As VSDataGridTextBoxColumn

        Dim i As Integer

        ' Créer les colonnes ...
        For i = 0 To 10
            txtbox(i) = New VSDataGridTextBoxColumn(i)
            AddHandler txtbox(i).CellFormat, AddressOf Opport_Formatter_Cellules
        Next

        lbl_ts_Opport_Titre.Text = _oLocal.GetText(Asy.IdRes, "_#0134", "Liste des opportunités de l'établissement")
        Me.gri_ListeOpport.TableStyles.Add(tsDG_Liste)

        With tsDG_Liste
            .GridColumnStyles.AddRange(txtbox)
            .GridLineStyle = DataGridLineStyle.None
            .HeaderForeColor = System.Drawing.SystemColors.ControlText
            .MappingName = "crmd_opport_info" ' The datatable (row visible)
            .ReadOnly = True
            .RowHeadersVisible = False
            .AllowSorting = True
        End With

        With txtbox(0)
            .HeaderText = ""
            .MappingName = "rang"
            .Width = 52
            ' The rank value is drawn as an image from `ima_Led`; the formatter sets the image
            ' index per cell.
            .ImageList = ima_Led
        End With

        With txtbox(1)
            .HeaderText = "%"
            .MappingName = "probabilite"
            .ColumnType = eTextBoxColumnType.[Integer]
            .TextAlignment = StringAlignment.Far
            .ZeroValue = eTextBoxZero.ZeroYesHide
            .RightUnit = "%"
            .Width = 35 ' Dimension fixe
        End With

        With txtbox(2)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0127", "Pri")
            .MappingName = "id_priorite"
            .Width = 20 ' Dimension fixe
            ' The priority id is drawn as an image from `ima_priorite` rather than as text.
            .ImageList = ima_priorite
        End With

        With txtbox(3)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0128", "Etape de vente")
            .MappingName = "lib_etape_vente"
            .Width = 60
        End With
        With txtbox(4)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0129", "Objet")
            .MappingName = "objet"
            .Width = 60
            .Autosize = True
        End With
        With txtbox(5)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0026", "Société")
            .MappingName = "lib_societe"
            .Width = 60
            .Autosize = True
        End With
        With txtbox(6)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0165", "Montant")
            .MappingName = "montant"
            .ColumnType = eTextBoxColumnType.[Integer]
            .TextAlignment = StringAlignment.Far
            ' Both amount columns take their currency unit from the server preferences.
            .RightUnit = g_AppLayer.Pref_Serveur.Symb_Devise
            .ThousandsVisible = True
            .Width = 70
        End With

        With txtbox(7)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0131", "Mt pondéré")
            .MappingName = "montant_pondere"
            .ColumnType = eTextBoxColumnType.[Integer]
            .TextAlignment = StringAlignment.Far
            .RightUnit = g_AppLayer.Pref_Serveur.Symb_Devise
            .ThousandsVisible = True
            .Width = 70
        End With

        With txtbox(8)
            .HeaderText = ""
            .MappingName = "id_etat_opport"
            ' Width 0 hides the state id; the formatter still reads it as column 8 to grey out
            ' rows.
            .Width = 0
        End With
        With txtbox(9)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0132", "Etat")
            .MappingName = "lib_etat_opport"
            .Width = 60
        End With

        With txtbox(10)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0133", "Signature")
            .MappingName = "date_sign_prevue"
            .ColumnType = eTextBoxColumnType.Date
            .Width = 70
        End With

        ' Autosize is computed after all columns are configured, which affects the two Autosize
        ' columns (objet and lib_societe).
        Me.gri_ListeOpport.CalcAutosize()
    End Sub

    Private Sub Opport_Deconnecter_Evenements()
        Dim Colonne As DataGridColumnStyle
        Dim txtbox As VSDataGridTextBoxColumn

        Try

            If Me.gri_ListeOpport.TableStyles.Count > 0 Then
                For Each Colonne In gri_ListeOpport.TableStyles(0).GridColumnStyles
                    If TypeOf Colonne Is VSDataGridTextBoxColumn Then
                        txtbox = CType(Colonne, VSDataGridTextBoxColumn)
                        RemoveHandler txtbox.CellFormat, AddressOf Opport_Formatter_Cellules
                    End If
                Next
            End If
        Catch
        End Try
    End Sub

    Private Sub Opport_Formatter_Cellules(ByVal sender As Object, ByVal e As CalreVo.Controls.VSFormatCellEventArgs)

        gri_ListeOpport.SetRowBrushes(e)

        ' Afficher les images choisis sur C0 et C2
        Select Case e.Column
            ' The cell values of rank (column 0) and priority (column 2) are used directly as
            ' image indices.
            Case 0
                e.ImageIndex = CInt(gri_ListeOpport.Item(e.Row, 0))
            Case 2
                e.ImageIndex = CInt(gri_ListeOpport.Item(e.Row, 2))
        End Select

        ' A row whose state id is above 0 is greyed: light grey when selected, grey otherwise. A
        ' state id of 0 keeps the default brush.
        If gri_ListeOpport.Item(e.Row, 8) > 0 Then
            e.ForeBrush = IIf(e.RowState = eDataGridRowState.Selected, _
                    New System.Drawing.SolidBrush(Color.LightGray), _
                    New System.Drawing.SolidBrush(Color.Gray))
        End If
    End Sub

    ''' <summary>
    ''' Each call creates a new, empty opportunity dataset and binds the grid to a view over its
    ''' `crmd_opport_info` table, the name the table style maps to.
    ''' </summary>
    Private Sub Opport_Init_Liste()
        ' Intialiser la dataview
        ds_ListeOpport_Soc = New dsOpport1
        dv_ListeOpport = New DataView
        dv_ListeOpport.Table = ds_ListeOpport_Soc.crmd_opport_info
        ' Valoriser la grille
        Dim gri As DataGrid = gri_ListeOpport
        gri.DataSource = dv_ListeOpport
        gri.DataMember = ""
    End Sub

#End Region

End Class
