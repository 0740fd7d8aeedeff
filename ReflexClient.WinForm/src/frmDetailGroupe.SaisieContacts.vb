' Loads one group record into ds_DetailGroupe, drives its entry modes, and saves, deletes or
' reactivates it through _App_Groupe, announcing each change to other screens with a Messenger
' message. It also manages the grid of the group's contacts: column setup, binding to a DataView,
' filtering on the loaded group, favourites, and handing selected contacts to the shared contact
' and company detail forms. row_DetailGroupe, _ModeSaisie, _oNavigation and the _FormulaireCharge
' flag form the shared state: the flag is cleared while a load or database call runs and set again
' on every exit path. Contact_Init_Grille and Contact_Plug_Liste must run before any filtering,
' and row_DetailGroupe must be set before the lists are filtered.
Imports ReflexClient.AppLayer
Imports ReflexClient.Common
Imports ReflexClient.Controles
Imports ReflexClient.Controles.claWPF
Imports CalreVo.Kernel
Imports CalreVo.Wpf

Partial Public Class frmDetailGroupe
    Inherits System.Windows.Forms.Form

    '--- Données

    '--- Row

    '--- Applicatif

    '--- CONTROLES

    '--- Formulaire

    '--- Composants

    '--- Fenêtre

    '--- Control Graphiques

