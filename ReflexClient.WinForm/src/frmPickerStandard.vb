' Shows a modal picker that lists one kind of record in a single grid and returns the chosen row
' through public fields. The record kind is an establishment, a group, a user, a project, or rows
' of a code/label table that the caller supplies. The caller builds the form, may set public
' fields such as _Id_Societe, _Item0Text, _BarreOutilsVisible, ds_CodeLibelle or a preloaded
' dataset, and then calls Formulaire_Configurer before ShowDialog. Formulaire_Configurer
' dispatches on the table to a per-table Configurer that loads data, builds the grid's column
' style, binds the shared DataView dv_Liste and applies a filter and sort. OK, double-click or
' Return run the per-table Select method, which copies the current view row into _Id_Choisi,
' _Lib_Choisi or _Code_Choisi. Project mode also offers a search box and, when the toolbar is
' shown, create, modify and delete through frmDialogProjet.
#Region " Option & Imports "
Option Explicit On

Imports CalreVo.Kernel
Imports CalreVo.Controls
Imports ReflexClient.Common
Imports ReflexClient.AppLayer

#End Region

Public Class frmPickerStandard
    Inherits Form

#Region " Déclarations "

    ' composants divers
    Public ds_CodeLibelle As DataSet
    ''' <summary>
    ''' Caller may assign this before Formulaire_Configurer; Etablis_Configurer only loads from the
    ''' application layer when it is still Nothing. The same holds for the group and user datasets
    ''' below, but the project dataset is always reloaded.
    ''' </summary>
    Public ds_ListeEtablis As dsEtablissement1
    Public ds_ListeGroupe As dsGroupe1
    Public ds_ListeUser As dsUser1
    Public ds_ListeProjet As dsProjet1

    ' Valeur des propriétés
    Public _Id_Societe As Integer = -1
    ''' <summary>
    ''' In project mode, a non-empty value replaces the label of the project whose id is 0, so that
    ''' row can act as a caller-labelled entry.
    ''' </summary>
    Public _Item0Text As String = ""        ' Libellé pour cet item
    ''' <summary>
    ''' Only read by Projet_Configurer; every other mode hides the toolbar whatever this holds.
    ''' </summary>
    Public _BarreOutilsVisible As Boolean = False


    ''' <summary>
    ''' Only filled in code/label mode; the other modes leave it untouched.
    ''' </summary>
    Public _Code_Choisi As String = String.Empty    ' Pour code libellé
    ''' <summary>
    ''' Formulaire_Configurer resets this to -1 at its end. A -1 after the dialog closes therefore
    ''' means no row was copied, for example when OK was pressed on an empty grid.
    ''' </summary>
    Public _Id_Choisi As Integer = -1      ' Référence de l'élément choisi
    Public _Lib_Choisi As String = ""               ' Libellé de l'élément choisi

    ''' <summary>
    ''' Session context handed to every application-layer object and to frmDialogProjet; it also
    ''' supplies the localisation object and, in user mode, the environment id.
    ''' </summary>
    Private _oBag As claBag
    Private _oLocal As ClaLocalisation
    Private _App_Etablis As claAppEtablis
    Private _App_Groupe As claAppGroupe
    Private _App_User As claAppUser
    Private _App_Projet As claAppProjet

    ''' <summary>
    ''' Replaced by each InitGrille or Charger_Liste call. Every Select method indexes it with the
    ''' grid's CurrentRowIndex, so the current row is read in the view's filtered and sorted order
    ''' rather than the table's order.
    ''' </summary>
    Private dv_Liste As DataView
    Private ima_Liste As New ImageList
    Private _FormulaireCharge As Boolean = False
    ''' <summary>
    ''' Set once by Formulaire_Configurer and then drives every Select Case in the form: OK,
    ''' toolbar, search and handler removal on close.
    ''' </summary>
    Private _Table As eSchemaTable
    Private _ToolTip As New ToolTip
    ''' <summary>
    ''' Records that Formulaire_Configurer met a table it cannot show, so frm_Load can set Abort
    ''' again after ShowDialog has cleared it.
    ''' </summary>
    Private _TableNonGeree As Boolean = False

#End Region

#Region " Constructeurs "

    ''' <summary>
    ''' Only prepares the controls, tooltip and images; no data is bound until Formulaire_Configurer
    ''' is called.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        InitializeComponent()
        Formulaire_Initialiser()
    End Sub

#End Region

#Region " Gestionnaire d'événements "

    ''' <summary>
    ''' Detaches the CellFormat handlers that the InitGrille methods attached to the grid columns.
    ''' </summary>
    Private Sub frm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Grille_Deconnecter_Evenements()
    End Sub

    Private Sub frm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' ShowDialog clears the result set in Formulaire_Configurer, so it is set again here.
        If _TableNonGeree Then
            DialogResult = Windows.Forms.DialogResult.Abort
        End If
    End Sub

#End Region


