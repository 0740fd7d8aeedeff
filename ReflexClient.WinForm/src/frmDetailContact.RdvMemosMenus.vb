Imports ReflexClient.Common
Imports ReflexClient.Common.dsContact0
Imports CalreVo.Controls
Imports CalreVo.Kernel
Imports CalreVo.Wpf

Partial Public Class frmDetailContact
    Inherits Form

#Region "Module Déclaration Variables"
#Region "Déclaration Variables Tabulation Rdv"
    ''' <summary>
    ''' Affichage de la liste des rendez-vous
    ''' </summary>
    Public Sub Rdv_Init_Liste()
        '--- Mise à zéro du Grid
        gri_ListeRdv.DataSource = Nothing

        dv_ListeRdv = New DataView

        '--- Mise à zéro du dataset
        ds_ListeRdv = New DataSet

        ' A société id of -1 matches no record, so the fill returns the column layout with no
        ' rows. Tables(0) still exists for the view, and the grid shows an empty list with its
        ' columns.
        _App_Rdv.Filtre_DataBase = "rv.id_societe = -1"
        ' The e-mail list is cleared as well, so a list left from the previous contact does not
        ' narrow or widen this empty query.
        _App_Rdv.ListeParam_Filtre_Liste_Email = ""
        _App_Rdv.Fill_Liste(ds_ListeRdv, dt_ChampRef_Rdv, eDemandeRequeteSQL.Standard)

        'Affimer la datatable dans la dataset.
        dv_ListeRdv.Table = ds_ListeRdv.Tables(0)

        ' Mettre à jour l'affichage du DataGrid
        gri_ListeRdv.DataSource = dv_ListeRdv
        gri_ListeRdv.DataMember = ""
    End Sub

    ''' <summary>
    ''' Chargement de la liste des rendez-vous.
    ''' </summary>
    Public Sub Rdv_Charger_Liste()
        '-- Initialiser la condition de filtre
        Dim l_Filtre_Email = ""

        '--- Mise à zéro du Grid
        gri_ListeRdv.DataSource = Nothing

        dv_ListeRdv = New DataView

        '--- Mise à zéro du dataset
        ds_ListeRdv = New DataSet

        'Filtre que l'utilisateur désire
        _App_Rdv.Filtre_DataBase = ""

        'Email pro
        If Not String.IsNullOrWhiteSpace(row_DetailContact.email_pro) Then
            ' Addresses are trimmed and lowercased so the match does not depend on case or
            ' surrounding spaces. Rdv_Nouveau passes the address in the same form.
            l_Filtre_Email = PrepareString(row_DetailContact.email_pro.Trim.ToLower, True)
        End If

        'Email perso
        If Not String.IsNullOrWhiteSpace(row_DetailContact.email_perso) Then
            ' The personal address is added after the professional one, separated by a comma, so
            ' both feed one list.
            StringTools.Concat(l_Filtre_Email, ",", PrepareString(row_DetailContact.email_perso.Trim.ToLower, True))
        End If

        'Plus d'email -> on vide les données
        If String.IsNullOrWhiteSpace(l_Filtre_Email) Then
            Rdv_Init_Liste()
            Exit Sub
        Else
            _App_Rdv.ListeParam_Filtre_Liste_Email = l_Filtre_Email
        End If
        _App_Rdv.Fill_Liste(ds_ListeRdv, dt_ChampRef_Rdv, eDemandeRequeteSQL.Standard)

        '-- correction outlook 277804- premier RDV date de fin trop tardive si journée entière
        Dim l_dr As DataRow
        ' All-day appointments come back with an end date one day too late, so it is moved back
        ' one day before the view is attached. For example, an all-day appointment on the 3rd
        ' stored as ending on the 4th is shown ending on the 3rd. This also keeps today's all-day
        ' appointment visible under the "date_fin >= today" filter in Rdv_Filtrer_Liste.
        For Each l_dr In ds_ListeRdv.Tables(0).Rows
            If l_dr("journee_entiere") = True Then
                l_dr("date_fin") = CDate(l_dr("date_fin")).AddDays(-1)
            End If
        Next

        'Affimer la datatable dans la dataset.
        dv_ListeRdv.Table = ds_ListeRdv.Tables(0)

        ' Mettre à jour l'affichage du DataGrid
        gri_ListeRdv.DataSource = dv_ListeRdv
        gri_ListeRdv.DataMember = ""

    End Sub

    ''' <summary>
    ''' Filters the loaded appointments in the DataView only, with no new query. It must run again
    ''' after every Rdv_Charger_Liste, because loading replaces the view and its filter.
    ''' </summary>
    Private Sub Rdv_Filtrer_Liste()
        Dim l_Filtre = ""

        Cursor.Current = Cursors.WaitCursor

        gri_ListeRdv.UnSelectAllRows()

        'Filtre par rapport aux organisateur
        Dim l_IdUser As Short
        l_IdUser = cbo_RdvOrganisateur.SelectedValueMember
        ' A value of -1 in the combo means no organiser filter.
        If l_IdUser > -1 Then
            addAnd(l_Filtre, String.Format("id_user_agenda = {0}", l_IdUser))
        End If

        'On filtre par rapport aux familles de rendez-vous
        Dim l_Id_Fam_Rdv As Integer
        l_Id_Fam_Rdv = CShort(cbo_RdvFamRdv.SelectedValueMember)
        ' A value of -1 in the combo means no appointment-family filter.
        If l_Id_Fam_Rdv > -1 Then
            addAnd(l_Filtre, String.Format("id_fam_rdv = {0}", l_Id_Fam_Rdv))
        End If

        If chk_FiltreRdv_Mes.Checked = True Then
            addAnd(l_Filtre, "filtre_mes = 1")
        End If
        ' When past appointments are hidden, only those ending today or later are kept.
        If chk_FiltreRdv_Passe.Checked = False Then
            addAnd(l_Filtre, String.Format("date_fin >= {0}", DateToLitteral(Date.Today)))
        End If

        'Appliquer le filtre et classement par rapport aux champs du grid
        Try
            ' Makes string comparisons in the filter expression ignore case.
            dv_ListeRdv.Table.CaseSensitive = False
            dv_ListeRdv.RowFilter = l_Filtre
        Catch ex As Exception
            ' If the expression is rejected, the filter is removed so the grid shows every loaded
            ' appointment instead of keeping a stale filter.
            dv_ListeRdv.RowFilter = ""
            _WinBox.AffMsg_Erreur("Internal error in filtering Rdv : " & ex.Message, "")
        End Try

        ' The sort by start date is applied even when the filter failed.
        dv_ListeRdv.Sort = "date_debut"

        Formulaire_Rafraichir_Bar_Statut()

        ' Sélectionner le premier rdv dans le grid
        If dv_ListeRdv.Count > 0 Then
            gri_ListeRdv.Select(0)
        End If

        Cursor.Current = Cursors.Default
    End Sub

    Public Sub Rdv_Externe_Rafraichir_Liste()
        ' A refresh is done only while a contact is loaded and the form is visible, and only in
        ' new or edit mode.
        If Not (row_DetailContact Is Nothing Or (Not Me.Visible)) Then
            If _ModeSaisie = eModeSaisie.Nouveau OrElse _ModeSaisie = eModeSaisie.Modification Then
                ' Loading comes before filtering, because loading rebuilds the view that the
                ' filter is set on.
                Rdv_Charger_Liste()
                Rdv_Filtrer_Liste()
                Formulaire_Rafraichir_Bar_Statut()
            End If
        End If
    End Sub

    ''' <summary>
    ''' clic sur le bouton Nouveau  du module de detail - appel module de detail d'un Rdv
    ''' </summary>
    Private Sub Rdv_Nouveau()
        '//objet d'event envoyé au module de detail de RDV   
        Dim l_ArgumentEvent As AgendaRequestEventArgs


        'Email pro
        Dim l_Email = row_DetailContact.email_pro

        'Email perso
        If String.IsNullOrWhiteSpace(l_Email) Then l_Email = row_DetailContact.email_perso

        ' The appointment list is found through the contact's e-mail addresses. Without an
        ' address, no create request is sent and an error is shown instead.
        If String.IsNullOrWhiteSpace(l_Email) Then
            Dim l_Caption, l_Text As String
            l_Caption = _oLocal.GetText(Asy.IdRes, "_#2130", "Création d'un rendez-vous")
            l_Text = _oLocal.GetText(Asy.IdRes, "_#2131", "Veuillez renseigner l'adresse email.")
            _WinBox.AffMsg_Erreur(l_Text, l_Caption)
        Else
            ' The id is -1 because the appointment does not exist yet.
            l_ArgumentEvent = New AgendaRequestEventArgs(eActionRequest.create, eSchemaTable.Rdv, -1)


            l_ArgumentEvent.Init_contact = New claElement(row_DetailContact.id_contact, row_DetailContact.nom & " " & row_DetailContact.prenom, False)

            ' The professional address is preferred and the personal one is used as fallback. It
            ' is trimmed and lowercased like the filter in Rdv_Charger_Liste.
            l_ArgumentEvent.Init_email = l_Email.Trim.ToLower

            ' The société is passed only when the contact is linked to one. _ElementSociete is
            ' kept current by the société picker.
            If row_DetailContact.id_societe > 0 Then
                l_ArgumentEvent.Init_societe = _ElementSociete
            End If


            ' A new appointment is proposed from today to tomorrow.
            l_ArgumentEvent.Init_dates = New Tuple(Of Date, Date)(Date.Today, Date.Today.AddDays(1))

            l_ArgumentEvent.Parent_Window = Me


            CalreVo.Wpf.Messenger.Default.Send(Of AgendaRequestEventArgs)(l_ArgumentEvent, eMessengerContext.Modal)

        End If

    End Sub

    ''' <summary>
    ''' clic sur le bouton modifier du module de detail - appel module de detail d'un Rdv
    ''' </summary>
    Private Sub Rdv_Modifier()
        'Déclarer les variables locales.
        Dim l_Row_Rdv As DataRow


        'S'il y a au moins un rdv sélectionné dans le grid
        If gri_ListeRdv.CurrentRowIndex <> -1 Then

            'setter le dernier rdv sélectionné dans le grid La sélection donne le numéro de ligne métier
            l_Row_Rdv = dv_ListeRdv.Item(gri_ListeRdv.CurrentRowIndex).Row

            ''Déclarer l'event arg à passer
            Dim l_ArgumentEvent = New ActionRequestEventArgs(eActionRequest.edit, CInt(l_Row_Rdv.Item("id_rdv")), CStr(l_Row_Rdv.Item("titre")))
            l_ArgumentEvent.Id_SchemaTable = eSchemaTable.Rdv
            l_ArgumentEvent.Parent_Window = Me


            'Declencher le sous formulaire.
            CalreVo.Wpf.Messenger.Default.Send(Of ActionRequestEventArgs)(l_ArgumentEvent, eMessengerContext.Modal)

        End If

    End Sub

    ''' <summary>
    ''' clic sur le bouton supprimer du module de detail - appel module de detail d'un Rdv
    ''' </summary>
    Private Sub Rdv_Supprimer()
        If gri_ListeRdv.CurrentRowIndex <> -1 Then

            Dim l_Row_Rdv As DataRow
            Dim l_idx As Integer

            ' The id is -1 because the appointments to delete are carried in ItemList.
            Dim l_msgArgs = New ActionRequestEventArgs(eActionRequest.delete, -1, "")

            l_idx = gri_ListeRdv.GetSelection_FirstRowIndex()

            ' Every selected row goes into the single delete request. Indexes point into the view,
            ' as in Rdv_Modifier.
            While l_idx > -1
                l_Row_Rdv = dv_ListeRdv.Item(l_idx).Row
                l_msgArgs.ItemList.Add(CInt(l_Row_Rdv.Item("id_rdv")), CStr(l_Row_Rdv.Item("titre")), False)

                l_idx = gri_ListeRdv.GetSelection_NextRowIndex(l_idx)

            End While
            l_msgArgs.Id_SchemaTable = eSchemaTable.Rdv
            ' Deletion is sent in the Detail context, not Modal like creation and editing.
            Messenger.Default.Send(Of ActionRequestEventArgs)(l_msgArgs, eMessengerContext.Detail)

            'idee : l agent detail de la listeRdv verif le droit, si ok,
            ' il appele le module detail de chaque rdv un a la suite des autres
            'l objet acte suppression notifie le parent ( ici la liste Rdv) 
            'que la suppression a fonctionnée pour le rafraichir
            Me.BringToFront()

        End If

    End Sub
#End Region

#Region "Déclaration Variables Tabulation Memo"

    ''' <summary>
    ''' Au changement d'un filtre des rendez-vous.
    ''' </summary>
    Private Sub cbo_FiltreRdv_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbo_RdvOrganisateur.SelectedIndexChanged, cbo_RdvFamRdv.SelectedIndexChanged
        ' Ignores index changes raised while the form is still filling its combos.
        If Not _FormulaireCharge Then Exit Sub

        Rdv_Filtrer_Liste()

    End Sub

    Private Sub chk_FiltreRdv_Click(sender As Object, e As EventArgs) Handles chk_FiltreRdv_Passe.Click, chk_FiltreRdv_Mes.Click

        Rdv_Filtrer_Liste()

    End Sub