#Region "Groupe - Fonctions saisie, création, suppression"

    '----------------------------------------------------------------------------
    ' Charger Groupe
    '----------------------------------------------------------------------------
    '
    Private Function Groupe_Saisie_Charger(ByVal p_Depuis_LivreBord As Boolean) As Boolean

        ' Loads the group whose key _oNavigation gives, fills its lists and memos, chooses the
        ' entry mode and lays out the form; returns False only when no group row comes back.
        Cursor.Current = Cursors.WaitCursor
        Me.SuspendLayout()
        _FormulaireCharge = False

        ' The flag makes GetCurrentKey return the key from the logbook rather than the current
        ' navigation key.
        _App_Groupe.Fill_Detail_Groupe(ds_DetailGroupe, _oNavigation.GetCurrentKey(p_Depuis_LivreBord))
        ' On an empty result the layout and cursor are restored here exactly as at the normal end,
        ' so the form is not left with layout suspended.
        If ds_DetailGroupe.crmd_groupe.Rows.Count = 0 Then
            _WinBox.AffMsg_Erreur("Internal error : 'Groupe' not found", "")
            If Me.Visible Then
                Me.Hide()
            End If
            Me.ResumeLayout()
            Cursor.Current = Cursors.Default
            Return False
        End If
        ' Every later step and every list filter reads id_groupe from this row.
        row_DetailGroupe = ds_DetailGroupe.crmd_groupe.Rows(0)

        ' The lists are loaded first so that Formulaire_Filtrer_Listes has rows to filter.
        Opport_Groupe_Charger_Liste()
        Opport_conc_Charger_Liste()
        Opport_part_Charger_Liste()

        _WinMemo.Charger_Liste(row_DetailGroupe.id_groupe)

        Formulaire_Filtrer_Listes()

        ' Users without CRM modification rights get partial entry, which makes
        ' Groupe_Saisie_Enregistrer discard their edits instead of saving them.
        _ModeSaisie = IIf(_oBag.UserInfo.Modification_CRM_Autorisee, eModeSaisie.eSaisieModif, eModeSaisie.eSaisiePartielle)

        _FormulaireCharge = True
        ' Marks the freshly loaded rows as unchanged, so the HasChanges test in
        ' Groupe_Saisie_Enregistrer only sees edits made after loading.
        ds_DetailGroupe.AcceptChanges()

        ' Puts the bound controls on the single group row.
        Me.BindingContext(ds_DetailGroupe.crmd_groupe).Position = 0

        ' A load that came from the logbook does not write it again.
        If (Not p_Depuis_LivreBord) Then
            _oNavigation.LivreBord_Write()
        End If

        Recents_Basculer()
        Navigation_Agencer()
        Formulaire_Agencer()

        Formulaire_Titrer()
        ' Focus goes to the group label only when the general screen is shown.
        If _EcranCourant = eEcran.GENERAL Then
            Me.ActiveControl = txt_Lib_Groupe
            txt_Lib_Groupe.Focus()
        End If

        Me.ResumeLayout()
        Cursor.Current = Cursors.Default
        Return True

    End Function

    '----------------------------------------------------------------------------
    ' Basculer le Drawer en mode : Creation - Modif du Groupe
    '----------------------------------------------------------------------------
    '
    Private Sub Groupe_Saisie_Basculer_Creation_Modif()

        ' Runs after a successful creation: the form switches to modification mode, the memos take
        ' the new group's key, and the new id is added to navigation as the current entry.
        _ModeSaisie = eModeSaisie.eSaisieModif

        ' Memos
        _WinMemo.Id_Cle = row_DetailGroupe.id_groupe

        Formulaire_Filtrer_Listes()

        ' Add returns the position of the added key, which becomes the current navigation index.
        _oNavigation.Index = _oNavigation.Add(row_DetailGroupe.id_groupe)
        _oNavigation.LivreBord_Write()
        Navigation_Agencer()

        ChangementAffichage_general()

        Formulaire_Agencer()

        ' With the default resource text, a group "Alpha" with id 42 gives the title "Alpha
        ' [Groupe #42]".
        Me.Text = row_DetailGroupe.lib_groupe
        Me.Text = Me.Text & "  [" & _oLocal.GetText(Asy.IdRes, "_#0016", "Groupe") & " #" & row_DetailGroupe.id_groupe & "]"

    End Sub '---

    ''' <summary>
    ''' Reapplies the filter of each list and of the memo list; called after loading and after
    ''' creation because the contact filter depends on row_DetailGroupe.id_groupe.
    ''' </summary>
    Private Sub Formulaire_Filtrer_Listes()

        ' listes
        Contact_Filtrer_Liste()
        Societe_Filtrer_Liste()
        Opport_Filtrer_Liste()
        Opport_conc_Filtrer_Liste()
        Opport_part_Filtrer_Liste()

        ' memos
        _WinMemo.Filtrer_Liste()


    End Sub

    '----------------------------------------------------------------------------
    ' Valider Groupe
    '----------------------------------------------------------------------------
    '
    Private Function Groupe_Saisie_Valider() As Boolean

        ' Only the VSTextBox controls of the general tab are checked; any failure stops the save.
        If Not _oVSCtlManager.Valider_Saisie_VSTextBox(ong_General.Controls) Then
            Return False
        End If

        Return True

    End Function

    '----------------------------------------------------------------------------
    ' Enregistrer Groupe
    '----------------------------------------------------------------------------
    '
    Private Function Groupe_Saisie_Enregistrer(ByVal p_Confirmer As Boolean) As Boolean

        ' Returns True when nothing has to be saved, when the user declines, or when saving
        ' succeeds; returns False only when validation or the database call fails.
        Dim bln_Result As Boolean
        Dim Str_Msg As String
        Dim Str_Title As String

        ' Read-only or no mode: nothing to save.
        If _ModeSaisie = eModeSaisie.eLectureSeule _
        Or _ModeSaisie = eModeSaisie.eAucunMode Then
            Return True
        End If

        ' In partial entry, pending edits are cancelled instead of saved.
        If _ModeSaisie = eModeSaisie.eSaisiePartielle Then
            Groupe_Saisie_Abandonner()
            Return True
        End If

        If Not Groupe_Saisie_Valider() Then
            Return False
        End If

        ' Pushes the value still being edited in a bound control into the row; without it the last
        ' typed field would be neither saved nor seen by the change check.
        Me.BindingContext(ds_DetailGroupe.crmd_groupe).EndCurrentEdit()

        ' In creation mode a "No" answer cancels the new group's edits and still returns True.
        If _ModeSaisie = eModeSaisie.eSaisieCreation Then

            If p_Confirmer Then
                Str_Title = _oLocal.GetText(Asy.IdRes, "_#0065", "Création d'un groupe")
                ' %1 is replaced by the group label.
                Str_Msg = _oLocal.GetText(Asy.IdRes, "_#0069", "Voulez-vous enregistrer le nouveau groupe %1 ?", row_DetailGroupe.lib_groupe)
                If _WinBox.AffMsg_Question_YesNo(Str_Msg, Str_Title, MessageBoxIcon.Question) = DialogResult.No Then
                    Groupe_Saisie_Abandonner()
                    Return True
                End If
            End If

            bln_Result = Groupe_Data_Creer()
            If bln_Result Then
                ' Only a successful insert moves the form into modification mode.
                Groupe_Saisie_Basculer_Creation_Modif()
            End If

        ElseIf _ModeSaisie = eModeSaisie.eSaisieModif Then

            ' With no changes there is neither a prompt nor a database call.
            If Not DatasetTools.HasChanges(ds_DetailGroupe) Then
                Return True
            End If

            If p_Confirmer Then
                Str_Title = _oLocal.GetText(Asy.IdRes, "_#0066", "Modification d'un groupe")
                Str_Msg = _oLocal.GetText(Asy.IdRes, "_#0071", "Voulez-vous enregistrer les modifications apportées au groupe %1 ?", row_DetailGroupe.lib_groupe)
                If _WinBox.AffMsg_Question_YesNo(Str_Msg, Str_Title, MessageBoxIcon.Question) = DialogResult.No Then
                    Groupe_Saisie_Abandonner()
                    Return True
                End If
            End If

            bln_Result = Groupe_Data_Modifier()
        End If

        ' If _ModeSaisie matches none of the branches, bln_Result keeps its default False.
        If bln_Result Then
            Formulaire_Titrer()
        End If

        Return bln_Result
    End Function

    ''' <summary>
    ''' Deletes a group chosen outside the form. If it is the group currently shown,
    ''' Groupe_Saisie_Supprimer takes over so that the form reloads or hides; otherwise the user
    ''' confirms, the row is deleted, and its key leaves the navigation list.
    ''' </summary>
    Public Function Groupe_Externe_Supprimer(Id_Groupe As Int32, Lib_Groupe As String) As Boolean

        Dim bln_SelectionDansFormulaire As Boolean
        Dim Str_Msg As String
        Dim ttl As String

        bln_SelectionDansFormulaire = False
        ' row_DetailGroupe is Nothing when no group has been loaded, so no comparison is made.
        If Not row_DetailGroupe Is Nothing Then
            bln_SelectionDansFormulaire = (Id_Groupe = row_DetailGroupe.id_groupe)
        End If

        If bln_SelectionDansFormulaire Then
            Return Groupe_Saisie_Supprimer()
        End If

        Str_Msg = _oLocal.GetText(Asy.IdRes, "_#0074", "%1 va être supprimé de la liste des groupes.", Lib_Groupe) & vbCrLf &
                  _oLocal.GetText(Asy.IdRes, "_#0044", "Confirmez-vous ?")
        ttl = _oLocal.GetText(Asy.IdRes, "_#0075", "Suppression d'un groupe")
        If _WinBox.AffMsg_Question_YesNo(Str_Msg, ttl, MessageBoxIcon.Warning) = DialogResult.No Then
            Return False
        End If

        If Not Groupe_Data_Supprimer(Id_Groupe) Then
            Return False
        End If

        ' The deleted key is removed so that navigation cannot reach it again.
        _oNavigation.RemoveKey(Id_Groupe)
        Navigation_Agencer()

        Return True
    End Function

    Private Function Groupe_Saisie_Supprimer() As Boolean
        Dim Id_Groupe As Integer

        Dim Str_Msg As String
        Dim ttl As String

        ' After confirmation and deletion, edits are cancelled; RemoveCurrentKey decides whether
        ' another group remains to load, otherwise the form is hidden.
        Id_Groupe = row_DetailGroupe.id_groupe
        Str_Msg = _oLocal.GetText(Asy.IdRes, "_#0074", "%1 va être supprimé de la liste des groupes.", row_DetailGroupe.lib_groupe) & vbCrLf &
                  _oLocal.GetText(Asy.IdRes, "_#0044", "Confirmez-vous ?")
        ttl = _oLocal.GetText(Asy.IdRes, "_#0075", "Suppression d'un groupe")
        If _WinBox.AffMsg_Question_YesNo(Str_Msg, ttl, MessageBoxIcon.Warning) = DialogResult.No Then
            Return False
        End If

        If Not Groupe_Data_Supprimer(row_DetailGroupe.id_groupe) Then
            Return False
        End If

        Groupe_Saisie_Abandonner()

        ' A True result loads the next navigation key; False means no key is left.
        If _oNavigation.RemoveCurrentKey Then
            Groupe_Saisie_Charger(False)
        Else
            Me.Hide()
        End If

        Return True

    End Function

    Private Function Groupe_Saisie_Reactiver() As Boolean

        ' After reactivation the edits are cancelled and the group is reloaded, so the form shows
        ' the database state.
        If Not Groupe_Data_Reactiver(row_DetailGroupe.id_groupe) Then
            Return False
        End If

        Groupe_Saisie_Abandonner()

        Groupe_Saisie_Charger(False)

        Return True
    End Function

    '----------------------------------------------------------------------------
    ' Abandonner Groupe
    '----------------------------------------------------------------------------
    '
    Private Sub Groupe_Saisie_Abandonner()

        ' Discards pending edits in the bound controls; the read-only mode then makes
        ' Groupe_Saisie_Enregistrer return True at once.
        Me.BindingContext(ds_DetailGroupe.crmd_groupe).CancelCurrentEdit()
        _ModeSaisie = eModeSaisie.eLectureSeule
    End Sub

#End Region

#Region "Groupe - moteur données : 4 accès DB"

    Private Function Groupe_Data_Creer() As Boolean

        ' Inserts the group through the application layer. On failure the layer's ErrorMsg is
        ' shown and the flag is restored before returning False.
        _FormulaireCharge = False

        If Not _App_Groupe.Add_Detail_Groupe(ds_DetailGroupe) Then
            Dim msg_Titre = _oLocal.GetText(Asy.IdRes, "_#0065", "Création d'un groupe")
            Dim msg_Texte As String = _oLocal.GetText(Asy.IdRes, "_#0058", "Création impossible") & " : " & _App_Groupe.ErrorMsg
            _WinBox.AffMsg_Erreur(msg_Texte, msg_Titre)
            _FormulaireCharge = True
            Return False
        End If
        ' Marks the inserted rows as saved so they are not seen as changes again.
        ds_DetailGroupe.AcceptChanges()

        ' Reads id_groupe after the insert, so the message carries the id that Add_Detail_Groupe
        ' leaves in the row.
        Groupe_Rafraichir_Liste_Update_WPF(row_DetailGroupe.id_groupe)

        _FormulaireCharge = True
        Return True

    End Function

    '----------------------------------------------------------------------------
    '
    '----------------------------------------------------------------------------
    '
    Private Function Groupe_Data_Modifier() As Boolean

        Dim msg_Texte As String
        Dim msg_Titre As String
        ' Same pattern as creation: flag cleared, update, error with ErrorMsg on failure,
        ' AcceptChanges and broadcast on success.
        _FormulaireCharge = False

        If Not _App_Groupe.Update_Detail_Groupe(ds_DetailGroupe) Then
            msg_Titre = _oLocal.GetText(Asy.IdRes, "_#0066", "Modification d'un groupe")
            msg_Texte = _oLocal.GetText(Asy.IdRes, "_#0059", "Modification impossible") & " : " & _App_Groupe.ErrorMsg
            _WinBox.AffMsg_Erreur(msg_Texte, msg_Titre)
            _FormulaireCharge = True
            Return False
        End If
        ds_DetailGroupe.AcceptChanges()

        '--- Refresh de la liste 'Groupes'
        Groupe_Rafraichir_Liste_Update_WPF(row_DetailGroupe.id_groupe)

        ' The company list is refreshed as well as the group list.
        Societe_Rafraichir_Liste_Update()

        _FormulaireCharge = True
        Return True

    End Function

    '----------------------------------------------------------------------------
    '
    '----------------------------------------------------------------------------
    '
    Private Function Groupe_Data_Supprimer(ByVal p_Id_Groupe As Integer) As Boolean
        Dim msg_Texte As String
        Dim msg_Titre As String

        ' Works from an id, so it also serves groups not loaded in the form; on success the group
        ' is taken out of the favourites before the update is broadcast.
        _FormulaireCharge = False

        If Not _App_Groupe.Remove_Groupe(p_Id_Groupe) Then

            msg_Titre = _oLocal.GetText(Asy.IdRes, "_#0075", "Suppression d'un groupe")
            msg_Texte = _oLocal.GetText(Asy.IdRes, "_#0051", "Suppression impossible") & " : " & _App_Groupe.ErrorMsg

            _WinBox.AffMsg_Erreur(msg_Texte, msg_Titre)

            _FormulaireCharge = True
            Return False
        End If

        ' retrait du groupe en favori
        Favoris_Basculer(p_Id_Groupe, False)

        '--- Refresh de la liste 'Groupes'
        Groupe_Rafraichir_Liste_Update_WPF(p_Id_Groupe)

        _FormulaireCharge = True

        Return True

    End Function

    '----------------------------------------------------------------------------
    '
    '----------------------------------------------------------------------------
    '
    Private Function Groupe_Data_Reactiver(ByVal p_Id_Groupe As Integer) As Boolean
        Dim msg_Texte As String
        Dim msg_Titre As String

        ' Reactivates by id; the loaded row's annule flag is cleared locally so it matches the
        ' database.
        _FormulaireCharge = False

        If Not _App_Groupe.UnRemove_Groupe(p_Id_Groupe) Then

            msg_Titre = _oLocal.GetText(Asy.IdRes, "_#0355", "Réactivation d'un groupe")
            msg_Texte = _oLocal.GetText(Asy.IdRes, "_#0264", "Réactivation impossible") & " : " & _App_Groupe.ErrorMsg

            _WinBox.AffMsg_Erreur(msg_Texte, msg_Titre)

            _FormulaireCharge = True
            Return False
        End If

        ' The row may be Nothing when no group is loaded in the form.
        If row_DetailGroupe IsNot Nothing Then
            row_DetailGroupe.annule = False
        End If

        '--- Refresh de la liste 'Groupes'
        Groupe_Rafraichir_Liste_Update_WPF(p_Id_Groupe)

        _FormulaireCharge = True

        Return True

    End Function

    '----------------------------------------------------------------------------
    ' Called when a Groupe is added or updated
    '----------------------------------------------------------------------------
    '
    Private Sub Groupe_Rafraichir_Liste_Update_WPF(ByVal p_Id_Groupe As Integer)
        ' Builds a selection message for the group table holding the single id and sends it under
        ' the eGroupeUpdate context; creation, update, deletion and reactivation all use it. The
        ' constructor values are replaced at once by the group table.
        Dim oMsg As New claMessengerSelection(eSchemaTable.eNone, -1)
        oMsg.Id_Table = eSchemaTable.eGroupe
        oMsg.ItemList.Add(p_Id_Groupe, "", False)
        Messenger.Default.Send(Of claMessengerSelection)(oMsg, eMessengerContext.eGroupeUpdate)

    End Sub


#End Region

#Region "Contact - Fonctions Saisie, Creation, suppression"


    ''' <summary>
    ''' Creates and initialises the shared contact detail form when DefInstance is Nothing, then
    ''' gives it this form's company and contact list datasets.
    ''' </summary>
    Public Sub Contact_plug_formulaire_detail()

        If frmDetailContact.DefInstance Is Nothing Then
            Dim new_form = New frmDetailContact
            new_form.Formulaire_Initialiser(_oBag, _oUser, _oBaseCliente)
        End If
        frmDetailContact.DefInstance.ds_ListeSociete = Me.ds_ListeSociete
        frmDetailContact.DefInstance.ds_ListeContact = Me.ds_ListeContact

    End Sub

    Public Sub Contact_show_formulaire_detail()
        ' A minimised form is restored; otherwise it is shown. In both cases it is brought to the
        ' front.
        If frmDetailContact.DefInstance.WindowState = FormWindowState.Minimized Then
            frmDetailContact.DefInstance.WindowState = FormWindowState.Normal
        Else
            frmDetailContact.DefInstance.Show()
        End If
        frmDetailContact.DefInstance.BringToFront()
    End Sub

    ''' <summary>
    ''' Opens the contact form in creation mode with an empty navigation list and the forced company
    ''' and establishment ids; the boolean is True only for a company id above 0, so 0 means no
    ''' forced company.
    ''' </summary>
    Public Sub Contact_Nouveau(p_Id_Societe_Forcee As Int32, p_Id_Etablis_Force As Int32)

        Contact_plug_formulaire_detail()

        frmDetailContact.DefInstance._oNavigation.Reset(0)
        frmDetailContact.DefInstance._Id_Societe_Forcee = p_Id_Societe_Forcee
        frmDetailContact.DefInstance._Id_Etablis_Force = p_Id_Etablis_Force

        If frmDetailContact.DefInstance.Formulaire_Configurer(eModeSaisie.eSaisieCreation, p_Id_Societe_Forcee > 0) Then
            Contact_show_formulaire_detail()
        End If

    End Sub

    ''' <summary>
    ''' Hands the contact form a navigation list of contact ids and the index to start on, then
    ''' opens it in modification mode if configuration succeeds.
    ''' </summary>
    Public Sub Contact_Modifier()

        Dim i As Integer
        Dim j As Integer
        Dim DV_Listes As DataView
        Dim NbItemSelected As Integer
        Dim Row As DataRow

        DV_Listes = gri_ListeContact.DataSource
        Contact_plug_formulaire_detail()

        NbItemSelected = gri_ListeContact.GetSelection_Count()

        ' And binds tighter than OrElse: the test fails with no selected row in row-selection
        ' mode, or with no current row when row selection is off.
        If NbItemSelected = 0 And gri_ListeContact.RowSelectionEnabled OrElse _
           gri_ListeContact.CurrentRowIndex = -1 And Not gri_ListeContact.RowSelectionEnabled Then
            _WinBox.AffMsg_Selectionner_ligne()
            Exit Sub
        End If

        ' One selected row, or row selection off: every row of the view is handed over in view
        ' order, and the index is the current row. Example: 5 rows, current row 2 gives 5 keys and
        ' index 2.
        If NbItemSelected = 1 OrElse Not gri_ListeContact.RowSelectionEnabled Then

            NbItemSelected = DV_Listes.Count()
            If NbItemSelected = 0 Then
                Exit Sub
            End If

            frmDetailContact.DefInstance._oNavigation.Reset(NbItemSelected)
            frmDetailContact.DefInstance._oNavigation.Index = gri_ListeContact.CurrentRowIndex
            For Each Row_View As DataRowView In DV_Listes
                Row = Row_View.Row
                frmDetailContact.DefInstance._oNavigation.Add(Row("id_contact"))
            Next

        Else

            ' Several selected rows: only those are handed over, and the index points at the
            ' current row if it is among them. Example: rows 1, 3 and 4 with current row 3 give
            ' keys at positions 0 to 2 and index 1.
            frmDetailContact.DefInstance._oNavigation.Reset(NbItemSelected)
            i = gri_ListeContact.GetSelection_FirstRowIndex()
            Do While i > -1
                Row = DV_Listes(i).Row
                j = frmDetailContact.DefInstance._oNavigation.Add(Row("id_contact"))
                If i = gri_ListeContact.CurrentRowIndex Then
                    frmDetailContact.DefInstance._oNavigation.Index = j
                End If
                i = gri_ListeContact.GetSelection_NextRowIndex(i)
            Loop

        End If

        If frmDetailContact.DefInstance.Formulaire_Configurer(eModeSaisie.eSaisieModif, False) Then
            Contact_show_formulaire_detail()
        End If

    End Sub

    ''' <summary>
    ''' Deletes the selected contacts one by one through the contact form's
    ''' Contact_Externe_Supprimer, which handles the confirmation and the database call.
    ''' </summary>
    Public Sub Contact_Supprimer()

        Dim i, j As Integer
        Dim dv As DataView
        Dim Contact_Row As dsContact1.crmd_contactRow
        Dim Row_Index_List() As Integer
        Dim Id_Contact_List() As Integer
        Dim Nom_Prenom_Contact_List() As String
        Dim NbItemSelected As Integer
        Dim NbRowDeleted As Integer = 0

        dv = gri_ListeContact.DataSource
        Contact_plug_formulaire_detail()

        NbItemSelected = gri_ListeContact.GetSelection_Count()
        If NbItemSelected = 0 Then
            _WinBox.AffMsg_Selectionner_ligne()
            Exit Sub
        End If

        ' Indexes, ids and names are all captured before any deletion, because each deletion
        ' removes a row and shifts the indexes of the rows after it.
        ReDim Row_Index_List(NbItemSelected - 1)
        ReDim Id_Contact_List(NbItemSelected - 1)
        ReDim Nom_Prenom_Contact_List(NbItemSelected - 1)
        j = -1
        i = gri_ListeContact.GetSelection_FirstRowIndex()
        Do While i > -1
            Contact_Row = dv(i).Row

            j = j + 1
            Row_Index_List(j) = i
            Id_Contact_List(j) = Contact_Row.id_contact
            Nom_Prenom_Contact_List(j) = Contact_Row.nom_prenom_contact
            i = gri_ListeContact.GetSelection_NextRowIndex(i)
        Loop

        For j = 0 To NbItemSelected - 1
            If frmDetailContact.DefInstance.Contact_Externe_Supprimer(_oBag, Id_Contact_List(j), Nom_Prenom_Contact_List(j)) Then
                ' Each successful deletion shifts later rows up by one. Example: rows 2, 5 and 7
                ' selected with all deletions succeeding: rows 2, 4 and 5 are unselected. A failed
                ' deletion adds no offset.
                gri_ListeContact.UnselectRemovedRow(Row_Index_List(j) - NbRowDeleted)
                NbRowDeleted = NbRowDeleted + 1
            End If
        Next

    End Sub

    ''' <summary>
    ''' Sets or clears the favourite flag on every selected contact, walking the selection from the
    ''' last row to the first, and broadcasts their ids with Checked equal to p_Ajouter.
    ''' </summary>
    Public Sub Contact_Basculer_Favoris(p_Ajouter As Boolean)

        Dim DV_Listes As DataView = gri_ListeContact.DataSource
        Dim i As Integer
        Dim Contact_Row As dsContact1.crmd_contactRow
        Dim oMsg As New claMessengerSelection(eSchemaTable.eNone, -1)

        oMsg.Id_Table = eSchemaTable.eContact
        oMsg.Checked = p_Ajouter

        i = gri_ListeContact.GetSelection_LastRowIndex()
        Do While i > -1
            Contact_Row = DV_Listes(i).Row
            oMsg.ItemList.Add(Contact_Row.id_contact, "", False)
            Contact_Row.favori = p_Ajouter
            i = gri_ListeContact.GetSelection_PrevRowIndex(i)
        Loop

        ' The flag edits are accepted at once, so they do not stay pending as changes in the list
        ' dataset.
        ds_ListeContact.AcceptChanges()
        Messenger.Default.Send(Of claMessengerSelection)(oMsg, eMessengerContext.eContactFavoris)

    End Sub

