' Manages the tasks, memos, competitors and partners tabs of the company detail form. Each list is
' loaded for the company held in Row_DetailSociete into a data set and exposed through a DataView
' bound to a grid. The view is then narrowed by a RowFilter and sorted, the first row is selected
' and the status bar is refreshed. Task creation, edit and deletion send request messages through
' Messenger.Default, while memo actions are handed to _WinMemo. The public
' *_Externe_Rafraichir_Liste methods let other windows trigger a reload. The filter methods work
' on the DataView that the Init or Charger methods assign, and the competitor and partner grid
' styles attach CellFormat handlers that the Deconnecter methods detach.
Imports ReflexClient.AppLayer
Imports ReflexClient.Common
Imports CalreVo.Wpf
Imports CalreVo.Controls
Imports CalreVo.Kernel
Imports ClosedXML
Imports ClosedXML.Excel
Partial Public Class frmDetailSociete
    Inherits System.Windows.Forms.Form


    '-----------------------------------------------------------------
    ' DECLARATION DES VARIABLES PRIVEES LIEES AUX GRILLES DE LA BOITE
    '-----------------------------------------------------------------

    'Les dataviews associés aux différentes listes

#Region "Liste des tâches"
    ''' <summary>
    ''' Binds an empty task grid when the dialog opens, so the grid already has the columns returned
    ''' by Fill_Liste before any company is shown; Tache_Charger_Liste repeats the same steps with
    ''' the real company id.
    ''' </summary>
    Public Sub Tache_Init_Liste()
        '------------------------------------------------------
        ' Chargement de la grille vide au lancement du dialogue
        '------------------------------------------------------

        '----------------------------------------------------------------------
        ' On Supprime temporairement la liaison entre le DGrid et la DataView, 
        '  pour diminuer le temps de traitement du chargement de la grille
        '---------------------------------------------------------------------
        gri_ListeTache.DataSource = Nothing

        ' New DataSet and DataView objects replace the previous ones, so no rows from an earlier
        ' load remain; the grid is unbound just above so it does not react while they are rebuilt.
        dv_ListeTache = New System.Data.DataView()
        ds_ListeTache = New DataSet()


        ' Filtre_DataBase is read by the Fill_Liste call that follows, so it must be set first; -1
        ' is the company id used for the empty starting grid, and the 'ta.' prefix belongs to the
        ' database query, unlike the DataView filters in Tache_Filtrer_Liste.
        _App_Tache.Filtre_DataBase = "ta.id_societe = -1"

        _App_Tache.Fill_Liste(ds_ListeTache, dt_ChampRef_Tache, eDemandeRequeteSQL.Standard)

        ' Fill_Liste must leave at least one table in the data set, otherwise Tables(0)
        ' throws.
        dv_ListeTache.Table = ds_ListeTache.Tables(0)

        '----------------------------------------------------------------------
        ' On remet en place la liaison entre le DGrid et la DataView
        '---------------------------------------------------------------------
        gri_ListeTache.DataSource = dv_ListeTache
        ' An empty DataMember makes the grid display the DataView itself rather than a named child
        ' list.
        gri_ListeTache.DataMember = ""
    End Sub

    ''' <summary>
    ''' Reloads the task list for the company in Row_DetailSociete; it applies no filter or sort, so
    ''' callers such as Tache_Externe_Rafraichir_Liste run Tache_Filtrer_Liste afterwards to reapply
    ''' the combo and checkbox choices to the new DataView.
    ''' </summary>
    Public Sub Tache_Charger_Liste()
        '------------------
        ' Chargement réel
        '------------------

        '----------------------------------------------------------------------
        ' On Supprime temporairement la liaison entre le DGrid et la DataView, 
        '  pour diminuer le temps de traitement du chargement de la grille
        '---------------------------------------------------------------------
        gri_ListeTache.DataSource = Nothing

        dv_ListeTache = New System.Data.DataView()
        ds_ListeTache = New DataSet

        ' For a company whose id_societe is 42 this gives 'ta.id_societe = 42'; Row_DetailSociete
        ' must be set, or this line throws.
        _App_Tache.Filtre_DataBase = String.Format("ta.id_societe = {0}", Row_DetailSociete.id_societe)

        _App_Tache.Fill_Liste(ds_ListeTache, dt_ChampRef_Tache, eDemandeRequeteSQL.Standard)

        ' The grid is rebound only after the table is attached to the view, so it picks up the
        ' loaded rows in one step.
        dv_ListeTache.Table = ds_ListeTache.Tables(0)


        '----------------------------------------------------------------------
        ' On remet en place la liaison entre le DGrid et la DataView
        '---------------------------------------------------------------------
        gri_ListeTache.DataSource = dv_ListeTache
        gri_ListeTache.DataMember = ""

    End Sub

    ''' <summary>
    ''' Rebuilds the DataView row filter from the owner and type combos and the status checkboxes,
    ''' sorts by planned date and selects the first visible row; it works only on rows already
    ''' loaded and reads nothing from the database.
    ''' </summary>
    Private Sub Tache_Filtrer_Liste()

        ' str_Filtre_Global collects the owner, type and 'mes' conditions; the two status strings
        ' are filled separately by SqlTools.addCheckedFilter from the five status checkboxes and
        ' appended to it at the end.
        Dim str_Filtre_Global As String = ""
        Dim str_Filtre_Statut_OR As String = ""
        Dim str_Filtre_Statut_AND As String = ""

        Dim int_IdProprio As Short
        Dim int_TypeTache As Integer

        Cursor.Current = Cursors.WaitCursor
        ' Selection is cleared before the filter changes because selected positions are view
        ' indexes; Tache_Supprimer reads them back through dv_ListeTache, so a selection kept
        ' across a new filter would point at different rows.
        gri_ListeTache.UnSelectAllRows()

        ' Filtre sur le propriétaire de la tache
        int_IdProprio = CType(cbo_TacheProprietaire.SelectedValueMember, Short)
        ' A combo value of -1 or below means no owner filter; any other id narrows the list.
        If int_IdProprio > -1 Then
            ' With owner 3 selected this adds 'id_user_agenda = 3'; the DataView filter uses the
            ' table's own column names, without the 'ta.' prefix of the database filter.
            SqlTools.addAnd(str_Filtre_Global, String.Format("id_user_agenda = {0}", int_IdProprio))
        End If

        'Filtre sur le type de tache
        int_TypeTache = CType(cbo_TacheTypeTache.SelectedValueMember, Short)
        ' Same rule as the owner: values above -1 filter on id_type_tache. The combo value is
        ' converted to Short and then widened to Integer.
        If int_TypeTache > -1 Then
            SqlTools.addAnd(str_Filtre_Global, String.Format("id_type_tache = {0}", int_TypeTache))
        End If

        'filtre sur les taches dont je suis le responsable
        If chk_FiltreTache_Mes.Checked = True Then
            ' Relies on a filtre_mes column in the loaded task table holding 1 for the tasks this
            ' checkbox keeps.
            SqlTools.addAnd(str_Filtre_Global, "filtre_mes = 1")
        End If

        'Filtre sur le statut de la tache
        SqlTools.addCheckedFilter(str_Filtre_Statut_AND, str_Filtre_Statut_OR, Me.chk_FiltreTache_NonCommence.Checked, "id_statut_tache", eStatutTache.NonRealisee)
        SqlTools.addCheckedFilter(str_Filtre_Statut_AND, str_Filtre_Statut_OR, Me.chk_FiltreTache_EnCours.Checked, "id_statut_tache", eStatutTache.EnCours)
        SqlTools.addCheckedFilter(str_Filtre_Statut_AND, str_Filtre_Statut_OR, Me.chk_FiltreTache_Attente.Checked, "id_statut_tache", eStatutTache.EnAttente)
        SqlTools.addCheckedFilter(str_Filtre_Statut_AND, str_Filtre_Statut_OR, Me.chk_FiltreTache_Termine.Checked, "id_statut_tache", eStatutTache.Terminee)
        SqlTools.addCheckedFilter(str_Filtre_Statut_AND, str_Filtre_Statut_OR, Me.chk_FiltreTache_Abandonne.Checked, "id_statut_tache", eStatutTache.Annulee)

        ' Ajout des filtres eventuels
        SqlTools.addAnd(str_Filtre_Global, str_Filtre_Statut_AND)
        ' Both status strings go through addAnd, so the status conditions are combined with the
        ' owner, type and 'mes' conditions gathered above.
        SqlTools.addAnd(str_Filtre_Global, str_Filtre_Statut_OR)

        Try
            ' String comparisons in the filter ignore case; the setting belongs to the DataTable,
            ' so it affects every view on that table.
            dv_ListeTache.Table.CaseSensitive = False
            ' Setting RowFilter evaluates the expression at once; a syntax error or an unknown
            ' column throws here and is handled below.
            dv_ListeTache.RowFilter = str_Filtre_Global
        Catch ex As Exception
            ' On a bad filter the view falls back to showing every loaded row, and the error text
            ' is shown to the user instead of propagating.
            dv_ListeTache.RowFilter = ""
            _WinBox.AffMsg_Erreur("Internal error in filtering Tache : " & ex.Message)
        End Try

        ' Sorted ascending by planned date after filtering, so index 0 selected below is the
        ' earliest matching task.
        dv_ListeTache.Sort = "date_planif"

        '----Rafraichir la barre de statut---
        Formulaire_Rafraichir_Bar_Statut()


        '----- Sélection de la premiere ligne-----------------------------
        If dv_ListeTache.Count > 0 Then
            ' Selecting row 0 gives Tache_Modifier and Tache_Supprimer a current row; with an
            ' empty view the selection stays cleared.
            gri_ListeTache.Select(0)
        End If

        Cursor.Current = Cursors.Default

    End Sub


    ''' <summary>
    ''' Public entry point to reload tasks from outside this form; it does nothing when no company
    ''' is loaded or the form is hidden.
    ''' </summary>
    Public Sub Tache_Externe_Rafraichir_Liste()
        '------------------------------------ 
        ' Chargement réel depuis la fenetre externe
        '------------------------------------ 
        If (Row_DetailSociete Is Nothing) Or (Not Me.Visible) Then
            '---------------------------
            ' Rien de visible à afficher
            '---------------------------
        Else
            ' Only the Recherche and Selection_OneElt modes reload; any other input mode leaves
            ' the current list untouched.
            If _ModeSaisie = eModeSaisie.Recherche OrElse _ModeSaisie = eModeSaisie.Selection_OneElt Then
                '------------------------------------------------------
                ' La société est modifiable : on RAZ les valeurs par defaut
                '------------------------------------------------------
                Tache_Charger_Liste()
                ' Filtering has to follow the reload because Tache_Charger_Liste creates a new
                ' DataView with no RowFilter or Sort.
                Tache_Filtrer_Liste()

                '----Rafraichir la barre de statut---
                Formulaire_Rafraichir_Bar_Statut()

            End If
        End If
    End Sub


    ''' <summary>
    ''' Does not create the task itself: it sends an Agenda creation request with id -1 for a new
    ''' item, pre-filled with this company, on the CommandAdministration context.
    ''' </summary>
    Private Sub Tache_Nouveau()
        '------------------------------------
        ' creation d'une nouvelle tache
        '------------------------------------

        'Envoi d'un message pour afficher la boite de dialogue
        '-----------------------------------------------------
        Dim MsgInfo As New AgendaRequestEventArgs(eActionRequest.Creer, eSchemaTable.Agenda, -1)
        ' The company id, name and city come from Row_DetailSociete, which must be loaded before
        ' this runs.
        MsgInfo.Init_societe = New claElementSociete(Row_DetailSociete.id_societe, Row_DetailSociete.lib_societe)
        MsgInfo.Init_societe.Ville = Row_DetailSociete.ville

        MsgInfo.Parent_Window = Me
        ' Parent_Window is set to this form so the request carries the window it came from.
        Messenger.[Default].Send(MsgInfo, eMessengerContext.CommandAdministration)

    End Sub

    ''' <summary>
    ''' Sends an edit request for the task under the grid's current row, identified by its id_Tache
    ''' and titre; with no current row it does nothing.
    ''' </summary>
    Private Sub Tache_Modifier()
        Dim data_row As DataRow
        Dim info As ActionRequestEventArgs

        If gri_ListeTache.CurrentRowIndex <> -1 Then

            ' CurrentRowIndex is a position in the DataView, so indexing dv_ListeTache by it
            ' returns the row shown at that position under the current filter and sort, not the
            ' n-th row of the table.
            data_row = dv_ListeTache(gri_ListeTache.CurrentRowIndex).Row
            ' CInt and CStr throw if id_Tache or titre is DBNull.
            info = New ActionRequestEventArgs(eActionRequest.Modifier, CInt(data_row("id_Tache")), CStr(data_row("titre")))
            info.Id_SchemaTable = eSchemaTable.Agenda
            info.Parent_Window = Me
            Messenger.[Default].Send(info, eMessengerContext.CommandAdministration)
        End If

    End Sub

    ''' <summary>
    ''' Gathers every selected task into one delete request and sends it; no row is removed here,
    ''' and the list changes only when it is reloaded.
    ''' </summary>
    Private Sub Tache_Supprimer()
        '------------------------------------
        '  Suppression de(s) ligne(s)
        '------------------------------------

        If gri_ListeTache.CurrentRowIndex <> -1 Then

            '------------------------------------------------------
            ' Boucle de traitement des lignes selectionnées
            '------------------------------------------------------
            Dim data_row As DataRow
            Dim argReq As ActionRequestEventArgs
            Dim int_id_RowSelect As Integer
            ' A single request object holds all items, so several selected tasks travel as one
            ' delete request.
            argReq = New ActionRequestEventArgs(eActionRequest.Supprimer)

            ' Walks the selection from the first selected index through GetSelection_NextRowIndex
            ' until it returns -1; with rows 0, 2 and 5 selected, three id and title pairs are
            ' added in that order.
            int_id_RowSelect = gri_ListeTache.GetSelection_FirstRowIndex()
            While int_id_RowSelect > -1
                data_row = dv_ListeTache(int_id_RowSelect).Row
                argReq.ItemList.Add(CInt(data_row("id_Tache")), CStr(data_row("titre")))

                int_id_RowSelect = gri_ListeTache.GetSelection_NextRowIndex(int_id_RowSelect)
            End While

            '-------------------------------------
            '  Envoi de la demande de suppression
            '-------------------------------------
            argReq.Id_SchemaTable = eSchemaTable.Agenda
            ' Deletion goes to the CommandSuppression context rather than the
            ' CommandAdministration context used for create and edit, and no Parent_Window is set
            ' on this request.
            Messenger.Default.Send(argReq, eMessengerContext.CommandSuppression)
            '-------------------------------------
            '  PAS DE NOTION DE DETAIL  
            '-------------------------------------

            '------------------------------------------------------------------
            ' la fenetre reste au premier plan:
            '------------------------------------------------------------------
            BringToFront()

        End If

    End Sub


    ''' <summary>
    ''' Handles both combos with the same filter rebuild; changes raised before _FormulaireCharge is
    ''' True are ignored.
    ''' </summary>
    Private Sub cbo_FiltreTache_SelectedIndexChanged(ByVal sender As Object, e As EventArgs) Handles cbo_TacheProprietaire.SelectedIndexChanged, cbo_TacheTypeTache.SelectedIndexChanged

        'Si toutes les combos sont init__> enclencher le filtrage
        If _FormulaireCharge = True Then
            Tache_Filtrer_Liste()
        End If

    End Sub

    ''' <summary>
    ''' Checkbox Click is not gated by _FormulaireCharge: Click comes from user clicks, not from
    ''' setting Checked in code, so initialising the boxes does not trigger filtering.
    ''' </summary>
    Private Sub chk_FiltreTache_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles chk_FiltreTache_Termine.Click, chk_FiltreTache_Attente.Click, _
        chk_FiltreTache_EnCours.Click, chk_FiltreTache_NonCommence.Click, chk_FiltreTache_Abandonne.Click, chk_FiltreTache_Mes.Click

        Tache_Filtrer_Liste()

    End Sub

#End Region

#Region "Liste des memos"

    ''' <summary>
    ''' Each memo handler in this region forwards to _WinMemo; they only map grid, text box, toolbar
    ''' and menu events onto its methods.
    ''' </summary>
    Private Sub gri_ListeMemo_DoubleClick(ByVal sender As Object, _
                   ByVal e As CalreVo.Controls.VSCellPositionEventArgs) _
            Handles gri_ListeMemo.DoubleClick
        '-------------------------------------------------
        ' Déclenchement du double-click sur la ligne
        '-------------------------------------------------
        _WinMemo.Memo_Modifier()
    End Sub

    ''' <summary>
    ''' The menu item's Enabled state decides whether a double click on the empty grid area may
    ''' create a memo.
    ''' </summary>
    Private Sub gri_Listememo_BackgroundDoubleClick() Handles gri_ListeMemo.BackgroundDoubleClick

        '---------------------------------------------------------------------------------
        'Traitement du double clic sur l'arrière plan de la grille comme creation de memo
        '---------------------------------------------------------------------------------
        If mnu_NouveauMemo.Enabled Then
            _WinMemo.Memo_Nouveau()
        End If


    End Sub

    Private Sub gri_ListeMemo_KeyDown(ByVal sender As Object, _
                                ByVal e As System.Windows.Forms.KeyEventArgs) _
                                Handles gri_ListeMemo.KeyDown
        '-------------------------------------------------
        ' Déclenchement de la touche Delete
        '-------------------------------------------------
        If e.KeyCode = Keys.Delete Then
            ' Delete key removal follows the same rule and only acts when the delete menu item is
            ' enabled.
            If mnu_SupprimerMemo.Enabled Then
                _WinMemo.Memo_Supprimer()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Both the category and the creator combos trigger the memo filter, but only once
    ''' _FormulaireCharge is True.
    ''' </summary>
    Private Sub cbo_CategorieMemo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbo_CategorieMemo.SelectedIndexChanged, cbo_UserCreationMemo.SelectedIndexChanged
        '-----------------------------------------------------------------------------
        'Mise à jour de la selection de la categorie (choisie dans le combo)
        '-----------------------------------------------------------------------------

        If _FormulaireCharge Then
            ' Si toutes les combos sont init__> enclencher le filtrage
            _WinMemo.Filtrer_Liste()
        End If

    End Sub

    Protected Sub Txt_VisuMemo_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txt_VisuMemo.MouseDown
        '-----------------------------------------------------------------------------
        'Gestion du double clic dans la visu du memo (identique à la modif du memo)
        '-----------------------------------------------------------------------------

        If e.Button = System.Windows.Forms.MouseButtons.Left And e.Clicks = 2 Then
            ' A left press with Clicks equal to 2 is treated as a double click in the memo preview
            ' and opens the memo for editing.
            _WinMemo.Memo_Modifier()
        End If

    End Sub

    Private Sub btn_ts_Memo_Nouveau_Click(sender As Object, e As EventArgs) Handles btn_ts_Memo_Nouveau.Click
        _WinMemo.Memo_Nouveau()
    End Sub

    Private Sub btn_ts_Memo_Modifier_Click(sender As Object, e As EventArgs) Handles btn_ts_Memo_Modifier.Click
        _WinMemo.Memo_Modifier()
    End Sub

    Private Sub btn_ts_Memo_Supprimer_Click(sender As Object, e As EventArgs) Handles btn_ts_Memo_Supprimer.Click
        _WinMemo.Memo_Supprimer()
    End Sub


    Private Sub mnu_NouveauMemo_Click(sender As Object, e As EventArgs) Handles mnu_NouveauMemo.Click, pop_ts_nouveauMemo.Click
        '----------------------------------------
        '  Création d'un nouveau memo
        '----------------------------------------
        _WinMemo.Memo_Nouveau()

    End Sub

    Private Sub mnu_ModifierMemo_Click(sender As Object, e As EventArgs) Handles mnu_ModifierMemo.Click, pop_ts_ModifierMemo.Click
        _WinMemo.Memo_Modifier()
    End Sub

    Private Sub mnu_SupprimerMemo_Click(sender As Object, e As EventArgs) Handles mnu_SupprimerMemo.Click, pop_ts_SupprimerMemo.Click
        _WinMemo.Memo_Supprimer()
    End Sub

    ''' <summary>
    ''' Public memo reload with the same guards as Tache_Externe_Rafraichir_Liste: nothing happens
    ''' without a loaded company, while the form is hidden, or outside the Recherche and
    ''' Selection_OneElt modes.
    ''' </summary>
    Public Sub Memo_Externe_Rafraichir_Liste()

        '------------------------------------ 
        ' Chargement réel depuis la fenetre externe
        '------------------------------------ 
        If (Row_DetailSociete Is Nothing) Or (Not Me.Visible) Then
            '---------------------------
            ' Rien de visible à afficher
            '---------------------------
        Else
            If _ModeSaisie = eModeSaisie.Recherche OrElse _ModeSaisie = eModeSaisie.Selection_OneElt Then
                '------------------------------------------------------
                ' La société est modifiable : on RAZ les valeurs par defaut
                '------------------------------------------------------
                _WinMemo.Charger_Liste(Row_DetailSociete.id_societe)
                _WinMemo.Filtrer_Liste()
                '----Rafraichir la barre de statut---
                Formulaire_Rafraichir_Bar_Statut()
            End If
        End If

    End Sub