#End Region

#Region "Déclaration Variables Tabulation Opport"


#End Region
#End Region

#Region "Module Méthodes Tabulation Memo"
    Private Sub gri_ListeMemo_DoubleClick(sender As Object, e As VSCellPositionEventArgs) Handles gri_ListeMemo.DoubleClick
        ' The memo window takes the contact's current société before each create or edit, because
        ' the société can change through the picker while the form is open.
        _WinMemo.Id_Societe = row_DetailContact.id_societe
        _WinMemo.Memo_Modifier()
    End Sub

    Private Sub gri_Listememo_BackgroundDoubleClick() Handles gri_ListeMemo.BackgroundDoubleClick
        If mnu_NouveauMemo.Enabled Then
            _WinMemo.Id_Societe = row_DetailContact.id_societe
            _WinMemo.Memo_Nouveau()
        End If
    End Sub

    Private Sub gri_ListeMemo_KeyDown(sender As Object, e As KeyEventArgs) Handles gri_ListeMemo.KeyDown
        If e.KeyCode = Keys.Delete AndAlso mnu_SupprimerMemo.Enabled Then
            _WinMemo.Memo_Supprimer()
        End If
    End Sub

    Private Sub cbo_CategorieMemo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbo_CategorieMemo.SelectedIndexChanged, cbo_UserCreationMemo.SelectedIndexChanged
        If Not _FormulaireCharge Then Exit Sub
        _WinMemo.Filtrer_Liste()
    End Sub

    Protected Sub Txt_VisuMemo_MouseDown(sender As Object, e As MouseEventArgs) Handles txt_VisuMemo.MouseDown

        'Si double clique sur la ligne
        If e.Button = System.Windows.Forms.MouseButtons.Left And e.Clicks = 2 Then
            _WinMemo.Id_Societe = row_DetailContact.id_societe
            _WinMemo.Memo_Modifier()
        End If

    End Sub

    Private Sub btn_ts_Memo_Nouveau_Click(sender As Object, e As EventArgs) Handles btn_ts_Memo_Nouveau.Click
        _WinMemo.Id_Societe = row_DetailContact.id_societe
        _WinMemo.Memo_Nouveau()

    End Sub

    Private Sub btn_ts_Memo_Modifier_Click(sender As Object, e As EventArgs) Handles btn_ts_Memo_Modifier.Click
        _WinMemo.Id_Societe = row_DetailContact.id_societe
        _WinMemo.Memo_Modifier()
    End Sub

    Private Sub btn_ts_Memo_Supprimer_Click(sender As Object, e As EventArgs) Handles btn_ts_Memo_Supprimer.Click
        _WinMemo.Memo_Supprimer()
    End Sub

    Private Sub mnu_NouveauMemo_Click(sender As Object, e As EventArgs) Handles mnu_NouveauMemo.Click, pop_ts_nouveauMemo.Click
        _WinMemo.Id_Societe = row_DetailContact.id_societe
        _WinMemo.Memo_Nouveau()
    End Sub

    Private Sub mnu_ModifierMemo_Click(sender As Object, e As EventArgs) Handles mnu_ModifierMemo.Click, pop_ts_ModifierMemo.Click
        _WinMemo.Id_Societe = row_DetailContact.id_societe
        _WinMemo.Memo_Modifier()
    End Sub

    Private Sub mnu_SupprimerMemo_Click(sender As Object, e As EventArgs) Handles mnu_SupprimerMemo.Click, pop_ts_SupprimerMemo.Click
        _WinMemo.Memo_Supprimer()
    End Sub

    Public Sub Memo_Externe_Rafraichir_Liste()
        If Not (row_DetailContact Is Nothing Or (Not Me.Visible)) Then
            If _ModeSaisie = eModeSaisie.Nouveau OrElse _ModeSaisie = eModeSaisie.Modification Then
                _WinMemo.Charger_Liste(row_DetailContact.id_contact)
                _WinMemo.Filtrer_Liste()
                Formulaire_Rafraichir_Bar_Statut()
            End If
        End If
    End Sub