#End Region

#Region "Contact - Nouvelle Liste"

    '----------------------------------------------------------------------------
    ' Initialise les propriétés des colonnes de la grille de Contactes
    '----------------------------------------------------------------------------
    '
    Public Sub Contact_Init_Grille()
        ' Columns use indexes 1 to 7, and index 0 of the array stays empty. Each column is built
        ' with its index and gets the CellFormat handler that Contact_Deconnecter_Evenements later
        ' removes.
        Dim i As Integer
        Dim gts_Contact As New DataGridTableStyle
        Dim TextCol(7) As CalreVo.Controls.VSDataGridTextBoxColumn

        For i = 1 To 7
            TextCol(i) = New CalreVo.Controls.VSDataGridTextBoxColumn(i)
            AddHandler TextCol(i).CellFormat, AddressOf Contact_Formatter_Cellules
        Next

        ' Column 7 shows the principal flag as a boolean.
        TextCol(7).ColumnType = CalreVo.Controls.eTextBoxColumnType.[Boolean]

        lbl_ts_Contact_Titre.Text = _oLocal.GetText(Asy.IdRes, "_#0096", "Liste des contacts dans le groupe")

        gri_ListeContact.TableStyles.Add(gts_Contact)

        With gts_Contact
            .GridColumnStyles.AddRange(New DataGridColumnStyle() {TextCol(1), _
                TextCol(2), TextCol(3), TextCol(4), TextCol(5), TextCol(6), TextCol(7)})
            .GridLineStyle = DataGridLineStyle.None
            .HeaderForeColor = System.Drawing.SystemColors.ControlText
            .MappingName = "crmd_Contact"
            .ReadOnly = True
            .RowHeadersVisible = False
            .AllowSorting = True
        End With

        With TextCol(1)
            .HeaderText = ""
            ' The favourite column has width 0 so it stays hidden, but as grid column 0 it is read
            ' by Contact_Formatter_Cellules.
            .MappingName = "favori"
            .Width = 0
        End With

        With TextCol(2)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0052", "Civilité")
            .MappingName = "lib_civilite"
            .Width = 40
        End With

        With TextCol(3)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0025", "Nom, prénom")
            .MappingName = "nom_prenom_contact"
            .Width = 200
        End With

        With TextCol(4)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0026", "Société")
            .MappingName = "lib_societe"
            .Width = 200
        End With

        With TextCol(5)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0017", "Relation")
            .MappingName = "lib_type_relation"
            .Width = 50
        End With

        With TextCol(6)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0028", "Titre")
            .MappingName = "lib_titre"
            .Width = 120
        End With

        With TextCol(7)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0029", "Ppal")
            .MappingName = "principal"
            .Width = 32
        End With

    End Sub

    '----------------------------------------------------------------------------
    ' Connecte la grille aux données
    '----------------------------------------------------------------------------
    '
    Public Sub Contact_Plug_Liste()

        ' Binds the grid to a new DataView over the contact table; this must run before
        ' Contact_Filtrer_Liste, which sets the filter and sort of dv_ListeContact.
        dv_ListeContact = New DataView
        dv_ListeContact.Table = ds_ListeContact.crmd_contact
        gri_ListeContact.DataSource = dv_ListeContact
        gri_ListeContact.DataMember = ""
    End Sub

    '----------------------------------------------------------------------------
    ' Filtre la listeContacte
    '----------------------------------------------------------------------------
    '
    Private Sub Contact_Filtrer_Liste()
        ' Limits the view to visible, non-cancelled contacts of the loaded group, sorts them by
        ' name, selects the first row if there is one, and refreshes the status bar.
        Dim lstr_Filter As String = ""

        ' Selection is cleared first because row indexes change once the filter changes.
        gri_ListeContact.UnSelectAllRows()
        SqlTools.addAnd(lstr_Filter, "id_groupe = " & row_DetailGroupe.id_groupe)
        SqlTools.addAnd(lstr_Filter, "filtre_visible = true")
        SqlTools.addAnd(lstr_Filter, "annule = 0")

        Try
            ' Makes the filter's string comparisons ignore case.
            dv_ListeContact.Table.CaseSensitive = False
            dv_ListeContact.RowFilter = lstr_Filter
        Catch ex As Exception
            dv_ListeContact.RowFilter = ""
            _WinBox.AffMsg_Erreur("Internal error : Invalid Filter String 'Contact' : " & ex.Message, "")
        End Try

        ' Sorting by name sets the order that Contact_Modifier uses for the navigation list.
        dv_ListeContact.Sort = "nom_prenom_contact"
        If dv_ListeContact.Count > 0 Then
            gri_ListeContact.Select(0)
        End If
        Formulaire_Rafraichir_Bar_Statut()

    End Sub

    ''' <summary>
    ''' Removes the CellFormat handler from each column of the first table style; any exception is
    ''' ignored.
    ''' </summary>
    Private Sub Contact_Deconnecter_Evenements()

        Dim Style_Element As DataGridColumnStyle

        Try
            If gri_ListeContact.TableStyles.Count > 0 Then
                For Each Style_Element In gri_ListeContact.TableStyles(0).GridColumnStyles
                    If TypeOf Style_Element Is CalreVo.Controls.VSDataGridTextBoxColumn Then
                        RemoveHandler CType(Style_Element, CalreVo.Controls.VSDataGridTextBoxColumn).CellFormat, AddressOf Contact_Formatter_Cellules
                    End If
                Next
            End If

        Catch
        End Try

    End Sub

