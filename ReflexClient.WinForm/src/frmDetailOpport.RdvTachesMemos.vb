' Drives the appointment, task and memo lists shown for the opportunity held in row_DetailOpport.
' For appointments and tasks, the Init_Document methods build a private copy of the configured
' field list, the Init_Liste methods bind the grid to an empty result, and the Charger_Liste
' methods query the rows of the current opportunity into a new DataSet and DataView. The
' Filtrer_Liste methods then narrow that view in memory through RowFilter, built from the combo
' boxes and check boxes, without querying again. Creating, editing and deleting are not done here:
' request arguments go out through Messenger.Default.Send, and the Externe_Rafraichir_Liste
' methods are the entry points to reload and refilter afterwards. Memos are delegated entirely to
' _WinMemo, with its Id_Societe set before each new or edit request.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports CalreVo.Controls
Imports CalreVo.Kernel
Imports CalreVo.Wpf
Imports ReflexClient.AppLayer
Imports ReflexClient.Common
Partial Public Class frmDetailOpport
    Inherits System.Windows.Forms.Form

#Region "Attributs"

#Region "Attributs Rdv"

    'Liste des Rdv

#End Region

#Region "Attributs Tache"

    'Liste des Tache

#End Region

#End Region

#Region "Contrôles"

#End Region

#Region "Méthodes Rdv"

#Region "Opérations sur la grille et le Document d'impression"

    ''' <summary>
    ''' Fires on the grid area with no row under the mouse; the menu item's Enabled state is the
    ''' only gate, so this shortcut follows whatever enables or disables mnu_NouveauRdv.
    ''' </summary>
    Private Overloads Sub gri_ListeRdv_BackgroundDoubleClick() Handles gri_ListeRdv.BackgroundDoubleClick
        If mnu_NouveauRdv.Enabled Then Rdv_Nouveau()
    End Sub

    Private Sub gri_ListeRdv_KeyDown(sender As Object, e As KeyEventArgs) Handles gri_ListeRdv.KeyDown
        ' The Delete key uses the same gate as the Supprimer menu item, so it does nothing
        ' whenever that item is disabled.
        If e.KeyCode = Keys.Delete AndAlso mnu_SupprimerRdv.Enabled Then Rdv_Supprimer()
    End Sub

    ''' <summary>
    ''' The menu bar, the popup and the toolbar button share one handler, so all three entry points
    ''' behave identically.
    ''' </summary>
    Private Sub btn_ts_Rdv_Nouveau_Click(sender As Object, e As EventArgs) Handles mnu_NouveauRdv.Click, pop_ts_NouveauRdv.Click, btn_ts_Rdv_Nouveau.Click
        Rdv_Nouveau()
    End Sub

    Private Sub btn_ts_Rdv_Modifier_Click(sender As Object, e As EventArgs) Handles mnu_ModifierRdv.Click, pop_ts_ModifierRdv.Click, btn_ts_Rdv_Modifier.Click
        Rdv_Modifier()
    End Sub

    Private Sub btn_ts_Rdv_Supprimer_Click(sender As Object, e As EventArgs) Handles mnu_SupprimerRdv.Click, pop_ts_SupprimerRdv.Click, btn_ts_Rdv_Supprimer.Click
        Rdv_Supprimer()
    End Sub

#End Region