#End Region

#Region "Module Méthodes Tabulation Info générale"

    ''' <summary>
    ''' Link buttons are enabled only when their target exists. A new opportunity needs a société.
    ''' </summary>
    Private Sub Champs_Verrouiller_Picker()
        'Verrouiller le champ selon la visibilite du lien standard.
        With Me.row_DetailContact
            txt_Lib_Societe.LbtnEnabled = .id_societe > 0
            txt_Lib_Etablis.LbtnEnabled = .id_etablissement > 0
            txt_email_perso.LbtnEnabled = ((Not .Isemail_persoNull) AndAlso (.email_perso.Length > 0))
            txt_email_pro.LbtnEnabled = ((Not .Isemail_proNull) AndAlso (.email_pro.Length > 0))
            btn_ts_Opport_Nouveau.Enabled = .id_societe > 0
            mnu_NouveauOpport.Enabled = btn_ts_Opport_Nouveau.Enabled
            pop_ts_NouveauOpport.Enabled = btn_ts_Opport_Nouveau.Enabled

        End With
    End Sub
    Private Sub Champs_Verrouiller_Principal()
        'Contact principal : il faut une societe
        Me.chk_Principal.Enabled = Me.row_DetailContact.id_societe > 0
        Me.chk_Principal_Etablis.Enabled = Me.row_DetailContact.id_etablissement > 0

    End Sub
    ''' <summary>
    ''' Picks the default country code for phone fields in this order: établissement, then société,
    ''' then the server default. For example, an établissement with no country code falls back to
    ''' its société's code, and the server default is used only if that is blank too.
    ''' </summary>
    Private Sub Champs_Parametrer_Telephone()
        'Setter le cod pays de l'etablissement, de la socitete ou du pays par defaut
        If Me.row_DetailContact.id_etablissement > 0 Then
            _Cod_Pays_Defaut = _App_Etablis.Get_Cod_Pays(row_DetailContact.id_etablissement)
            ' The établissement code is tested for length only, while the final fallback also
            ' treats whitespace as blank.
            If _Cod_Pays_Defaut.Length = 0 Then
                _Cod_Pays_Defaut = _App_Societe.Get_Cod_Pays(ds_ListeSociete, row_DetailContact.id_societe)
            End If
        Else
            _Cod_Pays_Defaut = _App_Societe.Get_Cod_Pays(ds_ListeSociete, row_DetailContact.id_societe)
        End If
        If String.IsNullOrWhiteSpace(_Cod_Pays_Defaut) Then
            _Cod_Pays_Defaut = _oBaseCliente.Pref_Serveur.Pays_Defaut
        End If


        txt_Telephone_1.DefaultCountryCode = _Cod_Pays_Defaut
        txt_Telephone_2.DefaultCountryCode = _Cod_Pays_Defaut
        txt_Telephone_perso.DefaultCountryCode = _Cod_Pays_Defaut
        txt_Portable_pro.DefaultCountryCode = _Cod_Pays_Defaut
        txt_Portable_perso.DefaultCountryCode = _Cod_Pays_Defaut
        txt_Fax.DefaultCountryCode = _Cod_Pays_Defaut
        txt_Pager.DefaultCountryCode = _Cod_Pays_Defaut
        '24611-   Evènements contact:propager le format aux contrôles imbriqués
        _WinMeta.Parametrer_Pays_Telephone(_Cod_Pays_Defaut)


    End Sub
    Private Sub Champs_Formater_Telephone()
        txt_Telephone_1.Format()
        txt_Telephone_2.Format()
        txt_Telephone_perso.Format()
        txt_Portable_pro.Format()
        txt_Portable_perso.Format()
        txt_Fax.Format()
        txt_Pager.Format()


    End Sub