#Region " Formulaire"

    ''' <summary>
    ''' The tooltip waits 1 second before appearing, stays 2 seconds and waits 0.5 second between
    ''' controls; ShowAlways lets it show even when the form is not active.
    ''' </summary>
    Private Sub Formulaire_Initialiser()

        ' Tooltip
        _ToolTip.AutoPopDelay = 2000
        _ToolTip.InitialDelay = 1000
        _ToolTip.ReshowDelay = 500
        _ToolTip.ShowAlways = True

        Formulaire_Charger_Images()
    End Sub

    ''' <summary>
    ''' Must be called after construction and before ShowDialog. It needs a claBag whose Local is
    ''' set, because every caption is localised through it.
    ''' </summary>
    Public Sub Formulaire_Configurer(ByVal p_oBag As claBag, ByVal p_Table As eSchemaTable)

        _oBag = p_oBag
        _oLocal = _oBag.Local
        _Table = p_Table

        ' Localiser le formulaire
        Formulaire_Localiser()

        ' By default the dialog shows a single button: OK takes Cancel's place and Cancel is
        ' hidden. Formulaire_Afficher_Bouton_Annuler reverses this and must therefore run after
        ' this method.
        pan_Haut.Visible = False
        btn_OK.Left = btn_Annuler.Left        ' Décalage vers la droite du bouton OK
        btn_Annuler.Visible = False

        Select Case _Table

            Case eSchemaTable.crmd_etablissement
                Etablis_Configurer()

            Case eSchemaTable.crmd_groupe
                Groupe_Configurer()

            Case eSchemaTable.crmp_user
                User_Configurer()

            Case eSchemaTable.crmd_projet
                Projet_Configurer()

            Case eSchemaTable.CodeLibelle
                CodeLibelle_Configurer()

            ' Tables such as adrs_pays and adrs_ville have cases in other handlers but none here,
            ' so they end up in this branch and the dialog closes with Abort.
            Case Else
                DialogResult = Windows.Forms.DialogResult.Abort
                _TableNonGeree = True

        End Select

        ' This reset runs after the per-table Configurer, so Projet_Configurer has already used
        ' any _Id_Choisi the caller set to preselect a project.
        _Id_Choisi = -1
        _Lib_Choisi = ""

    End Sub

    ''' <summary>
    ''' Call after Formulaire_Configurer, because every Configurer hides pan_Haut. The height is
    ''' multiplied, not set: a 20-pixel panel with 3 lines becomes 60 pixels, and a second call
    ''' multiplies again.
    ''' </summary>
    Public Sub Formulaire_Afficher_Commentaire(ByVal p_Text As String, ByVal p_nb_lignes As Integer)

        pan_Haut.Visible = True
        pan_Haut.Height *= p_nb_lignes
        lbl_Commentaire.Text = p_Text

    End Sub

    ''' <summary>
    ''' Places OK to the left of Cancel with an 11-pixel gap. For example, if Cancel is at Left 300
    ''' with Width 75, OK moves to 214.
    ''' </summary>
    Public Sub Formulaire_Afficher_Bouton_Annuler()

        btn_Annuler.Visible = True
        btn_OK.Left = btn_Annuler.Left - btn_Annuler.Width - 11

    End Sub

    Private Sub Formulaire_Localiser()
        ' Each GetText call takes a resource key and a French fallback text.
        btn_OK.Text = _oLocal.GetText(Asy.IdRes, _
                                      "_#0087", _
                                      "Sélectionner")
        txt_Rechercher.LabelText = _oLocal.GetText(Asy.IdRes, _
                                      "_#0086", _
                                      "Rechercher") ' "Rechercher :"

    End Sub

    ''' <summary>
    ''' Loads nine bitmaps in a fixed order, so each image's index in ima_Liste is its position in
    ''' this list.
    ''' </summary>
    Private Sub Formulaire_Charger_Images()

        Dim oRes As New Resources.ResourceManager("ReflexClient.WinForm.resImages", Me.GetType.Assembly)

        ima_Liste.ImageSize = New Size(42, 16)
        With ima_Liste.Images
            .Clear()
            .Add(oRes.GetObject("rec00sur08"))
            .Add(oRes.GetObject("rec01sur08"))
            .Add(oRes.GetObject("rec02sur08"))
            .Add(oRes.GetObject("rec03sur08"))
            .Add(oRes.GetObject("rec04sur08"))
            .Add(oRes.GetObject("rec05sur08"))
            .Add(oRes.GetObject("rec06sur08"))
            .Add(oRes.GetObject("rec07sur08"))
            .Add(oRes.GetObject("rec08sur08"))
        End With

    End Sub

#End Region

#Region " Grille "

    ''' <summary>
    ''' Double-clicking a row behaves exactly like pressing OK.
    ''' </summary>
    Private Sub gri_Liste_DoubleClick(ByVal sender As Object, _
                                      ByVal e As CalreVo.Controls.VSCellPositionEventArgs) Handles gri_Liste.DoubleClick

        btn_OK_Click(sender, New EventArgs)

    End Sub

    Private Sub gri_Liste_LeftClick(ByVal sender As Object, _
                                    ByVal e As CalreVo.Controls.VSCellPositionEventArgs) Handles gri_Liste.LeftClick
        ' CStr on a DBNull value would throw, so empty cells get no tooltip.
        If Not IsDBNull(gri_Liste.Item(e.Row, e.Column)) Then
            _ToolTip.SetToolTip(gri_Liste, CStr(gri_Liste.Item(e.Row, e.Column)))
        End If

    End Sub

    Private Sub gri_Liste_KeyDown(ByVal sender As Object, _
                                  ByVal e As System.Windows.Forms.KeyEventArgs) Handles gri_Liste.KeyDown
        If e.KeyCode = Keys.Return Then
            btn_OK_Click(sender, New EventArgs)
        End If

    End Sub


    ''' <summary>
    ''' Escape closes the modal dialog with Abort, not Cancel, so callers see the same result as for
    ''' an unsupported table.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        If e.KeyCode = Keys.Escape Then
            DialogResult = Windows.Forms.DialogResult.Abort

        End If

    End Sub


    ''' <summary>
    ''' Only the columns of the first table style are visited, and only CellFormat handlers that
    ''' match the current _Table are removed. Any exception is caught so that closing the form goes
    ''' on.
    ''' </summary>
    Private Sub Grille_Deconnecter_Evenements()
        Dim oCol As DataGridColumnStyle

        Try
            If gri_Liste.TableStyles.Count > 0 Then

                For Each oCol In gri_Liste.TableStyles(0).GridColumnStyles
                    If TypeOf oCol Is VSDataGridTextBoxColumn Then
                        Select Case _Table
                            Case eSchemaTable.adrs_pays

                            Case eSchemaTable.adrs_ville

                            Case eSchemaTable.crmd_etablissement
                                RemoveHandler CType(oCol, VSDataGridTextBoxColumn).CellFormat, AddressOf Etablis_FormatterCellules

                            Case eSchemaTable.crmd_groupe
                                RemoveHandler CType(oCol, VSDataGridTextBoxColumn).CellFormat, AddressOf Groupe_FormatterCellules

                            Case eSchemaTable.crmp_user
                                RemoveHandler CType(oCol, VSDataGridTextBoxColumn).CellFormat, AddressOf User_FormatterCellules

                            Case eSchemaTable.crmd_projet
                                RemoveHandler CType(oCol, VSDataGridTextBoxColumn).CellFormat, AddressOf Projet_FormatterCellules

                            Case eSchemaTable.CodeLibelle
                                RemoveHandler CType(oCol, VSDataGridTextBoxColumn).CellFormat, AddressOf CodeLibelle_FormatterCellules

                        End Select
                    End If
                Next oCol

            End If

        Catch
        End Try
    End Sub