#End Region

#Region "Contact - Les Evenements"

    Private Sub Contact_Formatter_Cellules(ByVal sender As Object, ByVal e As CalreVo.Controls.VSFormatCellEventArgs)

        ' Applies the grid's default row brushes first; a row whose favourite column is True is
        ' then drawn in blue unless it is selected.
        gri_ListeContact.SetRowBrushes(e)

        If gri_ListeContact.Item(e.Row, 0) = True _
        And Not e.RowState = CalreVo.Controls.eDataGridRowState.SELECTED Then
            'ne passe pas par les couleurs du thème
            e.ForeBrush = New System.Drawing.SolidBrush(System.Drawing.Color.Blue)
        End If

    End Sub '---

    '----------------------------------------------------------------------------
    '
    '----------------------------------------------------------------------------
    '
    Private Sub btn_ts_Contact_Modifier_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles btn_ts_Contact_Modifier.Click
        ' Opens the selected contacts in the contact detail form.
        Contact_Modifier()
    End Sub

    Private Sub btn_ts_Contact_Supprimer_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles btn_ts_Contact_Supprimer.Click
        ' Deletes the selected contacts.
        Contact_Supprimer()
    End Sub

    Private Sub btn_ts_Contact_Favoris_Ajouter_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles btn_ts_Contact_Favoris_Ajouter.Click
        ' Marks the selected contacts as favourites.
        Contact_Basculer_Favoris(True)
    End Sub

    Private Sub btn_ts_Contact_Favoris_Retirer_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
       Handles btn_ts_Contact_Favoris_Retirer.Click
        ' Removes the selected contacts from the favourites.
        Contact_Basculer_Favoris(False)
    End Sub

    Private Sub gri_ListeContact_DoubleClick(ByVal sender As Object, ByVal e As CalreVo.Controls.VSCellPositionEventArgs) _
        Handles gri_ListeContact.DoubleClick
        ' A double-click works like the modify button.
        Contact_Modifier()
    End Sub

    Private Sub gri_ListeContact_LeftClick(ByVal sender As Object, ByVal e As CalreVo.Controls.VSCellPositionEventArgs) Handles gri_ListeContact.LeftClick
        ' The clicked cell's value becomes the grid's tooltip; DBNull cells leave the tooltip
        ' unchanged.
        If Not IsDBNull(gri_ListeContact.Item(e.Row, e.Column)) Then
            _ToolTip.SetToolTip(gri_ListeContact, gri_ListeContact.Item(e.Row, e.Column))
        End If

    End Sub

    Private Sub gri_ListeContact_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
        Handles gri_ListeContact.KeyDown

        ' The Delete key acts only while the delete menu entry is enabled, so it follows the same
        ' rule as the menu.
        If e.KeyCode = Keys.Delete Then
            If mnu_SupprimerContact.Enabled Then
                Contact_Supprimer()
            End If
        End If

    End Sub