#End Region

#Region "Unitaire : Métier"
#End Region

#Region "Unitaire : Vers GUI"

    Private Sub cbo_Titre_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbo_Titre.SelectedIndexChanged
        If Not _FormulaireCharge Then Exit Sub
        ' Choosing a title overwrites the service with the one tied to that title.
        row_DetailContact.id_service = _oCache.Get_IdService_Titre(CInt(cbo_Titre.SelectedValueMember))
        cbo_Service.SelectedValue = row_DetailContact.id_service

    End Sub

    ''' <summary>
    ''' Click sur le bouton detail d'une societe selectionnee deja  -  evenement bouton
    ''' </summary>
    Private Sub txt_lib_societe_LeftButtonClick(sender As Object, e As EventArgs) Handles txt_Lib_Societe.LeftButtonClick
        If _FormulaireCharge AndAlso Me.row_DetailContact.id_societe > 0 Then
            Me.Societe_plug_formulaire_detail()
            With frmDetailSociete.DefInstance
                ._oNavigation.Reset(0)
                ._oNavigation.Add(Me.row_DetailContact.id_societe)
                If .Formulaire_Configurer(eModeSaisie.Modification, eSchemaTypeRelation.Aucun, False) Then
                    Me.Societe_show_formulaire_detail()
                End If
            End With
        End If

    End Sub
    ''' <summary>
    ''' Click sur le bouton Picker d'une societe selectionnee deja - evenement bouton
    ''' </summary>
    Private Sub txt_Lib_Societe_RightButtonClick(sender As Object, e As EventArgs) Handles txt_Lib_Societe.RightButtonClick
        If _FormulaireCharge Then
            Dim l_Picker As New frmPickerSociete

            l_Picker.ds_ListeSociete = ds_ListeSociete

            l_Picker.StartPosition = FormStartPosition.CenterParent
            l_Picker.Formulaire_Configurer()

            If l_Picker.ShowDialog() = DialogResult.OK Then

                ' The new id is compared with the current one before it is assigned. A different
                ' société drops the établissement and both principal flags, since they belonged to
                ' the previous société.
                If Not Me.row_DetailContact.id_societe = l_Picker._Id_Choisi Then
                    Me.row_DetailContact.id_etablissement = 0
                    ' The label is refreshed for id 0 so it matches the cleared établissement.
                    txt_Lib_Etablis.BoxText = _App_Etablis.Get_Lib_Etablis(Me.row_DetailContact.id_etablissement)
                    chk_Principal.Checked = False
                    chk_Principal_Etablis.Checked = False
                    Me.row_DetailContact.principal = False
                    Me.row_DetailContact.principal_etablis = False
                End If

                'Maj 
                Me.row_DetailContact.id_societe = l_Picker._Id_Choisi

                'Ajouter l'élément société
                txt_Lib_Societe.BoxText = l_Picker._Lib_Choisi
                ' Kept current so new appointments are created with the chosen société.
                _ElementSociete = _App_Societe.Get_Element_Societe(Me.row_DetailContact.id_societe)

                ' Runs after the new id is stored, because both methods read row_DetailContact.
                Me.Champs_Verrouiller_Principal()
                Me.Champs_Verrouiller_Picker()

                Formulaire_Agencer_Suppression()

                'Setter la barre d'outil et menu 
                Me.Select(True, True)
            End If
            ' The picker is disposed whether or not the user confirmed.
            l_Picker.Dispose()
            l_Picker = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Click sur le bouton detail d'un etablissement selectionnee deja  -  evenement bouton
    ''' </summary>
    Private Sub txt_lib_Etablis_LeftButtonClick(sender As Object, e As EventArgs) Handles txt_Lib_Etablis.LeftButtonClick
        If _FormulaireCharge AndAlso Me.row_DetailContact.id_etablissement > 0 Then
            Me.Etablis_plug_formulaire_detail()
            With frmDetailEtablis.DefInstance
                ._oNavigation.Reset(0)
                ._oNavigation.Add(Me.row_DetailContact.id_etablissement)
                If .Formulaire_Configurer(eModeSaisie.Modification) Then
                    Me.Etablis_show_formulaire_detail()
                End If
            End With
        End If

    End Sub
    ''' <summary>
    ''' Click sur le bouton choisir d'un etablissement selectionnee deja - evenement bouton
    ''' </summary>
    Private Sub txt_Lib_Etablis_RightButtonClick(sender As Object, e As EventArgs) Handles txt_Lib_Etablis.RightButtonClick
        If _FormulaireCharge Then
            Dim l_Picker As New frmPickerStandard

            ' The picker lists only établissements of the contact's current société.
            l_Picker._Id_Societe = Me.row_DetailContact.id_societe

            l_Picker.Formulaire_Configurer(_oBag, eSchemaTable.Etablissemnt)

            l_Picker.StartPosition = FormStartPosition.CenterParent

            If l_Picker.ShowDialog() = DialogResult.OK Then
                ' A different établissement drops only the établissement principal flag. The
                ' société principal flag is kept.
                If Not Me.row_DetailContact.id_etablissement = l_Picker._Id_Choisi Then
                    chk_Principal_Etablis.Checked = False
                    Me.row_DetailContact.principal_etablis = False
                End If

                'Maj 
                Me.row_DetailContact.id_etablissement = l_Picker._Id_Choisi
                txt_Lib_Etablis.BoxText = l_Picker._Lib_Choisi


                Me.Champs_Verrouiller_Principal()
                Me.Champs_Verrouiller_Picker()

                'Setter la barre d'outil et menu 
                Me.Select(True, True)
            End If
            l_Picker.Dispose()
            l_Picker = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Click sur le bouton lancer un email pro sur le detail client
    ''' </summary>
    Private Sub txt_email_pro_LeftButtonClick(sender As Object, e As EventArgs) Handles txt_email_pro.LeftButtonClick
        If _FormulaireCharge Then
            If txt_email_pro.BoxText.Length > 0 Then
                claMailService.Nouveau_Message(txt_email_pro.BoxText)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Click sur le bouton lancer un email perso sur le detail client
    ''' </summary>
    Private Sub txt_email_perso_LeftButtonClick(sender As Object, e As EventArgs) Handles txt_email_perso.LeftButtonClick
        If _FormulaireCharge Then
            If txt_email_perso.BoxText.Length > 0 Then
                claMailService.Nouveau_Message(txt_email_perso.BoxText)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Cette action permet de controler l'affichage des boutons dans le detail client 
    ''' </summary>
    Private Sub txt_xxx_Validated(sender As Object, e As EventArgs) Handles txt_email_perso.Validated, txt_email_pro.Validated
        If Not _FormulaireCharge Then Exit Sub

        ' Updates the e-mail link buttons once an address has been typed or erased.
        Champs_Verrouiller_Picker()

    End Sub

#End Region

#Region "Changement d'affichage"
    Private Sub ChangementAffichage_Init()
        Me.mnu_AllerGeneral.Checked = False
        Me.mnu_AllerOpportunites.Checked = False
        Me.ts_btn_General.Checked = False
        Me.ts_btn_ListeOpportunites.Checked = False
        Me.ts_btn_ListeRdv.Checked = False
        Me.mnut_Opportunites.Visible = False
        Me.mnut_Rdv.Visible = False
        Me.mnut_Memo.Visible = False

    End Sub

    ''' <summary>
    ''' When _EcranCourant is 0, no screen has been set yet and these switches do nothing. It is
    ''' also set to 0 while the tabs are rebuilt.
    ''' </summary>
    Private Sub ChangementAffichage_general()
        'Si onglet général deja visibles
        If Not (_EcranCourant = 0) Then
            If _EcranCourant = eEcran.GENERAL Then
                ongr_Contact.SelectedTab = ong_General
                Exit Sub
            End If

            'Vider une fois pour toutes le contener des onglets.
            _EcranCourant = 0
            ' Layout is suspended so the tab control is laid out once, after all pages are added,
            ' rather than after each one.
            With Me.ongr_Contact
                .SuspendLayout()
                .TabPages.Clear()
                ' Tab order is General, then the extra metadata tabs, then Notes.
                .TabPages.Add(ong_General)
                For Each l_TabPage As TabPage In _WinMeta.Onglets
                    .TabPages.Add(l_TabPage)
                Next

                .TabPages.Add(ong_Notes)

                .SelectedTab = ong_General
                .ResumeLayout()
            End With

            'Init Menu
            ChangementAffichage_Init()

            'Setter le menu
            Me.mnut_Memo.Visible = True
            Me.mnu_AllerGeneral.Checked = True

            'Setter la variable d'ecran courant
            _EcranCourant = eEcran.GENERAL

            'Setter la barre de statut
            Formulaire_Rafraichir_Bar_Statut()

            Me.ts_btn_General.Checked = True

        End If
    End Sub

    Private Sub ChangementAffichage_Creation()

        'Si onglet création deja visibles
        If Not (_EcranCourant = 0 Or _EcranCourant = eEcran.CREATION) Then
            'Vider une fois pour toutes le contener des onglets.
            _EcranCourant = 0
            With Me.ongr_Contact
                .SuspendLayout()
                .TabPages.Clear()
                ' The creation screen has the same tabs as the general screen, except Notes.
                .TabPages.Add(ong_General)
                For Each l_TabPage As TabPage In _WinMeta.Onglets
                    .TabPages.Add(l_TabPage)
                Next

                .SelectedTab = ong_General
                .ResumeLayout()
            End With

            'Init Menu
            ChangementAffichage_Init()

            'Setter le menu
            Me.mnu_AllerGeneral.Checked = True
            Me.ts_btn_General.Checked = True

            'Setter la variable d'ecran courant
            _EcranCourant = eEcran.CREATION

            'Setter la barre de statut
            Formulaire_Rafraichir_Bar_Statut()

        End If
    End Sub
    Private Sub ChangementAffichage_Opportunités()

        'Si onglet Opportunités  deja visibles
        If Not (_EcranCourant = eEcran.OPPORTUNITES Or _EcranCourant = 0) Then

            'Mettre à zéro l'écran.
            _EcranCourant = 0

            'Vider une fois pour toutes le contener des onglets.
            With Me.ongr_Contact

                .SuspendLayout()

                .TabPages.Clear()
                ' The opportunity screen shows its list as the only tab.
                .TabPages.Add(ong_ListeOpportunites)
                .SelectedTab = ong_ListeOpportunites

                .ResumeLayout()
            End With

            'Init Menu
            ChangementAffichage_Init()

            'Setter le menu
            Me.mnu_AllerOpportunites.Checked = True
            Me.mnut_Opportunites.Visible = True
            Me.ts_btn_ListeOpportunites.Checked = True

            gri_ListeOpport.Select(0)

            'Setter la variable d'ecran courant
            _EcranCourant = eEcran.OPPORTUNITES

            'Setter la barre de statut
            Formulaire_Rafraichir_Bar_Statut()

        End If
    End Sub

    Private Sub ChangementAffichage_Rdv()

        'Si onglet Rdv  deja visibles
        If Not (_EcranCourant = eEcran.RDV OrElse _EcranCourant = 0) Then

            'Mettre à zéro l'écran.
            _EcranCourant = 0

            'Vider une fois pour toutes le contener des onglets.
            With Me.ongr_Contact

                .SuspendLayout()

                .TabPages.Clear()
                ' The appointment screen shows its list as the only tab.
                .TabPages.Add(ong_ListeRdv)
                .SelectedTab = ong_ListeRdv

                .ResumeLayout()
            End With

            'Init Menu
            ChangementAffichage_Init()

            'Setter le menu
            Me.mnut_Rdv.Visible = True
            Me.ts_btn_ListeRdv.Checked = True

            'Setter le focus sur la ligne 0 dans le grid.
            gri_ListeRdv.Select(0)

            'Setter la variable d'ecran courant
            _EcranCourant = eEcran.RDV

            'Setter la barre de statut
            Formulaire_Rafraichir_Bar_Statut()

        End If
    End Sub
#End Region

#Region "Affichage des barres"

    Private Sub Option_Basculer_BarreOutlook()
        ' The flag is flipped first, then applied to both the menu check and the bar.
        _AfficherBarreOutlook = Not _AfficherBarreOutlook
        Option_Afficher_BarreOutlook()
    End Sub

    Private Sub Option_Basculer_BarreOutils()
        _AfficherBarreOutils = Not _AfficherBarreOutils
        Option_Afficher_BarreOutils()
    End Sub
    Private Sub Option_Basculer_BarreStatut()
        _AfficherBarreStatut = Not _AfficherBarreStatut
        Option_Afficher_BarreStatut()
    End Sub
    Private Sub Option_Afficher_BarreOutlook()
        mnu_BarreOutlook.Checked = _AfficherBarreOutlook
        ts_bar_Outlook.Visible = _AfficherBarreOutlook
    End Sub
    Private Sub Option_Afficher_BarreOutils()
        mnu_BarreOutils.Checked = _AfficherBarreOutils
        ts_Outils.Visible = _AfficherBarreOutils
    End Sub
    Private Sub Option_Afficher_BarreStatut()
        mnu_BarreStatut.Checked = _AfficherBarreStatut
        bar_Statut.Visible = _AfficherBarreStatut
    End Sub
    ''' <summary>
    ''' Applies the stored display flags to the menu checks and bars.
    ''' </summary>
    Private Sub Option_Afficher()
        Option_Afficher_BarreOutlook()
        Option_Afficher_BarreOutils()
        Option_Afficher_BarreStatut()

    End Sub