#Region "Paramétrage Liste Rdv"

    ''' <summary>
    ''' Fills dt_ChampRef_Rdv, the field list that Fill_Liste receives, so this must run before
    ''' Rdv_Init_Liste or Rdv_Charger_Liste.
    ''' </summary>
    Public Sub Rdv_Init_Document()
        Dim oTabChamp As DataTable

        ' Initialisations préalables
        _App_ListeParam_Rdv = New claAppListeParamRdv(_oBag, _oBaseCliente)
        _App_ListeParam_Rdv.Initialiser()

        ' -----------------------------------------------------------------
        ' Gestion des paramètres de la liste
        ' -----------------------------------------------------------------

        _oXmldoc_Rdv = CType(_App_ListeParam_Rdv.Get_New_ListeParam(), claXMLListeParamRdv)

        ' Copie de la liste des champs afin de ne pas altérer la liste de ref
        ' lors du positionnement.
        oTabChamp = _App_ListeParam_Rdv.dsListeConfig.dtListeChamp.Copy
        dt_ChampRef_Rdv = CType(oTabChamp, dsListeConfig.dtListeChampDataTable)
        ' Removing lib_societe from the copy before positioning means the field list handed to
        ' Fill_Liste does not request that column for appointments.
        dt_ChampRef_Rdv.DeselectField("lib_societe")

        ' Positionnement de la liste des champs
        _App_ListeParam_Rdv.Liste_Positionner_Champs(dt_ChampRef_Rdv, _oXmldoc_Rdv.Tableau_Champs, 0)

    End Sub

    ''' <summary>
    ''' Uses -1 as the opportunity id, the value this file also uses for "no record", so the grid is
    ''' bound to the query's columns before any opportunity is loaded.
    ''' </summary>
    Public Sub Rdv_Init_Liste()

        ' The grid drops its old binding before dv_ListeRdv and ds_ListeRdv are replaced by new
        ' instances.
        gri_ListeRdv.DataSource = Nothing

        'Instanciation d'un nouveau dataset
        dv_ListeRdv = New DataView
        ds_ListeRdv = New DataSet

        ' Filtre_DataBase is state kept on _App_Rdv that Fill_Liste reads; it stays set after the
        ' call until the next load overwrites it.
        _App_Rdv.Filtre_DataBase = "rv.id_opport = -1"

        _App_Rdv.Fill_Liste(ds_ListeRdv, dt_ChampRef_Rdv, eDemandeRequeteSQL.GET_CUSTOM)

        'on relit le dataset temporaire mais sans définir de schémaTable
        dv_ListeRdv.Table = ds_ListeRdv.Tables(0)
        'la grille fait référence a la dataview qui fait elle meme référence au dataset temporaire
        gri_ListeRdv.DataSource = dv_ListeRdv
        'la grille affiche la première table du dataset (cad la seule table qu'il contient)
        gri_ListeRdv.DataMember = ""

    End Sub

    ''' <summary>
    ''' Needs row_DetailOpport set, since its id is read, and dt_ChampRef_Rdv built by
    ''' Rdv_Init_Document; any filter set earlier on the previous view is lost, so callers run
    ''' Rdv_Filtrer_Liste afterwards.
    ''' </summary>
    Public Sub Rdv_Charger_Liste()

        gri_ListeRdv.DataSource = Nothing

        'Instanciation d'un nouveau dataset
        dv_ListeRdv = New DataView
        ds_ListeRdv = New DataSet

        _App_Rdv.Filtre_DataBase = String.Format("rv.id_opport = {0}", row_DetailOpport.id_opport)

        _App_Rdv.Fill_Liste(ds_ListeRdv, dt_ChampRef_Rdv, eDemandeRequeteSQL.GET_CUSTOM)

        ' All-day appointments get date_fin moved back one day, in the local DataSet only: an end
        ' stored as the 11th is shown as the 10th. This also feeds the date_fin test in
        ' Rdv_Filtrer_Liste, so an all-day appointment stored as ending today counts as ending
        ' yesterday and is hidden when past items are excluded.
        For Each Rdv As DataRow In ds_ListeRdv.Tables(0).Rows
            If Rdv("journee_entiere") = True Then
                Rdv("date_fin") = CDate(Rdv("date_fin")).AddDays(-1)
            End If
        Next

        'on relit le dataset temporaire mais sans définir de schémaTable
        dv_ListeRdv.Table = ds_ListeRdv.Tables(0)
        'la grille fait référence a la dataview qui fait elle meme référence au dataset temporaire
        gri_ListeRdv.DataSource = dv_ListeRdv
        'la grille affiche la première table du dataset (cad la seule table qu'il contient)
        gri_ListeRdv.DataMember = ""

    End Sub

    ''' <summary>
    ''' Filters the rows already loaded; it never queries again. Column names here are those of the
    ''' result table, without the "rv." alias used in the database filter. Example: organiser 12, no
    ''' family, "Mes" checked and "Passé" unchecked give three conditions, each joined through
    ''' SqlTools.addAnd.
    ''' </summary>
    Private Sub Rdv_Filtrer_Liste()

        Dim filtreGeneral As String = ""
        Dim id As Short
        Dim idfamille As Integer

        ' The wait cursor is reset to the default at the end of this method.
        Cursor.Current = Cursors.WaitCursor

        'On désélectionne les articles de la grille
        gri_ListeRdv.UnSelectAllRows()

        'Filtre par user organisateur
        id = CShort(cbo_RdvOrganisateur.SelectedValueMember)
        ' A value of -1 from the combo means "any organiser" and adds no condition; the same rule
        ' applies to the family combo below.
        If id > -1 Then SqlTools.addAnd(filtreGeneral, String.Format("id_user_agenda = {0}", id))

        'Filtre par famille de RDV
        idfamille = CShort(cbo_RdvFamRdv.SelectedValueMember)
        If idfamille > -1 Then SqlTools.addAnd(filtreGeneral, String.Format("id_fam_rdv = {0}", idfamille))

        If chk_FiltreRdv_Mes.Checked Then
            SqlTools.addAnd(filtreGeneral, "filtre_mes = 1")
        End If

        If Not chk_FiltreRdv_Passe.Checked Then
            ' Only appointments ending today or later are kept unless past items are requested;
            ' DateToLitteral turns today's date into a literal for the filter expression.
            SqlTools.addAnd(filtreGeneral, String.Format("date_fin >= {0}", DateTimeTools.DateToLitteral(Date.Today)))
        End If

        'Filtre général
        Try
            ' Makes string comparisons in the filter expression ignore case.
            dv_ListeRdv.Table.CaseSensitive = False
            dv_ListeRdv.RowFilter = filtreGeneral
        Catch Ex As Exception
            ' An invalid expression throws when assigned to RowFilter; the view is then reset to
            ' show every row and the message is shown, so the grid remains usable.
            dv_ListeRdv.RowFilter = ""
            _WinBox.AffMsg_Erreur(String.Concat("Internal error in filtering Rdv : ", Ex.Message), "")
        End Try

        'Tri
        dv_ListeRdv.Sort = "date_debut"

        'On rafraichit le titre
        Formulaire_Rafraichir_Bar_Statut()

        'Sélection automatique du rdv
        If dv_ListeRdv.Count > 0 Then gri_ListeRdv.Select(0)

        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Reloads and refilters, keeping the current filter settings, only when an opportunity is
    ''' loaded, the form is visible and it is in READING or UPDATING mode; in any other case it
    ''' returns silently.
    ''' </summary>
    Public Sub Rdv_Externe_Rafraichir_Liste()
        If (row_DetailOpport Is Nothing) Or Not (Me.Visible) Then Exit Sub
        If Not ((_ModeSaisie = eModeSaisie.READING) OrElse (_ModeSaisie = eModeSaisie.UPDATING)) Then Exit Sub
        Rdv_Charger_Liste()
        Rdv_Filtrer_Liste()
        Formulaire_Rafraichir_Bar_Statut()
    End Sub

