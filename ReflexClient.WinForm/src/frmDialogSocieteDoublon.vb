' Before a company is created, this dialog checks the proposed name against existing companies
' that sound alike, and lets the user continue, cancel or open one of them. The caller fills
' ds_ListeSociete and _Lib_societe_ref, then calls Formulaire_Initialiser and then
' Formulaire_Configurer. Societe_Filtrer_Liste filters in two passes: it builds a row filter from
' the soundex search keys, writes a rank into each matching row, then keeps only rows ranked 3 or
' more. The choice is returned through DialogResult: OK continues, Abort cancels, and Ignore opens
' the selected company, whose id is left in _Id_societe_retour.
Imports CalreVo.Kernel
Imports CalreVo.Controls

Imports ReflexClient.Common
Imports ReflexClient.AppLayer

Public Class frmDialogSocieteDoublon
    ''' <summary>
    ''' Must be filled before Formulaire_Configurer; its crmd_societe table feeds the view, and the
    ''' rang column of its rows is overwritten during filtering.
    ''' </summary>
    Public ds_ListeSociete As Common.dsSociete1
    ''' <summary>
    ''' Reference name used to seed the soundex search and, case-insensitively, to detect an
    ''' identical existing company.
    ''' </summary>
    Public _Lib_societe_ref As String = ""
    ''' <summary>
    ''' Stays -1 unless the user opens a row; it is set only together with DialogResult.Ignore.
    ''' </summary>
    Public _Id_societe_retour As Integer = -1

    Private _oBag As claBag
    Private dv_ListeSociete As DataView
    Private _App_Societe As claAppSociete
    Private _oSoundex As New claSoundex
    ''' <summary>
    ''' Nine rank images at indexes 0 to 8, so a row's rang value is used directly as the image
    ''' index.
    ''' </summary>
    Private ima_Rang As New ImageList

    ''' <summary>
    ''' Set by Societe_Filtrer_Liste before the rank filter is applied, then read by
    ''' Formulaire_Configurer to choose the warning text.
    ''' </summary>
    Private _Identique_trouve As Boolean = False
    Private _FormulaireCharge As Boolean = False
    Private _ToolTip As New ToolTip ' Infobulle

    Private Sub Formulaire_Localiser()

        ' Cadre de la fiche
        '------------------
        Me.Text = g_Local.GetText(Asy.IdRes, "_#0245", "Contrôle de la dénomination sociale")

        ' Boutons de la fiche
        '--------------------
        btn_OK.Text = g_Local.GetText(Asy.IdRes, "_#0246", "Poursuivre la création")
        btn_Annuler.Text = g_Local.GetText(Asy.IdRes, "_#0247", "Annuler la création")
        btn_Ouvrir.Text = g_Local.GetText(Asy.IdRes, "_#0248", "Ouvrir la société sélectionnée")

    End Sub

    ''' <summary>
    ''' Escape closes with OK, the same result as btn_OK, so it continues the creation rather than
    ''' cancelling it.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)

        ' Touches d'accès aux boutons
        '----------------------------
        If e.KeyCode = Keys.Escape Then Me.DialogResult = System.Windows.Forms.DialogResult.OK : Exit Sub

    End Sub

    ''' <summary>
    ''' Detaches the CellFormat handlers that Societe_Init_Grille attached to each column.
    ''' </summary>
    Private Sub frmDialogMemo_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Societe_Deconnecter_Evenements()
    End Sub

    Public Sub New()
        ' Cet appel est requis par le concepteur.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Must run before Formulaire_Configurer, because filtering resizes column 0 of the table style
    ''' built here and formatting uses ima_Rang.
    ''' </summary>
    Public Sub Formulaire_Initialiser(ByVal p_Bag As claBag)

        Me._oBag = p_Bag

        ' Charger les libellés de la page
        _ToolTip.AutomaticDelay = 300
        _ToolTip.ShowAlways = True
        Formulaire_Localiser()
        _App_Societe = New claAppSociete(_oBag)

        ' Initialisation des combos
        '--------------------------
        Societe_Init_Grille()
        Formulaire_Charger_Images()

        _FormulaireCharge = True
    End Sub

    Private Sub Formulaire_Charger_Images()

        ' Loads the images named "rec00sur08" through "rec08sur08", for example "rec03sur08" when
        ' il_II is 3.
        Dim aResourceManager As New Resources.ResourceManager("ReflexClient.WinForm.resImages", Me.GetType().Assembly)

        ima_Rang.ImageSize = New Size(42, 16)
        With ima_Rang.Images
            .Clear()
            For il_II As Integer = 0 To 8
                .Add(aResourceManager.GetObject("rec0" & il_II.ToString & "sur08"))
            Next
        End With

    End Sub

    ''' <summary>
    ''' Returns False when no row survives both filter passes, and the warning label is then left
    ''' untouched.
    ''' </summary>
    Public Function Formulaire_Configurer() As Boolean

        Dim lb_OK As Boolean = True

        ' Données à charger selon le mode
        '--------------------------------
        Societe_Charger_Liste()
        Societe_Filtrer_Liste()

        ' Pas d'enregistrement --> erreur de configuration
        If dv_ListeSociete.Count = 0 Then
            lb_OK = False
        Else
            If _Identique_trouve = True Then
                lbl_Attention.Text = g_Local.GetText(Asy.IdRes, "_#0249", "Attention ! La société %1 existe déjà", _Lib_societe_ref)
            Else
                lbl_Attention.Text = g_Local.GetText(Asy.IdRes, "_#0250", "Attention ! Les sociétés ci-dessous sont phonétiquement proches") & " :"
            End If
        End If

        Return lb_OK
    End Function

    Private Sub Societe_Init_Grille()

        ' Grille
        '-------
        Dim lgri_ListeSociete As New DataGridTableStyle
        ' Index 0 is never used, so each array index matches the column id passed to the
        ' constructor (1 to 8).
        Dim lcol_ListeSociete(8) As VSDataGridTextBoxColumn
        For il_II As Integer = 1 To 8
            lcol_ListeSociete(il_II) = New VSDataGridTextBoxColumn(il_II)
            AddHandler lcol_ListeSociete(il_II).CellFormat, AddressOf Societe_FormatterCellules
        Next il_II

        With gri_ListeSociete
            .CaptionText = g_Local.GetText(Asy.IdRes, "_#0251", "Sociétés phonétiquement proches")
            ' MappingName "crmd_societe" ties this style to the table behind dv_ListeSociete; the
            ' columns are configured after the style is added.
            .TableStyles.Add(lgri_ListeSociete)
        End With
        With lgri_ListeSociete
            .GridColumnStyles.AddRange(New DataGridColumnStyle() {lcol_ListeSociete(1), lcol_ListeSociete(2), lcol_ListeSociete(3), lcol_ListeSociete(4), lcol_ListeSociete(5), lcol_ListeSociete(6), lcol_ListeSociete(7), lcol_ListeSociete(8)})
            .GridLineStyle = System.Windows.Forms.DataGridLineStyle.None
            .HeaderForeColor = System.Drawing.SystemColors.ControlText
            .MappingName = "crmd_societe"
            .ReadOnly = True
            .RowHeadersVisible = False
            .AllowSorting = True
        End With

        With lcol_ListeSociete(1)
            .HeaderText = g_Local.GetText(Asy.IdRes, "_#0014", "Rang")
            .MappingName = "rang"
            ' The rank column starts hidden, and Societe_Filtrer_Liste widens it to the image
            ' width; the favori column below stays hidden but still drives the blue text in
            ' Societe_FormatterCellules.
            .Width = 0
            .ImageList = ima_Rang
        End With
        With lcol_ListeSociete(2)
            .HeaderText = ""
            .MappingName = "favori"
            .Width = 0
        End With
        With lcol_ListeSociete(3)
            .HeaderText = g_Local.GetText(Asy.IdRes, "_#0015", "Dénomination sociale")
            .MappingName = "lib_societe"
            .Width = 180
        End With
        With lcol_ListeSociete(4)
            .HeaderText = g_Local.GetText(Asy.IdRes, "_#0017", "Relation")
            .MappingName = "lib_type_relation"
            .Width = 50
        End With
        With lcol_ListeSociete(5)
            .HeaderText = g_Local.GetText(Asy.IdRes, "_#0021", "Secteur")
            .MappingName = "lib_sect_geo"
            .Width = 70
        End With
        With lcol_ListeSociete(6)
            .HeaderText = g_Local.GetText(Asy.IdRes, "_#0022", "Ville")
            .MappingName = "ville"
            .Width = 100
        End With
        With lcol_ListeSociete(7)
            .HeaderText = g_Local.GetText(Asy.IdRes, "_#0023", "C.Postal")
            .MappingName = "code_postal"
            .Width = 50
        End With
        With lcol_ListeSociete(8)
            .HeaderText = g_Local.GetText(Asy.IdRes, "_#0020", "Activité")
            .MappingName = "lib_sect_activite"
            .Width = 120
        End With

    End Sub

    Private Sub Societe_Deconnecter_Evenements()
        Try
            ' Errors are swallowed so that closing the form cannot fail here.
            If gri_ListeSociete.TableStyles.Count > 0 Then
                For Each lcol_Column As DataGridColumnStyle In gri_ListeSociete.TableStyles(0).GridColumnStyles
                    If TypeOf lcol_Column Is VSDataGridTextBoxColumn Then
                        RemoveHandler CType(lcol_Column, VSDataGridTextBoxColumn).CellFormat, AddressOf Societe_FormatterCellules
                    End If
                Next
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Applies the row brushes first; column id 1 shows the image indexed by the rank in grid
    ''' column 0, and a true favori value in grid column 1 turns the text blue unless the row is
    ''' selected.
    ''' </summary>
    Private Sub Societe_FormatterCellules(ByVal sender As Object, ByVal e As CalreVo.Controls.VSFormatCellEventArgs)
        Me.gri_ListeSociete.SetRowBrushes(e)
        Select Case e.Column
            Case 1
                e.ImageIndex = CInt(Me.gri_ListeSociete.Item(e.Row, 0))
        End Select
        If (Me.gri_ListeSociete.Item(e.Row, 1) = True) And (e.RowState <> CalreVo.Controls.eDataGridRowState.Selected) Then e.ForeBrush = New System.Drawing.SolidBrush(System.Drawing.Color.Blue)
    End Sub

    Private Sub Societe_Charger_Liste()

        ' A new view is made on each call, then bound to the grid with an empty DataMember.
        dv_ListeSociete = New DataView
        dv_ListeSociete.Table = ds_ListeSociete.crmd_societe
        gri_ListeSociete.DataSource = dv_ListeSociete
        gri_ListeSociete.DataMember = ""

        ' --- Tri par défaut de la liste -----
        dv_ListeSociete.Sort = "lib_societe"

    End Sub

    ''' <summary>
    ''' The first pass narrows rows by the phonetic keys, the ranks are computed, and the second
    ''' pass adds the rank threshold to the same filter string.
    ''' </summary>
    Private Sub Societe_Filtrer_Liste()
        Dim ls_Filtre As String = ""

        Cursor.Current = Cursors.WaitCursor

        gri_ListeSociete.UnSelectAllRows()

        ' Recherche de la pertinence
        '---------------------------
        _oSoundex.InitSearchRank(_Lib_societe_ref)

        ' Filtre d'appel
        '---------------
        SqlTools.addLikeStartFilter(ls_Filtre, _oSoundex.Ref_Exactly, "lib_societe")
        ' The soundex column is matched anywhere in its text, both against the spelling key and
        ' against the soundex key.
        SqlTools.addLikeMidFilter(ls_Filtre, _oSoundex.Ref_Spelling, "soundex")
        SqlTools.addLikeMidFilter(ls_Filtre, _oSoundex.Ref_Soundex, "soundex")
        SqlTools.addAnd(ls_Filtre, " id_societe > 0")

        ' Pré-filtre sur les critères de gestion
        '---------------------------------------
        SqlTools.addAnd(ls_Filtre, " filtre_visible = true ")

        ' Le filtrage
        Try
            ' Makes LIKE comparisons in the filter ignore case.
            dv_ListeSociete.Table.CaseSensitive = False
            dv_ListeSociete.RowFilter = ls_Filtre
        Catch
            ' If the filter string is invalid, all visible rows are shown instead, and the error
            ' is reported.
            dv_ListeSociete.RowFilter = " filtre_visible = true "
            MsgBox("Internal error : Invalid Filter String")
        End Try

        Dim llo_LigneS As dsSociete1.crmd_societeRow

        ' Recherche d'un enregistrement déjà existant ?
        '----------------------------------------------
        _Identique_trouve = False
        ' Ranks are written only for rows that pass the first filter, because the rank filter
        ' below depends on them.
        For Each ldv_LigneS As DataRowView In dv_ListeSociete
            llo_LigneS = CType(ldv_LigneS.Row, dsSociete1.crmd_societeRow)
            llo_LigneS.rang = _oSoundex.CalcSearchRank(llo_LigneS.lib_societe)

            ' The exact-match check ignores case, so "ACME" matches "acme".
            If llo_LigneS.lib_societe.ToLower = _Lib_societe_ref.ToLower Then
                _Identique_trouve = True
            End If
        Next ldv_LigneS

        ' Pour ne garder que les lignes pertinentes : on enlève toutes les sociétés proches
        ' qui ne commencent pas par les mots utilisés et qui ne contiennent aucun son du
        ' libellé recherché.
        SqlTools.addAnd(ls_Filtre, " rang >= 3")

        Try
            dv_ListeSociete.RowFilter = ls_Filtre
        Catch
            dv_ListeSociete.RowFilter = " filtre_visible = true "
            MsgBox("Internal error : Invalid Filter String")
        End Try

        ' Reveals the rank column at the image width of 42 pixels.
        gri_ListeSociete.TableStyles.Item(0).GridColumnStyles.Item(0).Width = Me.ima_Rang.ImageSize.Width

        ' Tri de la liste
        dv_ListeSociete.Sort = "rang DESC, lib_societe"

        ' Affichage du résultat
        '----------------------
        If dv_ListeSociete.Count > 0 Then
            ' The first row is the best ranked under the sort above, and selecting it lets Ouvrir
            ' work without a click.
            gri_ListeSociete.Select(0)
        End If

        Cursor.Current = Cursors.Default

    End Sub

    Private Sub gri_ListeSociete_DoubleClick(ByVal sender As System.Object, ByVal e As CalreVo.Controls.VSCellPositionEventArgs) Handles gri_ListeSociete.DoubleClick
        ' A double-click does the same as the Ouvrir button.
        btn_Ouvrir_Click(gri_ListeSociete, New System.EventArgs)
    End Sub

    Private Sub gri_ListeSociete_LeftClick(ByVal sender As System.Object, ByVal e As CalreVo.Controls.VSCellPositionEventArgs) Handles gri_ListeSociete.LeftClick
        ' Shows the full text of the clicked cell as a tooltip, since narrow columns may cut it
        ' off.
        If Not IsDBNull(gri_ListeSociete.Item(e.Row, e.Column)) Then _
            _ToolTip.SetToolTip(gri_ListeSociete, CStr(gri_ListeSociete.Item(e.Row, e.Column)))
    End Sub
    
    Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
    
    Private Sub btn_Ouvrir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Ouvrir.Click
        ' CurrentRowIndex indexes dv_ListeSociete in its current sort order; -1 means no row is
        ' current, so nothing happens.
        If gri_ListeSociete.CurrentRowIndex <> -1 Then
            Dim lrow_Ligne As DataRow = dv_ListeSociete(gri_ListeSociete.CurrentRowIndex).Row

            _Id_societe_retour = CInt(lrow_Ligne("id_societe"))

            ' Ignore tells the caller to open the existing company instead of creating a new one.
            Me.DialogResult = System.Windows.Forms.DialogResult.Ignore
        End If

    End Sub

    Private Sub btn_Annuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Annuler.Click
        ' Abort tells the caller the creation is cancelled.
        Me.DialogResult = System.Windows.Forms.DialogResult.Abort
    End Sub

End Class
