' Lets the user pick one company from a dsSociete1 dataset that the caller supplies. The caller
' fills ds_ListeSociete and the _Option_ fields, then calls Formulaire_Configurer. That sets the
' relation-type checkboxes, binds a DataView over crmd_societe and applies the first filter. Every
' search action (the search buttons, Enter in the search box, or a checkbox click) rebuilds the
' view's RowFilter and sort, optionally ranking rows by soundex similarity. Validating a row by
' OK, double-click or Return copies its id and name into _Id_Choisi and _Lib_Choisi and sets
' DialogResult to OK.
Option Explicit On

Imports System.Data
Imports System.Windows.Forms
Imports ReflexClient.Common

''' <summary>
''' Formulaire de recherche d'une societé
''' </summary>
Public Class frmPickerSociete : Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Must be assigned before Formulaire_Configurer, because Societe_ChargerListe builds the view
    ''' directly on its crmd_societe table.
    ''' </summary>
    Public ds_ListeSociete As dsSociete1
    ''' <summary>
    ''' Result of the picker: -1 and an empty name mean nothing was chosen. Formulaire_Configurer
    ''' resets both, and only btn_OK_Click sets them.
    ''' </summary>
    Public _Id_Choisi As Integer = -1
    Public _Lib_Choisi As String = ""

    ''' <summary>
    ''' When greater than -1, this id is excluded from the list by an extra "id_societe &lt;&gt; n"
    ''' condition.
    ''' </summary>
    Public _Option_Id_interdit As Integer = -1
    ''' <summary>
    ''' True ORs row id 0 into the filter so it shows whatever the other conditions are; False adds
    ''' "id_societe &gt; 0" so it never shows.
    ''' </summary>
    Public _Option_Voir_Id_zero As Boolean = True
    ''' <summary>
    ''' Any value other than aucun forces its single checkbox on. Aucun restores the remembered
    ''' checkbox states and lets closing save them.
    ''' </summary>
    Public _Option_Id_Type_Relation As eSchemaTypeRelation = eSchemaTypeRelation.aucun

    ''' <summary>
    ''' View over the caller's table; ranked searches write the rang column into the underlying
    ''' rows.
    ''' </summary>
    Private dv_ListeSociete As DataView
    Private _FormulaireCharge As Boolean = False
    ''' <summary>
    ''' Nine images added in order, so their indexes 0 to 8 match the rang values drawn in the first
    ''' grid column.
    ''' </summary>
    Private ima_Liste As New ImageList
    ''' <summary>
    ''' Holds the search prepared by InitSearchRank; its Ref_ values feed the filter and
    ''' CalcSearchRank scores each row.
    ''' </summary>
    Private _oSoundex As CalreVo.Kernel.claSoundex
    Private _ToolTip As New ToolTip()

    ''' <summary>
    ''' Shared, so the last checkbox choices persist across every instance of the form for the life
    ''' of the application; all start checked.
    ''' </summary>
    Private Shared s_memo_chk_Clients As Boolean = True
    Private Shared s_memo_chk_Suspects As Boolean = True
    Private Shared s_memo_chk_Prospects As Boolean = True
    Private Shared s_memo_chk_Concurrents As Boolean = True
    Private Shared s_memo_chk_Fournisseurs As Boolean = True
    Private Shared s_memo_chk_Partenaires As Boolean = True

#Region " Code généré par le Concepteur Windows Form "

    ''' <summary>
    ''' Builds tooltips, texts, images and grid styles only; no data is bound until
    ''' Formulaire_Configurer runs.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Formulaire_Initialiser()
    End Sub

    ''' <summary>
    ''' Detaches the CellFormat handlers attached in Societe_InitGrille when the form closes.
    ''' </summary>
    Private Sub frm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Societe_Deconnecter_Evenements()
    End Sub

#End Region

    ''' <summary>
    ''' Pré-configuration du formulaire
    ''' </summary>
    Private Sub Formulaire_Initialiser()

        _ToolTip.AutoPopDelay = 2000
        _ToolTip.InitialDelay = 1000
        _ToolTip.ReshowDelay = 500
        _ToolTip.ShowAlways = True

        _oSoundex = New CalreVo.Kernel.claSoundex

        Formulaire_Localiser()
        Formulaire_Charger_Images()

        Societe_InitGrille()
    End Sub

    ''' <summary>
    ''' Public entry point, to be called after ds_ListeSociete and the options are set and before
    ''' the form is shown. All boxes are cleared first, so a forced relation type leaves exactly one
    ''' box checked.
    ''' </summary>
    Public Sub Formulaire_Configurer()
        chk_Clients.Checked = False
        chk_Suspects.Checked = False
        chk_Prospects.Checked = False
        chk_Concurrents.Checked = False
        chk_Fournisseurs.Checked = False
        chk_Partenaires.Checked = False
        Select Case _Option_Id_Type_Relation

            Case eSchemaTypeRelation.clients
                chk_Clients.Checked = True

            Case eSchemaTypeRelation.suspect
                chk_Suspects.Checked = True

            Case eSchemaTypeRelation.prospect
                chk_Prospects.Checked = True

            Case eSchemaTypeRelation.concurrents
                chk_Concurrents.Checked = True

            Case eSchemaTypeRelation.fournisseurs
                chk_Fournisseurs.Checked = True

            Case eSchemaTypeRelation.partenaire
                chk_Partenaires.Checked = True

            Case Else
                chk_Clients.Checked = s_memo_chk_Clients
                chk_Suspects.Checked = s_memo_chk_Suspects
                chk_Prospects.Checked = s_memo_chk_Prospects
                chk_Concurrents.Checked = s_memo_chk_Concurrents
                chk_Fournisseurs.Checked = s_memo_chk_Fournisseurs
                chk_Partenaires.Checked = s_memo_chk_Partenaires

        End Select
        ' The view must exist before filtering, since Societe_Filtrer_Liste sets RowFilter and
        ' Sort on dv_ListeSociete. Setting Checked in code raises no Click event, so the filter is
        ' applied once explicitly here.
        Societe_ChargerListe()
        Societe_Filtrer_Liste()

        Societe_SelectLigneActuelle()
        ' Cleared after loading so a reused form does not return the previous choice.
        _Id_Choisi = -1
        _Lib_Choisi = ""

    End Sub

    Private Sub Formulaire_Localiser()

        ' Each text is looked up by resource key, with the French text as the fallback.
        Me.Text = g_Local.GetText(Asy.IdRes, "_#0093", "Recherche d'une Société")
        chk_Clients.Text = g_Local.GetText(Asy.IdRes, "_#1380", "Clients")
        chk_Suspects.Text = g_Local.GetText(Asy.IdRes, "_#1381", "Suspects")
        chk_Prospects.Text = g_Local.GetText(Asy.IdRes, "_#1382", "Prospects")
        chk_Concurrents.Text = g_Local.GetText(Asy.IdRes, "_#0111", "Concurrents")
        chk_Fournisseurs.Text = g_Local.GetText(Asy.IdRes, "_#0123", "Fournisseurs")
        chk_Partenaires.Text = g_Local.GetText(Asy.IdRes, "_#0109", "Partenaires")

        txt_Rechercher.LabelText = g_Local.GetText(Asy.IdRes, "_#0086", "Rechercher")
        btn_OK.Text = g_Local.GetText(Asy.IdRes, "_#0087", "Sélectionner")
    End Sub

    Private Sub Formulaire_Charger_Images()
        ' Images come from the resImages resources embedded in this assembly.
        Dim mngr As New Resources.ResourceManager("ReflexClient.WinForm.resImages", Me.GetType().Assembly)

        ' Its 42-pixel width is reused as the rank column width during ranked searches.
        ima_Liste.ImageSize = New Size(42, 16)

        With ima_Liste.Images
            .Clear()
            ' Order matters: the image at index n is shown for rang n.
            .Add(mngr.GetObject("rec00sur08"))
            .Add(mngr.GetObject("rec01sur08"))
            .Add(mngr.GetObject("rec02sur08"))
            .Add(mngr.GetObject("rec03sur08"))
            .Add(mngr.GetObject("rec04sur08"))
            .Add(mngr.GetObject("rec05sur08"))
            .Add(mngr.GetObject("rec06sur08"))
            .Add(mngr.GetObject("rec07sur08"))
            .Add(mngr.GetObject("rec08sur08"))
        End With

    End Sub

    ''' <summary>
    ''' Escape sets DialogResult to Abort, which closes the form when it is shown modally.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)

        If e.KeyCode = Keys.Escape Then
            Me.DialogResult = Windows.Forms.DialogResult.Abort
        End If

    End Sub

    ''' <summary>
    ''' Saves the checkbox states only when no relation type was imposed, so a forced type never
    ''' overwrites the remembered choices.
    ''' </summary>
    Private Sub frmPickerSociete_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        If _Option_Id_Type_Relation = eSchemaTypeRelation.aucun Then
            s_memo_chk_Clients = chk_Clients.Checked
            s_memo_chk_Suspects = chk_Suspects.Checked
            s_memo_chk_Prospects = chk_Prospects.Checked
            s_memo_chk_Concurrents = chk_Concurrents.Checked
            s_memo_chk_Fournisseurs = chk_Fournisseurs.Checked
            s_memo_chk_Partenaires = chk_Partenaires.Checked
        End If
    End Sub

#Region " Gestion de la grille Société "

    ''' <summary>
    ''' Initialisation de la grille
    ''' </summary>
    Public Sub Societe_InitGrille()

        Dim tst_Style As New DataGridTableStyle
        ' The array has four slots, but only indexes 1 to 3 are used. Each column is built with
        ' its own index.
        Dim col(3) As CalreVo.Controls.VSDataGridTextBoxColumn
        Dim indCol As Integer

        For indCol = 1 To 3
            col(indCol) = New CalreVo.Controls.VSDataGridTextBoxColumn(indCol)
            ' Each handler added here is removed in Societe_Deconnecter_Evenements.
            AddHandler col(indCol).CellFormat, AddressOf Societe_FormatterCellules
        Next

        With gri_ListeSociete

            .CaptionText = "Liste des sociétés"

            .TableStyles.Add(tst_Style)

            With tst_Style
                .GridColumnStyles.AddRange(New System.Windows.Forms.DataGridColumnStyle() {col(1), col(2), col(3)})
                .GridLineColor = System.Drawing.Color.White
                .GridLineStyle = System.Windows.Forms.DataGridLineStyle.None
                .HeaderBackColor = System.Drawing.SystemColors.Control
                .HeaderForeColor = System.Drawing.SystemColors.ControlText
                ' Must equal the bound table name crmd_societe, or the grid ignores this style.
                .MappingName = "crmd_societe"
                .ReadOnly = True
                .RowHeadersVisible = False
                .AllowSorting = True
            End With

            With col(1)
                .HeaderText = g_Local.GetText(Asy.IdRes, "_#0014", "Rang")
                .MappingName = "rang"
                ' The rank column stays hidden (width 0) until a ranked search widens it to the
                ' image width.
                .Width = 0
                .ReadOnly = True
                .ImageList = ima_Liste
            End With

            With col(2)
                .HeaderText = g_Local.GetText(Asy.IdRes, "_#0015", "Dénomination sociale")
                .MappingName = "lib_societe"
                .ReadOnly = True
                .Width = 200
            End With

            With col(3)
                .HeaderText = g_Local.GetText(Asy.IdRes, "_#0022", "Ville")
                .MappingName = "ville"
                .ReadOnly = True
                .Width = 120
            End With

        End With

    End Sub

    ''' <summary>
    ''' Walks the columns of the first table style and removes the CellFormat handler from each of
    ''' them. Any exception is swallowed so closing is never interrupted.
    ''' </summary>
    Private Sub Societe_Deconnecter_Evenements()
        Try
            If gri_ListeSociete.TableStyles.Count > 0 Then

                For Each tsc As DataGridColumnStyle In gri_ListeSociete.TableStyles(0).GridColumnStyles()

                    If TypeOf (tsc) Is CalreVo.Controls.VSDataGridTextBoxColumn Then

                        RemoveHandler DirectCast(tsc, CalreVo.Controls.VSDataGridTextBoxColumn).CellFormat, AddressOf Societe_FormatterCellules
                    End If

                Next
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Chargement de la grille
    ''' </summary>
    Private Sub Societe_ChargerListe()

        ' A new view is created on each call, dropping any earlier filter and sort.
        dv_ListeSociete = New DataView()
        dv_ListeSociete.Table = ds_ListeSociete.crmd_societe

        gri_ListeSociete.DataSource = Me.dv_ListeSociete
        ' An empty DataMember binds the grid to the view itself.
        gri_ListeSociete.DataMember = ""

    End Sub

    ''' <summary>
    ''' Selection de la ligne active
    ''' </summary>
    Private Sub Societe_SelectLigneActuelle()

    End Sub

    ''' <summary>
    ''' Applies row brushes to every cell. For column 1, the image index is the grid cell value in
    ''' column 0 (the rank), so rang 5 draws the image at index 5.
    ''' </summary>
    Private Sub Societe_FormatterCellules(ByVal sender As Object, ByVal e As CalreVo.Controls.VSFormatCellEventArgs)

        gri_ListeSociete.SetRowBrushes(e)

        If e.Column = 1 Then e.ImageIndex = CInt(Me.gri_ListeSociete.Item(e.Row, 0))

    End Sub

    ''' <summary>
    ''' Double-click and Return both reuse btn_OK_Click, so all ways of validating share one
    ''' selection rule.
    ''' </summary>
    Private Sub gri_ListeSociete_DoubleClick(sender As Object, e As CalreVo.Controls.VSCellPositionEventArgs) Handles gri_ListeSociete.DoubleClick
        btn_OK_Click(sender, New System.EventArgs())
    End Sub

    Private Sub gri_ListeSociete_LeftClick(sender As Object, e As CalreVo.Controls.VSCellPositionEventArgs) Handles gri_ListeSociete.LeftClick
        ' Shows the full text of the clicked cell as a tooltip, skipping DBNull values.
        If Not (IsDBNull(gri_ListeSociete.Item(e.Row, e.Column))) Then
            Me._ToolTip.SetToolTip(gri_ListeSociete, CStr(gri_ListeSociete.Item(e.Row, e.Column)))
        End If
    End Sub

    Private Sub gri_ListeSociete_KeyDown(sender As Object, e As KeyEventArgs) Handles gri_ListeSociete.KeyDown
        If e.KeyCode = Keys.Return Then
            btn_OK_Click(sender, New System.EventArgs())
        End If
    End Sub