#End Region

#Region " Bouton Valider"

    ''' <summary>
    ''' When the grid has no current row, the Select methods copy nothing, so the dialog still
    ''' closes with OK while _Id_Choisi stays -1.
    ''' </summary>
    Private Sub btn_OK_Click(ByVal sender As Object, _
                             ByVal e As System.EventArgs) Handles btn_OK.Click

        ' Quel que soit le mode, on valide la saisie et on sort
        Select Case _Table
            Case eSchemaTable.crmd_etablissement
                Etablis_Select()

            Case eSchemaTable.crmd_groupe
                Groupe_Select()

            Case eSchemaTable.crmp_user
                User_Select()

            Case eSchemaTable.crmd_projet
                Projet_Select()

            Case eSchemaTable.CodeLibelle
                CodeLibelle_Select()

            ' These tables never get this far in practice, because Formulaire_Configurer sends
            ' them to its Abort branch.
            Case eSchemaTable.adrs_pays

            Case eSchemaTable.adrs_ville

        End Select

        DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub btn_Annuler_Click(ByVal sender As Object, _
                          ByVal e As EventArgs) Handles btn_Annuler.Click

        DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub
#End Region

#Region " Outils "

    ''' <summary>
    ''' The toolbar buttons only act in project mode; the toolbar is hidden in every other mode.
    ''' </summary>
    Private Sub btn_ts_Outils_Nouveau_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Outils_Nouveau.Click

        Select Case _Table

            Case eSchemaTable.crmd_projet
                Projet_Nouveau()

        End Select

    End Sub

    Private Sub btn_ts_Outils_Modifier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Outils_Modifier.Click

        Select Case _Table

            Case eSchemaTable.crmd_projet
                Projet_Modifier()

        End Select

    End Sub

    Private Sub btn_ts_Outils_Supprimer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Outils_Supprimer.Click

        Select Case _Table

            Case eSchemaTable.crmd_projet
                Projet_Supprimer()

        End Select

    End Sub

#End Region

#Region " Recherche "

    Private Sub btn_Rechercher_Click(ByVal sender As System.Object, _
                                    ByVal e As System.EventArgs) _
                        Handles btn_Rechercher.Click
        Select Case _Table

            Case eSchemaTable.crmd_projet
                Projet_FiltrerListe()

        End Select

    End Sub

    ''' <summary>
    ''' Clearing the text and running the search again leaves only the base filter on cancelled
    ''' rows.
    ''' </summary>
    Private Sub btn_InitRechercher_Click(ByVal sender As System.Object, _
                                         ByVal e As System.EventArgs) _
                        Handles btn_InitRechercher.Click

        txt_Rechercher.BoxText = ""

        btn_Rechercher_Click(sender, e)

    End Sub

    ''' <summary>
    ''' The tooltip text is fetched when the mouse hovers, through the localisation object set in
    ''' Formulaire_Configurer.
    ''' </summary>
    Private Sub btn_Rechercher_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Rechercher.MouseHover

        _ToolTip.SetToolTip(sender, _
                            _oLocal.GetText(Asy.IdRes, _
                                     "_#0037", _
                                     "Lancer la recherche sur la colonne 'Dénomination sociale'."))

    End Sub

    Private Sub txt_Rechercher_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Rechercher.KeyPress

        ' Chr(13) is the Enter key, so pressing Enter in the search box starts the search.
        If e.KeyChar.Equals(Chr(13)) Then
            btn_Rechercher_Click(sender, e)
        End If

    End Sub

    Private Sub btn_InitRechercher_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_InitRechercher.MouseHover

        _ToolTip.SetToolTip(sender, _
                            _oLocal.GetText(Asy.IdRes, _
                                            "_#0039", _
                                            "Réinitialiser la recherche."))

    End Sub
#End Region

#Region " Etablissement "

    ''' <summary>
    ''' The window title, hidden panels and grid setup all happen here. Loading is skipped when the
    ''' caller has already supplied ds_ListeEtablis.
    ''' </summary>
    Private Sub Etablis_Configurer()

        Text = _oLocal.GetText(Asy.IdRes, _
                               "_#0094", _
                               "Recherche d'un établissement")

        pan_Haut.Visible = False
        pan_Recherche.Visible = False
        ts_Outils.Visible = False
        If ds_ListeEtablis Is Nothing Then
            Etablis_Charger_Liste()
        End If

        Etablis_InitGrille()
        Etablis_FiltrerListe()

    End Sub

    ''' <summary>
    ''' The array is declared with indices 0 to 2, but only indices 1 and 2 are used as columns.
    ''' Each column's CellFormat handler is removed again in Grille_Deconnecter_Evenements when the
    ''' form closes.
    ''' </summary>
    Sub Etablis_InitGrille()

        Dim oStyleGrille As New DataGridTableStyle
        Dim idxColonne As Integer
        Dim tabC(2) As VSDataGridTextBoxColumn

        For idxColonne = 1 To 2
            tabC(idxColonne) = New VSDataGridTextBoxColumn(idxColonne)
            AddHandler tabC(idxColonne).CellFormat, AddressOf Etablis_FormatterCellules
        Next idxColonne

        With gri_Liste
            .CaptionText = ""
            .TableStyles.Add(oStyleGrille)

            With oStyleGrille
                .GridColumnStyles.AddRange( _
                       New DataGridColumnStyle() { _
                            tabC(1), _
                            tabC(2) _
                                                 })
                .GridLineColor = Color.White
                .GridLineStyle = DataGridLineStyle.None
                .HeaderBackColor = Color.Gold
                .HeaderForeColor = SystemColors.ControlText
                ' The DataGrid applies a table style only when its MappingName matches the name of
                ' the bound table, here crmd_etablissement.
                .MappingName = "crmd_etablissement"
                .ReadOnly = True
                .RowHeadersVisible = False
                .AllowSorting = True

                With tabC(1)
                    .HeaderText = _oLocal.GetText(Asy.IdRes, _
                                          "_#0080", _
                                          "Nom établissement")
                    .MappingName = "lib_etablis"
                    .ReadOnly = True
                    .Width = 170
                    .Autosize = True
                End With

                With tabC(2)
                    .HeaderText = _oLocal.GetText(Asy.IdRes, _
                                             "_#0022", _
                                             "Ville")
                    .MappingName = "ville"
                    .ReadOnly = True
                    .Width = 120
                End With
            End With

            ' Autosize is computed before the data is bound.
            .CalcAutosize()
            dv_Liste = New DataView
            dv_Liste.Table = ds_ListeEtablis.crmd_etablissement
            .DataSource = dv_Liste
            .DataMember = ""
        End With

    End Sub

    Private Sub Etablis_Charger_Liste()

        _App_Etablis = New claAppEtablis(_oBag)  ' Création de l'AppLayer de l'Etablissement

        ' Chargement de la DataSource de tous les établissements
        ds_ListeEtablis = New dsEtablissement1
        ' Establishments are loaded for _Id_Societe, which stays -1 unless the caller sets it
        ' before Formulaire_Configurer.
        _App_Etablis.Fill_Liste_Etablis(ds_ListeEtablis, _Id_Societe)

    End Sub

    Private Sub Etablis_FormatterCellules(ByVal sender As Object, ByVal e As VSFormatCellEventArgs)
        gri_Liste.SetRowBrushes(e)
    End Sub

    ''' <summary>
    ''' Only rows with annule = 0 are shown, sorted by name. The first row is selected so OK has a
    ''' row to return, and focus moves to OK so Enter confirms.
    ''' </summary>
    Private Sub Etablis_FiltrerListe()
        dv_Liste.RowFilter = " annule = 0 "
        dv_Liste.Sort = "lib_etablis"
        If dv_Liste.Count > 0 Then
            gri_Liste.Select(0)
        End If
        btn_OK.Select()
    End Sub

    ''' <summary>
    ''' The row is found through dv_Liste, so the grid position matches the filtered and sorted
    ''' view.
    ''' </summary>
    Private Sub Etablis_Select()
        Dim oEtablis As dsEtablissement1.crmd_etablissementRow

        If gri_Liste.CurrentRowIndex <> -1 Then
            oEtablis = CType(dv_Liste.Item(gri_Liste.CurrentRowIndex).Row, dsEtablissement1.crmd_etablissementRow)
            Me._Id_Choisi = oEtablis.id_etablissement
            Me._Lib_Choisi = oEtablis.lib_etablis()
        End If


    End Sub