#End Region

#Region "Gestion des concurrents"

    '************************************************************************
    '* Onglet Concurrent
    '************************************************************************
    Private Sub gri_ListeConc_DoubleClick(ByVal sender As Object, _
                                         ByVal e As CalreVo.Controls.VSCellPositionEventArgs) _
                Handles gri_ListeConc.DoubleClick
        '-------------------------------------------------
        ' Déclenchement du double-click sur la ligne
        '-------------------------------------------------
        Opport_conc_Modifier()

    End Sub

    ''' <summary>
    ''' Shows the clicked cell's text as the grid tooltip.
    ''' </summary>
    Private Sub gri_ListeConc_LeftClick(ByVal sender As Object, _
                                        ByVal e As CalreVo.Controls.VSCellPositionEventArgs) _
           Handles gri_ListeConc.LeftClick
        '-----------------------------------------
        'Add tooltips when clicking on grid cell
        '-----------------------------------------

        If Not IsDBNull(gri_ListeConc.Item(e.Row, e.Column)) Then
            ' DBNull cells are skipped above because CStr on DBNull throws.
            _ToolTip.SetToolTip(gri_ListeConc, CStr(gri_ListeConc.Item(e.Row, e.Column)))
        End If


    End Sub

    ''' <summary>
    ''' Builds the table style for the competitor grid: nine custom text columns, each wired to
    ''' Opport_conc_Formatter_Cellules, with headers taken from _oLocal.GetText.
    ''' </summary>
    Private Sub Opport_conc_Init_Grille()

        Dim tsOpportConc As New System.Windows.Forms.DataGridTableStyle()
        ' Declared with upper bound 9 and index 0 never filled, so column n of the style is
        ' Col_ListeConc(n) and was built with the number n.
        Dim Col_ListeConc(9) As CalreVo.Controls.VSDataGridTextBoxColumn

        For i_index_col As Integer = 1 To 9
            Col_ListeConc(i_index_col) = New CalreVo.Controls.VSDataGridTextBoxColumn(i_index_col)
            ' These handlers stay attached until Opport_conc_Deconnecter_Evenements removes them,
            ' so the style and its handlers are set up once for the grid.
            AddHandler Col_ListeConc(i_index_col).CellFormat, AddressOf Opport_conc_Formatter_Cellules
        Next
        '-------------------------------------------------------
        'Affectation des libellés dans la langue correspondante
        '-------------------------------------------------------

        lbl_ts_Concurrent_Titre.Text = _oLocal.GetText(Asy.IdRes, "_#0144", "Liste de nos concurrents pour cette société")

        '------------------------------------------------------------
        ' Construction des colonnes affichées dans la liste des concurrents
        '------------------------------------------------------------

        gri_ListeConc.TableStyles.Add(tsOpportConc)
        With tsOpportConc
            .GridColumnStyles.AddRange( _
                New System.Windows.Forms.DataGridColumnStyle() _
                    {Col_ListeConc(1), Col_ListeConc(2), Col_ListeConc(3), _
                     Col_ListeConc(4), Col_ListeConc(5), Col_ListeConc(6), _
                     Col_ListeConc(7), Col_ListeConc(8), Col_ListeConc(9)})
            .GridLineStyle = System.Windows.Forms.DataGridLineStyle.None
            .HeaderForeColor = SystemColors.ControlText

            ' The grid applies this style only when its MappingName matches the table name of the
            ' bound DataView, here the crmd_societe table of ds_ListeConc.
            .MappingName = "crmd_societe"
            .ReadOnly = True
            .RowHeadersVisible = False
            .AllowSorting = True
            With Col_ListeConc(1)
                .HeaderText = ""
                .MappingName = "favori"
                ' Width 0 hides favori on screen but keeps it as grid column 0, which the
                ' formatter reads to colour favourite rows.
                .Width = 0
            End With
            With Col_ListeConc(2)
                .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0015", "Dénomination sociale")
                .MappingName = "lib_societe"
                .Width = 170
            End With
            With Col_ListeConc(3)
                .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0016", "Groupe")
                .MappingName = "lib_groupe"
                .Width = 70
            End With
            With Col_ListeConc(4)
                .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0018", "Potentiel")
                .MappingName = "id_potentiel"
                ' The Potentiel column is exactly one ima_Potentiel image wide, and the formatter
                ' picks the image for each cell.
                .Width = ima_Potentiel.ImageSize.Width
                .ImageList = ima_Potentiel
            End With
            With Col_ListeConc(5)
                .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0019", "Dernier état")
                .MappingName = "lib_dern_etat"
                .Width = 85
            End With
            With Col_ListeConc(6)
                .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0020", "Activité")
                .MappingName = "lib_sect_activite"
                .Width = 85
            End With
            With Col_ListeConc(7)
                .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0021", "Secteur")
                .MappingName = "lib_sect_geo"
                .Width = 65
            End With
            With Col_ListeConc(8)
                .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0022", "Ville")
                .MappingName = "ville"
                .Width = 75
            End With
            With Col_ListeConc(9)
                .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0023", "C.Postal")
                .MappingName = "code_postal"
                .Width = 50
            End With
        End With


    End Sub

    ''' <summary>
    ''' Detaches the CellFormat handler from each custom column of the first table style; exceptions
    ''' are swallowed, and with no table style it does nothing.
    ''' </summary>
    Private Sub Opport_conc_Deconnecter_Evenements()

        Try
            If gri_ListeConc.TableStyles.Count > 0 Then
                For Each Col_ListeConc As DataGridColumnStyle In gri_ListeConc.TableStyles(0).GridColumnStyles
                    If TypeOf Col_ListeConc Is CalreVo.Controls.VSDataGridTextBoxColumn Then
                        RemoveHandler DirectCast(Col_ListeConc, CalreVo.Controls.VSDataGridTextBoxColumn).CellFormat, AddressOf Opport_conc_Formatter_Cellules
                    End If
                Next
            End If
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Per-cell formatting for the competitor grid. e.Column follows the numbers given to the
    ''' columns in Opport_conc_Init_Grille (1 to 9), while gri_ListeConc.Item uses zero-based grid
    ''' columns, so column 4 (Potentiel) reads Item(row, 3) and favori is Item(row, 0).
    ''' </summary>
    Private Sub Opport_conc_Formatter_Cellules(ByVal sender As Object,
                                  ByVal e As CalreVo.Controls.VSFormatCellEventArgs)

        ' Row brushes are set first so the favourite colour below replaces only the foreground.
        gri_ListeConc.SetRowBrushes(e)

        Select Case e.Column

            Case 4 'Potentiel
                ' The potential value is used directly as the image index: a potential of 2
                ' displays image 2 of ima_Potentiel. CInt throws if the value is DBNull.
                e.ImageIndex = CInt(gri_ListeConc.Item(e.Row, 3))

        End Select
        ' Favourite rows get blue text unless selected, so a selected row keeps the brush set by
        ' SetRowBrushes.
        If gri_ListeConc.Item(e.Row, 0) = True AndAlso e.RowState <> eDataGridRowState.Selected Then
            e.ForeBrush = New SolidBrush(Color.Blue)
        End If


    End Sub

    ''' <summary>
    ''' Clears the typed data set and binds an empty view, so the competitor grid shows no rows
    ''' until Opport_conc_Charger_Liste runs.
    ''' </summary>
    Public Sub Opport_conc_Init_Liste()
        '------------------------------------------------------
        ' Chargement de la grille vide au lancement du dialogue
        '------------------------------------------------------

        ds_ListeConc.Clear()

        dv_ListeConc = New System.Data.DataView()

        ' The view wraps the typed crmd_societe table, whose name matches the grid style's
        ' MappingName.
        dv_ListeConc.Table = ds_ListeConc.crmd_societe

        gri_ListeConc.DataSource = dv_ListeConc
        gri_ListeConc.DataMember = ""

        ' Filtering at once sets the filter and sort on the empty view and refreshes the status
        ' bar.
        Opport_conc_Filtrer_Liste()

    End Sub
    ''' <summary>
    ''' Fills ds_ListeConc with the competitors of the company in Row_DetailSociete, then binds a
    ''' new DataView and filters it.
    ''' </summary>
    Public Sub Opport_conc_Charger_Liste()

        '------------------
        ' Chargement réel
        '------------------

        ' Remplissage de la grille des concurrents
        _App_Societe.Fill_Liste_Concurrents(ds_ListeConc, Row_DetailSociete.id_societe)


        '----------------------------------------------------------------------
        ' On recrée une nouvelle DataView, puis on la relie à la source de données
        '----------------------------------------------------------------------
        dv_ListeConc = New System.Data.DataView()

        ' A new view starts without RowFilter or Sort; Opport_conc_Filtrer_Liste below sets them
        ' again.
        dv_ListeConc.Table = ds_ListeConc.crmd_societe

        gri_ListeConc.DataSource = dv_ListeConc
        gri_ListeConc.DataMember = ""

        Opport_conc_Filtrer_Liste()


    End Sub

    ''' <summary>
    ''' Keeps only rows whose filtre_visible column is true, sorts by company name and selects the
    ''' first row.
    ''' </summary>
    Private Sub Opport_conc_Filtrer_Liste()


        dv_ListeConc.RowFilter = "filtre_visible = true"

        '------------------------------------
        ' Tri de la liste suivant le champ lib_societe
        '------------------------------------
        dv_ListeConc.Sort = "lib_societe"

        '------------------------------
        ' Selection de la 1ere ligne
        '------------------------------

        If dv_ListeConc.Count > 0 Then
            ' With no visible row nothing is selected, and the status bar is still refreshed.
            gri_ListeConc.Select(0)
        End If
        '----Rafraichir la barre de statut---
        Formulaire_Rafraichir_Bar_Statut()

    End Sub


    ''' <summary>
    ''' p_Id_Societe names the company that changed, and -1 reloads whichever company is shown: with
    ''' company 42 displayed, a call for 42 or -1 reloads, a call for 17 does nothing. Unlike the
    ''' task and memo refresh, form visibility is not checked.
    ''' </summary>
    Public Sub Opport_Conc_Externe_Rafraichir_Liste(ByVal p_Id_Societe As Integer)
        '------------------------------------ 
        ' Chargement réel depuis la fenetre externe
        '------------------------------------ 
        If (Row_DetailSociete Is Nothing) Then
            '---------------------------
            ' Rien de visible à afficher
            '---------------------------
        Else
            If _ModeSaisie = eModeSaisie.Recherche OrElse _ModeSaisie = eModeSaisie.Selection_OneElt Then
                '------------------------------------------------------
                ' La société est modifiable : on RAZ les valeurs par defaut
                '------------------------------------------------------
                If p_Id_Societe = Row_DetailSociete.id_societe OrElse p_Id_Societe = -1 Then
                    Opport_conc_Charger_Liste()
                    Opport_conc_Filtrer_Liste()
                End If

            End If
        End If
    End Sub


    ''' <summary>
    ''' Edits the company under the competitor grid's current row through the shared
    ''' Societe_Modifier_Depuis_grille.
    ''' </summary>
    Private Sub Opport_conc_Modifier()

        Societe_Modifier_Depuis_grille(gri_ListeConc)

    End Sub


    Private Sub btn_ts_concurrent_Modifier_Click(sender As Object, e As EventArgs) Handles btn_ts_Concurrent_Modifier.Click
        Opport_conc_Modifier()
    End Sub

#End Region

#Region "Gestion des partenaires"
    '************************************************************************
    '* Onglet Partenaires
    '************************************************************************

    Private Sub gri_listepart_DoubleClick(ByVal sender As Object, _
                                         ByVal e As CalreVo.Controls.VSCellPositionEventArgs) _
                Handles gri_ListePart.DoubleClick

        '-------------------------------------------------
        ' Déclenchement du double-click sur la ligne
        '-------------------------------------------------
        Opport_part_Modifier()

    End Sub


    ''' <summary>
    ''' Same tooltip rule as the competitor grid: the cell text becomes the tooltip and DBNull cells
    ''' are skipped.
    ''' </summary>
    Private Sub gri_listepart_LeftClick(ByVal sender As Object, _
                                        ByVal e As CalreVo.Controls.VSCellPositionEventArgs) _
           Handles gri_ListePart.LeftClick
        '------------------------
        'Add tooltips on cells
        '------------------------
        If Not IsDBNull(gri_ListePart.Item(e.Row, e.Column)) Then
            _ToolTip.SetToolTip(gri_ListePart, CStr(gri_ListePart.Item(e.Row, e.Column)))
        End If

    End Sub

    ''' <summary>
    ''' Partner counterpart of Opport_conc_Init_Grille, with the same nine columns, widths and
    ''' formatter wiring, applied to gri_ListePart.
    ''' </summary>
    Private Sub Opport_part_Init_Grille()

        Dim tsOpportPart As New System.Windows.Forms.DataGridTableStyle()
        Dim Col_ListePart(9) As CalreVo.Controls.VSDataGridTextBoxColumn

        For i_index_col As Integer = 1 To 9
            Col_ListePart(i_index_col) = New CalreVo.Controls.VSDataGridTextBoxColumn(i_index_col)
            AddHandler Col_ListePart(i_index_col).CellFormat, AddressOf Opport_part_Formatter_Cellules
        Next
        '-------------------------------------------------------
        'Affectation des libellés dans la langue correspondante
        '-------------------------------------------------------

        lbl_ts_Partenaire_Titre.Text = _oLocal.GetText(Asy.IdRes, "_#0145", "Liste de nos partenaires pour cette société")

        '------------------------------------------------------------
        ' Construction des colonnes affichées dans la liste des partenaires
        '------------------------------------------------------------

        gri_ListePart.TableStyles.Add(tsOpportPart)
        With tsOpportPart
            .GridColumnStyles.AddRange( _
                New System.Windows.Forms.DataGridColumnStyle() _
                    {Col_ListePart(1), Col_ListePart(2), Col_ListePart(3), _
                     Col_ListePart(4), Col_ListePart(5), Col_ListePart(6), _
                     Col_ListePart(7), Col_ListePart(8), Col_ListePart(9)})
            .GridLineStyle = System.Windows.Forms.DataGridLineStyle.None
            .HeaderForeColor = SystemColors.ControlText

            ' Must match the table name of ds_ListePart.crmd_societe, the table bound in
            ' Opport_part_Init_Liste and Opport_part_Charger_Liste.
            .MappingName = "crmd_societe"
            .ReadOnly = True
            .RowHeadersVisible = False
            .AllowSorting = True

            ' favori stays as hidden grid column 0 so Opport_part_Formatter_Cellules can read it.
            With Col_ListePart(1)
                .HeaderText = ""
                .MappingName = "favori"
                .Width = 0
            End With

            With Col_ListePart(2)
                .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0015", "Dénomination sociale")
                .MappingName = "lib_societe"
                .Width = 170
            End With
            With Col_ListePart(3)
                .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0016", "Groupe")
                .MappingName = "lib_groupe"
                .Width = 70
            End With
            With Col_ListePart(4)
                .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0018", "Potentiel")
                .MappingName = "id_potentiel"
                .Width = ima_Potentiel.ImageSize.Width
                .ImageList = ima_Potentiel
            End With
            With Col_ListePart(5)
                .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0019", "Dernier état")
                .MappingName = "lib_dern_etat"
                .Width = 85
            End With
            With Col_ListePart(6)
                .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0020", "Activité")
                .MappingName = "lib_sect_activite"
                .Width = 85
            End With
            With Col_ListePart(7)
                .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0021", "Secteur")
                .MappingName = "lib_sect_geo"
                .Width = 65
            End With
            With Col_ListePart(8)
                .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0022", "Ville")
                .MappingName = "ville"
                .Width = 75
            End With
            With Col_ListePart(9)
                .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0023", "C.Postal")
                .MappingName = "code_postal"
                .Width = 50
            End With
        End With

    End Sub

    ''' <summary>
    ''' Removes the partner formatter from each custom column of the first table style; exceptions
    ''' are ignored as in the competitor version.
    ''' </summary>
    Private Sub Opport_part_Deconnecter_Evenements()

        Try
            If gri_ListePart.TableStyles.Count > 0 Then
                For Each Col_ListePart As DataGridColumnStyle In gri_ListePart.TableStyles(0).GridColumnStyles
                    If TypeOf Col_ListePart Is CalreVo.Controls.VSDataGridTextBoxColumn Then
                        RemoveHandler DirectCast(Col_ListePart, CalreVo.Controls.VSDataGridTextBoxColumn).CellFormat, AddressOf Opport_part_Formatter_Cellules
                    End If
                Next
            End If
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Same rules as Opport_conc_Formatter_Cellules: numbered column 4 takes its image index from
    ''' zero-based Item(row, 3), and rows whose favori is True get blue text unless selected.
    ''' </summary>
    Private Sub Opport_part_Formatter_Cellules(ByVal sender As Object,
                                  ByVal e As CalreVo.Controls.VSFormatCellEventArgs)

        gri_ListePart.SetRowBrushes(e)

        Select Case e.Column
            Case 4
                e.ImageIndex = CInt(gri_ListePart.Item(e.Row, 3))
        End Select


        If gri_ListePart.Item(e.Row, 0) = True AndAlso e.RowState <> eDataGridRowState.Selected Then
            e.ForeBrush = New SolidBrush(Color.Blue)
        End If

    End Sub


    ''' <summary>
    ''' Empties the partner data set and binds a view over it, leaving the grid without rows until
    ''' Opport_part_Charger_Liste runs.
    ''' </summary>
    Public Sub Opport_part_Init_Liste()
        '------------------------------------------------------
        ' Chargement de la grille vide au lancement du dialogue
        '------------------------------------------------------

        ds_ListePart.Clear()

        dv_ListePart = New System.Data.DataView()

        dv_ListePart.Table = ds_ListePart.crmd_societe

        gri_ListePart.DataSource = dv_ListePart
        gri_ListePart.DataMember = ""

        Opport_part_Filtrer_Liste()

    End Sub
    ''' <summary>
    ''' Loads the partners of the company in Row_DetailSociete into ds_ListePart, then rebinds and
    ''' refilters the grid.
    ''' </summary>
    Public Sub Opport_part_Charger_Liste()

        '------------------
        ' Chargement réel
        '------------------

        ' Remplissage de la grille des partenaires
        _App_Societe.Fill_Liste_Partenaires(ds_ListePart, Row_DetailSociete.id_societe)


        '----------------------------------------------------------------------
        ' On recrée une nouvelle DataView, puis on la relie à la source de données
        '----------------------------------------------------------------------
        dv_ListePart = New System.Data.DataView()

        ' The new view starts without filter or sort; Opport_part_Filtrer_Liste below restores
        ' them.
        dv_ListePart.Table = ds_ListePart.crmd_societe

        gri_ListePart.DataSource = dv_ListePart
        gri_ListePart.DataMember = ""

        Opport_part_Filtrer_Liste()


    End Sub

    ''' <summary>
    ''' Shows only rows with filtre_visible true, sorted by lib_societe, selects row 0 when any
    ''' remain and refreshes the status bar.
    ''' </summary>
    Private Sub Opport_part_Filtrer_Liste()


        dv_ListePart.RowFilter = "filtre_visible = true"

        dv_ListePart.Sort = "lib_societe"

        If dv_ListePart.Count > 0 Then
            gri_ListePart.Select(0)
        End If
        '----Rafraichir la barre de statut---
        Formulaire_Rafraichir_Bar_Statut()

    End Sub

    ''' <summary>
    ''' Same rule as the competitor refresh: reload when p_Id_Societe is the company shown or -1,
    ''' and only in the Recherche and Selection_OneElt modes.
    ''' </summary>
    Public Sub Opport_Part_Externe_Rafraichir_Liste(ByVal p_Id_Societe As Integer)
        '------------------------------------ 
        ' Chargement réel depuis la fenetre externe
        '------------------------------------ 
        If (Row_DetailSociete Is Nothing) Then
            '---------------------------
            ' Rien de visible à afficher
            '---------------------------
        Else
            If _ModeSaisie = eModeSaisie.Recherche OrElse _ModeSaisie = eModeSaisie.Selection_OneElt Then
                '------------------------------------------------------
                ' La société est modifiable : on RAZ les valeurs par defaut
                '------------------------------------------------------
                If p_Id_Societe = Row_DetailSociete.id_societe OrElse p_Id_Societe = -1 Then
                    Opport_part_Charger_Liste()
                    Opport_part_Filtrer_Liste()
                End If

            End If
        End If
    End Sub


    ''' <summary>
    ''' Opens the company under the partner grid's current row through
    ''' Societe_Modifier_Depuis_grille.
    ''' </summary>
    Private Sub Opport_part_Modifier()

        Societe_Modifier_Depuis_grille(gri_ListePart)

    End Sub

    Private Sub btn_ts_partenaire_Modifier_Click(sender As Object, e As EventArgs) Handles btn_ts_Partenaire_Modifier.Click
        Opport_part_Modifier()
    End Sub

#End Region

End Class