#End Region

#Region "Opérations sur la barre d'outils"

    ''' <summary>
    ''' Opens nothing itself: it sends a NEW_ENREG request for T_RDV with id -1, prefilled with this
    ''' opportunity, its company only when id_societe &gt; 0, and a period from today 00:00 to
    ''' tomorrow 00:00.
    ''' </summary>
    Private Sub Rdv_Nouveau()
        Dim args As New AgendaRequestEventArgs(eActionRequest.NEW_ENREG, eSchemaTable.T_RDV, -1)
        args.Init_opport = New claElement(row_DetailOpport.id_opport, row_DetailOpport.objet, False)
        If row_DetailOpport.id_societe > 0 Then
            args.Init_societe = _ElementSociete
        End If
        args.Init_dates = New Tuple(Of DateTime, DateTime)(Date.Today, Date.Today.AddDays(1))

        ' Parent_Window passes this form to whatever handles the SCHEDULE message.
        args.Parent_Window = Me
        Messenger.Default.Send(args, eMessengerContext.SCHEDULE)
    End Sub

    ''' <summary>
    ''' CurrentRowIndex is a position in dv_ListeRdv, the filtered and sorted view, so the DataRow
    ''' is taken through the view and not from the table; only the current row is edited, even when
    ''' several are selected.
    ''' </summary>
    Private Sub Rdv_Modifier()
        Dim row_Selection As DataRow
        If gri_ListeRdv.CurrentRowIndex <> -1 Then
            row_Selection = dv_ListeRdv.Item(gri_ListeRdv.CurrentRowIndex).Row
            Dim args As New ActionRequestEventArgs(eActionRequest.EDIT_ENREG, CInt(row_Selection("id_rdv")), CStr(row_Selection("titre")))
            args.Id_SchemaTable = eSchemaTable.T_RDV
            args.Parent_Window = Me
            Messenger.Default.Send(args, eMessengerContext.SCHEDULE)
        End If
    End Sub

    ''' <summary>
    ''' Requires a current row, then walks every selected row through GetSelection_FirstRowIndex and
    ''' GetSelection_NextRowIndex until -1, and sends one DELETE_ENREG request listing them all. The
    ''' -1 and empty title in the constructor carry no item; the items travel in ItemList. This
    ''' request uses the SCHEDULE_UNLINK context, not SCHEDULE, and sets no Parent_Window.
    ''' </summary>
    Private Sub Rdv_Supprimer()
        Dim row_Selection As DataRow
        Dim iRow As Integer
        If gri_ListeRdv.CurrentRowIndex <> -1 Then
            Dim args As New ActionRequestEventArgs(eActionRequest.DELETE_ENREG, -1, "")
            iRow = gri_ListeRdv.GetSelection_FirstRowIndex
            Do While iRow > -1
                row_Selection = dv_ListeRdv.Item(iRow).Row
                args.ItemList.Add(CInt(row_Selection("id_rdv")), CStr(row_Selection("titre")), False)
                iRow = gri_ListeRdv.GetSelection_NextRowIndex(iRow)
            Loop
            args.Id_SchemaTable = eSchemaTable.T_RDV
            Messenger.Default.Send(args, eMessengerContext.SCHEDULE_UNLINK)
            Me.BringToFront()
        End If
    End Sub

    ''' <summary>
    ''' _FormulaireCharge keeps combo changes made while the form is loading from filtering a view
    ''' that may not be built yet; the check boxes below have no such guard.
    ''' </summary>
    Private Sub cbo_FiltreRdv_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbo_RdvOrganisateur.SelectedIndexChanged, cbo_RdvFamRdv.SelectedIndexChanged
        If _FormulaireCharge Then Rdv_Filtrer_Liste()
    End Sub

    Private Sub chk_FiltreRdv_Click(sender As Object, e As EventArgs) Handles chk_FiltreRdv_Mes.Click, chk_FiltreRdv_Passe.Click
        Rdv_Filtrer_Liste()
    End Sub

