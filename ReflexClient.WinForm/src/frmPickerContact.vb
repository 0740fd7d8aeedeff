''' <summary>
''' Lets the user pick one contact from a contact dataset supplied by the caller, or open a new
''' email to that contact. The caller sets ds_ListeContact and the filter fields (_Id_Societe,
''' _Id_Groupe, _Contexte_Email, optionally _Id_Choisi), then calls Formulaire_Configurer, which
''' builds the grid columns, binds a DataView over crmd_contact, filters and sorts it, and
''' preselects a row. Searches pass the typed text to claSoundex, which drives both the row filter
''' and an optional per-row rank used for sorting. OK, double-click and Enter copy the current row's
''' ids and labels into the public fields and return DialogResult.OK, while Escape and the email
''' button return Abort.
''' </summary>
Public Class frmPickerContact

#Region "Déclarations"

    ''' <summary>
    ''' Supplied by the caller and read by Contact_ChargerListe and Contact_SelectLigneActuelle, so
    ''' it must be set before Formulaire_Configurer.
    ''' </summary>
    Public ds_ListeContact As Common.dsContact1
    ''' <summary>
    ''' Above 0 it restricts the list to that company, hides the search panel and shows the title
    ''' column instead of the company column. After OK it holds the chosen row's company.
    ''' </summary>
    Public _Id_Societe As Integer = -1
    Public _Id_Groupe As Integer = -1
    ''' <summary>
    ''' Read once by Contact_InitGrille, so it must be set before Formulaire_Configurer.
    ''' </summary>
    Public _Contexte_Email As Boolean = False
    ''' <summary>
    ''' On entry, a contact id to preselect (used only when _Id_Societe is above 0).
    ''' Formulaire_Configurer then clears it, so after closing it is set only if btn_OK_Click ran.
    ''' </summary>
    Public _Id_Choisi As Integer = -1
    Public _Lib_Choisi As String = ""

    '--- Retour de DialogResult.OK 
    Public _Id_Etablis As Integer = -1
    Public _Lib_Societe As String = ""
    Public _Lib_Etablis As String = ""

    ''' <summary>
    ''' The grid is bound to this view, so grid row indexes are positions in its filtered and sorted
    ''' order, not in the table.
    ''' </summary>
    Dim dv_ListeContact As DataView

    Dim _FormulaireCharge As Boolean = False

    ''' <summary>
    ''' Rank images. The value of the rang column is used directly as an index into this list.
    ''' </summary>
    Dim ima_Rang As New ImageList
    Dim _oSoundex As CalreVo.Kernel.claSoundex

    Dim _ToolTip As New ToolTip

    ''' <summary>
    ''' Detaches the CellFormat handlers attached to the grid columns in Contact_InitGrille.
    ''' </summary>
    Private Sub frm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Codes_Deconnecter_Evenements()
    End Sub

#End Region

#Region "Initialisations"


    Public Sub New()

        ' Cet appel est requis par le concepteur Windows Form.
        InitializeComponent()

        ' Sets up only what does not depend on caller data. The grid and list wait for
        ' Formulaire_Configurer.
        Formulaire_Initialiser()

    End Sub

    Private Sub Formulaire_Initialiser()

        ' Delays are in milliseconds: a tip appears after 1 s and hides after 2 s.
        _ToolTip.AutoPopDelay = 2000
        _ToolTip.InitialDelay = 1000
        _ToolTip.ReshowDelay = 500
        _ToolTip.ShowAlways = True

        _oSoundex = New CalreVo.Kernel.claSoundex

        '--- Localiser
        Formulaire_Localiser()

        '--- 1. Charger les images
        Formulaire_Charger_Images()

    End Sub

    Public Sub Formulaire_Configurer()

        ' With a fixed company there is no search panel, so the list is limited by the company
        ' filter alone.
        If _Id_Societe > 0 Then
            pan_Recherche.Visible = False
        Else
            pan_Recherche.Visible = True
        End If

        '--- 2 Configuration
        Contact_InitGrille()

        '--- 4.
        Contact_ChargerListe()
        ' Filtering must precede selection: DataView.Find in Contact_SelectLigneActuelle needs the
        ' Sort that Contact_FiltrerListe sets.
        Contact_FiltrerListe()
        Contact_SelectLigneActuelle()

        _Id_Choisi = -1
        _Lib_Choisi = ""

    End Sub

    Private Sub Formulaire_Localiser()

        Me.Text = g_Local.GetText(Asy.IdRes, "_#0088", "Recherche d'un contact")
        txt_Rechercher.LabelText = g_Local.GetText(Asy.IdRes, "_#0086", "Rechercher")

        btn_OK.Text = g_Local.GetText(Asy.IdRes, "_#0087", "Sélectionner")
        btn_Email.Text = g_Local.GetText(Asy.IdRes, "_#1374", "Envoyer un email")

    End Sub

    Private Sub Formulaire_Charger_Images()

        Dim rm As New Resources.ResourceManager("ReflexClient.WinForm.resImages", Me.GetType.Assembly)

        ' Each image is 42×16. The order added gives indexes 0 to 8, and Contact_FiltrerListe
        ' reuses the 42-pixel width for the rank column.
        ima_Rang.ImageSize = New Size(42, 16)
        With ima_Rang.Images
            .Clear()
            .Add(rm.GetObject("rec00sur08"))
            .Add(rm.GetObject("rec01sur08"))
            .Add(rm.GetObject("rec02sur08"))
            .Add(rm.GetObject("rec03sur08"))
            .Add(rm.GetObject("rec04sur08"))
            .Add(rm.GetObject("rec05sur08"))
            .Add(rm.GetObject("rec06sur08"))
            .Add(rm.GetObject("rec07sur08"))
            .Add(rm.GetObject("rec08sur08"))
        End With

    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Escape Then
            ' Escape closes the dialog as Abort, leaving _Id_Choisi at the -1 set by
            ' Formulaire_Configurer.
            DialogResult = DialogResult.Abort
        End If
    End Sub

#End Region

#Region "Contact"

    ''' <summary>
    ''' Builds one table style mapped to crmd_contact with four columns, each routing CellFormat to
    ''' Contact_FormatterCellules. Calling it twice would add a second style with the same mapping
    ''' name, which the DataGrid rejects.
    ''' </summary>
    Private Sub Contact_InitGrille()

        Dim CS As DataGridTableStyle

        Dim tab_og(3) As CalreVo.Controls.VSDataGridTextBoxColumn

        '--- Créer un table styles.
        CS = New DataGridTableStyle
        For i As Integer = 0 To 3
            tab_og(i) = New CalreVo.Controls.VSDataGridTextBoxColumn(i)
            AddHandler tab_og(i).CellFormat, AddressOf Contact_FormatterCellules
        Next

        With gri_ListeContact
            .CaptionText = ""
            .TableStyles.Add(CS)
        End With

        '--- Définir le style des colonnes.
        With CS
            .GridColumnStyles.AddRange(tab_og)

            .GridLineColor = System.Drawing.Color.White
            .GridLineStyle = DataGridLineStyle.None
            .HeaderBackColor = System.Drawing.Color.Gold
            .HeaderForeColor = System.Drawing.SystemColors.ControlText
            .MappingName = "crmd_contact"
            .ReadOnly = True
            .RowHeadersVisible = False
            .AllowSorting = True
        End With

        With tab_og(0)
            .HeaderText = g_Local.GetText(Asy.IdRes, "_#0014", "Rang")
            .MappingName = "rang"
            .ReadOnly = True
            ' Hidden at width 0 until a ranked search widens it in Contact_FiltrerListe.
            .Width = 0
            .ImageList = ima_Rang
        End With

        With tab_og(1)
            .HeaderText = g_Local.GetText(Asy.IdRes, "_#0025", "Nom, prénom")
            .MappingName = "nom_prenom_contact"
            .ReadOnly = True
            .Width = 180
        End With

        With tab_og(2)
            ' Without a fixed company the third column shows the company, otherwise the contact's
            ' title. The form is 400 wide in both cases.
            If _Id_Societe <= 0 Then
                .HeaderText = g_Local.GetText(Asy.IdRes, "_#0026", "Société")
                .MappingName = "lib_societe"
                .ReadOnly = True
                .Width = 180
                Me.Width = 400
            Else
                .HeaderText = g_Local.GetText(Asy.IdRes, "_#0028", "Titre")
                .MappingName = "lib_titre"
                .ReadOnly = True
                .Width = 180
                Me.Width = 400
            End If
        End With

        '--- #1381 : La colonne email ne doit pas s'afficher en picker de société et contact...
        With tab_og(3)
            .HeaderText = g_Local.GetText(Asy.IdRes, "_#1375", "Email")
            .MappingName = "email_pro"
            .ReadOnly = True
            ' In email context the column is shown and the form widens, for example 400 + 180 =
            ' 580. Otherwise it stays hidden at width 0.
            If _Contexte_Email Then
                .Width = 180
                Me.Width = Me.Width + .Width
            Else
                .Width = 0
            End If
        End With

    End Sub

    Private Sub Codes_Deconnecter_Evenements()

        Dim ven_col As DataGridColumnStyle

        ' Errors are swallowed so closing the form is never blocked by handler removal.
        Try
            If gri_ListeContact.TableStyles.Count > 0 Then
                For Each ven_col In gri_ListeContact.TableStyles(0).GridColumnStyles
                    If TypeOf ven_col Is CalreVo.Controls.VSDataGridTextBoxColumn Then
                        RemoveHandler CType(ven_col, CalreVo.Controls.VSDataGridTextBoxColumn).CellFormat, AddressOf Contact_FormatterCellules
                    End If
                Next
            End If
        Catch
            '--- Subsistent erreur.
        End Try

    End Sub

    Private Sub Contact_ChargerListe()

        ' A new view on each call. Binding the grid to it means later RowFilter and Sort changes
        ' show up directly in the grid.
        dv_ListeContact = New DataView
        dv_ListeContact.Table = ds_ListeContact.crmd_contact

        gri_ListeContact.DataSource = dv_ListeContact
        gri_ListeContact.DataMember = ""

    End Sub

    Private Sub Contact_SelectLigneActuelle()

        Dim ven_Contact As Common.dsContact1.crmd_contactRow
        Dim ven_idx As Integer

        '--- B. Sélectionner la ligne actuelle.
        If (_Id_Choisi > -1 And _Id_Societe > 0) Then
            '--- Renvoyer le row ayant pour id : _Id_Choisi
            ven_Contact = ds_ListeContact.crmd_contact.FindByid_contact(_Id_Choisi)
            ' Looks the row up by primary key, then finds its position in the view by name,
            ' because Find searches on the view's sort key. With duplicate names, Find may return
            ' another row with the same name.
            If Not (ven_Contact Is Nothing) Then
                '--- Renvoyer le n° de row ayant pour lib : nom_prenom_contact
                ven_idx = dv_ListeContact.Find(ven_Contact.nom_prenom_contact)
                ' Find returns -1 when the contact is filtered out of the view, and nothing is
                ' selected then.
                If ven_idx > -1 Then
                    '--- Sélectionner la ligne actuelle.
                    gri_ListeContact.Select(ven_idx)
                End If
            End If
        End If

    End Sub

    '--- #809 : ne pas retirer : gestion du formatage (bleu et italique) des lignes des utilisateurs non habilités.
    Private Sub Contact_FormatterCellules(ByVal sender As Object, ByVal e As CalreVo.Controls.VSFormatCellEventArgs)

        gri_ListeContact.SetRowBrushes(e)

        '--- Requis lorsque le style des colonnes n'est pas redéfini.
        If e.Column = 0 Then
            ' The cell's rang value selects the image from ima_Rang, so a rank of 3 shows the
            ' fourth image.
            e.ImageIndex = CInt(gri_ListeContact.Item(e.Row, 0))
        End If

    End Sub

    Private Sub gri_ListeContact_DoubleClick(ByVal sender As Object, ByVal e As CalreVo.Controls.VSCellPositionEventArgs) Handles gri_ListeContact.DoubleClick

        ' Double-click and Enter reuse the OK logic, so all three close the dialog the same way.
        btn_OK_Click(sender, New EventArgs())

    End Sub

    Private Sub gri_ListeContact_LeftClick(ByVal sender As Object, ByVal e As CalreVo.Controls.VSCellPositionEventArgs) Handles gri_ListeContact.LeftClick

        ' DBNull cells are skipped, because CStr cannot convert them.
        If Not (IsDBNull(gri_ListeContact.Item(e.Row, e.Column))) Then
            _ToolTip.SetToolTip(gri_ListeContact, CStr(gri_ListeContact.Item(e.Row, e.Column)))
        End If

    End Sub

    Private Sub gri_ListeContact_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles gri_ListeContact.KeyDown

        If e.KeyCode = Keys.Enter Then
            btn_OK_Click(sender, New EventArgs())
        End If

    End Sub

    Private Sub Contact_FiltrerListe()

        Dim ven_Filtre As String = ""
        Dim ven_Contact As Common.dsContact1.crmd_contactRow
        Dim ind_actif As Boolean = False

        gri_ListeContact.UnSelectAllRows()

        '--- Actualiser le _oSoundex.
        ind_actif = _oSoundex.InitSearchRank(txt_Rechercher.BoxText)

        ' Name prefix match on nom_prenom_contact, plus two substring matches on the soundex
        ' column from the spelling and soundex forms of the search text.
        CalreVo.Kernel.SqlTools.addLikeStartFilter(ven_Filtre, _oSoundex.Ref_Exactly, "nom_prenom_contact")
        CalreVo.Kernel.SqlTools.addLikeMidFilter(ven_Filtre, _oSoundex.Ref_Spelling, "soundex")
        CalreVo.Kernel.SqlTools.addLikeMidFilter(ven_Filtre, _oSoundex.Ref_Soundex, "soundex")

        If _Id_Societe > 0 Then
            CalreVo.Kernel.SqlTools.addAnd(ven_Filtre, " id_societe" & " = " & _Id_Societe.ToString)
            ' The contact with id 0 is kept alongside the company's contacts. The same applies to
            ' the group filter below.
            CalreVo.Kernel.SqlTools.addOr(ven_Filtre, " id_contact" & " = 0")
        End If

        If _Id_Groupe > 0 Then
            CalreVo.Kernel.SqlTools.addAnd(ven_Filtre, " id_groupe" & " = " & _Id_Groupe.ToString)

            CalreVo.Kernel.SqlTools.addOr(ven_Filtre, " id_contact" & " = 0")
        End If

        ' Rows whose annule value is not 0 are always excluded.
        CalreVo.Kernel.SqlTools.addAnd(ven_Filtre, "annule = 0")

        Try
            ' CaseSensitive = False makes LIKE comparisons ignore case.
            dv_ListeContact.Table.CaseSensitive = False
            dv_ListeContact.RowFilter = ven_Filtre
        Catch
            ' If the expression is rejected, the filter is cleared so every row shows, and a
            ' message is displayed.
            dv_ListeContact.RowFilter = ""
            MsgBox("Erreur interne !")
        End Try

        '--- #1186 : gestion des colonnes et prise en compte des informations lorsque c'est une recherche soundex.
        If ind_actif Then
            ' Writes a rank into each visible row of the table, then sorts best rank first with
            ' ties by name. Rows filtered out keep their previous rang.
            gri_ListeContact.TableStyles(0).GridColumnStyles(0).Width = ima_Rang.ImageSize.Width
            For Each ven_Drv As DataRowView In dv_ListeContact
                ven_Contact = CType(ven_Drv.Row, Common.dsContact1.crmd_contactRow)
                ven_Contact.rang = _oSoundex.CalcSearchRank(ven_Contact.nom_prenom_contact)
            Next
            dv_ListeContact.Sort = "rang DESC, nom_prenom_contact"
        Else
            ' Without ranking, the rank column is hidden again and the list is sorted by name
            ' only.
            gri_ListeContact.TableStyles(0).GridColumnStyles(0).Width = 0
            dv_ListeContact.Sort = "nom_prenom_contact"
        End If

        If dv_ListeContact.Count > 0 Then gri_ListeContact.Select(0)

        ' Focus moves to OK, so a following Enter presses the button.
        btn_OK.Select()

    End Sub

    Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click

        If gri_ListeContact.CurrentRowIndex <> -1 Then
            Dim rowContact As Common.dsContact1.crmd_contactRow
            ' CurrentRowIndex is a position in dv_ListeContact, because the grid is bound to that
            ' view.
            rowContact = dv_ListeContact.Item(gri_ListeContact.CurrentRowIndex).Row

            _Id_Choisi = rowContact.id_contact
            _Lib_Choisi = rowContact.nom_prenom_contact

            ' _Id_Societe is overwritten with the chosen row's company, even when the caller had
            ' fixed one.
            _Id_Societe = rowContact.id_societe
            _Lib_Societe = rowContact.lib_societe
            _Id_Etablis = rowContact.id_etablissement
            _Lib_Etablis = rowContact.lib_etablis

            ' Setting DialogResult closes the modal form. With no current row, nothing is set and
            ' the dialog stays open.
            DialogResult = DialogResult.OK
        End If

    End Sub

    Private Sub btn_Email_Click(sender As System.Object, e As System.EventArgs) Handles btn_Email.Click

        If gri_ListeContact.CurrentRowIndex <> -1 Then
            Dim rowContact As Common.dsContact1.crmd_contactRow
            Dim libTitre As String

            rowContact = dv_ListeContact.Item(gri_ListeContact.CurrentRowIndex).Row

            If rowContact.email_pro.Length > 0 Then

                '--- Message
                CalreVo.Kernel.claMailService.Nouveau_Message(rowContact.email_pro)

                '--- Fermer me-même !
                DialogResult = Windows.Forms.DialogResult.Abort

            Else

                ' An empty email_pro keeps the dialog open and shows an error box titled like the
                ' button.
                libTitre = g_Local.GetText(Asy.IdRes, "_#1374", "Envoyer un email")

                MsgBox(g_Local.GetText(Asy.IdRes, "_#1376", "Email inexistant sur le contact"), MsgBoxStyle.Critical, libTitre)

            End If

        End If

    End Sub

    Private Sub btn_Rechercher_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Rechercher.Click
        Contact_FiltrerListe()
    End Sub

    Private Sub btn_InitRechercher_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_InitRechercher.Click
        ' Clearing the text and refiltering shows the whole list, still limited by company, group
        ' and annule.
        txt_Rechercher.BoxText = ""
        Contact_FiltrerListe()
    End Sub

    Private Sub btn_Rechercher_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Rechercher.MouseHover
        _ToolTip.SetToolTip(sender, g_Local.GetText(Asy.IdRes, "_#0410", "Lancer la recherche sur la colonne 'Nom, prénom'."))
    End Sub

    Private Sub txt_Rechercher_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Rechercher.KeyPress

        ' Chr(13) is the Enter key, so Enter in the search box runs the same search as the button.
        If e.KeyChar.Equals(Chr(13)) Then
            Contact_FiltrerListe()
        End If

    End Sub

    Private Sub btn_InitRechercher_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_InitRechercher.MouseHover
        _ToolTip.SetToolTip(sender, g_Local.GetText(Asy.IdRes, "_#0039", "Réinitialiser la recherche."))
    End Sub

#End Region

End Class