#End Region

#Region "Impression"
    Private Sub mnu_ConfigurerImpression_Click(sender As Object, e As EventArgs) Handles mnu_Configurer_Impression.Click
        _WinPrint.Configurer_Impression()
    End Sub

    Private Sub mnu_Apercu_Click(sender As Object, e As EventArgs) Handles mnu_Apercu.Click
        Impression_Init()
        _WinPrint.Ouvrir_Apercu()
    End Sub

    Private Sub mnu_Imprimer_Click(sender As Object, e As EventArgs) Handles mnu_Imprimer.Click
        Impression_Init()
        _WinPrint.Impression_Directe()
    End Sub

    Private Sub mnu_Quitter_Click(sender As Object, e As EventArgs) Handles mnu_Quitter.Click
        ' The form is hidden only when the save succeeds, so it stays open with its data on
        ' failure.
        If Contact_Saisie_Enregistrer(True) Then
            Me.Hide()
        End If

    End Sub
#End Region

#Region "Affichage"
    Private Sub mnu_BarreMenu_Click(sender As Object, e As EventArgs) Handles mnu_BarreOutlook.Click
        Option_Basculer_BarreOutlook()
    End Sub

    Private Sub mnu_BarreOutils_Click(sender As Object, e As EventArgs) Handles mnu_BarreOutils.Click
        Option_Basculer_BarreOutils()
    End Sub

    Private Sub mnu_BarreEtat_Click(sender As Object, e As EventArgs) Handles mnu_BarreStatut.Click
        Option_Basculer_BarreStatut()
    End Sub

    Private Sub mnu_AllerGeneral_Click(sender As Object, e As EventArgs) Handles mnu_AllerGeneral.Click
        ChangementAffichage_general()
    End Sub

    Private Sub mnu_AllerOpportunites_Click(sender As Object, e As EventArgs) Handles mnu_AllerOpportunites.Click
        ChangementAffichage_Opportunités()
    End Sub
