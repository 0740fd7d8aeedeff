' Keeps the company detail form's list datasets in step with its edits and drives the contacts
' tab. After a save, delete or undelete, the Rafraichir routines either write the edited company's
' labels straight into rows of ds_ListeSociete and ds_ListeContact, or post a
' claMessengerSelection through the WPF messenger so other views reload the listed ids. The
' contacts grid is built by Contact_Init_Grille and bound to dv_ListeContact by
' Contact_Plug_Liste. Contact_Filtrer_Liste then filters that view by company or by group each
' time a radio button changes. Add, edit and delete all go through the single
' frmDetailContact.DefInstance, which Contact_plug_formulaire_detail creates on demand and points
' at this form's datasets, so it runs first in each of those paths.
Option Strict Off
Option Explicit On

Imports CalreVo.Controls
Imports ReflexClient.Common
Imports ReflexClient.AppLayer
Imports CalreVo.Kernel

Partial Public Class frmDetailSociete
	Inherits System.Windows.Forms.Form
	


       ''' <summary>
       ''' Copies the saved detail into the shared company list, then rewrites the list row's label
       ''' columns from the form's combos and the cache, so the list shows names rather than ids.
       ''' </summary>
       Private Sub Societe_Rafraichir_Liste_Update()

           Dim v_Row_Societe As ReflexClient.Common.dsSociete1.crmd_societeRow
           Dim v_Group As String
           ' TopMost is set for the whole update and cleared at the end, followed by BringToFront;
           ' the same bracket wraps every Rafraichir routine in this form.
           TopMost = True
           ' A group id of 0 means no group, so the label is blanked instead of taking whatever
           ' text is still in txt_Groupe.
           If Me.Row_DetailSociete.id_groupe = 0 Then
               v_Group = ""
           Else
               v_Group = txt_Groupe.Text
           End If
           ' With preserveChanges False, values from ds_DetailSociete overwrite the list row that
           ' has the same key. Columns missing from the list schema are skipped because of
           ' MissingSchemaAction.Ignore.
           Me.ds_ListeSociete.Merge(Me.ds_DetailSociete, False, MissingSchemaAction.Ignore)
           ' The lookup runs after the merge, so it finds the merged row. If the company is not in
           ' the list, the lookup returns Nothing and no label is touched.
           v_Row_Societe = Me.ds_ListeSociete.crmd_societe.FindByid_societe(Me.Row_DetailSociete.id_societe)
           If v_Row_Societe Is Nothing = False Then
               v_Row_Societe.lib_groupe = v_Group
               With v_Row_Societe
                   ' Each combo with no selection is first set to value 0 before its display text
                   ' is copied; the same two-step pattern repeats for the next three combos.
                   If cbo_secteur_geo.SelectedIndex = -1 Then cbo_secteur_geo.SelectedValue = 0
                   .lib_sect_geo = cbo_secteur_geo.SelectedDisplayMember
                   If cbo_Sect_activite.SelectedIndex = -1 Then cbo_Sect_activite.SelectedValue = 0
                   .lib_sect_activite = cbo_Sect_activite.SelectedDisplayMember
                   If cbo_Categorie.SelectedIndex = -1 Then cbo_Categorie.SelectedValue = 0
                   .lib_categorie = cbo_Categorie.SelectedDisplayMember
                   If cbo_Dern_Etat.SelectedIndex = -1 Then cbo_Dern_Etat.SelectedValue = 0
                   .lib_dern_etat = cbo_Dern_Etat.SelectedDisplayMember
                   .lib_type_relation = _oBaseCliente.Cache.LibFix_TypeRelation(_Formulaire_Type_Relation)

                   .lib_suivi_affaire = _oBaseCliente.Cache.Get_Lib_SuiviAffaire(Row_DetailSociete.id_suivi_affaire)


                   .lib_commercial = _oBaseCliente.Cache.Get_Lib_Commercial(Row_DetailSociete.id_commercial)
                   _App_Societe.Set_Filter_Row(v_Row_Societe)
                   ' AcceptChanges marks the row Unchanged, so these display-only label edits are
                   ' not left as pending changes in the list dataset.
                   .AcceptChanges()
               End With
           End If
           TopMost = False
           BringToFront()

       End Sub

       ''' <summary>
       ''' Collects the ids of this company's active contacts from ds_ListeContact and sends them in
       ''' one RefreshList message tagged as Contact, so listening WPF views can reload them.
       ''' </summary>
       Private Sub Contact_Rafraichir_Liste_Update_WPF()

           Dim v_DataView As New System.Data.DataView
           Dim v_Row_Contact As ReflexClient.Common.dsContact1.crmd_contactRow
           ' Built with Manuel and -1, then retagged as Contact on the next line, before any ids
           ' are added.
           Dim v_MessengerSelection As New ReflexClient.Common.claMessengerSelection(eSchemaTable.Manuel, -1)

           v_MessengerSelection.Id_Table = eSchemaTable.Contact

           TopMost = True
           v_DataView.Table = Me.ds_ListeContact.crmd_contact
           ' The filter is built by concatenating the integer id. For example, company 42 gives
           ' "id_societe = 42 and annule = 0 ", which leaves out cancelled contacts.
           v_DataView.RowFilter = "id_societe = " & Me.Row_DetailSociete.id_societe & " and annule = 0 "
           For Each v_DataRowView As DataRowView In v_DataView
               v_Row_Contact = CType(v_DataRowView.Row, ReflexClient.Common.dsContact1.crmd_contactRow)
               v_MessengerSelection.ItemList.Add(v_Row_Contact.id_contact, "", False)
           Next

           ' No message is sent when the company has no active contacts.
           If v_MessengerSelection.ItemList.Count > 0 Then
               CalreVo.Wpf.Messenger.Default.Send(v_MessengerSelection, eMessengerContext.RefreshList)
           End If
           TopMost = False
           Me.BringToFront()
       End Sub
       ''' <summary>
       ''' Writes the company's current name, group and relation type into each of its active
       ''' contact rows locally, without sending any message.
       ''' </summary>
       Private Sub Contact_Rafraichir_Liste_Update()
           Dim v_DataView As New System.Data.DataView
           Dim v_Row_Contact As ReflexClient.Common.dsContact1.crmd_contactRow
           TopMost = True
           v_DataView.Table = Me.ds_ListeContact.crmd_contact
           v_DataView.RowFilter = "id_societe = " & Me.Row_DetailSociete.id_societe & " and annule = 0 "
           For Each v_DataRowView As DataRowView In v_DataView
               v_Row_Contact = CType(v_DataRowView.Row, ReflexClient.Common.dsContact1.crmd_contactRow)
               v_Row_Contact.lib_societe = Me.Row_DetailSociete.lib_societe
               v_Row_Contact.id_groupe = Me.Row_DetailSociete.id_groupe
               v_Row_Contact.id_type_relation = Me.Row_DetailSociete.id_type_relation
               ' The label is taken from _Formulaire_Type_Relation, not from the id_type_relation
               ' copied on the line above.
               v_Row_Contact.lib_type_relation = _oBaseCliente.Cache.LibFix_TypeRelation(_Formulaire_Type_Relation)
               ' Each row is accepted right away, so the copied values are not left as pending
               ' edits.
               v_Row_Contact.AcceptChanges()
           Next
           TopMost = False
           Me.BringToFront()
       End Sub

       ''' <summary>
       ''' Unlike the contact version, this uses dv_ListeOpport as already filtered and sends its
       ''' opportunity ids in one RefreshList message, only when the view has rows.
       ''' </summary>
       Private Sub Opport_Rafraichir_Liste_Update_WPF()
           Dim v_Row_Opport As ReflexClient.Common.dsOpport1.crmd_opport_infoRow
           Dim v_MessengerSelection As New ReflexClient.Common.claMessengerSelection(eSchemaTable.Manuel, -1)
           v_MessengerSelection.Id_Table = eSchemaTable.Opportunite

           TopMost = True
           If dv_ListeOpport.Count > 0 Then
               For Each v_DataRowView As DataRowView In dv_ListeOpport
                   v_Row_Opport = CType(v_DataRowView.Row, ReflexClient.Common.dsOpport1.crmd_opport_infoRow)
                   v_MessengerSelection.ItemList.Add(v_Row_Opport.id_opport, "", False)
               Next

               CalreVo.Wpf.Messenger.Default.Send(v_MessengerSelection, eMessengerContext.RefreshList)
           End If

           TopMost = False
           Me.BringToFront()
       End Sub

       ''' <summary>
       ''' Soft delete in the list: the company row is flagged as cancelled and detached from its
       ''' group instead of being removed.
       ''' </summary>
       Private Sub Societe_Rafraichir_Liste_Delete(ByVal Id_Societe As Integer)

           Dim v_Row_Societe As ReflexClient.Common.dsSociete1.crmd_societeRow
           TopMost = True
           v_Row_Societe = ds_ListeSociete.crmd_societe.FindByid_societe(Id_Societe)
           If v_Row_Societe Is Nothing = False Then
               v_Row_Societe.annule = True
               v_Row_Societe.id_groupe = 0
               ' AcceptChanges is called on the whole ds_ListeSociete, so it commits every pending
               ' change in that dataset, not just this row.
               ds_ListeSociete.AcceptChanges()
           End If
           TopMost = False
           BringToFront()
       End Sub

       ''' <summary>
       ''' Clears the cancelled flag only. The id_groupe that the delete routine reset to 0 is not
       ''' restored here.
       ''' </summary>
       Private Sub Societe_Rafraichir_Liste_UnDelete(ByVal Id_Societe As Integer)

           Dim v_Row_Societe As ReflexClient.Common.dsSociete1.crmd_societeRow

           TopMost = True
           v_Row_Societe = Me.ds_ListeSociete.crmd_societe.FindByid_societe(Id_Societe)
           If v_Row_Societe Is Nothing = False Then
               v_Row_Societe.annule = False
               Me.ds_ListeSociete.AcceptChanges()
           End If
           TopMost = False
           BringToFront()

       End Sub

       ''' <summary>
       ''' Acts only on a loaded company in Modification mode. It asks _App_Societe for the
       ''' principal contact and copies its id and label into the complement row and the picker box
       ''' when the id differs. Champs_Verrouiller_Picker runs whether or not anything changed.
       ''' </summary>
       Public Sub Societe_Externe_Recharger_Contact_Principal()

           If Me.Row_DetailSociete Is Nothing = False Then
               If Me._ModeSaisie = eModeSaisie.Modification Then
                   Dim v_Contact_Principal As ReflexClient.Common.claElement
                   v_Contact_Principal = _App_Societe.Get_Contact_Principal(Me.Row_DetailSociete.id_societe)
                   If Me.Row_ComplementSociete.id_contact <> v_Contact_Principal.Id Then
                       Me.Row_ComplementSociete.id_contact = v_Contact_Principal.Id
                       Me.Row_ComplementSociete.nom_prenom_contact = v_Contact_Principal.Libelle
                       Me.txt_Contact_Principal.BoxText = v_Contact_Principal.Libelle
                   End If
                   Me.Champs_Verrouiller_Picker()
               End If
           End If

       End Sub

       ''' <summary>
       ''' Two-pass duplicate search over the company list. The first filter keeps rows that match
       ''' keys derived from the typed name. Each visible row is then ranked, and a second filter
       ''' keeps only rows ranked 4 or higher.
       ''' </summary>
       Private Sub Societe_Chercher_doublons()
           Dim v_UpdateHandle As String = ""
           Dim v_RowDoublon As dsSociete1.crmd_societeRow

           ' A new view is created on each call, so any earlier filter on dv_ListeDoublon is
           ' discarded.
           dv_ListeDoublon = New System.Data.DataView

           Me.dv_ListeDoublon.Table = Me.ds_ListeSociete.crmd_societe
           ' InitSearchRank runs first on the typed name. The three Ref_ keys used below, and
           ' CalcSearchRank in the loop, are read only after it.
           _oSoundex.InitSearchRank(txt_Societe.BoxText)
           SqlTools.addLikeStartFilter(v_UpdateHandle, _oSoundex.Ref_Exactly, "lib_societe")
           SqlTools.addLikeMidFilter(v_UpdateHandle, _oSoundex.Ref_Spelling, "soundex")
           SqlTools.addLikeMidFilter(v_UpdateHandle, _oSoundex.Ref_Soundex, "soundex")

           ' Restricts the candidates to rows with a positive company id.
           SqlTools.addAnd(v_UpdateHandle, " id_societe > 0")
           Try
               ' CaseSensitive is a property of the shared crmd_societe table, so LIKE comparisons
               ' on every view of that table become case-insensitive.
               dv_ListeDoublon.Table.CaseSensitive = False
               dv_ListeDoublon.RowFilter = v_UpdateHandle
           Catch
               dv_ListeDoublon.RowFilter = ""
               _WinBox.AffMsg_Erreur("Internal error : Invalid Filter String", "")
           End Try

           For Each v_DataRowView As DataRowView In dv_ListeDoublon
               v_RowDoublon = CType(v_DataRowView.Row, ReflexClient.Common.dsSociete1.crmd_societeRow)
               ' The rank is written into the rang column of the shared ds_ListeSociete rows, and
               ' the second filter reads that column.
               v_RowDoublon.rang = _oSoundex.CalcSearchRank(v_RowDoublon.lib_societe)
           Next

           ' The second pass re-applies the same conditions plus the rank threshold. For example,
           ' a row scored 3 drops out, while rows scored 4 or more stay.
           SqlTools.addAnd(v_UpdateHandle, " rang >= 4")
           Try
               dv_ListeDoublon.RowFilter = v_UpdateHandle
           Catch
               dv_ListeDoublon.RowFilter = ""
               _WinBox.AffMsg_Erreur("Internal error : Invalid Filter String", "")
           End Try
       End Sub
       ''' <summary>
       ''' Sends a SetFavori message for one company. Checked carries whether the company is being
       ''' added to or removed from the favourites.
       ''' </summary>
       Private Sub Favoris_Basculer(ByVal p_Id_Societe As Integer, ByVal p_Ajouter As Boolean)
           Dim v_Msg As New ReflexClient.Common.claMessengerSelection(eSchemaTable.Manuel, -1)
           v_Msg.Id_Table = eSchemaTable.Societe
           v_Msg.Checked = p_Ajouter
           v_Msg.ItemList.Add(p_Id_Societe, "", False)
           CalreVo.Wpf.Messenger.Default.Send(v_Msg, eMessengerContext.SetFavori)
       End Sub
       ''' <summary>
       ''' Records the consultation date through _App_Societe first, then announces the company as
       ''' the last selected item with Checked set to True.
       ''' </summary>
       Private Sub Recents_Basculer()

           _App_Societe.Update_Date_consultation(Row_DetailSociete.id_societe)

           Dim v_Msg As New ReflexClient.Common.claMessengerSelection(eSchemaTable.Manuel, -1)
           v_Msg.Id_Table = eSchemaTable.Societe
           v_Msg.Checked = True
           v_Msg.ItemList.Add(Row_DetailSociete.id_societe, "", False)
           CalreVo.Wpf.Messenger.Default.Send(v_Msg, eMessengerContext.SetLastSelectedItem)
       End Sub

       ''' <summary>
       ''' Builds the contacts grid's single table style with six columns. Each column's CellFormat
       ''' is wired to Contact_Formatter_Cellules, and Contact_Deconnecter_Evenements removes those
       ''' same handlers.
       ''' </summary>
       Private Sub Contact_Init_Grille()
           Dim i As Integer
           Dim v_DataGridTableStyle As DataGridTableStyle
           ' An upper bound of 5 gives six elements, indices 0 to 5, which matches the loop below.
           Dim v_DataGridTextBoxColumn(5) As CalreVo.Controls.VSDataGridTextBoxColumn

           v_DataGridTableStyle = New DataGridTableStyle()
           For i = 0 To 5
               v_DataGridTextBoxColumn(i) = New VSDataGridTextBoxColumn(i)
               AddHandler v_DataGridTextBoxColumn(i).CellFormat, AddressOf Contact_Formatter_Cellules
           Next i
           With gri_ListeContact
               .DataSource = Me.dv_ListeContact
               .DataMember = ""
               .TableStyles.Add(v_DataGridTableStyle)
           End With
           With v_DataGridTableStyle
               .GridColumnStyles.AddRange(v_DataGridTextBoxColumn)
               .GridLineColor = System.Drawing.Color.White
               .GridLineStyle = DataGridLineStyle.None
               .HeaderForeColor = System.Drawing.SystemColors.ControlText
               ' The style applies only to a source table named crmd_contact, which is the table
               ' behind dv_ListeContact.
               .MappingName = "crmd_contact"
               .ReadOnly = True
               .RowHeadersVisible = False
               .AllowSorting = True
           End With
           With v_DataGridTextBoxColumn(0)
               .HeaderText = ""
               .MappingName = "favori"
               .ReadOnly = True
               ' Width 0 hides the favori column but keeps it at index 0, where
               ' Contact_Formatter_Cellules reads it to colour favourite rows.
               .Width = 0
           End With
           With v_DataGridTextBoxColumn(1)
               .HeaderText = Me._oLocal.GetText(Asy.IdRes, "_#0052", "Civilité")
               .MappingName = "lib_civilite"
               .ReadOnly = True
               .Width = 35
           End With
           With v_DataGridTextBoxColumn(2)
               .HeaderText = Me._oLocal.GetText(Asy.IdRes, "_#0025", "Nom, prénom")
               .MappingName = "nom_prenom_contact"
               .ReadOnly = True
               .Width = 180
               .Autosize = True
           End With
           With v_DataGridTextBoxColumn(3)
               .HeaderText = Me._oLocal.GetText(Asy.IdRes, "_#0028", "Titre")
               .MappingName = "lib_titre"
               .ReadOnly = True
               .Width = 110
           End With
           With v_DataGridTextBoxColumn(4)
               .HeaderText = Me._oLocal.GetText(Asy.IdRes, "_#0026", "Société")
               .MappingName = "lib_societe"
               .Width = 200
               .Autosize = True
           End With
           With v_DataGridTextBoxColumn(5)
               .HeaderText = Me._oLocal.GetText(Asy.IdRes, "_#0047", "Etablissement")
               .MappingName = "lib_etablis"
               .ReadOnly = True
               .Width = 110
           End With
       End Sub


       ''' <summary>
       ''' Replaces dv_ListeContact with a fresh, unfiltered view on the contact table and rebinds
       ''' the grid to it. Rows stay unfiltered until Contact_Filtrer_Liste runs.
       ''' </summary>
       Public Sub Contact_Plug_Liste()

           Me.dv_ListeContact = New System.Data.DataView
           Me.dv_ListeContact.Table = Me.ds_ListeContact.crmd_contact

           Me.gri_ListeContact.DataSource = Me.dv_ListeContact
           Me.gri_ListeContact.DataMember = ""

       End Sub

       ''' <summary>
       ''' When the company has a group, the user's saved choice decides which radio is checked.
       ''' Without a group, company mode is forced and the group radio is disabled. Setting Checked
       ''' raises CheckedChanged, which re-filters the list.
       ''' </summary>
       Private Sub Contact_Agencer()

           If Me.Row_DetailSociete.id_groupe > 0 Then
               If Me._oBaseCliente.UserBaseSettings.frmDetailSociete_Contacts_Groupe Then
                   rad_ListeContacts_Groupe.Checked = True
               Else
                   rad_ListeContacts_Societe.Checked = True
               End If
               rad_ListeContacts_Groupe.Enabled = True
           Else
               rad_ListeContacts_Societe.Checked = True
               rad_ListeContacts_Groupe.Enabled = False
           End If


       End Sub
       Private Sub Contact_Sauver_Settings()

           ' The preference is saved only while the group radio is enabled, so opening a company
           ' with no group does not overwrite the choice saved for grouped companies.
           If rad_ListeContacts_Groupe.Enabled Then
               Me._oBaseCliente.UserBaseSettings.frmDetailSociete_Contacts_Groupe = rad_ListeContacts_Groupe.Checked
           End If

       End Sub
       ''' <summary>
       ''' Group mode applies only when its radio is checked and the company has a group; otherwise
       ''' the view shows this company's contacts. In both modes cancelled contacts are hidden and
       ''' rows are sorted by name.
       ''' </summary>
       Private Sub Contact_Filtrer_Liste()
           If rad_ListeContacts_Groupe.Checked AndAlso Me.Row_DetailSociete.id_groupe > 0 Then
               lbl_ts_Contact_Titre.Text = _oLocal.GetText(Asy.IdRes, "_#0096", "Liste des contacts dans le groupe")
               Me.dv_ListeContact.RowFilter = "id_groupe = " & Me.Row_DetailSociete.id_groupe & " and annule = 0 "
           Else
               lbl_ts_Contact_Titre.Text = _oLocal.GetText(Asy.IdRes, "_#0095", "Liste des contacts dans la société")
               Me.dv_ListeContact.RowFilter = "id_societe = " & Me.Row_DetailSociete.id_societe & " and annule = 0 "
           End If
           Me.dv_ListeContact.Sort = "nom_prenom_contact"

           ' Selection indices refer to positions in the view, and the new filter changes those
           ' positions, so the old selection is cleared before row 0 is selected.
           gri_ListeContact.UnSelectAllRows()

           If Me.dv_ListeContact.Count > 0 Then
               gri_ListeContact.Select(0)
           End If

           Formulaire_Rafraichir_Bar_Statut()
       End Sub

       ''' <summary>
       ''' When no DefInstance exists, a new frmDetailContact is created and initialised; the lines
       ''' below then read DefInstance.
       ''' </summary>
       Public Sub Contact_plug_formulaire_detail()

           If frmDetailContact.DefInstance Is Nothing Then
               Dim Frm As New frmDetailContact
               Frm.Formulaire_Initialiser(Me._oBag, Me._oUser, Me._oBaseCliente)
           End If
           ' The contact form gets this form's dataset objects themselves, not copies, so its
           ' changes appear directly in these lists.
           frmDetailContact.DefInstance.ds_ListeSociete = Me.ds_ListeSociete
           frmDetailContact.DefInstance.ds_ListeContact = Me.ds_ListeContact

       End Sub

       ''' <summary>
       ''' A minimised form is restored; otherwise it is shown. In both cases it is brought to the
       ''' front.
       ''' </summary>
       Public Sub Contact_show_formulaire_detail()

           If frmDetailContact.DefInstance.WindowState = FormWindowState.Minimized Then
               frmDetailContact.DefInstance.WindowState = FormWindowState.Normal
           Else
               frmDetailContact.DefInstance.Show()
           End If
           frmDetailContact.DefInstance.BringToFront()

       End Sub

       ''' <summary>
       ''' Resets navigation to no records, passes the forced company and establishment, and opens
       ''' the form in Ajout mode. The second argument is True only when a company id above 0 is
       ''' forced. The form is shown only if Formulaire_Configurer returns True.
       ''' </summary>
       Public Sub Contact_Nouveau(ByVal p_Id_Societe_Forcee As Integer, ByVal p_Id_Etablis_Force As Integer)

           Contact_plug_formulaire_detail()
           frmDetailContact.DefInstance._oNavigation.Reset(0)
           frmDetailContact.DefInstance._Id_Societe_Forcee = p_Id_Societe_Forcee
           frmDetailContact.DefInstance._Id_Etablis_Force = p_Id_Etablis_Force
           If frmDetailContact.DefInstance.Formulaire_Configurer(eModeSaisie.Ajout, p_Id_Societe_Forcee > 0) Then
               Contact_show_formulaire_detail()
           End If
       End Sub

       ''' <summary>
       ''' Fills the contact form's navigation list and opens it in Modification mode. With one
       ''' selected row, or with row selection disabled, every contact in the view is navigable.
       ''' With several selected rows, only those rows are.
       ''' </summary>
       Public Sub Contact_Modifier()

           Dim i As Integer
           Dim v_Index As Integer
           Dim v_DataView As DataView
           Dim v_DataRow As DataRow
           Dim v_Count As Integer

           v_DataView = CType(Me.gri_ListeContact.DataSource, DataView)
           Call Contact_plug_formulaire_detail()

           v_Count = Me.gri_ListeContact.GetSelection_Count
           ' The form shows a "select a row" message when row selection is on and nothing is
           ' selected, or when it is off and there is no current row.
           If (v_Count = 0 And Me.gri_ListeContact.RowSelectionEnabled) OrElse (Me.gri_ListeContact.CurrentRowIndex = -1 And Me.gri_ListeContact.RowSelectionEnabled = False) Then
               Me._WinBox.AffMsg_Selectionner_ligne()
           Else
               If v_Count = 1 OrElse Me.gri_ListeContact.RowSelectionEnabled = False Then
                   ' v_Count is reused here to hold the number of rows in the view.
                   v_Count = v_DataView.Count
                   If v_Count > 0 Then

                       frmDetailContact.DefInstance._oNavigation.Reset(v_Count)
                       ' Index is set before the ids are added, which works because navigation
                       ' order equals view order. For example, 10 rows with current row 3 give 10
                       ' ids and Index 3.
                       frmDetailContact.DefInstance._oNavigation.Index = Me.gri_ListeContact.CurrentRowIndex

                       For Each v_DataRowView As DataRowView In v_DataView
                           v_DataRow = v_DataRowView.Row
                           frmDetailContact.DefInstance._oNavigation.Add(CInt(v_DataRow.Item("id_contact")))
                       Next
                   Else
                       ' An empty view returns without opening the contact form.
                       Exit Sub
                   End If
               Else

                   ' Only the selected rows are added. Index is set to the slot that Add returns
                   ' for the grid's current row, so it stays at the default if the current row is
                   ' not selected.
                   frmDetailContact.DefInstance._oNavigation.Reset(v_Count)
                   i = Me.gri_ListeContact.GetSelection_FirstRowIndex

                   Do While i > -1
                       v_DataRow = v_DataView.Item(i).Row
                       v_Index = frmDetailContact.DefInstance._oNavigation.Add(CInt(v_DataRow.Item("id_contact")))
                       If i = Me.gri_ListeContact.CurrentRowIndex Then
                           frmDetailContact.DefInstance._oNavigation.Index = v_Index
                       End If
                       i = Me.gri_ListeContact.GetSelection_NextRowIndex(i)
                   Loop

               End If

               If frmDetailContact.DefInstance.Formulaire_Configurer(eModeSaisie.Modification, False) Then
                   Contact_show_formulaire_detail()
               End If
           End If

       End Sub

       ''' <summary>
       ''' Deletes the selected contacts through the contact form. It first records each selected
       ''' row's view index, id and name, then deletes in a second pass, so the records do not
       ''' depend on the view while it changes.
       ''' </summary>
       Public Sub Contact_Supprimer()

           Dim i As Integer
           Dim v_DataView As DataView
           Dim v_Row_Contact As ReflexClient.Common.dsContact1.crmd_contactRow
           Dim v_Count As Integer
           Dim v_Index_Ligne() As Integer
           Dim v_Id_Contact() As Integer
           Dim v_Nb_ContactToDelete As Integer
           Dim v_With_lib_Contact() As String
           Dim v_Index_ContactSupprimes As Integer
           ' Counts the deletions that have succeeded so far. Each stored view index is reduced by
           ' this count before its row is unselected.
           Dim v_Index_Correction As Integer = 0

           v_DataView = CType(Me.gri_ListeContact.DataSource, DataView)
           Call Contact_plug_formulaire_detail()

           v_Count = Me.gri_ListeContact.GetSelection_Count
           If v_Count = 0 Then
               Me._WinBox.AffMsg_Selectionner_ligne()
           Else
               ReDim v_Index_Ligne(v_Count - 1)
               ReDim v_Id_Contact(v_Count - 1)
               ReDim v_With_lib_Contact(v_Count - 1)

               v_Index_ContactSupprimes = -1
               i = Me.gri_ListeContact.GetSelection_FirstRowIndex
               Do While i > -1
                   v_Row_Contact = CType(v_DataView.Item(i).Row, ReflexClient.Common.dsContact1.crmd_contactRow)
                   v_Index_ContactSupprimes = v_Index_ContactSupprimes + 1
                   v_Index_Ligne(v_Index_ContactSupprimes) = i
                   v_Id_Contact(v_Index_ContactSupprimes) = v_Row_Contact.id_contact
                   v_With_lib_Contact(v_Index_ContactSupprimes) = v_Row_Contact.nom_prenom_contact
                   i = Me.gri_ListeContact.GetSelection_NextRowIndex(i)
               Loop

               For v_Index_ContactSupprimes = 0 To v_Count - 1
                   If frmDetailContact.DefInstance.Contact_Externe_Supprimer(Me._oBag, v_Id_Contact(v_Index_ContactSupprimes), v_With_lib_Contact(v_Index_ContactSupprimes)) Then
                       ' Worked case: rows 2 and 5 are selected. After row 2 is deleted, the
                       ' correction becomes 1, so row 5 is unselected at 5 - 1 = 4. A failed
                       ' deletion leaves the correction unchanged.
                       Me.gri_ListeContact.UnselectRemovedRow(v_Index_Ligne(v_Index_ContactSupprimes) - v_Index_Correction)
                       v_Index_Correction = v_Index_Correction + 1
                   End If
               Next
           End If

       End Sub

       ''' <summary>
       ''' Sets or clears favori on each selected contact, walking the selection from last to first.
       ''' It then sends all the ids in one SetFavori message, whose Checked value matches the new
       ''' state.
       ''' </summary>
       Public Sub Contact_Basculer_Favoris(ByVal [Value] As Boolean)

           Dim v_DataView As DataView
           Dim v_Row_Contact As ReflexClient.Common.dsContact1.crmd_contactRow
           Dim i As Integer
           Dim v_Favori As New ReflexClient.Common.claMessengerSelection(eSchemaTable.Manuel, -1)
           v_DataView = CType(Me.gri_ListeContact.DataSource, DataView)

           v_Favori.Id_Table = eSchemaTable.Contact
           v_Favori.Checked = Value

           i = Me.gri_ListeContact.GetSelection_LastRowIndex()
           Do While i > -1
               v_Row_Contact = CType(v_DataView.Item(i).Row, ReflexClient.Common.dsContact1.crmd_contactRow)
               v_Favori.ItemList.Add(v_Row_Contact.id_contact, "", False)
               v_Row_Contact.favori = Value
               i = Me.gri_ListeContact.GetSelection_PrevRowIndex(i)
           Loop

           ' AcceptChanges on the whole ds_ListeContact commits these flag changes together with
           ' any other pending change in that dataset.
           Me.ds_ListeContact.AcceptChanges()

           CalreVo.Wpf.Messenger.Default.Send(v_Favori, eMessengerContext.SetFavori)

       End Sub

       ''' <summary>
       ''' Mirrors Contact_Init_Grille by removing the CellFormat handlers from the first table
       ''' style's columns. Any exception is swallowed.
       ''' </summary>
       Private Sub Contact_Deconnecter_Evenements()

           Try
               If Me.gri_ListeContact.TableStyles.Count > 0 Then
                   For Each v_ColumnsStyle As DataGridColumnStyle In Me.gri_ListeContact.TableStyles(0).GridColumnStyles
                       If TypeOf v_ColumnsStyle Is VSDataGridTextBoxColumn Then
                           RemoveHandler DirectCast(v_ColumnsStyle, VSDataGridTextBoxColumn).CellFormat, AddressOf Contact_Formatter_Cellules
                       End If
                   Next
               End If
           Catch
           End Try
       End Sub

       ''' <summary>
       ''' Applies the grid's standard brushes first, then paints favourite rows blue unless the row
       ''' is selected. The favourite flag is read from hidden column 0.
       ''' </summary>
       Private Sub Contact_Formatter_Cellules(ByVal sender As Object, ByVal e As CalreVo.Controls.VSFormatCellEventArgs)
           gri_ListeContact.SetRowBrushes(e)
           If Me.gri_ListeContact.Item(e.Row, 0) = True AndAlso e.RowState <> eDataGridRowState.Selected Then
               e.ForeBrush = New System.Drawing.SolidBrush(System.Drawing.Color.Blue)
           End If
       End Sub

       ''' <summary>
       ''' Both radios share this handler. Switching between them raises CheckedChanged on each
       ''' radio, so the list can be filtered twice in one switch.
       ''' </summary>
       Private Sub rad_ListeContacts_xxx_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rad_ListeContacts_Groupe.CheckedChanged, rad_ListeContacts_Societe.CheckedChanged
           Contact_Filtrer_Liste()
       End Sub

       Private Sub btn_ts_Contact_Nouveau_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_ts_Contact_Nouveau.Click
           Contact_Nouveau(Me.Row_DetailSociete.id_societe, 0)
       End Sub
       Private Sub btn_ts_Contact_Modifier_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_ts_Contact_Modifier.Click
           Contact_Modifier()
       End Sub
       Private Sub btn_ts_Contact_Supprimer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_ts_Contact_Supprimer.Click
           Contact_Supprimer()
       End Sub

       Private Sub btn_ts_Contact_Favoris_Ajouter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_ts_Contact_Favoris_Ajouter.Click
           Contact_Basculer_Favoris(True)
       End Sub
       Private Sub btn_ts_Contact_Favoris_Retirer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_ts_Contact_Favoris_Retirer.Click
           Contact_Basculer_Favoris(False)
       End Sub
       Private Sub gri_ListeContact_DoubleClick(ByVal sender As Object, ByVal e As CalreVo.Controls.VSCellPositionEventArgs) Handles gri_ListeContact.DoubleClick
           Contact_Modifier()
       End Sub
       ''' <summary>
       ''' The New Contact menu item's enabled state decides whether a double-click on empty grid
       ''' space creates a contact.
       ''' </summary>
       Private Sub gri_Listecontact_BackgroundDoubleClick() Handles gri_ListeContact.BackgroundDoubleClick
           If Me.mnu_NouveauContact.Enabled Then
               Me.Contact_Nouveau(Me.Row_DetailSociete.id_societe, 0)
           End If
       End Sub
       Private Sub gri_ListeContact_LeftClick(ByVal sender As Object, ByVal e As VSCellPositionEventArgs) Handles gri_ListeContact.LeftClick
           ' Cells holding DBNull get no tooltip; any other value is shown as text.
           If Not IsDBNull(gri_ListeContact.Item(e.Row, e.Column)) Then
               _ToolTip.SetToolTip(gri_ListeContact, CStr(gri_ListeContact.Item(e.Row, e.Column)))
           End If

       End Sub
       Private Sub gri_ListeContact_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles gri_ListeContact.KeyDown
           ' The Delete key deletes only while the Delete Contact menu item is enabled.
           If e.KeyCode = Keys.Delete AndAlso Me.mnu_SupprimerContact.Enabled Then
               Me.Contact_Supprimer()
           End If
       End Sub

       ''' <summary>
       ''' Follows the same pattern as the contact form. Three datasets are shared by reference, but
       ''' ds_ListeOpport_Soc is passed as a DataSet.Copy, so the establishment form's opportunity
       ''' changes do not reach this form's dataset.
       ''' </summary>
       Public Sub Etablis_plug_formulaire_detail()

           If frmDetailEtablis.DefInstance Is Nothing Then
               Dim Frm As New frmDetailEtablis
               Frm.Formulaire_Initialiser(Me._oBag, Me._oUser, Me._oBaseCliente)
           End If
           With frmDetailEtablis.DefInstance

               .ds_ListeEtablis = Me.ds_ListeEtablis
               .ds_ListeContact = Me.ds_ListeContact
               .ds_ListeSociete = Me.ds_ListeSociete
               .ds_ListeOpport_Soc = CType(Me.ds_ListeOpport_Soc.Copy, ReflexClient.Common.dsOpport1)

           End With

       End Sub

       ''' <summary>
       ''' Restores the establishment form if it is minimised, otherwise shows it, and brings it to
       ''' the front in both cases.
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

   End Class