#End Region

#Region "Societe - Fonctions saisie, creation, suppression"


    ''' <summary>
    ''' Same pattern as the contact form: the shared company form is created and initialised if
    ''' needed, then given this form's list datasets.
    ''' </summary>
    Public Sub Societe_plug_formulaire_detail()

        If frmDetailSociete.DefInstance Is Nothing Then
            Dim new_form = New frmDetailSociete
            new_form.Formulaire_Initialiser(_oBag, _oUser, _oBaseCliente)
        End If
        frmDetailSociete.DefInstance.ds_ListeSociete = Me.ds_ListeSociete
        frmDetailSociete.DefInstance.ds_ListeContact = Me.ds_ListeContact

    End Sub

    ''' <summary>
    ''' Restores the company form if it is minimised, otherwise shows it, then brings it to the
    ''' front.
    ''' </summary>
    Public Sub Societe_show_formulaire_detail()
        If frmDetailSociete.DefInstance.WindowState = FormWindowState.Minimized Then
            frmDetailSociete.DefInstance.WindowState = FormWindowState.Normal
        Else
            frmDetailSociete.DefInstance.Show()
        End If
        frmDetailSociete.DefInstance.BringToFront()
    End Sub

    ''' <summary>
    ''' Opens the company form in creation mode for the given relation type and forced group id; the
    ''' boolean is True only for a group id above 0. Once shown, focus goes to the company name box.
    ''' </summary>
    Public Sub Societe_Nouveau(ByVal p_Type_Relation As eSchemaTypeRelation, ByVal p_Id_Groupe_Force As Int32)

        Societe_plug_formulaire_detail()

        frmDetailSociete.DefInstance._oNavigation.Reset(0)
        frmDetailSociete.DefInstance._Id_Groupe_Force = p_Id_Groupe_Force

        If frmDetailSociete.DefInstance.Formulaire_Configurer(eModeSaisie.eSaisieCreation, p_Type_Relation, p_Id_Groupe_Force > 0) Then
            Societe_show_formulaire_detail()
            frmDetailSociete.DefInstance.ActiveControl = frmDetailSociete.DefInstance.txt_Societe
        End If

    End Sub


#End Region


End Class