#End Region

#Region "Navigation"
    Private Sub mnu_ElementPremier_Click(sender As Object, e As EventArgs) Handles mnu_Element_Premier.Click
        Navigation_First()
    End Sub

    Private Sub mnu_ElementPrecedent_Click(sender As Object, e As EventArgs) Handles mnu_Element_Precedent.Click
        Navigation_Previous()
    End Sub

    Private Sub mnu_ElementSuivant_Click(sender As Object, e As EventArgs) Handles mnu_Element_Suivant.Click
        Navigation_Next()

    End Sub

    Private Sub mnu_ElementDernier_Click(sender As Object, e As EventArgs) Handles mnu_Element_Dernier.Click
        Navigation_Last()
    End Sub

#End Region

#Region "Menu Edition"
    Private Sub mnu_Enregistrer_Click(sender As Object, e As EventArgs) Handles mnu_Enregistrer.Click

        Contact_Saisie_Enregistrer(False)

    End Sub
    Private Sub mnu_Enregistrer_Fermer_Click(sender As Object, e As EventArgs) Handles mnu_Enregistrer_Fermer.Click

        If Contact_Saisie_Enregistrer(False) Then
            Me.Hide()
        End If

    End Sub
    Private Sub mnu_Enregistrer_Nouveau_Click(sender As Object, e As EventArgs) Handles mnu_Enregistrer_Nouveau.Click
        Contact_Saisie_Enregistrer_Et_Nouveau()
    End Sub

    Private Sub mnu_Supprimer_Click(sender As Object, e As EventArgs) Handles mnu_Supprimer.Click
        Contact_Saisie_Supprimer()
    End Sub

    Private Sub mnu_Reactiver_Click(sender As Object, e As EventArgs) Handles mnu_Reactiver.Click
        Contact_Saisie_Reactiver()
    End Sub

    Private Sub mnu_Copier_Click(sender As Object, e As EventArgs) Handles mnu_Copier.Click
        Edition_Copier()
    End Sub

    Private Sub mnu_Couper_Click(sender As Object, e As EventArgs) Handles mnu_Couper.Click
        Edition_Couper()
    End Sub
    Private Sub mnu_Coller_Click(sender As Object, e As EventArgs) Handles mnu_Coller.Click
        Edition_Coller()
    End Sub

    Private Sub mnu_SelectionnerTout_Click(sender As Object, e As EventArgs) Handles mnu_SelectionnerTout.Click
        Edition_SelectionnerTout()
    End Sub
