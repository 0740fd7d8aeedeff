' Runs the company detail form through its entry lifecycle: preparing a blank company, loading an
' existing one by navigation key, validating and saving, deleting or reactivating, and changing
' the relation type through a dialog. Creation and loading fill ds_DetailSociete through
' _App_Societe, keep its first crmd_societe and complement rows in Row_DetailSociete and
' Row_ComplementSociete, and then rebuild the dependent lists and layout. _ModeSaisie records
' whether the form is creating, modifying, consulting or abandoned, and Societe_Saisie_Enregistrer
' picks its path from it. _FormulaireCharge is held False while data is loaded or written and set
' back to True on the paths that finish. After each successful write, list-update messages are
' sent so that other views pick up the change.
Imports System.Data.SqlClient
Imports CalreVo.Controls
Imports ReflexClient.Common
Imports ReflexClient.AppLayer
Imports ReflexClient.Common.dsSociete0

Partial Public Class frmDetailSociete
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Prepares an unsaved company for creation. Layout is suspended and the wait cursor is shown
    ''' for the whole rebuild, and both are restored before returning True.
    ''' </summary>
    Private Function Societe_Saisie_Initialiser() As Boolean
        Cursor.Current = Cursors.WaitCursor
        Me.SuspendLayout()
        _FormulaireCharge = False
        ' Both tables are read at Rows(0) just below, so New_Detail_Societe must leave one row in
        ' each; an empty table would make Rows(0) throw.
        _App_Societe.New_Detail_Societe(ds_DetailSociete, _WinMeta.ds_MetaData)
        Row_DetailSociete = CType(ds_DetailSociete.crmd_societe.Rows(0), crmd_societeRow)
        Row_ComplementSociete = CType(ds_DetailSociete.complement.Rows(0), complementRow)
        ' The stored relation type follows the type the form was opened for: Prospect gives 6,
        ' Partenaire 4, Concurrent 5, and any other value gives 1.
        Select Case _Formulaire_Type_Relation
            Case eSchemaTypeRelation.Prospect
                Row_DetailSociete.id_type_relation = 6
            Case eSchemaTypeRelation.Partenaire
                Row_DetailSociete.id_type_relation = 4
            Case eSchemaTypeRelation.Concurrent
                Row_DetailSociete.id_type_relation = 5
            Case Else
                Row_DetailSociete.id_type_relation = 1
        End Select
        ' With a forced group, the group id is preset and its label is shown; otherwise the group
        ' box starts empty.
        If _Formulaire_Groupe_Force Then
            Row_DetailSociete.id_groupe = _Id_Groupe_Force
            txt_Groupe.BoxText = _App_Groupe.Get_Lib_Groupe(Row_DetailSociete.id_groupe)
        Else
            txt_Groupe.BoxText = ""
        End If
        ' The user's own commercial is preset only when one is defined for the user; otherwise
        ' id_commercial is left as New_Detail_Societe set it.
        If _oBag.UserInfo.Commercial_Defini Then
            Row_DetailSociete.id_commercial = _oBag.UserInfo.Id_Commercial
        End If
        Row_DetailSociete.cod_pays = _oBaseCliente.Pref_Serveur.Pays_Defaut
        Champs_Charger_Naf()
        Champs_Charger_Type_Relation()
        Champs_Charger_DepartementRegion(False)
        Formulaire_Agencer_Pays()
        Formulaire_Agencer_Type_Relation()
        Contact_Agencer()
        Formulaire_Appliquer_Habilitations(False)
        Map_Charger_Geocodage()
        Etablis_Init_Liste()
        Rdv_Init_Liste()
        Tache_Init_Liste()
        _WinMemo.Init_Liste()
        Relation_Init_Diagramme()
        Opport_Init_Liste()
        Opport_conc_Init_Liste()
        Opport_part_Init_Liste()
        Formulaire_Filtrer_Listes()
        Cube_Afficher_ou_Cacher()
        ' Creation mode makes Societe_Saisie_Enregistrer ask for a creation confirmation and call
        ' Societe_Data_Creer.
        _ModeSaisie = eModeSaisie.Creation
        _FormulaireCharge = True
        _Flag_groupe_modifie = False
        ' Both binding positions are set to the single row so that bound controls show the new
        ' company.
        Me.BindingContext(ds_DetailSociete.crmd_societe).Position = 0
        Me.BindingContext(ds_DetailSociete.complement).Position = 0
        _WinMeta.Charger_Donnees()
        Champs_Verrouiller_Picker()
        txt_Societe.BoxForeColor = SystemColors.WindowText
        ChangementAffichage_Creation()
        Formulaire_Agencer()
        Navigation_Agencer()
        dia_Filiale.ClickInDiagram()
        Me.Text = _oLocal.GetText(Asy.IdRes, "_#0076", "Nouvelle Societé")
        Me.ActiveControl = txt_Societe
        txt_Societe.Focus()
        Me.ResumeLayout()
        Cursor.Current = Cursors.Default
        Return True
    End Function

    ''' <summary>
    ''' Loads the company whose key _oNavigation reports as current; p_Depuis_LivreBord is passed to
    ''' GetCurrentKey and also decides below whether the log book is written.
    ''' </summary>
    Private Function Societe_Saisie_Charger(ByVal p_Depuis_LivreBord As Boolean) As Boolean
        _FormulaireCharge = False
        Cursor.Current = Cursors.WaitCursor
        Me.SuspendLayout()
        _App_Societe.Fill_Detail_Societe(ds_DetailSociete, _WinMeta.ds_MetaData, _oNavigation.GetCurrentKey(p_Depuis_LivreBord))
        ' When no company row comes back, an error is shown and the form is hidden if visible.
        ' False is returned with _FormulaireCharge still False.
        If ds_DetailSociete.crmd_societe.Rows.Count = 0 Then
            _WinBox.AffMsg_Erreur("Société non trouvée", "")
            If Me.Visible Then
                Me.Hide()
            End If
            Me.ResumeLayout()
            Cursor.Current = Cursors.Default
            Return False
        End If

        Row_DetailSociete = CType(ds_DetailSociete.crmd_societe.Rows(0), crmd_societeRow)
        ' Only the crmd_societe count is checked, so a complement row is assumed to exist whenever
        ' a company row does.
        Row_ComplementSociete = CType(ds_DetailSociete.complement.Rows(0), complementRow)
        Champs_Charger_Naf()
        Champs_Charger_Type_Relation()
        Formulaire_Agencer_Pays()
        Formulaire_Agencer_Type_Relation()
        Contact_Agencer()
        ' The relation type is taken from the stored row before permissions are applied, so the
        ' permissions match the loaded company and not the type the form was opened with.
        _Formulaire_Type_Relation = CType(Row_DetailSociete.id_type_relation, eSchemaTypeRelation)
        Formulaire_Appliquer_Habilitations(False)
        ' For a nonzero profile, the loaded type is kept as the previous type and the full
        ' relation-type table is loaded.
        If _oBag.UserInfo.Id_Profil <> 0 Then
            _Formulaire_Type_Relation_Precedent = CType(Row_DetailSociete.id_type_relation, eSchemaTypeRelation)
            Formulaire_Charger_Table_Type_Relation(eSchemaTypeRelation.Tous)
        End If
        ' The ERP code field turns LightSalmon only when the profile requires the code for this
        ' relation type and the trimmed code is empty. With profile 0 it is never required, so the
        ' normal read-only color is used.
        Dim Code_Erp_Obligatoire As Boolean
        If _oBag.UserInfo.Id_Profil > 0 Then
            Code_Erp_Obligatoire = _oUser.Profil.TestRegistreCode_Erp(CInt(_Formulaire_Type_Relation))
        Else
            Code_Erp_Obligatoire = False
        End If
        If Code_Erp_Obligatoire And Row_DetailSociete.cod_societe_erp.Trim().Length = 0 Then
            txt_Cod_societe_erp.BoxRoBackColor = Color.LightSalmon
        Else
            txt_Cod_societe_erp.BoxRoBackColor = txt_Societe.BoxRoBackColor
        End If
        txt_Groupe.BoxText = _App_Groupe.Get_Lib_Groupe(Row_DetailSociete.id_groupe)
        Map_Charger_Geocodage()
        Etablis_Charger_Liste()
        Rdv_Charger_Liste()
        Tache_Charger_Liste()
        _WinMemo.Charger_Liste(Row_DetailSociete.id_societe)
        Opport_Charger_Liste()
        Opport_conc_Charger_Liste()
        Opport_part_Charger_Liste()
        Formulaire_Filtrer_Listes()
        Cube_Afficher_ou_Cacher()
        Relation_Charger_Dataset()
        Relation_Charger_Diagramme()
        ' Users allowed to modify CRM data get Modification mode; everyone else gets Consultation,
        ' which Societe_Saisie_Enregistrer treats as nothing to save.
        _ModeSaisie = CType(IIf(_oBag.UserInfo.Modification_CRM_Autorisee, eModeSaisie.Modification, eModeSaisie.Consultation), eModeSaisie)
        _FormulaireCharge = True
        _Flag_groupe_modifie = False
        ' Accepting changes after all the loaders have run makes the loaded state the baseline, so
        ' the HasChanges check in Societe_Saisie_Enregistrer sees only the user's later edits.
        ds_DetailSociete.AcceptChanges()
        Me.BindingContext(ds_DetailSociete.crmd_societe).Position = 0
        Me.BindingContext(ds_DetailSociete.complement).Position = 0
        _WinMeta.Charger_Donnees()
        Champs_Charger_DepartementRegion(True)
        ' The log book is written only when the company was not opened from it.
        If Not p_Depuis_LivreBord Then
            _oNavigation.LivreBord_Write()
        End If
        Recents_Basculer()
        Champs_Verrouiller_Picker()
        txt_Societe.BoxForeColor = SystemColors.WindowText
        Navigation_Agencer()
        Formulaire_Agencer()
        Formulaire_Agencer_Siret()
        Formulaire_Titrer()
        dia_Filiale.ClickInDiagram()
        txt_Teleph_princip.Format()
        txt_Teleph_second.Format()
        txt_FAx.Format()
        ' Focus moves to the company name only when the current screen value is 2.
        If _EcranCourant = 2 Then
            Me.ActiveControl = txt_Societe
            txt_Societe.Focus()
        End If
        Me.ResumeLayout()
        Cursor.Current = Cursors.Default
        Return True
    End Function

    ''' <summary>
    ''' Builds the window title as name, two spaces, and "[Société #id]". For example, name "Alpha"
    ''' with id 42 gives "Alpha  [Société #42]" with the default text, and the short title "Société
    ''' Alpha".
    ''' </summary>
    Private Sub Formulaire_Titrer()
        Me.Text = Row_DetailSociete.lib_societe
        Me.Text = Me.Text & "  [" & _oLocal.GetText(Asy.IdRes, "_#0026", "Société") & " #" & CStr(Row_DetailSociete.id_societe) & "]"
        _Formulaire_Titre_Court = _oLocal.GetText(Asy.IdRes, "_#0026", "Société") & " " & Row_DetailSociete.lib_societe
    End Sub

    ''' <summary>
    ''' Nb_Lignes stays -1 for screens 4, 5, 7 and any value not listed, which blanks the count
    ''' panel. Only screen 12 fills the message panel.
    ''' </summary>
    Private Sub Formulaire_Rafraichir_Bar_Statut()
        Dim Nb_Lignes As Integer = -1
        Dim Message As String = ""
        Select Case _EcranCourant
            Case 6
                Nb_Lignes = dv_ListeEtablis.Count
            Case 3
                Nb_Lignes = dv_ListeContact.Count
            Case 12
                Nb_Lignes = dv_ListeOpport.Count
                ' Amounts use the "#,0" format, so 12345.6 is rounded to 12346 and shown with the
                ' culture's group separator, followed by the server's currency symbol.
                Message = _oLocal.GetText(Asy.IdRes, "_#0331", "Total montants: %1 %3 (pondéré: %2 %3)", Format(_MtOpport_Total, "#,0"), Format(_MtOpport_Pondere_Total, "#,0"), _oBaseCliente.Pref_Serveur.Symb_Devise)
                Message = Message & " - " & _oLocal.GetText(Asy.IdRes, "_#0332", "Sélection: %1 %3 (pondéré: %2 %3)", Format(_MtOpport_Selection, "#,0"), Format(_MtOpport_Pondere_Selection, "#,0"), _oBaseCliente.Pref_Serveur.Symb_Devise)
            Case 8
                Nb_Lignes = dv_ListePart.Count
            Case 9
                Nb_Lignes = dv_ListeConc.Count
            Case 4
            Case 5
            Case 7
        End Select
        ' The count text is chosen by quantity: 0 uses Texte_Statut(0) alone, 1 uses index 1, and
        ' anything larger uses index 2. For example, 7 rows gives "7 " followed by
        ' Texte_Statut(2).
        Select Case Nb_Lignes
            Case -1
                bar_Statut_PanelListe.Text = ""
            Case 0
                bar_Statut_PanelListe.Text = _oBag.GlobalInfo.Texte_Statut(0)
            Case 1
                bar_Statut_PanelListe.Text = Nb_Lignes.ToString() & " " & _oBag.GlobalInfo.Texte_Statut(1)
            Case Else
                bar_Statut_PanelListe.Text = Nb_Lignes.ToString() & " " & _oBag.GlobalInfo.Texte_Statut(2)
        End Select
        bar_Statut_PanelMsg.Text = Message
    End Sub

    ''' <summary>
    ''' Fills the navigation list from a company grid, saves the company on screen, and opens the
    ''' grid's current company.
    ''' </summary>
    Public Sub Societe_Modifier_Depuis_grille(ByVal p_grille As VSDataGrid)
        Dim Index_Ligne As Integer
        Dim Index_Navigation As Integer
        Dim dv As DataView = CType(p_grille.DataSource, DataView)
        Dim Row As DataRow
        Dim Nb_Lignes As Integer = p_grille.GetSelection_Count()

        ' And binds tighter than OrElse. The prompt appears when row selection is on with nothing
        ' selected, or when row selection is off with no current row.
        If Nb_Lignes = 0 And p_grille.RowSelectionEnabled OrElse p_grille.CurrentRowIndex = -1 And Not p_grille.RowSelectionEnabled Then
            _WinBox.AffMsg_Selectionner_ligne()
            Exit Sub
        End If

        ' A single selection, or a grid without row selection, puts every row of the view into the
        ' navigation, with the grid's current row index as the position.
        If Nb_Lignes = 1 OrElse Not p_grille.RowSelectionEnabled Then
            Nb_Lignes = dv.Count
            If Nb_Lignes = 0 Then
                Exit Sub
            End If
            _oNavigation.Reset(Nb_Lignes)
            _oNavigation.Index = p_grille.CurrentRowIndex
            For Each drv As DataRowView In dv
                Row = drv.Row
                _oNavigation.Add(CInt(Row("id_societe")))
            Next
        Else
            ' With several selected rows, only those rows are added in selection order. The
            ' position is set only when the current row is among them. For example, selected rows
            ' 2, 5 and 9 with current row 5 give three keys, with the index returned by Add for
            ' row 5.
            _oNavigation.Reset(Nb_Lignes)
            Index_Ligne = p_grille.GetSelection_FirstRowIndex()
            Do While Index_Ligne > -1
                Row = dv(Index_Ligne).Row
                Index_Navigation = _oNavigation.Add(CInt(Row("id_societe")))
                If Index_Ligne = p_grille.CurrentRowIndex Then
                    _oNavigation.Index = Index_Navigation
                End If
                Index_Ligne = p_grille.GetSelection_NextRowIndex(Index_Ligne)
            Loop
        End If

        ' The company on screen is saved with confirmation first; the next one loads only if that
        ' returns True, so failed validation keeps the user on the current company.
        If Societe_Saisie_Enregistrer(True) Then
            Societe_Saisie_Charger(False)
            ChangementAffichage_general(False)
        End If
    End Sub

    ''' <summary>
    ''' Moves a freshly created company into modification: the memo key, relations, appointments and
    ''' tasks are pointed at the new id, and that id is added to the navigation, made current and
    ''' written to the log book.
    ''' </summary>
    Private Sub Societe_Saisie_Basculer_Creation_Modif()
        _ModeSaisie = eModeSaisie.Modification
        If _oBag.UserInfo.Id_Profil <> 0 Then
            _Formulaire_Type_Relation_Precedent = CType(Row_DetailSociete.id_type_relation, eSchemaTypeRelation)
            Formulaire_Charger_Table_Type_Relation(eSchemaTypeRelation.Tous)
        End If
        _WinMemo.Id_Cle = Row_DetailSociete.id_societe
        Relation_Charger_Dataset()
        Relation_Charger_Diagramme()
        Formulaire_Filtrer_Listes()
        Rdv_Charger_Liste()
        Rdv_Filtrer_Liste()
        Tache_Charger_Liste()
        Tache_Filtrer_Liste()
        _oNavigation.Index = _oNavigation.Add(Row_DetailSociete.id_societe)
        _oNavigation.LivreBord_Write()
        Navigation_Agencer()
        txt_Societe.BoxForeColor = SystemColors.WindowText
        ChangementAffichage_general(False)
        Formulaire_Agencer()
        Champs_Verrouiller_Picker()
    End Sub

    ''' <summary>
    ''' Each tab is checked in turn; when the General tab fails, the Detail tab is not validated.
    ''' </summary>
    Private Function Societe_Saisie_Valider() As Boolean
        If Not _oVSCtlManager.Valider_Saisie_VSTextBox(ong_General.Controls) Then
            Return False
        ElseIf Not _oVSCtlManager.Valider_Saisie_VSTextBox(ong_Detail.Controls) Then
            Return False
        Else
            Return True
        End If
    End Function

    Private Function Societe_Saisie_Enregistrer(ByVal p_Confirmer As Boolean) As Boolean
        Return Societe_Saisie_Enregistrer(p_Confirmer, False)
    End Function

    ''' <summary>
    ''' Returns True when nothing is left to save or the user discarded the edits. Returns False
    ''' when validation fails, when a relation-type change is refused, or when the write fails.
    ''' </summary>
    Private Function Societe_Saisie_Enregistrer(ByVal p_Confirmer As Boolean, ByVal p_Changement_Type_Relation As Boolean) As Boolean
        Dim Ok As Boolean
        Dim Titre As String
        Dim Message As String

        If _ModeSaisie = eModeSaisie.Abandon Or _ModeSaisie = eModeSaisie.Aucun Then
            Return True
        End If

        ' Contact settings are saved for every active mode, including Consultation, before the
        ' mode decides anything else.
        Contact_Sauver_Settings()

        ' In Consultation, pending edits are cancelled and the mode becomes Abandon, so later
        ' calls return True at once.
        If _ModeSaisie = eModeSaisie.Consultation Then
            Societe_Saisie_Abandonner()
            Return True
        End If

        If Not Societe_Saisie_Valider() Then
            Return False
        End If

        ' EndCurrentEdit pushes values still held by bound controls into the rows; without it the
        ' field being edited would be missing from the change check and the write.
        Me.BindingContext(ds_DetailSociete.crmd_societe).EndCurrentEdit()
        Me.BindingContext(ds_DetailSociete.complement).EndCurrentEdit()

        If _ModeSaisie = eModeSaisie.Creation Then
            If p_Confirmer Then
                Titre = _oLocal.GetText(Asy.IdRes, "_#0061", "Création d'une société")
                Message = _oLocal.GetText(Asy.IdRes, "_#0070", "Voulez-vous enregistrer la nouvelle société %1 ?", Row_DetailSociete.lib_societe)
                ' Answering No discards the new company but still returns True, so a caller such
                ' as Societe_Modifier_Depuis_grille goes on to load the next company.
                If _WinBox.AffMsg_Question_YesNo(Message, Titre, MessageBoxIcon.Question) = DialogResult.No Then
                    Societe_Saisie_Abandonner()
                    Return True
                End If
            End If
            ' Geocoding is computed before the write on both paths, so that computed values are
            ' included in it.
            Map_Calculer_Geocodage_Automatique()
            Ok = Societe_Data_Creer()
            If Ok Then
                Societe_Saisie_Basculer_Creation_Modif()
            End If
        Else
            Map_Calculer_Geocodage_Automatique()
            ' With no change in the dataset or in the metadata, True is returned without any
            ' prompt or write.
            If Not CalreVo.Kernel.DatasetTools.HasChanges(ds_DetailSociete) And Not _WinMeta.HasChanges() Then
                Return True
            End If
            ' During a relation-type change, No returns False and keeps the edits, so the caller
            ' can drop the type change. The ordinary confirmation instead discards the edits and
            ' returns True.
            If p_Changement_Type_Relation Then
                Titre = _oLocal.GetText(Asy.IdRes, "_#0269", "Changement de type de relation")
                Message = _oLocal.GetText(Asy.IdRes, "_#2050", "Les modifications déjà effectuées doivent auparavant être enregistrées.")
                Message = Message & vbCrLf & vbCrLf & _oLocal.GetText(Asy.IdRes, "_#0072", "Voulez-vous enregistrer les modifications apportées à la société %1 ?", Row_DetailSociete.lib_societe)
                If _WinBox.AffMsg_Question_YesNo(Message, Titre, MessageBoxIcon.Question) = DialogResult.No Then
                    Return False
                End If
            ElseIf p_Confirmer Then
                Titre = _oLocal.GetText(Asy.IdRes, "_#0062", "Modification d'une société")
                Message = _oLocal.GetText(Asy.IdRes, "_#0072", "Voulez-vous enregistrer les modifications apportées à la société %1 ?", Row_DetailSociete.lib_societe)
                If _WinBox.AffMsg_Question_YesNo(Message, Titre, MessageBoxIcon.Question) = DialogResult.No Then
                    Societe_Saisie_Abandonner()
                    Return True
                End If
            End If
            Ok = Societe_Data_Modifier()
        End If

        ' The title is rebuilt after a successful save because the name may have changed.
        If Ok Then
            Formulaire_Titrer()
        End If
        Return Ok
    End Function

    ''' <summary>
    ''' Deletes a company chosen from outside the form. When it is the company on screen, the form's
    ''' own deletion path runs so that the form is also reloaded or hidden.
    ''' </summary>
    Public Function Societe_Externe_Supprimer(ByVal Id_Societe As Int32, ByVal Lib_societe As String) As Boolean
        Dim Societe_Courante As Boolean = False
        ' Row_DetailSociete is Nothing when no company has been loaded yet, and then the id is
        ' never treated as the current one.
        If Row_DetailSociete IsNot Nothing Then
            Societe_Courante = (Id_Societe = Row_DetailSociete.id_societe)
        End If
        If Societe_Courante Then
            Return Societe_Saisie_Supprimer()
        End If

        ' Permission is checked against the stored relation type of the target company, not the
        ' type shown on the form.
        Dim Type_Relation As eSchemaTypeRelation = _App_Societe.Get_Type_Relation(Id_Societe)
        Dim Titre As String
        Dim Message As String
        If Not _oUser.Profil.TestRegistre_Suppression_Societe(Type_Relation) Then
            Titre = _oLocal.GetText(Asy.IdRes, "_#0078", "Suppression d'une societé")
            Message = _oLocal.GetText(Asy.IdRes, "_#1982", "Suppression impossible de la société %1", Lib_societe) & " : "
            Message = Message & vbCrLf & _oLocal.GetText(Asy.IdRes, "_#0360", "Vous n'êtes pas autorisé à effectuer cette opération.")
            _WinBox.AffMsg_Erreur(Message, Titre)
            Return False
        End If

        Message = _oLocal.GetText(Asy.IdRes, "_#0077", "%1 va être supprimé de la liste des Sociétés.", Lib_societe) & vbCrLf & _oLocal.GetText(Asy.IdRes, "_#0044", "Confirmez-vous ?")
        Titre = _oLocal.GetText(Asy.IdRes, "_#0078", "Suppression d'une societé")
        If _WinBox.AffMsg_Question_YesNo(Message, Titre, MessageBoxIcon.Exclamation) = DialogResult.No Then
            Return False
        ElseIf Societe_Data_Supprimer(Id_Societe) Then
            ' After a successful delete, the key is taken out of the navigation and the navigation
            ' controls are updated.
            _oNavigation.RemoveKey(Id_Societe)
            Navigation_Agencer()
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Deletes the company on screen after a permission check on the form's relation type and a
    ''' confirmation.
    ''' </summary>
    Private Function Societe_Saisie_Supprimer() As Boolean
        Dim Titre As String
        Dim Message As String
        If Not _oUser.Profil.TestRegistre_Suppression_Societe(_Formulaire_Type_Relation) Then
            Titre = _oLocal.GetText(Asy.IdRes, "_#0078", "Suppression d'une societé")
            Message = _oLocal.GetText(Asy.IdRes, "_#1982", "Suppression impossible de la société %1", Row_DetailSociete.lib_societe) & " : "
            Message = Message & vbCrLf & _oLocal.GetText(Asy.IdRes, "_#0360", "Vous n'êtes pas autorisé à effectuer cette opération.")
            _WinBox.AffMsg_Erreur(Message, Titre)
            Return False
        End If

        Message = _oLocal.GetText(Asy.IdRes, "_#0077", "%1 va être supprimé de la liste des Sociétés.", Row_DetailSociete.lib_societe) & vbCrLf & _oLocal.GetText(Asy.IdRes, "_#0044", "Confirmez-vous ?")
        Titre = _oLocal.GetText(Asy.IdRes, "_#0078", "Suppression d'une societé")
        If _WinBox.AffMsg_Question_YesNo(Message, Titre, MessageBoxIcon.Exclamation) = DialogResult.No Then
            Return False
        ElseIf Not Societe_Data_Supprimer(Row_DetailSociete.id_societe) Then
            Return False
        Else
            ' Edits are cancelled before moving on; then the next navigation key is loaded if
            ' RemoveCurrentKey returns True, otherwise the form is hidden.
            Societe_Saisie_Abandonner()
            If _oNavigation.RemoveCurrentKey() Then
                Societe_Saisie_Charger(False)
            Else
                Me.Hide()
            End If
            Return True
        End If
    End Function

    ''' <summary>
    ''' Reactivates the company on screen, then cancels edits and reloads it from storage.
    ''' </summary>
    Private Function Societe_Saisie_Reactiver() As Boolean
        If Not Societe_Data_Reactiver(Row_DetailSociete.id_societe) Then
            Return False
        Else
            Societe_Saisie_Abandonner()
            Societe_Saisie_Charger(False)
            Return True
        End If
    End Function

    ''' <summary>
    ''' CancelCurrentEdit reverts pending control edits on both rows. The Abandon mode makes
    ''' Societe_Saisie_Enregistrer return True without doing anything until a load or initialisation
    ''' sets a new mode.
    ''' </summary>
    Private Sub Societe_Saisie_Abandonner()
        Me.BindingContext(ds_DetailSociete.crmd_societe).CancelCurrentEdit()
        Me.BindingContext(ds_DetailSociete.complement).CancelCurrentEdit()
        _ModeSaisie = eModeSaisie.Abandon
    End Sub

    ''' <summary>
    ''' During creation the dialog changes only the in-memory row; the new type and ERP code are
    ''' stored with the rest of the company by Societe_Data_Creer.
    ''' </summary>
    Private Sub Societe_Changer_Type_Relation_Creation()
        Dim frm As New frmDialogTypeRelation()
        frm.dtTypeRelation = dt_TypeRelation
        frm.Formulaire_Configurer(_oBag, _oUser, _oUser.Profil, Row_DetailSociete)
        frm.App_Societe = _App_Societe
        If frm.ShowDialog() = DialogResult.OK Then
            ' The type is converted through CByte for both the form field and the row column.
            If frm.Type_Relation_Final <> frm.Type_Relation_Origine Then
                _Formulaire_Type_Relation = CType(CByte(frm.Type_Relation_Final), eSchemaTypeRelation)
                Row_DetailSociete.id_type_relation = CByte(frm.Type_Relation_Final)
                Formulaire_Appliquer_Habilitations(False)
            End If
            If frm.MAJ_Code_ERP_Autorisee AndAlso frm.Code_ERP <> Row_DetailSociete.cod_societe_erp Then
                Row_DetailSociete.cod_societe_erp = frm.Code_ERP
                txt_Cod_societe_erp.BoxText = frm.Code_ERP
                Cube_Afficher_ou_Cacher()
            End If
            Champs_Charger_Type_Relation()
            Formulaire_Agencer_Type_Relation()
        End If
        frm.Dispose()
    End Sub

    ''' <summary>
    ''' During modification the dialog's choices are written straight to storage. When the type
    ''' changed, the ERP code is updated only if the type update succeeded.
    ''' </summary>
    Private Sub Societe_Changer_Type_Relation_Modification()
        Dim frm As New frmDialogTypeRelation()
        frm.dtTypeRelation = dt_TypeRelation
        frm.Formulaire_Configurer(_oBag, _oUser, _oUser.Profil, Row_DetailSociete)
        frm.App_Societe = _App_Societe
        If frm.ShowDialog() = DialogResult.OK Then
            If frm.Type_Relation_Final <> frm.Type_Relation_Origine Then
                If _App_Societe.Update_Type_Relation(Row_DetailSociete.id_societe, frm.Type_Relation_Final) Then
                    _Formulaire_Type_Relation = CType(CByte(frm.Type_Relation_Final), eSchemaTypeRelation)
                    If frm.MAJ_Code_ERP_Autorisee AndAlso frm.Code_ERP <> Row_DetailSociete.cod_societe_erp Then
                        _App_Societe.Update_Code_ERP(Row_DetailSociete.id_societe, frm.Code_ERP)
                        Cube_Afficher_ou_Cacher()
                    End If
                End If
            ElseIf frm.MAJ_Code_ERP_Autorisee AndAlso frm.Code_ERP <> Row_DetailSociete.cod_societe_erp Then
                _App_Societe.Update_Code_ERP(Row_DetailSociete.id_societe, frm.Code_ERP)
                Cube_Afficher_ou_Cacher()
            End If
        End If
        ' The company is reloaded and the lists refreshed even when the dialog was cancelled, so
        ' the dataset contents are replaced by the stored values.
        Societe_Saisie_Charger(False)
        Societe_Rafraichir_Liste_Update_WPF(Row_DetailSociete.id_societe)
        Societe_Rafraichir_Liste_Update()
        frm.Dispose()
    End Sub

    ''' <summary>
    ''' Flushes metadata into ds_MetaData, then adds the company. On success, accepting changes sets
    ''' the saved state as the new baseline before the lists, relations and contacts are refreshed.
    ''' </summary>
    Private Function Societe_Data_Creer() As Boolean
        _FormulaireCharge = False
        _WinMeta.Enregistrer_Donnees()
        If _App_Societe.Add_Detail_Societe(ds_DetailSociete, _WinMeta.ds_MetaData) Then
            ds_DetailSociete.AcceptChanges()
            _WinMeta.Accepter_Changements()
            Societe_Rafraichir_Liste_Update_WPF(Row_DetailSociete.id_societe)
            Societe_Rafraichir_Liste_Update()
            Relation_Charger_Dataset()
            Relation_Charger_Diagramme()
            Contact_Agencer()
            Contact_Filtrer_Liste()
            _FormulaireCharge = True
            Return True
        Else
            Dim Message As String
            Dim Titre As String = _oLocal.GetText(Asy.IdRes, "_#0061", "Création d'une société")
            ' On failure the error text from _App_Societe is appended to the message,
            ' _FormulaireCharge is restored, and the edits stay in the dataset for another
            ' attempt.
            Message = _oLocal.GetText(Asy.IdRes, "_#0058", "Création impossible") & " : " & _App_Societe.ErrorMsg
            _WinBox.AffMsg_Erreur(Message, Titre)
            _FormulaireCharge = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' Same sequence as creation, but it updates the company and also refreshes contact and
    ''' opportunity views, the group's company list and, when flagged by _App_Societe, the cached
    ''' person list.
    ''' </summary>
    Private Function Societe_Data_Modifier() As Boolean
        _FormulaireCharge = False
        _WinMeta.Enregistrer_Donnees()
        If _App_Societe.Update_Detail_Societe(ds_DetailSociete, _WinMeta.ds_MetaData) Then
            ds_DetailSociete.AcceptChanges()
            _WinMeta.Accepter_Changements()
            Societe_Rafraichir_Liste_Update_WPF(Row_DetailSociete.id_societe)
            Contact_Rafraichir_Liste_Update_WPF()
            Opport_Rafraichir_Liste_Update_WPF()
            If _App_Societe.Raffraichir_Liste_Personnes Then
                _oBaseCliente.Cache.Rafraichir_Liste_Personnes()
            End If
            Societe_Rafraichir_Liste_Update()
            Contact_Rafraichir_Liste_Update()
            Relation_Charger_Dataset()
            Relation_Charger_Diagramme()
            Groupe_Filtrer_Liste_societes()
            Contact_Agencer()
            Contact_Filtrer_Liste()
            _FormulaireCharge = True
            Return True
        Else
            Dim Message As String
            Dim Titre As String = _oLocal.GetText(Asy.IdRes, "_#0062", "Modification d'une société")
            Message = _oLocal.GetText(Asy.IdRes, "_#0059", "Modification impossible") & " : " & _App_Societe.ErrorMsg
            _WinBox.AffMsg_Erreur(Message, Titre)
            _FormulaireCharge = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' Removes the company, then drops it from favourites and sends an update message for the id
    ''' before the delete refresh. On failure the stored error text is shown and False is returned.
    ''' </summary>
    Private Function Societe_Data_Supprimer(ByVal p_Id_Societe As Int32) As Boolean
        _FormulaireCharge = False
        If Not _App_Societe.Remove_Societe(p_Id_Societe) Then
            Dim Message As String
            Dim Titre As String = _oLocal.GetText(Asy.IdRes, "_#0078", "Suppression d'une societé")
            Message = _oLocal.GetText(Asy.IdRes, "_#0051", "Suppression impossible") & " : " & _App_Societe.ErrorMsg
            _WinBox.AffMsg_Erreur(Message, Titre)
            _FormulaireCharge = True
            Return False
        Else
            Favoris_Basculer(p_Id_Societe, False)
            Societe_Rafraichir_Liste_Update_WPF(p_Id_Societe)
            Societe_Rafraichir_Liste_Delete(p_Id_Societe)
            _FormulaireCharge = True
            Return True
        End If
    End Function

    ''' <summary>
    ''' Undoes a removal, then sends an update message and the undelete refresh for the id. Failures
    ''' are reported like the other data writes.
    ''' </summary>
    Private Function Societe_Data_Reactiver(ByVal p_Id_Societe As Int32) As Boolean
        _FormulaireCharge = False
        If Not _App_Societe.UnRemove_Societe(p_Id_Societe) Then
            Dim Message As String
            Dim Titre As String = _oLocal.GetText(Asy.IdRes, "_#0363", "Réactivation d'une societé")
            Message = _oLocal.GetText(Asy.IdRes, "_#0264", "Réactivation impossible") & " : " & _App_Societe.ErrorMsg
            _WinBox.AffMsg_Erreur(Message, Titre)
            _FormulaireCharge = True
            Return False
        Else
            Societe_Rafraichir_Liste_Update_WPF(p_Id_Societe)
            Societe_Rafraichir_Liste_UnDelete(p_Id_Societe)
            _FormulaireCharge = True
            Return True
        End If
    End Function

    ''' <summary>
    ''' Sends a selection message for the Societe table holding the single id in the Liste_Update
    ''' context, so that views listening for it can refresh that company.
    ''' </summary>
    Private Sub Societe_Rafraichir_Liste_Update_WPF(ByVal p_Id_Societe As Int32)
        Dim Msg As New claMessengerSelection(eSchemaTable.Aucune, -1)
        Msg.Id_Table = eSchemaTable.Societe
        Msg.ItemList.Add(p_Id_Societe, "", False)
        CalreVo.Wpf.Messenger.Default.Send(Of claMessengerSelection)(Msg, eMessengerContext.Liste_Update)
    End Sub

End Class