#End Region

#Region " Groupe"

    ''' <summary>
    ''' Follows the same steps as the establishment mode, using group data and group columns.
    ''' </summary>
    Private Sub Groupe_Configurer()

        Text = _oLocal.GetText(Asy.IdRes, _
                               "_#0098", _
                               "Recherche d'un groupe")

        ' MAJ du formulaire de recherche
        pan_Haut.Visible = False
        pan_Recherche.Visible = False
        ts_Outils.Visible = False
        If ds_ListeGroupe Is Nothing Then
            Groupe_Charger_Liste()
        End If
        Groupe_InitGrille()
        Groupe_FiltrerListe()
    End Sub

    ''' <summary>
    ''' Builds two read-only columns, the group name and its nationality, using array indices 1 and
    ''' 2.
    ''' </summary>
    Sub Groupe_InitGrille()

        Dim oStyleGrille As New DataGridTableStyle
        Dim idxColonne As Integer
        Dim tabC(2) As VSDataGridTextBoxColumn

        For idxColonne = 1 To 2
            tabC(idxColonne) = New VSDataGridTextBoxColumn(idxColonne)
            AddHandler tabC(idxColonne).CellFormat, AddressOf Groupe_FormatterCellules
        Next idxColonne

        With gri_Liste
            .CaptionText = ""
            .TableStyles.Add(oStyleGrille)

            With oStyleGrille
                .GridColumnStyles.AddRange( _
                       New DataGridColumnStyle() { _
                            tabC(1), _
                            tabC(2) _
                                                 })
                .GridLineColor = Color.White
                .GridLineStyle = DataGridLineStyle.None
                .HeaderBackColor = Color.Gold
                .HeaderForeColor = SystemColors.ControlText
                .MappingName = "crmd_Groupe"
                .ReadOnly = True
                .RowHeadersVisible = False
                .AllowSorting = True

                With tabC(1)
                    .HeaderText = _oLocal.GetText(Asy.IdRes, _
                                          "_#0032", _
                                          "Nom du groupe")
                    .MappingName = "lib_Groupe"
                    .ReadOnly = True
                    .Width = 190
                    .Autosize = True
                End With

                With tabC(2)
                    .HeaderText = _oLocal.GetText(Asy.IdRes, _
                                             "_#0033", _
                                             "Nationalité")
                    .MappingName = "lib_nationalite"
                    .ReadOnly = True
                    .Width = 100
                End With
            End With

            .CalcAutosize()
            dv_Liste = New DataView
            dv_Liste.Table = ds_ListeGroupe.crmd_groupe
            .DataSource = dv_Liste
            .DataMember = ""
        End With
    End Sub

    Private Sub Groupe_Charger_Liste()
        ' Création de l'AppLayer du Groupe
        _App_Groupe = New claAppGroupe(_oBag)

        ' Chargement de la DataSource avec tous les groupes
        ds_ListeGroupe = New dsGroupe1
        ' Loads every group with no company filter, unlike the establishment list.
        _App_Groupe.Fill_Liste_Groupe(ds_ListeGroupe)
    End Sub

    Private Sub Groupe_FormatterCellules(ByVal sender As Object, ByVal e As VSFormatCellEventArgs)
        gri_Liste.SetRowBrushes(e)
    End Sub

    ''' <summary>
    ''' Shows only rows with annule = 0, sorted by group name, then selects the first row and
    ''' focuses OK.
    ''' </summary>
    Private Sub Groupe_FiltrerListe()
        dv_Liste.RowFilter = "annule = 0"
        dv_Liste.Sort = "lib_Groupe"
        If dv_Liste.Count > 0 Then
            gri_Liste.Select(0)
        End If
        btn_OK.Select()
    End Sub

    ''' <summary>
    ''' Besides copying the id and label, this sets DialogResult to OK itself whenever a row is
    ''' current.
    ''' </summary>
    Private Sub Groupe_Select()

        Dim oGroupe As dsGroupe1.crmd_groupeRow

        If gri_Liste.CurrentRowIndex <> -1 Then

            oGroupe = CType(dv_Liste.Item(gri_Liste.CurrentRowIndex).Row, dsGroupe1.crmd_groupeRow)
            Me._Id_Choisi = oGroupe.id_groupe
            Me._Lib_Choisi = oGroupe.lib_groupe()

            Me.DialogResult = Windows.Forms.DialogResult.OK

        End If
    End Sub


#End Region

#Region " User "

    ''' <summary>
    ''' pan_Haut is not hidden here because Formulaire_Configurer has already hidden it.
    ''' </summary>
    Private Sub User_Configurer()

        Text = _oLocal.GetText(Asy.IdRes, _
                               "_#0414", _
                               "Recherche d'un Utilisateur")

        ' MAJ du formulaire de recherche

        pan_Recherche.Visible = False
        ts_Outils.Visible = False
        If ds_ListeUser Is Nothing Then
            User_Charger_Liste()
        End If
        User_InitGrille()
        User_FiltrerListe()

    End Sub

    ''' <summary>
    ''' Builds a single column; the array has indices 0 and 1 and only index 1 is used.
    ''' </summary>
    Public Sub User_InitGrille()

        Dim oStyleGrille As New DataGridTableStyle
        Dim idxColonne As Integer
        Dim tabColUser(1) As VSDataGridTextBoxColumn


        For idxColonne = 1 To 1
            tabColUser(idxColonne) = New VSDataGridTextBoxColumn(idxColonne)
            AddHandler tabColUser(idxColonne).CellFormat, AddressOf User_FormatterCellules
        Next idxColonne

        With gri_Liste
            .CaptionText = ""
            .TableStyles.Add(oStyleGrille)

            With oStyleGrille
                .GridColumnStyles.Add(tabColUser(1))
                .GridLineColor = Color.White
                .GridLineStyle = DataGridLineStyle.None
                .HeaderBackColor = Color.Gold
                .HeaderForeColor = SystemColors.ControlText
                .MappingName = "crmp_user"
                .ReadOnly = True
                .RowHeadersVisible = False
                .AllowSorting = True

                With tabColUser(1)
                    .HeaderText = _oLocal.GetText(Asy.IdRes, _
                                          "_#0415", _
                                          "Utilisateur")
                    .MappingName = "nom_prenom_user"
                    .ReadOnly = True
                    .Width = 290
                    .Autosize = True
                End With
            End With

            .CalcAutosize()
            dv_Liste = New DataView
            dv_Liste.Table = ds_ListeUser.crmp_user
            .DataSource = dv_Liste
            .DataMember = ""
        End With

    End Sub

    Private Sub User_Charger_Liste()

        ' Création de l'AppLayer du User
        _App_User = New claAppUser(_oBag)

        ' Chargement de la DataSource avec tous les users
        ds_ListeUser = New dsUser1
        ' Every user is loaded; User_FiltrerListe narrows the list afterwards.
        _App_User.Fill_Liste_User(ds_ListeUser)
    End Sub

    Private Sub User_FormatterCellules(ByVal sender As Object, ByVal e As VSFormatCellEventArgs)
        gri_Liste.SetRowBrushes(e)
    End Sub

    ''' <summary>
    ''' Shows active users of the session's environment plus the user with id 0, whatever its
    ''' environment or state. With Id_Env 3 the filter reads (id_env = 3 AND actif = 1) OR id_user =
    ''' 0.
    ''' </summary>
    Private Sub User_FiltrerListe()

        dv_Liste.RowFilter = "(id_env = " & _oBag.UserInfo.Id_Env & " AND actif = 1) OR id_user = 0"
        ' Tri sur les colonnes sélectionnées
        dv_Liste.Sort = "nom_prenom_user"
        If dv_Liste.Count > 0 Then
            gri_Liste.Select(0)
        End If
        btn_OK.Select()
    End Sub

    ''' <summary>
    ''' The value copied to _Lib_Choisi is the same display column that the grid shows and sorts on.
    ''' </summary>
    Private Sub User_Select()

        Dim oUser As dsUser1.crmp_userRow

        If gri_Liste.CurrentRowIndex <> -1 Then
            oUser = CType(dv_Liste.Item(gri_Liste.CurrentRowIndex).Row, dsUser1.crmp_userRow)
            Me._Id_Choisi = oUser.id_user
            Me._Lib_Choisi = oUser.nom_prenom_user

        End If

    End Sub

#End Region

#Region " Projet"

    ''' <summary>
    ''' The order matters. The grid style must exist before Projet_Charger_Liste binds data, Charger
    ''' creates the dv_Liste that FiltrerListe filters, and Positionner uses the _Id_Choisi the
    ''' caller set before Formulaire_Configurer resets it.
    ''' </summary>
    Private Sub Projet_Configurer()

        Text = _oLocal.GetText(Asy.IdRes, _
                                 "_#1377", _
                                 "Recherche d'un projet")

        pan_Recherche.Visible = True
        ts_Outils.Visible = _BarreOutilsVisible

        btn_ts_Outils_Nouveau.Text = _oLocal.GetText(Asy.IdRes, "_#1097", "Nouveau")
        btn_ts_Outils_Modifier.Text = _oLocal.GetText(Asy.IdRes, "_#0605", "Modifier")


        Projet_InitGrille()
        Projet_Charger_Liste()
        Projet_FiltrerListe()
        Projet_Positionner(_Id_Choisi)

    End Sub

    ''' <summary>
    ''' Selects the row whose id_projet equals the given id, or the first row when none matches.
    ''' Nothing happens when the view is empty. The loop does not stop at a match, so every matching
    ''' row is selected in turn.
    ''' </summary>
    Private Sub Projet_Positionner(ByVal p_Id_Projet As Integer)

        Dim idx_projet As Integer
        Dim bFound As Boolean = False

        ' Positionnement sur un enregistrement donné par son ID
        If dv_Liste.Count <> 0 Then
            For idx_projet = 0 To dv_Liste.Count - 1
                ' The column value is an Object compared with an Integer, which relies on
                ' late-bound comparison under the default Option Strict Off.
                If dv_Liste(idx_projet).Row("id_projet") = p_Id_Projet Then
                    gri_Liste.Select(idx_projet)
                    bFound = True
                End If
            Next idx_projet

            If Not bFound Then
                gri_Liste.Select(0)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Unlike the other modes, the single column is built at array index 0. No data source is bound
    ''' here; Projet_Charger_Liste binds it.
    ''' </summary>
    Sub Projet_InitGrille()

        Dim oStyleGrille As New DataGridTableStyle
        Dim tabColProjet(0) As VSDataGridTextBoxColumn

        For idx_col As Integer = 0 To 0
            tabColProjet(idx_col) = New VSDataGridTextBoxColumn(idx_col)
            AddHandler tabColProjet(idx_col).CellFormat, AddressOf Projet_FormatterCellules
        Next idx_col

        With gri_Liste
            .CaptionText = ""
            .TableStyles.Add(oStyleGrille)

            With oStyleGrille
                .GridColumnStyles.AddRange(tabColProjet)
                .GridLineColor = Color.White
                .GridLineStyle = DataGridLineStyle.None
                .HeaderBackColor = Color.Gold
                .HeaderForeColor = SystemColors.ControlText
                .MappingName = "crmd_projet"
                .ReadOnly = True
                .RowHeadersVisible = False
                .AllowSorting = True

                With tabColProjet(0)
                    .HeaderText = _oLocal.GetText(Asy.IdRes, _
                                         "_#1366", _
                                         "Nom du projet")
                    .MappingName = "lib_projet"
                    .ReadOnly = True
                    .Width = 190
                    .Autosize = True
                End With

            End With

            .CalcAutosize()
        End With

    End Sub

    ''' <summary>
    ''' Each call builds a fresh dataset from the application layer, so the list shown after a
    ''' create, modify or delete is the stored state. The new view starts with no filter or sort
    ''' until Projet_FiltrerListe runs.
    ''' </summary>
    Private Sub Projet_Charger_Liste()

        ' The grid is detached first so it does not stay bound to the old view while the dataset
        ' is replaced.
        gri_Liste.DataSource = Nothing
        _App_Projet = New claAppProjet(_oBag)
        ds_ListeProjet = New dsProjet1
        _App_Projet.Fill_Liste_Projets(ds_ListeProjet)
        If _Item0Text.Length > 0 Then
            ' The lookup is by primary key; when no project has id 0, the caller's label is simply
            ' not used.
            Dim oRow As dsProjet1.crmd_projetRow = ds_ListeProjet.crmd_projet.FindByid_projet(0)
            If Not oRow Is Nothing Then
                oRow.lib_projet = _Item0Text
            End If
        End If
        dv_Liste = New DataView
        dv_Liste.Table = ds_ListeProjet.crmd_projet
        gri_Liste.DataSource = dv_Liste
        gri_Liste.DataMember = ""

    End Sub

    Private Sub Projet_FormatterCellules(ByVal sender As Object, ByVal e As VSFormatCellEventArgs)
        gri_Liste.SetRowBrushes(e)
    End Sub

    ''' <summary>
    ''' The base filter keeps rows with annule = 0. When the search box holds text, its filter is
    ''' built on lib_projet as a string column and passed with the current RowFilter to
    ''' SqlTools.addAnd. Unlike the other modes, no row is selected here; Projet_Configurer calls
    ''' Projet_Positionner next.
    ''' </summary>
    Private Sub Projet_FiltrerListe()

        ' Filtre selon le critère de recherche
        dv_Liste.RowFilter = "annule = 0"
        If Me.txt_Rechercher.BoxText.Length > 0 Then
            txt_Rechercher.ColumnName = "lib_projet"
            txt_Rechercher.ColumnType = eFilterTextBoxColumnType.[String]
            txt_Rechercher.BuildFilter()
            SqlTools.addAnd(dv_Liste.RowFilter, txt_Rechercher.Filter)
        End If
        dv_Liste.Sort = "lib_projet"

        btn_OK.Select()

    End Sub

    Private Sub Projet_Select()

        Dim oProjet As dsProjet1.crmd_projetRow

        If gri_Liste.CurrentRowIndex <> -1 Then
            oProjet = CType(dv_Liste.Item(gri_Liste.CurrentRowIndex).Row, dsProjet1.crmd_projetRow)
            Me._Id_Choisi = oProjet.id_projet()
            Me._Lib_Choisi = oProjet.lib_projet()

        End If

    End Sub

    ''' <summary>
    ''' The dialog is configured in creation mode with id 0. After OK, the list is reloaded and the
    ''' id read back from the dialog is selected; the dialog is disposed whichever way it ends.
    ''' </summary>
    Private Sub Projet_Nouveau()

        Dim oForm As New frmDialogProjet

        oForm._Id_Projet = 0
        oForm.StartPosition = FormStartPosition.CenterParent

        If oForm.Formulaire_Configurer(_oBag, eModeSaisie.nouveau) Then
            If oForm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Projet_Charger_Liste()
                Projet_Positionner(oForm._Id_Projet)

            End If

        End If

        oForm.Dispose()
        oForm = Nothing

    End Sub

    ''' <summary>
    ''' The edit dialog is created before the row check, so it is disposed on both branches. The
    ''' project id comes from the current view row, and the same id is selected again after a
    ''' reload.
    ''' </summary>
    Private Sub Projet_Modifier()

        Dim oForm As New frmDialogProjet
        Dim oProjet As dsProjet1.crmd_projetRow

        ' Projet sélectionnée
        If gri_Liste.CurrentRowIndex <> -1 Then
            oProjet = CType(dv_Liste.Item(gri_Liste.CurrentRowIndex).Row, dsProjet1.crmd_projetRow)

            With oForm
                ._Id_Projet = oProjet.id_projet()
                .StartPosition = FormStartPosition.CenterParent

                If .Formulaire_Configurer(_oBag, eModeSaisie.modification) Then
                    If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                        Projet_Charger_Liste()
                        Projet_Positionner(._Id_Projet)

                    End If

                End If

                .Dispose()

            End With
        Else
            oForm.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Only an explicit No cancels the deletion; Yes goes on. _App_Projet already exists because
    ''' Projet_Charger_Liste created it while configuring.
    ''' </summary>
    Private Sub Projet_Supprimer()

        Dim oProjet As dsProjet1.crmd_projetRow
        Dim sTitre As String

        If gri_Liste.CurrentRowIndex <> -1 Then

            oProjet = CType(dv_Liste.Item(gri_Liste.CurrentRowIndex).Row, dsProjet1.crmd_projetRow)

            sTitre = _oLocal.GetText(Asy.IdRes, _
                                        "_#1378", _
                                        "Suppression d'un projet")
            If (MsgBox(_oLocal.GetText(Asy.IdRes, _
                                        "_#1379", _
                                        "%1 va être supprimé de la liste des projets.", oProjet.lib_projet) & ControlChars.NewLine & _
                                        _oLocal.GetText(Asy.IdRes, _
                                        "_#0044", _
                                        "Confirmez-vous ?"), _
                                        MsgBoxStyle.YesNo + MsgBoxStyle.Exclamation, _
                                        sTitre) <> MsgBoxResult.No) Then

                ' After a successful removal, the list is reloaded and the row with id 0 is
                ' selected, or the first row when no project has id 0. On failure, the application
                ' layer's ErrorMsg is shown.
                If _App_Projet.Remove_Projet(oProjet.id_projet) Then
                    Projet_Charger_Liste()
                    Projet_Positionner(0)
                Else
                    MsgBox(_oLocal.GetText(Asy.IdRes, _
                                        "_#0051", _
                                        "Suppression impossible") & " : " & _App_Projet.ErrorMsg, _
                                         MsgBoxStyle.Critical, _
                                         sTitre)
                End If
            End If

        End If

    End Sub

#End Region

#Region " Codelibelle"

    ''' <summary>
    ''' No window title is set in this mode, so the caption is left as it was. ds_CodeLibelle must
    ''' already hold at least one table, because its first table is read directly.
    ''' </summary>
    Private Sub CodeLibelle_Configurer()

        pan_Haut.Visible = False
        pan_Recherche.Visible = False
        ts_Outils.Visible = False
        CodeLibelle_InitGrille()
        CodeLibelle_FiltrerListe()
    End Sub

    ''' <summary>
    ''' The table style takes its MappingName from the supplied table so the DataGrid applies it
    ''' whatever that table is called. The table must contain the columns code and libelle.
    ''' </summary>
    Public Sub CodeLibelle_InitGrille()

        Dim oStyleGrille As New DataGridTableStyle
        Dim idxColonne As Integer
        Dim tabC(2) As VSDataGridTextBoxColumn

        For idxColonne = 1 To 2
            tabC(idxColonne) = New VSDataGridTextBoxColumn(idxColonne)
            AddHandler tabC(idxColonne).CellFormat, AddressOf CodeLibelle_FormatterCellules
        Next idxColonne

        With gri_Liste
            .CaptionText = ""
            .TableStyles.Add(oStyleGrille)

            With oStyleGrille
                .GridColumnStyles.AddRange( _
                       New DataGridColumnStyle() { _
                            tabC(1), _
                            tabC(2) _
                                                 })
                .GridLineColor = Color.White
                .GridLineStyle = DataGridLineStyle.None
                .HeaderBackColor = Color.Gold
                .HeaderForeColor = SystemColors.ControlText
                .MappingName = ds_CodeLibelle.Tables(0).TableName
                .ReadOnly = True
                .RowHeadersVisible = False
                .AllowSorting = True

                With tabC(1)
                    .HeaderText = _oLocal.GetText(Asy.IdRes, _
                                          "_#0091", _
                                          "Code")
                    .MappingName = "code"
                    .ReadOnly = True
                    .Width = 75
                    .Autosize = False
                End With

                With tabC(2)
                    .HeaderText = _oLocal.GetText(Asy.IdRes, _
                                             "_#0092", _
                                             "Libellé")
                    .MappingName = "libelle"
                    .ReadOnly = True
                    .Width = 100
                    .Autosize = True
                End With
            End With

            .CalcAutosize()
            dv_Liste = New DataView
            dv_Liste.Table = ds_CodeLibelle.Tables(0)
            .DataSource = dv_Liste
            .DataMember = ""
        End With
    End Sub

    Private Sub CodeLibelle_FormatterCellules(ByVal sender As Object, ByVal e As VSFormatCellEventArgs)
        gri_Liste.SetRowBrushes(e)
    End Sub

    ''' <summary>
    ''' An empty filter shows every row, sorted by code.
    ''' </summary>
    Private Sub CodeLibelle_FiltrerListe()

        dv_Liste.RowFilter = ""
        dv_Liste.Sort = "code"
        If dv_Liste.Count > 0 Then
            gri_Liste.Select(0)
        End If
        btn_OK.Select()
    End Sub

    ''' <summary>
    ''' Copies the code and label columns into _Code_Choisi and _Lib_Choisi, leaving _Id_Choisi at
    ''' -1, and closes with OK when a row is current.
    ''' </summary>
    Private Sub CodeLibelle_Select()

        Dim oRow As DataRow

        If gri_Liste.CurrentRowIndex <> -1 Then
            oRow = dv_Liste.Item(gri_Liste.CurrentRowIndex).Row
            Me._Code_Choisi = oRow.Item("code")
            Me._Lib_Choisi = oRow.Item("libelle")

            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub

#End Region

End Class