#End Region

#Region "Menu Opportunité"
    Private Sub mnu_Nouveauopport_Click(sender As Object, e As EventArgs) Handles mnu_NouveauOpport.Click, pop_ts_NouveauOpport.Click
        Opport_Nouveau()
    End Sub

    Private Sub mnu_Modifieropport_Click(sender As Object, e As EventArgs) Handles mnu_ModifierOpportunite.Click, pop_ts_ModifierOpport.Click
        Opport_Modifier()
    End Sub

    Private Sub mnu_Supprimeropport_Click(sender As Object, e As EventArgs) Handles mnu_SupprimerOpportunite.Click, pop_ts_SupprimerOpport.Click
        Opport_Supprimer()
    End Sub
#End Region

#Region "Barre d'outils"
    Private Sub ts_btn_General_Click(sender As Object, e As EventArgs) Handles ts_btn_General.Click
        ChangementAffichage_general()
    End Sub

    Private Sub ts_btn_ListeOpportunites_Click(sender As Object, e As EventArgs) Handles ts_btn_ListeOpportunites.Click
        ChangementAffichage_Opportunités()
    End Sub

    Private Sub ts_btn_ListeRdv_Click(sender As Object, e As EventArgs) Handles ts_btn_ListeRdv.Click
        ChangementAffichage_Rdv()
    End Sub

#End Region

#Region "Boutons : Enregistrement"

    Private Sub btn_ts_Outils_Enregistrer_Fermer_Click(sender As Object, e As EventArgs) Handles btn_ts_Outils_Enregistrer_Fermer.Click
        'Remonter les dernieres modifications du controls sur l'objet metier par l'event sent back on change ou validated 
        Me.Select(True, True)

        'L'enregistrement par le bouton fermer est toujours interactif
        If Contact_Saisie_Enregistrer(False) Then
            Me.Hide()
        End If

    End Sub
    Private Sub btn_ts_Outils_Enregistrer_Click(sender As Object, e As EventArgs) Handles btn_ts_Outils_Enregistrer.Click
        'Remonter les dernieres modifications du controls sur l'objet metier par l'event sent back on change ou validated 
        Me.Select(True, True)

        'L'enregistrement par le bouton enregistrer est toujours interactif
        Contact_Saisie_Enregistrer(False)

    End Sub

    Private Sub btn_ts_Outils_Enregistrer_Nouveau_Click(sender As Object, e As EventArgs) Handles btn_ts_Outils_Enregistrer_Nouveau.Click
        'Remonter les dernieres modifications du controls sur l'objet metier par l'event sent back on change ou validated 
        Me.Select(True, True)

        Contact_Saisie_Enregistrer_Et_Nouveau()

    End Sub