#End Region

#Region " Toolbar "

    ''' <summary>
    ''' Builds one RowFilter string. The search conditions, the excluded id, the relation-type
    ''' parts, filtre_visible and annule = 0 are all joined with AND. The result is wrapped in
    ''' parentheses, and then id 0 is either ORed in or excluded. The rank column and sort order
    ''' follow from whether the search text allows ranking.
    ''' </summary>
    Private Sub Societe_Filtrer_Liste()

        Dim sFiltre As String = ""
        Dim sFiltreInclu As String = ""
        Dim sFiltreTypeRelation As String = ""
        Dim dbr_societe As dsSociete1.crmd_societeRow
        Dim rechercheAvecRang As Boolean = False

        ' Row positions change with the new filter, so any old selection is cleared first.
        gri_ListeSociete.UnSelectAllRows()

        ' Préparer les filtres
        rechercheAvecRang = _oSoundex.InitSearchRank(txt_Rechercher.BoxText)

        ' Three text conditions: one on the start of lib_societe and two on the soundex column,
        ' each taking its value from the prepared soundex search.
        CalreVo.Kernel.SqlTools.addLikeStartFilter(sFiltre,
                                                _oSoundex.Ref_Exactly,
                                                "lib_societe")
        CalreVo.Kernel.SqlTools.addLikeMidFilter(sFiltre,
                                                  _oSoundex.Ref_Spelling,
                                                  "soundex")
        CalreVo.Kernel.SqlTools.addLikeMidFilter(sFiltre,
                                                 _oSoundex.Ref_Soundex,
                                                 "soundex")

        ' Dans le cas des partenaires, ce formulaire de recherche peut etre appelé pour changer mais 
        ' avec une selection automatique de l'id deja saisi, dans ce cas filtre Id <> interdit

        If (_Option_Id_interdit > -1) Then
            ' Adds the condition that excludes the id set in _Option_Id_interdit.
            CalreVo.Kernel.SqlTools.addAnd(sFiltre, "id_societe <> " & _Option_Id_interdit.ToString())
        End If

        ' Type de relation : checkbox à cocher
        CalreVo.Kernel.SqlTools.addCheckedFilter(sFiltreTypeRelation,
                                              sFiltreInclu,
                                              chk_Suspects.Checked,
                                              "id_type_relation",
                                              eSchemaTypeRelation.suspect)
        ' Each checkbox state is passed with its relation type, and the helper accumulates into
        ' the two strings that are ANDed into the filter below.
        CalreVo.Kernel.SqlTools.addCheckedFilter(sFiltreTypeRelation,
                                                  sFiltreInclu,
                                                  chk_Prospects.Checked,
                                                  "id_type_relation",
                                                  eSchemaTypeRelation.prospect)
        CalreVo.Kernel.SqlTools.addCheckedFilter(sFiltreTypeRelation,
                                                      sFiltreInclu,
                                                      chk_Clients.Checked,
                                                      "id_type_relation",
                                                      eSchemaTypeRelation.clients)
        CalreVo.Kernel.SqlTools.addCheckedFilter(sFiltreTypeRelation,
                                                  sFiltreInclu,
                                                  chk_Fournisseurs.Checked,
                                                  "id_type_relation",
                                                  eSchemaTypeRelation.fournisseurs)
        CalreVo.Kernel.SqlTools.addCheckedFilter(sFiltreTypeRelation,
                                                      sFiltreInclu,
                                                      chk_Partenaires.Checked,
                                                      "id_type_relation",
                                                      eSchemaTypeRelation.partenaire)
        CalreVo.Kernel.SqlTools.addCheckedFilter(sFiltreTypeRelation,
                                                  sFiltreInclu,
                                                  chk_Concurrents.Checked,
                                                  "id_type_relation",
                                                  eSchemaTypeRelation.concurrents)

        ' Type de relation toujours inclu dans le filtre
        CalreVo.Kernel.SqlTools.addAnd(sFiltre, sFiltreTypeRelation)
        ' The second accumulated string is ANDed in as well.
        CalreVo.Kernel.SqlTools.addAnd(sFiltre, sFiltreInclu)

        ' Only rows flagged visible are listed.
        CalreVo.Kernel.SqlTools.addAnd(sFiltre, "filtre_visible = true ")

        ' On n'affiche pas les soc annulées
        CalreVo.Kernel.SqlTools.addAnd(sFiltre, "annule = 0")

        ' The parentheses make the following OR apply to the whole expression. For example, "(A
        ' AND B) OR id_societe = 0" keeps row 0 even when it fails A or B.
        sFiltre = "(" & sFiltre & ")"
        ' On attribue une surcharge au filtre si l'on ne désire pas voir l'élément #0 de la table (ex saisie auto)
        If _Option_Voir_Id_zero Then
            CalreVo.Kernel.SqlTools.addOr(sFiltre, "id_societe = 0")
        Else
            CalreVo.Kernel.SqlTools.addAnd(sFiltre, "id_societe > 0")
        End If

        Try
            ' Makes the filter's text comparisons case-insensitive; this setting applies to the
            ' caller's table itself.
            dv_ListeSociete.Table.CaseSensitive = False
            ' An invalid expression throws. The fallback clears the filter so every row shows,
            ' then reports an error.
            dv_ListeSociete.RowFilter = sFiltre
        Catch
            dv_ListeSociete.RowFilter = ""
            MsgBox("Erreur interne !")
        End Try

        ' Ranked mode widens the rank column to 42 pixels, scores every row that passed the
        ' filter, and sorts best first.
        If rechercheAvecRang Then
            gri_ListeSociete.TableStyles(0).GridColumnStyles(0).Width = ima_Liste.ImageSize.Width

            For Each drv_societe As DataRowView In dv_ListeSociete
                dbr_societe = DirectCast(drv_societe.Row, dsSociete1.crmd_societeRow)
                ' Row id 0 gets rang 8, the highest image index, so it sorts ahead of scored rows
                ' that have lower ranks.
                If dbr_societe.id_societe = 0 Then
                    dbr_societe.rang = 8
                Else
                    ' The score is written into the DataRow, so the caller's dataset is modified.
                    dbr_societe.rang = _oSoundex.CalcSearchRank(dbr_societe.lib_societe)
                End If
            Next

            ' With rows ranked 8, 5 and 5, the 8 comes first and the two 5s follow in name order.
            dv_ListeSociete.Sort = "rang DESC, lib_societe"

        Else
            ' Without ranking, the rank column is hidden again and rows are sorted by name only.
            gri_ListeSociete.TableStyles(0).GridColumnStyles(0).Width = 0
            dv_ListeSociete.Sort = "lib_societe"
        End If

        ' Selects the first row when there is one, then gives focus to OK so Enter validates it.
        If dv_ListeSociete.Count > 0 Then gri_ListeSociete.Select(0)
        btn_OK.Select()

    End Sub

    ''' <summary>
    ''' CurrentRowIndex is a position in the view's filtered and sorted order, so the row is read
    ''' from the view and not from the table. A value of -1 leaves the results and DialogResult
    ''' unchanged, and the form stays open.
    ''' </summary>
    Private Sub btn_OK_Click(sender As Object, e As EventArgs) Handles btn_OK.Click

        Dim rowSociete As dsSociete1.crmd_societeRow

        If gri_ListeSociete.CurrentRowIndex <> -1 Then
            rowSociete = DirectCast(dv_ListeSociete(gri_ListeSociete.CurrentRowIndex).Row, dsSociete1.crmd_societeRow)
            _Id_Choisi = rowSociete.id_societe
            _Lib_Choisi = rowSociete.lib_societe
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If

    End Sub

    Private Sub btn_Rechercher_Click(sender As Object, e As EventArgs) Handles btn_Rechercher.Click
        Societe_Filtrer_Liste()
    End Sub

    Private Sub btn_InitRechercher_Click(sender As Object, e As EventArgs) Handles btn_InitRechercher.Click
        ' Clears the search text, then runs the filter again with the current checkboxes.
        txt_Rechercher.BoxText = ""
        Societe_Filtrer_Liste()
    End Sub

    Private Sub btn_Rechercher_MouseHover(sender As Object, e As EventArgs) Handles btn_Rechercher.MouseHover
        Me._ToolTip.SetToolTip(CType(sender, Control), g_Local.GetText(Asy.IdRes, "_#0037", "Lancer la recherche sur la colonne 'Dénomination sociale'."))
    End Sub

    Private Sub txt_Rechercher_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Rechercher.KeyPress
        ' Enter in the search box runs the filter without needing the button.
        If e.KeyChar.Equals(Chr(Keys.Enter)) Then
            Societe_Filtrer_Liste()
        End If
    End Sub

    Private Sub btn_InitRechercher_MouseHover(sender As Object, e As EventArgs) Handles btn_InitRechercher.MouseHover
        Me._ToolTip.SetToolTip(CType(sender, Control), g_Local.GetText(Asy.IdRes, "_#0039", "Réinitialiser la recherche."))
    End Sub

    ''' <summary>
    ''' Any checkbox click re-filters at once with the new state.
    ''' </summary>
    Private Sub chk_Societe_CheckBoxes_Click(sender As Object, e As EventArgs) Handles chk_Suspects.Click, chk_Prospects.Click, chk_Partenaires.Click, chk_Fournisseurs.Click, chk_Concurrents.Click, chk_Clients.Click
        Societe_Filtrer_Liste()
    End Sub

#End Region

End Class