#End Region

#End Region

#Region "Méthodes Tache"

#Region "Opérations sur la grille et le Document d'impression"

    ''' <summary>
    ''' Builds one table style with six text columns and wires each column's CellFormat to
    ''' Tache_Formatter_Cellules; Tache_Deconnecter_Evenements undoes that wiring. The style applies
    ''' only when the bound table is named "dt_liste".
    ''' </summary>
    Private Sub Tache_Init_Grille()
        Dim cst1 As New DataGridTableStyle
        ' An upper bound of 5 gives six columns, indices 0 to 5, and each column receives its own
        ' index.
        Dim colTextBoxConstructor(5) As VSDataGridTextBoxColumn
        Dim i As Integer
        For i = 0 To 5
            colTextBoxConstructor(i) = New VSDataGridTextBoxColumn(i)
            AddHandler colTextBoxConstructor(i).CellFormat, AddressOf Tache_Formatter_Cellules
        Next i

        lbl_ts_Tache_Titre.Text = _oLocal.GetText(Asy.IdRes, "_#2114", "Liste des tâches")
        'Configuration de la grille
        ' ---------------------------
        gri_ListeTache.TableStyles.Add(cst1)
        With cst1
            'Vecteur de column style : les colGridStyle qui contiendront la formatage propre a chaque colonne
            '-------------------------------------------------------------------------------------------------
            .GridColumnStyles.AddRange(colTextBoxConstructor)
            'Paramétrage du format de la grille
            '----------------------------------
            .GridLineStyle = DataGridLineStyle.None
            .HeaderForeColor = Drawing.SystemColors.ControlText
            .MappingName = "dt_liste"
            'table d'affichage pas d'ajout ou suppression directe possible
            .ReadOnly = True
            .RowHeadersVisible = False
            .AllowSorting = True
            '0 'Affecté à'
            With colTextBoxConstructor(0)
                .HeaderText = _oLocal.GetText(Asy.IdRes, "_#2115", "Affecté à")
                .MappingName = "nom_user_agenda"
                .Width = 130
            End With
            ' 1 'Créé par'
            With colTextBoxConstructor(1)
                .HeaderText = _oLocal.GetText(Asy.IdRes, "_#1161", "Créé par")
                .MappingName = "nom_user_creation"
                .Width = 130
            End With

            '2 'Titre'
            With colTextBoxConstructor(2)
                .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0028", "Titre")
                .MappingName = "titre"
                .Width = 100
                ' The title is the only column marked Autosize, so CalcAutosize at the end can
                ' change its width from this starting value.
                .Autosize = True
            End With
            '3 'Statut'
            With colTextBoxConstructor(3)
                .HeaderText = _oLocal.GetText(Asy.IdRes, "_#2116", "Statut")
                .MappingName = "lib_statut_tache"
                .Width = 100
            End With
            '4 'Planifié le'
            With colTextBoxConstructor(4)
                .HeaderText = _oLocal.GetText(Asy.IdRes, "_#2117", "Planifié le")
                .MappingName = "date_planif"
                .ColumnType = eTextBoxColumnType.[DateTime]
                .MinDate = New Date(1900, 1, 1)
                .Width = 70
            End With
            '5 'Echéance'
            With colTextBoxConstructor(5)
                .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0362", "Echéance")
                .MappingName = "date_echeance"
                .ColumnType = eTextBoxColumnType.[DateTime]
                .MinDate = New Date(1900, 1, 1)
                .Width = 70
            End With

        End With
        ' Runs once every column is set, so the Autosize flag on the title column is taken into
        ' account.
        gri_ListeTache.CalcAutosize()
    End Sub

    ''' <summary>
    ''' Works only on the first table style, the single one Tache_Init_Grille adds; any exception is
    ''' ignored, so calling it with no style present does nothing.
    ''' </summary>
    Private Sub Tache_Deconnecter_Evenements()
        Try
            If gri_ListeTache.TableStyles.Count > 0 Then
                For Each myTextBoxColumn As DataGridColumnStyle In gri_ListeTache.TableStyles(0).GridColumnStyles
                    If TypeOf myTextBoxColumn Is VSDataGridTextBoxColumn Then
                        RemoveHandler DirectCast(myTextBoxColumn, VSDataGridTextBoxColumn).CellFormat, AddressOf Tache_Formatter_Cellules
                    End If
                Next
            End If
        Catch
        End Try
    End Sub

    Private Sub Tache_Formatter_Cellules(sender As Object, e As VSFormatCellEventArgs)
        ' Row colouring is delegated to the grid's SetRowBrushes for every formatted cell.
        Me.gri_ListeTache.SetRowBrushes(e)
    End Sub

    Private Sub gri_ListeTache_DoubleClick(sender As Object, e As VSCellPositionEventArgs) Handles gri_ListeTache.DoubleClick
        ' A cell double-click edits without checking any menu item's Enabled state, unlike the
        ' background double-click and Delete key handlers.
        Tache_Modifier()
    End Sub

    Private Overloads Sub gri_ListeTache_BackgroundDoubleClick() Handles gri_ListeTache.BackgroundDoubleClick
        If mnu_NouveauTache.Enabled Then Tache_Nouveau()
    End Sub

    Private Sub gri_ListeTache_KeyDown(sender As Object, e As KeyEventArgs) Handles gri_ListeTache.KeyDown
        If e.KeyCode = Keys.Delete AndAlso mnu_SupprimerTache.Enabled Then Tache_Supprimer()
    End Sub

    Private Sub btn_ts_Tache_Nouveau_Click(sender As Object, e As EventArgs) Handles mnu_NouveauTache.Click, pop_ts_NouveauTache.Click, btn_ts_Tache_Nouveau.Click
        Tache_Nouveau()
    End Sub

    Private Sub btn_ts_Tache_Modifier_Click(sender As Object, e As EventArgs) Handles mnu_ModifierTache.Click, pop_ts_ModifierTache.Click, btn_ts_Tache_Modifier.Click
        Tache_Modifier()
    End Sub

    Private Sub btn_ts_Tache_Supprimer_Click(sender As Object, e As EventArgs) Handles mnu_SupprimerTache.Click, pop_ts_SupprimerTache.Click, btn_ts_Tache_Supprimer.Click
        Tache_Supprimer()
    End Sub

#End Region


#Region "Paramétrage Liste Tache"

    ''' <summary>
    ''' Same sequence as Rdv_Init_Document, applied to the task list parameters, and it must
    ''' likewise run before Tache_Init_Liste or Tache_Charger_Liste.
    ''' </summary>
    Public Sub Tache_Init_Document()
        Dim oTabChamp As DataTable

        ' Initialisations préalables
        _App_ListeParam_Tache = New claAppListeParamTaches(_oBag, _oBaseCliente)
        _App_ListeParam_Tache.Initialiser()

        ' -----------------------------------------------------------------
        ' Gestion des paramètres de la liste
        ' -----------------------------------------------------------------

        _oXmldoc_Tache = CType(_App_ListeParam_Tache.Get_New_ListeParam(), claXMLListeParamTaches)

        ' Copie de la liste des champs afin de ne pas altérer la liste de ref
        ' lors du positionnement.
        oTabChamp = _App_ListeParam_Tache.dsListeConfig.dtListeChamp.Copy
        dt_ChampRef_Tache = CType(oTabChamp, dsListeConfig.dtListeChampDataTable)
        dt_ChampRef_Tache.DeselectField("lib_societe")

        ' Positionnement de la liste des champs
        _App_ListeParam_Tache.Liste_Positionner_Champs(dt_ChampRef_Tache, _oXmldoc_Tache.Tableau_Champs, 0)

    End Sub

    Public Sub Tache_Init_Liste()

        gri_ListeTache.DataSource = Nothing

        'Instanciation d'un nouveau dataset
        dv_ListeTache = New DataView
        ds_ListeTache = New DataSet

        ' The empty initial load filters on company id -1, while Tache_Charger_Liste filters on
        ' the opportunity id.
        _App_Tache.Filtre_DataBase = "ta.id_societe = -1"

        _App_Tache.Fill_Liste(ds_ListeTache, dt_ChampRef_Tache, eDemandeRequeteSQL.GET_CUSTOM)

        'on relit le dataset temporaire mais sans définir de schémaTable
        dv_ListeTache.Table = ds_ListeTache.Tables(0)
        'la grille fait référence a la dataview qui fait elle meme référence au dataset temporaire
        gri_ListeTache.DataSource = dv_ListeTache
        'la grille affiche la première table du dataset (cad la seule table qu'il contient)
        gri_ListeTache.DataMember = ""

    End Sub

    ''' <summary>
    ''' Loads the tasks of the current opportunity; unlike appointments, no dates are adjusted after
    ''' loading.
    ''' </summary>
    Public Sub Tache_Charger_Liste()

        gri_ListeTache.DataSource = Nothing

        'Instanciation d'un nouveau dataset
        dv_ListeTache = New DataView
        ds_ListeTache = New DataSet

        _App_Tache.Filtre_DataBase = String.Format("ta.id_opport = {0}", row_DetailOpport.id_opport)

        _App_Tache.Fill_Liste(ds_ListeTache, dt_ChampRef_Tache, eDemandeRequeteSQL.GET_CUSTOM)

        'on relit le dataset temporaire mais sans définir de schémaTable
        dv_ListeTache.Table = ds_ListeTache.Tables(0)
        'la grille fait référence a la dataview qui fait elle meme référence au dataset temporaire
        gri_ListeTache.DataSource = dv_ListeTache
        'la grille affiche la première table du dataset (cad la seule table qu'il contient)
        gri_ListeTache.DataMember = ""

    End Sub

    ''' <summary>
    ''' Owner and task type each add a condition unless their combo returns -1. The five status
    ''' check boxes all feed the shared FiltreStatut and FiltreSecondaire accumulators through
    ''' addCheckedFilter, and each accumulator is joined to the general filter only after all five
    ''' calls.
    ''' </summary>
    Private Sub Tache_Filtrer_Liste()

        Dim FiltreGeneral As String = ""
        Dim FiltreStatut As String = ""
        Dim FiltreSecondaire As String = ""
        Dim id As Short

        Cursor.Current = Cursors.WaitCursor

        'On désélectionne les articles de la grille
        gri_ListeTache.UnSelectAllRows()

        'Filtre par user proprietaire
        id = CShort(cbo_TacheProprietaire.SelectedValueMember)
        If id > -1 Then SqlTools.addAnd(FiltreGeneral, String.Format("id_user_agenda = {0}", id))

        'Filtre par type de tache
        id = CShort(cbo_TacheTypeTache.SelectedValueMember)
        If id > -1 Then SqlTools.addAnd(FiltreGeneral, String.Format("id_type_tache = {0}", id))

        If chk_FiltreTache_Mes.Checked Then
            SqlTools.addAnd(FiltreGeneral, "filtre_mes = 1")
        End If


        SqlTools.addCheckedFilter(FiltreStatut, FiltreSecondaire, chk_FiltreTache_NonCommence.Checked, "id_statut_tache", eStatutTache.NON_COMMENCE)
        SqlTools.addCheckedFilter(FiltreStatut, FiltreSecondaire, chk_FiltreTache_EnCours.Checked, "id_statut_tache", eStatutTache.EN_COURS)
        SqlTools.addCheckedFilter(FiltreStatut, FiltreSecondaire, chk_FiltreTache_Attente.Checked, "id_statut_tache", eStatutTache.ATTENTE)
        SqlTools.addCheckedFilter(FiltreStatut, FiltreSecondaire, chk_FiltreTache_Termine.Checked, "id_statut_tache", eStatutTache.TERMINE)
        SqlTools.addCheckedFilter(FiltreStatut, FiltreSecondaire, chk_FiltreTache_Abandonne.Checked, "id_statut_tache", eStatutTache.ABANDONNE)

        SqlTools.addAnd(FiltreGeneral, FiltreStatut)
        SqlTools.addAnd(FiltreGeneral, FiltreSecondaire)

        'Filtre général
        Try
            dv_ListeTache.Table.CaseSensitive = False
            dv_ListeTache.RowFilter = FiltreGeneral
        Catch Ex As Exception
            dv_ListeTache.RowFilter = ""
            _WinBox.AffMsg_Erreur(String.Concat("Internal error in filtering Tache : ", Ex.Message), "")
        End Try

        'Tri
        dv_ListeTache.Sort = "date_planif"

        'On rafraichit le titre
        Formulaire_Rafraichir_Bar_Statut()

        'Sélection automatique du premier élément
        If dv_ListeTache.Count > 0 Then gri_ListeTache.Select(0)

        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Same guards as Rdv_Externe_Rafraichir_Liste: nothing is reloaded without an opportunity,
    ''' while hidden, or outside READING and UPDATING modes.
    ''' </summary>
    Public Sub Tache_Externe_Rafraichir_Liste()
        If (row_DetailOpport Is Nothing) Or Not (Me.Visible) Then Exit Sub
        If Not ((_ModeSaisie = eModeSaisie.READING) OrElse (_ModeSaisie = eModeSaisie.UPDATING)) Then Exit Sub
        Tache_Charger_Liste()
        Tache_Filtrer_Liste()
        Formulaire_Rafraichir_Bar_Statut()
    End Sub

#End Region

#Region "Opérations sur la barre d'outils"

    ''' <summary>
    ''' Same request as Rdv_Nouveau but for T_TACHE and without prefilled dates.
    ''' </summary>
    Private Sub Tache_Nouveau()
        Dim args As New AgendaRequestEventArgs(eActionRequest.NEW_ENREG, eSchemaTable.T_TACHE, -1)
        args.Init_opport = New claElement(row_DetailOpport.id_opport, row_DetailOpport.objet, False)
        If row_DetailOpport.id_societe > 0 Then
            args.Init_societe = _ElementSociete
        End If
        args.Parent_Window = Me
        Messenger.Default.Send(args, eMessengerContext.SCHEDULE)
    End Sub

    Private Sub Tache_Modifier()
        Dim row_Selection As DataRow
        If gri_ListeTache.CurrentRowIndex <> -1 Then
            row_Selection = dv_ListeTache.Item(gri_ListeTache.CurrentRowIndex).Row
            ' The column is looked up as "id_Tache"; DataRow name lookup ignores case when only
            ' one column matches.
            Dim args As New ActionRequestEventArgs(eActionRequest.EDIT_ENREG, CInt(row_Selection("id_Tache")), CStr(row_Selection("titre")))
            args.Id_SchemaTable = eSchemaTable.T_TACHE
            args.Parent_Window = Me
            Messenger.Default.Send(args, eMessengerContext.SCHEDULE)
        End If
    End Sub

    ''' <summary>
    ''' Same multi-selection walk as Rdv_Supprimer, sending one DELETE_ENREG request for T_TACHE
    ''' through SCHEDULE_UNLINK.
    ''' </summary>
    Private Sub Tache_Supprimer()
        Dim row_Selection As DataRow
        Dim iRow As Integer
        If gri_ListeTache.CurrentRowIndex <> -1 Then
            Dim args As New ActionRequestEventArgs(eActionRequest.DELETE_ENREG, -1, "")
            iRow = gri_ListeTache.GetSelection_FirstRowIndex
            Do While iRow > -1
                row_Selection = dv_ListeTache.Item(iRow).Row
                args.ItemList.Add(CInt(row_Selection("id_Tache")), CStr(row_Selection("titre")), False)
                iRow = gri_ListeTache.GetSelection_NextRowIndex(iRow)
            Loop
            args.Id_SchemaTable = eSchemaTable.T_TACHE
            Messenger.Default.Send(args, eMessengerContext.SCHEDULE_UNLINK)
            Me.BringToFront()
        End If
    End Sub

    Private Sub cbo_FiltreTache_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbo_TacheProprietaire.SelectedIndexChanged, cbo_TacheTypeTache.SelectedIndexChanged
        ' Guarded by _FormulaireCharge so combo changes made while the form is loading do not
        ' filter early.
        If _FormulaireCharge Then Tache_Filtrer_Liste()
    End Sub

    Private Sub chk_FiltreTache_Click(sender As Object, e As EventArgs) Handles chk_FiltreTache_Mes.Click, chk_FiltreTache_Abandonne.Click, chk_FiltreTache_Termine.Click, chk_FiltreTache_Attente.Click, chk_FiltreTache_EnCours.Click, chk_FiltreTache_NonCommence.Click
        Tache_Filtrer_Liste()
    End Sub