#End Region

#Region "Boutons : Outils Divers"
    Private Sub btn_ts_Outils_Supprimer_Click(sender As Object, e As EventArgs) Handles btn_ts_Outils_Supprimer.Click
        'Remonter les dernieres modifications du controls sur l'objet metier par l'event sent back on change ou validated 
        Me.Select(True, True)

        'La suppression par le bouton enregistrer est toujours interactif
        Contact_Saisie_Supprimer()

    End Sub

    Private Sub btn_ts_Outils_Apercu_Click(sender As Object, e As EventArgs) Handles btn_ts_Outils_Apercu.Click
        Impression_Init()
        _WinPrint.Ouvrir_Apercu()
    End Sub

    Private Sub btn_ts_Outils_Imprimer_Click(sender As Object, e As EventArgs) Handles btn_ts_Outils_Imprimer.Click
        Impression_Init()
        _WinPrint.Impression_Directe()
    End Sub

#End Region

#Region "Boutons : Edition"

    Private Sub btn_ts_Outils_Couper_Click(sender As Object, e As EventArgs) Handles btn_ts_Outils_Couper.Click
        Edition_Couper()
    End Sub

    Private Sub btn_ts_Outils_Copier_Click(sender As Object, e As EventArgs) Handles btn_ts_Outils_Copier.Click
        Edition_Copier()
    End Sub

    Private Sub btn_ts_Outils_Coller_Click(sender As Object, e As EventArgs) Handles btn_ts_Outils_Coller.Click
        Edition_Coller()
    End Sub

#End Region

#Region "Boutons : Sens la navigation dans un livrebord"

    Private Sub btn_ts_Outils_LivreBord_Precedent_Click(sender As Object, e As EventArgs) Handles btn_ts_Outils_LivreBord_Precedent.Click
        'Envoyer à l'objet la selection (ligne(s) sélectionnée(s)) dans les sous grids pour mise à jour de l'objet de la liste associée.
        Me.Select(True, True)

        Navigation_LivreBord_Previous()

    End Sub

    Private Sub btn_ts_Outils_LivreBord_Suivant_Click(sender As Object, e As EventArgs) Handles btn_ts_Outils_LivreBord_Suivant.Click
        'Envoyer à l'objet la selection (ligne(s) sélectionnée(s)) dans les sous grids pour mise à jour de l'objet de la liste associée.
        Me.Select(True, True)

        ' Navigution Livre bord suivant.
        Navigation_LivreBord_Next()

    End Sub

#End Region

#Region "Boutons : Naviguer dans la liste des elements courant"

    Private Sub btn_ts_Outils_Element_Premier_Click(sender As Object, e As EventArgs) Handles btn_ts_Outils_Element_Premier.Click
        'Envoyer à l'objet la selection (ligne(s) sélectionnée(s)) dans les sous grids pour mise à jour de l'objet de la liste associée.
        Me.Select(True, True)


        Navigation_First()

    End Sub

    Private Sub btn_ts_Outils_Element_Precedent_Click(sender As Object, e As EventArgs) Handles btn_ts_Outils_Element_Precedent.Click
        'Envoyer à l'objet la selection (ligne(s) sélectionnée(s)) dans les sous grids pour mise à jour de l'objet de la liste associée.
        Me.Select(True, True)


        Navigation_Previous()


    End Sub

    Private Sub btn_ts_Outils_Element_Suivant_Click(sender As Object, e As EventArgs) Handles btn_ts_Outils_Element_Suivant.Click
        'Envoyer à l'objet la selection (ligne(s) sélectionnée(s)) dans les sous grids pour mise à jour de l'objet de la liste associée.
        Me.Select(True, True)


        Navigation_Next()


    End Sub

    Private Sub btn_ts_Outils_Element_Dernier_Click(sender As Object, e As EventArgs) Handles btn_ts_Outils_Element_Dernier.Click
        'Envoyer à l'objet la selection (ligne(s) sélectionnée(s)) dans les sous grids pour mise à jour de l'objet de la liste associée.
        Me.Select(True, True)


        Navigation_Last()

    End Sub
#End Region

#Region "Boutons : Opportunites"

#End Region

#Region "Boutons : Rdv"
    Private Sub btn_ts_Outils_Rdv_Nouveau_Rapide_Click(sender As Object, e As EventArgs) Handles btn_ts_Outils_Rdv_Nouveau_Rapide.Click
        Rdv_Nouveau()
    End Sub

#End Region

#Region "Bar de Division"

#End Region

#Region "Bar de division Memo"
    Private Sub Split_Memo_SplitterMoved(sender As Object, e As SplitterEventArgs) Handles Split_Memo.SplitterMoved
        If Not _FormulaireCharge Then Exit Sub

        'Setter la variable et le userprefs de la position du spliter
        _oUser.App_Notes_SplitPosition = Me.Split_Memo.SplitPosition

    End Sub

#End Region


#Region "Module Synchronisation Listes"

    ''' <summary>
    ''' Sends a refresh request for one record to the lists showing this table. Only the id is
    ''' filled in, and the title is left empty.
    ''' </summary>
    Private Sub f_Rafraichir_Liste_WPF(p_SchemaTable As eSchemaTable, p_Id_Cle As Integer)
        'Envoyer une demande de synchro au livre de bord.
        Dim l_Envelope As New claMessengerSelection(0, -1)

        l_Envelope.Id_Table = p_SchemaTable
        l_Envelope.ItemList.Add(p_Id_Cle, "", False)

        CalreVo.Wpf.Messenger.Default.Send(Of claMessengerSelection)(l_Envelope, eMessengerContext.Refresh_Liste)

    End Sub

#End Region

#Region "Module WPF"


    ''' <summary>
    ''' Rafraichissement des listes.
    ''' </summary>
    Private Sub f_MessengerSynchroniserContact(p_idContact As Integer)

    End Sub
#End Region

End Class