#End Region

#End Region

#Region "Méthodes Memo"

#Region "Opérations sur la grille et le Document d'impression"

    ''' <summary>
    ''' Each new or edit path sets _WinMemo.Id_Societe to the opportunity's company first; the
    ''' delete paths call _WinMemo without setting it.
    ''' </summary>
    Private Sub gri_ListeMemo_DoubleClick(sender As Object, e As VSCellPositionEventArgs) Handles gri_ListeMemo.DoubleClick
        _WinMemo.Id_Societe = row_DetailOpport.id_societe
        _WinMemo.Memo_Modifier()
    End Sub

    Private Overloads Sub gri_Listememo_BackgroundDoubleClick() Handles gri_ListeMemo.BackgroundDoubleClick
        If mnu_NouveauMemo.Enabled Then
            _WinMemo.Id_Societe = row_DetailOpport.id_societe
            _WinMemo.Memo_Nouveau()
        End If
    End Sub

    Private Sub gri_ListeMemo_KeyDown(sender As Object, e As KeyEventArgs) Handles gri_ListeMemo.KeyDown
        If e.KeyCode = Keys.Delete AndAlso mnu_SupprimerMemo.Enabled Then _WinMemo.Memo_Supprimer()
    End Sub

#End Region

#Region "Opérations sur la barre d'outils"

    Private Sub cbo_CategorieMemo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbo_CategorieMemo.SelectedIndexChanged, cbo_UserCreationMemo.SelectedIndexChanged
        If _FormulaireCharge Then _WinMemo.Filtrer_Liste()
    End Sub

    Protected Sub Txt_VisuMemo_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles txt_VisuMemo.MouseDown
        ' A left double-click is detected in MouseDown through Clicks = 2, and opens the memo for
        ' editing.
        If e.Button = MouseButtons.Left And e.Clicks = 2 Then
            _WinMemo.Id_Societe = row_DetailOpport.id_societe
            _WinMemo.Memo_Modifier()
        End If
    End Sub

    Private Sub btn_ts_Memo_Nouveau_Click(sender As Object, e As EventArgs) Handles btn_ts_Memo_Nouveau.Click
        _WinMemo.Id_Societe = row_DetailOpport.id_societe
        _WinMemo.Memo_Nouveau()
    End Sub

    Private Sub btn_ts_Memo_Modifier_Click(sender As Object, e As EventArgs) Handles btn_ts_Memo_Modifier.Click
        _WinMemo.Id_Societe = row_DetailOpport.id_societe
        _WinMemo.Memo_Modifier()
    End Sub

    Private Sub btn_ts_Memo_Supprimer_Click(sender As Object, e As EventArgs) Handles btn_ts_Memo_Supprimer.Click
        _WinMemo.Memo_Supprimer()
    End Sub

    Private Sub mnu_NouveauMemo_Click(sender As Object, e As EventArgs) Handles mnu_NouveauMemo.Click, pop_ts_nouveauMemo.Click
        _WinMemo.Id_Societe = row_DetailOpport.id_societe
        _WinMemo.Memo_Nouveau()
    End Sub

    Private Sub mnu_ModifierMemo_Click(sender As Object, e As EventArgs) Handles mnu_ModifierMemo.Click, pop_ts_ModifierMemo.Click
        _WinMemo.Id_Societe = row_DetailOpport.id_societe
        _WinMemo.Memo_Modifier()
    End Sub

    Private Sub mnu_SupprimerMemo_Click(sender As Object, e As EventArgs) Handles mnu_SupprimerMemo.Click, pop_ts_SupprimerMemo.Click
        _WinMemo.Memo_Supprimer()
    End Sub

    ''' <summary>
    ''' Uses the same guards as the other refresh methods, but loads memos by opportunity id, while
    ''' the new and edit paths pass the company id.
    ''' </summary>
    Public Sub Memo_Externe_Rafraichir_Liste()
        If (row_DetailOpport Is Nothing) Or Not (Me.Visible) Then Exit Sub
        If Not ((_ModeSaisie = eModeSaisie.READING) OrElse (_ModeSaisie = eModeSaisie.UPDATING)) Then Exit Sub
        _WinMemo.Charger_Liste(row_DetailOpport.id_opport)
        _WinMemo.Filtrer_Liste()
        Formulaire_Rafraichir_Bar_Statut()
    End Sub
#End Region

#End Region

End Class
