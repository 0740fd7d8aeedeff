' Lets the user give consolidated codes to the source codes of a chosen cube table. The main grid
' lists each source row with its current consolidated code. A second témoin grid shows the other
' rows that share the current row's consolidated code, and a third grid is a basket of rows to
' consolidate together. Formulaire_Configurer must be called with a bag before use; it loads
' environments and tables, builds the three grids and their views, then sorts and filters. Most
' consolidating actions take the same path: clear the basket, copy the selected rows into it, send
' it to the application layer directly or through an entry dialog, then write the resulting code
' and label back into the codes dataset and refresh the témoin list. The flags _FormulaireCharge
' and _Chargement_EnCours keep change events from running while data is rebound, and exports show
' a waiting window on a separate thread.
Imports ReflexClient.Common
Imports ReflexClient.AppLayer
Imports CalreVo.Controls
Imports CalreVo.Kernel

Public Class frmCubeConsoTable

    ''' <summary>
    ''' Context bag passed in by Formulaire_Configurer; it is handed on to the application-layer
    ''' objects, the export dictionary and the entry dialog created here.
    ''' </summary>
    Private _oBag As ReflexClient.Common.claBag
    Private _App_Conso As ReflexClient.AppLayer.claAppCubeConso
    ''' <summary>
    ''' Created with the form so that Formulaire_Charger_Combo_Table can read its table labels
    ''' during setup; its LibellesTables dictionary also supplies the parent and table labels used
    ''' later.
    ''' </summary>
    Private _App_Schema As ReflexClient.AppLayer.claAppSchemaBase = New AppLayer.claAppSchemaBase
    ''' <summary>
    ''' Environment list filled once at setup; only its row count is used here, to size the témoin
    ''' grid.
    ''' </summary>
    Private _ds_Env_Source As ReflexClient.Common.dsEnv0

    ''' <summary>
    ''' Every source row of the current table with its consolidated code; the codes view and the
    ''' témoin view both read its single table, so codes written into these rows show in both grids
    ''' without a reload.
    ''' </summary>
    Private ds_ListeCodes As ReflexClient.Common.dsConsolidation1
    ''' <summary>
    ''' Consolidated codes of the parent table, held in a table built by
    ''' Formulaire_Charger_Combo_Parent; it stays Nothing until a table with a parent is loaded, and
    ''' its row count decides whether the parent filter can match anything.
    ''' </summary>
    Private ds_ListeParent As DataSet
    ''' <summary>
    ''' Basket of rows to consolidate together; rows are copied into it from ds_ListeCodes, keyed by
    ''' environment, parent and source code, and it is cleared after each consolidation.
    ''' </summary>
    Private ds_ListeConso As ReflexClient.Common.dsConsolidation1
    Private dv_ListeCodes As DataView
    Private dv_ListeTemoin As DataView
    Private dv_ListeConso As DataView

    Private _oSchemaTable As ReflexClient.Common.claSchemaTable
    ''' <summary>
    ''' Sort expression for the codes view, kept across table changes so Codes_Filtrer_Liste can
    ''' reapply it to each newly built view; the témoin view copies the codes view's sort.
    ''' </summary>
    Private _SortString_ListeCodes As String = ""
    Private _NbLignes_Temoin_Visibles As Integer
    Private _Libelle_Table As String = ""
    ''' <summary>
    ''' Index in the codes view of the last selected consolidated row, kept only when every
    ''' consolidated row of the selection has the same code, or -1; set when the context menu opens
    ''' and read by the Etendre action.
    ''' </summary>
    Private _RowIndex_Reference_Selection As Integer = -1

    Private _dicTypeExportFichier As AppLayer.dicTypeExportFichier
    ''' <summary>
    ''' Single-element array so it can be given both to the waiting window and to
    ''' WaitHandle.WaitAny; a new handle is put in it for each export.
    ''' </summary>
    Private _EventHandle(0) As System.Threading.EventWaitHandle
    ''' <summary>
    ''' Assigned on the waiting window's own thread in Thread_Fenetre_Attente and read from the UI
    ''' thread to close that window through Invoke.
    ''' </summary>
    Private _frmAttente As frmSynchro

    ''' <summary>
    ''' False until Formulaire_Configurer has finished, so table-combo changes fired during setup do
    ''' not reload the lists.
    ''' </summary>
    Private _FormulaireCharge As Boolean = False
    ''' <summary>
    ''' True while Codes_Charger_Liste rebinds data; the grid, filter and parent-combo handlers do
    ''' nothing while it is set, because the views may be missing or half built.
    ''' </summary>
    Private _Chargement_EnCours As Boolean = False
    Private _Btn_OK_clic As Boolean = False
    Private _Btn_Escape_clic As Boolean = False


    ''' <summary>
    ''' Leaves all data fields unset; the caller must then call Formulaire_Configurer with a bag
    ''' before the form is shown.
    ''' </summary>
    Public Sub New()

        ' Cet appel est requis par le concepteur Windows Form.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent()

        Formulaire_Initialiser()
    End Sub

    ' Secure Keydown
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        ' Escape closes the form the same way as the close button.
        Select Case e.KeyCode
            Case Keys.Escape
                _Btn_Escape_clic = True
                Me.Close()
        End Select
    End Sub

    ''' <summary>
    ''' The CellFormat handlers added to each grid's column styles are removed here, and the dialog
    ''' result is set to OK on every close path, whether by button, Escape or the window frame.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        Codes_Deconnecter_Evenements()
        Conso_Deconnecter_Evenements()
        Temoin_Deconnecter_Evenements()

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    ''' <summary>
    ''' Only the codes and témoin grids have their column widths recalculated on resize.
    ''' </summary>
    Private Sub frmCubeConsoTable_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        gri_ListeCodes.CalcAutosize()
        gri_ListeTemoin.CalcAutosize()
    End Sub

    ''' <summary>
    ''' Texts come from the localisation service with a fallback text; the F3, F4 and F6 suffixes
    ''' name the keys that gri_ListeCodes_KeyDown maps to the same actions.
    ''' </summary>
    Private Sub Formulaire_Localiser()
        Me.Text = g_Local.GetText(Asy.IdRes, "_#1500", "Saisie des codes à consolider")
        cbo_Table.LabelText = g_Local.GetText(Asy.IdRes, "_#1501", "Table à consolider") & " :"
        chk_Filtre_NonConsolide.Text = g_Local.GetText(Asy.IdRes, "_#1502", "Afficher uniquement les lignes non consolidées")
        lbl_ts_Source_Titre.Text = ""
        btn_ts_Source_Trier_Lib.Text = g_Local.GetText(Asy.IdRes, "_#1503", "par libellé")
        btn_ts_Source_Trier_Code.Text = g_Local.GetText(Asy.IdRes, "_#1504", "par code consolidé")
        btn_ts_Source_Modifier.Text = g_Local.GetText(Asy.IdRes, "_#1515", "Modifier la consolidation")

        btn_ts_Source_Trier_Lib.ToolTipText = g_Local.GetText(Asy.IdRes, "_#1517", "Trier les lignes par libellé")
        btn_ts_Source_Trier_Code.ToolTipText = g_Local.GetText(Asy.IdRes, "_#1518", "Trier les lignes par code consolidé")
        btn_ts_Source_Next.ToolTipText = g_Local.GetText(Asy.IdRes, "_#1813", "Rechercher le prochain groupe de lignes avec un libellé identique") & " (F3)"
        btn_ts_Source_Valider.ToolTipText = g_Local.GetText(Asy.IdRes, "_#1819", "Consolider avec les valeurs de la ligne courante") & " (F4)"
        btn_ts_Source_Modifier.ToolTipText = g_Local.GetText(Asy.IdRes, "_#1515", "Modifier la consolidation") & " (F6)"
        btn_ts_Source_Supprimer.ToolTipText = g_Local.GetText(Asy.IdRes, "_#1516", "Supprimer la consolidation")
        btn_ts_Source_Ajouter.ToolTipText = g_Local.GetText(Asy.IdRes, "_#1519", "Ajouter les lignes dans la liste des lignes à consolider ensemble")

        pop_ts_Source_Modifier.Text = g_Local.GetText(Asy.IdRes, "_#1515", "Modifier la consolidation") & " (F6)"
        pop_ts_Source_Supprimer.Text = g_Local.GetText(Asy.IdRes, "_#1516", "Supprimer la consolidation")
        pop_ts_Source_Ajouter.Text = g_Local.GetText(Asy.IdRes, "_#1519", "Ajouter les lignes dans la liste des lignes à consolider ensemble")

        lbl_DropZone.Text = g_Local.GetText(Asy.IdRes, "_#1505", "Glisser-déposer ici les lignes à consolider ensemble.")
        btn_Consolider.Text = g_Local.GetText(Asy.IdRes, "_#1506", "Consolider")
        btn_RAZ.Text = g_Local.GetText(Asy.IdRes, "_#0426", "Annuler")

        btn_Fermer.Text = g_Local.GetText(Asy.IdRes, "_#0367", "Fermer")
        btn_Supprimer_table.Text = g_Local.GetText(Asy.IdRes, "_#1566", "Supprimer cette table")
        btn_Supprimer_toutes_tables.Text = g_Local.GetText(Asy.IdRes, "_#1567", "Supprimer toutes les tables")
    End Sub

    Private Sub Formulaire_Initialiser()

    End Sub

    ''' <summary>
    ''' Order matters: the environments and the table combo must be loaded before
    ''' Codes_Charger_Liste reads the selected table, both datasets must exist before the
    ''' Init_Grille methods read their column names, _App_Conso must exist before any list is
    ''' filled, and sorting must come after the views exist since it also sets their filters.
    ''' </summary>
    Public Sub Formulaire_Configurer(ByVal p_oBag As ReflexClient.Common.claBag)

        Me._oBag = p_oBag

        Formulaire_Charger_Env_Source()
        Formulaire_Charger_Combo_Table()

        ds_ListeCodes = New dsConsolidation1
        ds_ListeConso = New dsConsolidation1
        _App_Conso = New AppLayer.claAppCubeConso(_oBag)

        Formulaire_Localiser()
        Formulaire_Configurer_Export()

        Codes_Init_Grille()
        Temoin_Init_Grille()
        Conso_Init_Grille()


        Codes_Charger_Liste()
        Temoin_Charger_Liste()
        Conso_Charger_Liste()

        ' The first display is sorted by source label, which also applies the initial codes and
        ' témoin filters.
        Codes_Trier_par_Lib_Source()
        Conso_Filtrer_Liste()
        Conso_Agencer()

        Formulaire_Agencer()

        gri_ListeCodes.SetFocus()

        ' Set last so that the SelectedIndex assignment made while filling the table combo does
        ' not trigger Action_Changer_Table.
        _FormulaireCharge = True
    End Sub

    ''' <summary>
    ''' Adds one drop-down item per export type, storing the type's Id in Tag so the drop-down click
    ''' handler can pass it back to Action_Exporter.
    ''' </summary>
    Private Sub Formulaire_Configurer_Export()

        _dicTypeExportFichier = New dicTypeExportFichier(_oBag, dicTypeExportFichier.eProfilExportFichier.ALL)
        Dim _item As ToolStripItem
        Dim _item_0 As ToolStripItem

        ' Configurer le menu
        For Each _typeExport As dicTypeExportFichier.claTypeExportFichier In _dicTypeExportFichier.Values
            _item = btn_ts_Source_Export.DropDownItems.Add(_typeExport.Description)
            With _item
                .Name = _typeExport.GetName()
                .ToolTipText = _item.Text
                .Image = _typeExport.Image
                .Tag = _typeExport.Id
            End With
        Next

        With _oBag.UserGlobalSettings
            ' The first drop-down item is relabelled with the user's spreadsheet software name and
            ' a matching icon; it is also the item whose look is copied onto the main export
            ' button at setup.
            _item_0 = btn_ts_Source_Export.DropDownItems(0)
            _item_0.Text = g_Local.GetText(Asy.IdRes, "_#1031", "Export %1", _
                                        .Tableur.NomLogiciel)
            Select Case .Tableur.Logiciel
                Case eVSLogicielTableur.OpenOffice_Calc
                    _item_0.Image = My.Resources.resImages.OpenOffice_Calc_16
                Case Else
                    _item_0.Image = My.Resources.resImages.excel
            End Select
        End With

        ' Sélectionner le type de fichier par défaut
        _dicTypeExportFichier.Select(dicTypeExportFichier.eTypeExportFichier.Tableur)
        ' The main button starts out showing the spreadsheet export, matching the type selected
        ' just above.
        Formulaire_Agencer_Export(dicTypeExportFichier.eTypeExportFichier.Tableur, _item_0)
    End Sub

    ''' <summary>
    ''' Example: with 6 environment rows, 5 témoin lines are wanted; with a row height of 16 the
    ''' form grows by 16*(5-3) = 32 pixels and the codes panel shrinks by the same amount. With 4
    ''' rows or fewer the value stays at 3 and nothing moves.
    ''' </summary>
    Private Sub Formulaire_Agencer()

        _NbLignes_Temoin_Visibles = Math.Max(_ds_Env_Source.crmp_env.Rows.Count - 1, 3)

        If _NbLignes_Temoin_Visibles > 3 Then
            ' Réduire la hauteur de la zone principale
            Dim _dy As Integer
            _dy = gri_ListeCodes.TableStyles(0).PreferredRowHeight * (_NbLignes_Temoin_Visibles - 3)

            Me.Height = Me.Height + _dy
            With pan_bloc_codes
                .Height = .Height - _dy
            End With
        End If

        ' The two table-wide delete buttons are shown only to users with the cube administration
        ' option.
        If g_WinUser.Option_CubesAdministrer Then
            btn_Supprimer_table.Visible = True
            btn_Supprimer_toutes_tables.Visible = True
        Else
            btn_Supprimer_table.Visible = False
            btn_Supprimer_toutes_tables.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' With no parent table the parent column is hidden by width 0 and the code column widened to
    ''' 120; otherwise the parent column takes the parent table label, which
    ''' Formulaire_Charger_Combo_Parent must already have written to cbo_Filtre.LabelText.
    ''' </summary>
    Private Sub Formulaire_Agencer_Table()

        If _oSchemaTable.Id_Table_Parent = 0 Then
            With gri_ListeCodes.TableStyles(0)
                .GridColumnStyles(1).HeaderText = ""
                .GridColumnStyles(1).Width = 0
                .GridColumnStyles(2).Width = 120
            End With

            With gri_ListeTemoin.TableStyles(0)
                .GridColumnStyles(1).HeaderText = ""
                .GridColumnStyles(1).Width = 0
                .GridColumnStyles(2).Width = 120
            End With

            cbo_Filtre.Visible = False

        Else
            With gri_ListeCodes.TableStyles(0)
                .GridColumnStyles(1).HeaderText = cbo_Filtre.LabelText
                .GridColumnStyles(1).Width = 60
                .GridColumnStyles(2).Width = 60
            End With

            With gri_ListeTemoin.TableStyles(0)
                .GridColumnStyles(1).HeaderText = cbo_Filtre.LabelText
                .GridColumnStyles(1).Width = 60
                .GridColumnStyles(2).Width = 60
            End With

            cbo_Filtre.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' The export button copies the text, tooltip and image of the chosen item; when called with
    ''' Nothing, as from the main button click, it keeps its current look.
    ''' </summary>
    Private Sub Formulaire_Agencer_Export(ByVal p_Id_Export As dicTypeExportFichier.eTypeExportFichier, ByVal p_Item As ToolStripItem)
        If p_Item IsNot Nothing Then
            btn_ts_Source_Export.Text = p_Item.Text
            btn_ts_Source_Export.ToolTipText = p_Item.ToolTipText
            btn_ts_Source_Export.Image = p_Item.Image
        End If
    End Sub

    ''' <summary>
    ''' Fills the environment dataset through the application layer; its row count drives the témoin
    ''' grid height in Formulaire_Agencer.
    ''' </summary>
    Private Sub Formulaire_Charger_Env_Source()

        Dim _App_Env As New ReflexClient.AppLayer.claAppEnv(_oBag)
        _ds_Env_Source = New ReflexClient.Common.dsEnv0

        _App_Env.Fill_Liste_Env_Source(_ds_Env_Source)

    End Sub

    ''' <summary>
    ''' Binds the table-label dictionary through a BindingSource so each entry's Key is the table id
    ''' and its Value the label; selecting index 0 fires the change event, which is ignored because
    ''' _FormulaireCharge is still False.
    ''' </summary>
    Private Sub Formulaire_Charger_Combo_Table()

        _App_Schema.Init_TablesCube_Libelles_Annexes_Consolidables()

        cbo_Table.DataSource = New BindingSource(_App_Schema.LibellesTables, Nothing)
        cbo_Table.ValueMember = "Key"
        cbo_Table.DisplayMember = "Value"
        cbo_Table.SelectedIndex = 0

    End Sub


    ''' <summary>
    ''' For a table with a parent, builds a two-column table of consolidated code and label, named
    ''' like the codes table, fills it with the parent table's consolidated codes and binds it to
    ''' cbo_Filtre, which shows labels and returns codes. Returns True on every path; with no
    ''' parent, cbo_Filtre is left untouched.
    ''' </summary>
    Private Function Formulaire_Charger_Combo_Parent() As Boolean

        Dim _libelleTableParent As String = ""


        If _oSchemaTable.Id_Table_Parent = 0 Then
            Return True
        End If

        ' Charger la liste des valeurs
        ds_ListeParent = New DataSet()
        Dim _dt As DataTable = New DataTable(ds_ListeCodes.crmks_consolidation.TableName)

        _dt.Columns.Add(ds_ListeCodes.crmks_consolidation.cod_consolidationColumn.ColumnName, GetType(System.String))
        _dt.Columns.Add(ds_ListeCodes.crmks_consolidation.lib_consolidationColumn.ColumnName, GetType(System.String))
        ds_ListeParent.Tables.Add(_dt)

        _App_Conso.Fill_Liste_Codes_Consolides(ds_ListeParent, _oSchemaTable.Id_Table_Parent)

        _App_Schema.LibellesTables.TryGetValue(_oSchemaTable.Id_Table_Parent, _libelleTableParent)

        With cbo_Filtre
            .LabelText = _libelleTableParent
            .DataSource = ds_ListeParent.Tables(0)
            .DisplayMember = ds_ListeCodes.crmks_consolidation.lib_consolidationColumn.ColumnName ' "lib_consolidation"
            .ValueMember = ds_ListeCodes.crmks_consolidation.cod_consolidationColumn.ColumnName '"cod_consolidation"

            ' An empty parent list leaves no selection; Codes_Filtrer_Liste and
            ' Temoin_Filtrer_Liste then add a condition that no row can meet.
            If ds_ListeParent.Tables(0).Rows.Count = 0 Then
                .SelectedIndex = -1
            Else
                .SelectedIndex = 0
            End If
        End With ' cbo_Filtre

        Return True

    End Function

    ''' <summary>
    ''' Example: 0 rows shows nothing, 1 row shows the singular text, and 42 rows show the plural
    ''' text with %1 replaced by 42.
    ''' </summary>
    Private Sub Formulaire_afficher_statut()
        If dv_ListeCodes.Count = 0 Then
            lbl_nb_lignes.Text = ""
        ElseIf dv_ListeCodes.Count = 1 Then
            lbl_nb_lignes.Text = g_Local.GetText(Asy.IdRes, "_#1520", "1 ligne")
        Else
            lbl_nb_lignes.Text = g_Local.GetText(Asy.IdRes, "_#1521", "%1 lignes", dv_ListeCodes.Count)
        End If
    End Sub

    ''' <summary>
    ''' Runs on its own thread: builds the waiting window centred over this form, hands it the
    ''' wait-handle array and shows it modally, which blocks this thread until the window closes.
    ''' The export methods wait on the handle before exporting and close the window through Invoke
    ''' when they are done.
    ''' </summary>
    Private Sub Thread_Fenetre_Attente(ByVal p_Titre As Object)
        Dim _frm As frmSynchro
        _frmAttente = New frmSynchro
        _frm = _frmAttente
        _frm.Top = Top + (Height - _frm.Height) \ 2
        _frm.Left = Left + (Width - _frm.Width) \ 2
        _frm.EventHandle = _EventHandle
        _frm.AfficherBoutonAnnuler = True
        _frm.TitreProgression = CStr(p_Titre)
        _frm.EtatProgression = ""
        _frm.PourcentageProgression = 0
        _frm.Formulaire_Configurer()
        _frm.ShowDialog()
        _frm = Nothing
        _frmAttente = Nothing
    End Sub


#Region "Codes "

    ''' <summary>
    ''' Builds the six columns of the codes grid; column 3 uses the colour column type, and every
    ''' column raises CellFormat to Codes_FormatterCellules, which Codes_Deconnecter_Evenements
    ''' removes on close.
    ''' </summary>
    Private Sub Codes_Init_Grille()

        Dim _gts As New DataGridTableStyle
        Dim _gtcs() As VSDataGridTextBoxColumn = New VSDataGridTextBoxColumn(5) {}
        Dim i As Integer


        For i = 0 To 5
            If i = 3 Then
                _gtcs(i) = New VSDataGridColorTextBoxColumn(i)
                AddHandler _gtcs(i).CellFormat, AddressOf Codes_FormatterCellules
            Else
                _gtcs(i) = New VSDataGridTextBoxColumn(i)
                AddHandler _gtcs(i).CellFormat, AddressOf Codes_FormatterCellules
            End If
        Next

        With gri_ListeCodes
            .CaptionText = ""
            .CaptionVisible = False
            .RowSelectionEnabled = True

            ' The style is added before its columns are filled in; the grid applies it only to a
            ' bound table whose name equals its MappingName.
            .TableStyles.Add(_gts)

            ' Export
            .ExportAutoFitRows = 100
            .ExportStartStepMessage = g_Local.GetText(Asy.IdRes, "_#1022", "Ouverture du tableur")
            .ExportLinesStepMessage = g_Local.GetText(Asy.IdRes, "_#1023", "Transfert des lignes #1 à #2")
            .ExportBusyMessage = g_Local.GetText(Asy.IdRes, "_#0759", "Excel est occupé. Veuillez essayer plus tard après avoir fermé l'application Excel.")
        End With

        With _gts
            .GridColumnStyles.AddRange(_gtcs)

            .GridLineColor = Color.White
            .GridLineStyle = DataGridLineStyle.None
            .HeaderBackColor = SystemColors.Control
            .HeaderForeColor = SystemColors.ControlText
            .MappingName = ds_ListeCodes.crmks_consolidation.TableName
            .ReadOnly = True
            .RowHeadersVisible = False
            .AllowSorting = True


            With _gtcs(0) ' Env
                .HeaderText = g_Local.GetText(Asy.IdRes, "_#1507", "Env.")
                .MappingName = ds_ListeCodes.crmks_consolidation.cod_env_consolidationColumn.ColumnName ' "cod_env_consolidation"
                .ColumnType = eTextBoxColumnType.Text
                .ReadOnly = True
                .Width = 30
            End With

            With _gtcs(1) ' Parent
                ' The header and width of this column are reset for each table by
                ' Formulaire_Agencer_Table.
                .HeaderText = ""
                .MappingName = ds_ListeCodes.crmks_consolidation.cod_parent_sourceColumn.ColumnName ' "cod_parent_source"
                .ColumnType = eTextBoxColumnType.Text
                .ReadOnly = True
                .Width = 60
            End With

            With _gtcs(2) ' Code source
                .HeaderText = g_Local.GetText(Asy.IdRes, "_#0091", "Code")
                .MappingName = ds_ListeCodes.crmks_consolidation.cod_sourceColumn.ColumnName '"cod_source"
                .ColumnType = eTextBoxColumnType.Text
                .ReadOnly = True
                .Width = 60
            End With

            With _gtcs(3) ' Libellé source
                .HeaderText = g_Local.GetText(Asy.IdRes, "_#0092", "Libellé")
                .MappingName = ds_ListeCodes.crmks_consolidation.lib_sourceColumn.ColumnName '"lib_Source"
                .ColumnType = eTextBoxColumnType.Text
                .ReadOnly = True
                .Autosize = True
            End With

            With _gtcs(4) ' Code consolidé
                .HeaderText = g_Local.GetText(Asy.IdRes, "_#1508", "Code consolidé")
                .MappingName = ds_ListeCodes.crmks_consolidation.cod_consolidationColumn.ColumnName '"cod_consolidation"
                .ColumnType = eTextBoxColumnType.Text
                .ReadOnly = True
                .Width = 120
            End With

            With _gtcs(5) ' Libellé consolidé
                .HeaderText = g_Local.GetText(Asy.IdRes, "_#1509", "Libellé consolidé")
                .MappingName = ds_ListeCodes.crmks_consolidation.lib_consolidationColumn.ColumnName
                .ColumnType = eTextBoxColumnType.Text
                .ReadOnly = True
                .Autosize = True
            End With

        End With

        gri_ListeCodes.CalcAutosize()

    End Sub

    ''' <summary>
    ''' Removes the CellFormat handler from every text-box column of the grid's first style; any
    ''' exception is swallowed so that closing goes on.
    ''' </summary>
    Private Sub Codes_Deconnecter_Evenements()
        Dim _ts As DataGridTableStyle
        Try
            If gri_ListeCodes.TableStyles.Count > 0 Then
                _ts = gri_ListeCodes.TableStyles(0)
                For Each _gcs As DataGridColumnStyle In _ts.GridColumnStyles
                    If TypeOf _gcs Is VSDataGridTextBoxColumn Then
                        RemoveHandler DirectCast(_gcs, VSDataGridTextBoxColumn).CellFormat, AddressOf Codes_FormatterCellules
                    End If
                Next
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the codes for the table chosen in cbo_Table: the selected value, converted to Short,
    ''' is the key into the schema's tables.
    ''' </summary>
    Private Sub Codes_Charger_Liste()

        _Chargement_EnCours = True

        _oSchemaTable = g_AppLayer.Schema.Tables(CShort(cbo_Table.SelectedValue))

        _App_Schema.LibellesTables.TryGetValue(_oSchemaTable.Id_Table, _Libelle_Table)
        gri_ListeCodes.CaptionText = g_Local.GetText(Asy.IdRes, "_#2077", "Codes de consolidation de la table %1", _Libelle_Table)

        ' Charger la liste de la table parent.
        ' On le fait en premier pour pouvoir définir les VisibleColumnIds...
        Formulaire_Charger_Combo_Parent()

        ' Configurer les colonnes de la grille.
        ' Cela dépend de la table sélectionnée.
        Formulaire_Agencer_Table()

        ' Fills ds_ListeCodes for the current table; a new DataView is built each time and has no
        ' sort or filter until Codes_Filtrer_Liste runs.
        _App_Conso.Fill_Liste_Codes(ds_ListeCodes, _oSchemaTable)

        dv_ListeCodes = New DataView
        dv_ListeCodes.Table = ds_ListeCodes.Tables(0)

        gri_ListeCodes.DataSource = dv_ListeCodes
        gri_ListeCodes.DataMember = ""

        ' The grid filter is linked to the grid and rebuilt for the new data; its FilterChanged
        ' event is ignored while _Chargement_EnCours is set.
        grf_ListeCodes.DataGrid = gri_ListeCodes
        grf_ListeCodes.KeySensitive = True
        grf_ListeCodes.BuildFilter()

        _Chargement_EnCours = False
    End Sub

    ''' <summary>
    ''' Sorts by source label, then environment, then source code, so rows with the same label sit
    ''' together, which Action_Selectionner_Libelles_Identiques needs to find its groups.
    ''' </summary>
    Private Sub Codes_Trier_par_Lib_Source()

        _SortString_ListeCodes = ds_ListeCodes.crmks_consolidation.lib_sourceColumn.ColumnName & "," & _
                                ds_ListeCodes.crmks_consolidation.cod_env_consolidationColumn.ColumnName & "," & _
                                ds_ListeCodes.crmks_consolidation.cod_sourceColumn.ColumnName

        Codes_Filtrer_Liste()
        Temoin_Filtrer_Liste()
    End Sub

    ''' <summary>
    ''' Sorts by consolidated code, then environment and consolidated label, then source label and
    ''' code, so rows already consolidated together are adjacent.
    ''' </summary>
    Private Sub Codes_Trier_par_Cod_Consolidation()

        _SortString_ListeCodes = ds_ListeCodes.crmks_consolidation.cod_consolidationColumn.ColumnName & "," & _
                                ds_ListeCodes.crmks_consolidation.cod_env_consolidationColumn.ColumnName & "," & _
                                ds_ListeCodes.crmks_consolidation.lib_consolidationColumn.ColumnName & "," & _
                                ds_ListeCodes.crmks_consolidation.lib_sourceColumn.ColumnName & "," & _
                                ds_ListeCodes.crmks_consolidation.cod_sourceColumn.ColumnName

        Codes_Filtrer_Liste()
        Temoin_Filtrer_Liste()
    End Sub

    ''' <summary>
    ''' Rebuilds the codes view filter from scratch each time from the parent condition for child
    ''' tables, a fixed source-code exclusion, the non-consolidated option (empty consolidated codes
    ''' have length 0) and the user's grid filter when it parses. The selection is cleared first
    ''' because row indexes change.
    ''' </summary>
    Private Sub Codes_Filtrer_Liste()
        Dim _filter As String = ""

        gri_ListeCodes.UnSelectAllRows()

        ' Example: for a child table whose parent combo holds code P1, only rows with
        ' cod_parent_consolidation P1 remain; if the parent has no consolidated codes, the
        ' condition 1=2 empties the view.
        If _oSchemaTable.Id_Table_Parent > 0 Then
            If ds_ListeParent.Tables(0).Rows.Count > 0 Then
                SqlTools.addAnd(_filter, "cod_parent_consolidation = " & SqlTools.PrepareString(CStr(cbo_Filtre.SelectedValueMember), True))
            Else
                SqlTools.addAnd(_filter, "1=2")
            End If
        End If

        ' Rows whose source code equals the literal n_r are excluded whatever the other options
        ' are.
        SqlTools.addAnd(_filter, "cod_source <> 'n_r'")

        ' Filtre des non consolidés
        If chk_Filtre_NonConsolide.Checked Then SqlTools.addAnd(_filter, "LEN(cod_consolidation) = 0")

        ' Filtre standard
        If Not grf_ListeCodes.SyntaxError Then
            SqlTools.addAnd(_filter, grf_ListeCodes.Filter)
        End If

        ' If the DataView rejects the combined expression, the view falls back to no filter at all
        ' rather than failing.
        Try
            dv_ListeCodes.RowFilter = _filter
        Catch
            dv_ListeCodes.RowFilter = ""
        End Try
        dv_ListeCodes.Sort = _SortString_ListeCodes

        Formulaire_afficher_statut()

    End Sub

    ''' <summary>
    ''' Applies the grid's standard row brushes, then draws in blue each row in normal state whose
    ''' column 4, the consolidated code, is not empty.
    ''' </summary>
    Private Sub Codes_FormatterCellules(ByVal sender As Object, ByVal e As CalreVo.Controls.VSFormatCellEventArgs)
        gri_ListeCodes.SetRowBrushes(e)
        If gri_ListeCodes.Item(e.Row, 4).ToString().Length > 0 _
            AndAlso e.RowState = eDataGridRowState.Normal Then
            e.ForeBrush = New SolidBrush(Color.Blue)
        End If
    End Sub

#End Region

#Region "Grille des éléments à consolider"

    ''' <summary>
    ''' Three-column basket grid showing the environment, source code and label of the rows waiting
    ''' to be consolidated.
    ''' </summary>
    Private Sub Conso_Init_Grille()

        Dim _gts As New DataGridTableStyle
        Dim _gtcs() As VSDataGridTextBoxColumn = New VSDataGridTextBoxColumn(2) {}
        Dim i As Integer

        For i = 0 To 2
            _gtcs(i) = New VSDataGridTextBoxColumn(i)
            AddHandler _gtcs(i).CellFormat, AddressOf Conso_FormatterCellules
        Next

        With gri_ListeConso
            .CaptionText = ""
            .CaptionVisible = False
            .RowSelectionEnabled = True

            .TableStyles.Add(_gts)
        End With

        With _gts
            .GridColumnStyles.AddRange(_gtcs)

            .GridLineColor = Color.White
            .GridLineStyle = DataGridLineStyle.None
            .HeaderBackColor = SystemColors.Control
            .HeaderForeColor = SystemColors.ControlText
            ' The grid applies this style only to a bound table of this name.
            .MappingName = "crmks_consolidation"
            .ReadOnly = True
            .RowHeadersVisible = False
            .AllowSorting = True


            With _gtcs(0) ' Env
                .HeaderText = g_Local.GetText(Asy.IdRes, "_#1507", "Env.")
                .MappingName = ds_ListeCodes.crmks_consolidation.cod_env_consolidationColumn.ColumnName '"cod_env_consolidation"
                .ColumnType = eTextBoxColumnType.Text
                .ReadOnly = True
                .Width = 30
            End With

            With _gtcs(1) ' Code source
                .HeaderText = g_Local.GetText(Asy.IdRes, "_#0091", "Code")
                .MappingName = ds_ListeCodes.crmks_consolidation.cod_sourceColumn.ColumnName ' "cod_source"
                .ColumnType = eTextBoxColumnType.Text
                .ReadOnly = True
                .Width = 50
            End With

            With _gtcs(2) ' Libellé source
                .HeaderText = g_Local.GetText(Asy.IdRes, "_#0092", "Libellé")
                .MappingName = ds_ListeCodes.crmks_consolidation.lib_sourceColumn.ColumnName '"lib_Source"
                .ColumnType = eTextBoxColumnType.Text
                .ReadOnly = True
                .Autosize = True
            End With

        End With

        gri_ListeConso.CalcAutosize()

    End Sub

    Private Sub Conso_Deconnecter_Evenements()
        Dim _ts As DataGridTableStyle
        Try
            If gri_ListeConso.TableStyles.Count > 0 Then
                _ts = gri_ListeConso.TableStyles(0)
                For Each _gcs As DataGridColumnStyle In _ts.GridColumnStyles
                    If TypeOf _gcs Is VSDataGridTextBoxColumn Then
                        RemoveHandler DirectCast(_gcs, VSDataGridTextBoxColumn).CellFormat, AddressOf Conso_FormatterCellules
                    End If
                Next
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Binds the basket grid to a view over ds_ListeConso, so rows imported into or removed from it
    ''' show at once.
    ''' </summary>
    Private Sub Conso_Charger_Liste()
        dv_ListeConso = New DataView
        dv_ListeConso.Table = ds_ListeConso.Tables(0)
        gri_ListeConso.DataSource = dv_ListeConso
        gri_ListeConso.DataMember = ""
    End Sub

    ''' <summary>
    ''' Clears any filter and sorts the basket like the codes list sorted by label.
    ''' </summary>
    Private Sub Conso_Filtrer_Liste()
        dv_ListeConso.RowFilter = ""
        dv_ListeConso.Sort = ds_ListeConso.crmks_consolidation.lib_sourceColumn.ColumnName & "," & _
                            ds_ListeConso.crmks_consolidation.cod_env_consolidationColumn.ColumnName & "," & _
                            ds_ListeConso.crmks_consolidation.cod_sourceColumn.ColumnName
    End Sub

    Private Sub Conso_FormatterCellules(ByVal sender As Object, ByVal e As CalreVo.Controls.VSFormatCellEventArgs)
        gri_ListeConso.SetRowBrushes(e)
    End Sub

    ''' <summary>
    ''' Copies a codes row into the basket unless a row with the same environment, parent and source
    ''' code is already there, so adding the same selection twice does not duplicate it; ImportRow
    ''' copies the row and leaves the codes row unchanged.
    ''' </summary>
    Private Sub Conso_Ajouter_Row_a_Consolider(ByVal p_Row As dsConsolidation1.crmks_consolidationRow)

        If ds_ListeConso.crmks_consolidation.ExistsCode(p_Row.id_env_source, p_Row.cod_parent_source, p_Row.cod_source) Then
            Exit Sub
        End If

        ds_ListeConso.crmks_consolidation.ImportRow(p_Row)

    End Sub

    ''' <summary>
    ''' Walks the selection in order and keeps the index of the last consolidated row, provided
    ''' every consolidated row selected has the same code. Example: rows 4 (code X), 5 (none) and 7
    ''' (code X) give 7; if row 7 had code Y the result is -1, since no single reference label
    ''' exists.
    ''' </summary>
    Private Sub Conso_Definir_RowIndex_Reference_Selection()
        Dim _dv As DataView = gri_ListeCodes.DataSource
        Dim _RowIndex As Integer
        Dim _Row As ReflexClient.Common.dsConsolidation1.crmks_consolidationRow
        Dim _Cod_consolidation As String = String.Empty

        _RowIndex_Reference_Selection = -1
        _RowIndex = gri_ListeCodes.GetSelection_FirstRowIndex

        Do While _RowIndex > -1
            _Row = _dv(_RowIndex).Row
            If String.IsNullOrEmpty(_Row.cod_consolidation) = False Then
                ' Vérifier que cette ligne a le même code consolidé que les lignes précédentes
                ' Sinon, on ne pourra pas déterminer le lib_consolidation de référence
                If _RowIndex_Reference_Selection > -1 AndAlso _
                    _Cod_consolidation <> _Row.cod_consolidation Then
                    _RowIndex_Reference_Selection = -1
                    Exit Sub
                End If

                _RowIndex_Reference_Selection = _RowIndex
                _Cod_consolidation = _Row.cod_consolidation
            End If
            _RowIndex = gri_ListeCodes.GetSelection_NextRowIndex(_RowIndex)
        Loop

    End Sub

    ''' <summary>
    ''' The consolidate and reset buttons are enabled only while the basket holds at least one row.
    ''' </summary>
    Private Sub Conso_Agencer()
        If ds_ListeConso.crmks_consolidation.Count = 0 Then
            btn_Consolider.Enabled = False
            btn_RAZ.Enabled = False
        Else
            btn_Consolider.Enabled = True
            btn_RAZ.Enabled = True
        End If
    End Sub
#End Region

#Region "Liste participant aux codes consolidés courants"

    ''' <summary>
    ''' Four-column read-only grid listing the other rows that share the current row's consolidated
    ''' code; its rows cannot be selected and sorting is off, so its order follows the codes view.
    ''' </summary>
    Private Sub Temoin_Init_Grille()

        Dim _gts As New DataGridTableStyle
        Dim _gtcs() As CalreVo.Controls.VSDataGridTextBoxColumn = New CalreVo.Controls.VSDataGridTextBoxColumn(3) {}
        Dim i As Integer

        For i = 0 To 3
            _gtcs(i) = New VSDataGridTextBoxColumn(i)
            AddHandler _gtcs(i).CellFormat, AddressOf Temoin_FormatterCellules
        Next

        With gri_ListeTemoin
            .CaptionText = ""
            .CaptionVisible = False
            .RowSelectionEnabled = False

            .TableStyles.Add(_gts)
            .ReadOnly = True
        End With

        With _gts
            .GridColumnStyles.AddRange(_gtcs)

            .GridLineColor = Color.White
            .GridLineStyle = DataGridLineStyle.None
            .HeaderBackColor = SystemColors.Control
            .HeaderForeColor = SystemColors.ControlText
            .MappingName = "crmks_consolidation"
            .ReadOnly = True
            .RowHeadersVisible = False
            .AllowSorting = False


            With _gtcs(0) ' Env
                .HeaderText = g_Local.GetText(Asy.IdRes, "_#1507", "Env.")
                .MappingName = ds_ListeCodes.crmks_consolidation.cod_env_consolidationColumn.ColumnName '"cod_env_consolidation"
                .ColumnType = eTextBoxColumnType.Text
                .ReadOnly = True
                .Width = 30
            End With

            With _gtcs(1) ' Parent
                .HeaderText = ""
                .MappingName = ds_ListeCodes.crmks_consolidation.cod_parent_sourceColumn.ColumnName ' "cod_parent_source"
                .ColumnType = eTextBoxColumnType.Text
                .ReadOnly = True
                .Width = 60
            End With

            With _gtcs(2) ' Code source
                .HeaderText = g_Local.GetText(Asy.IdRes, "_#0091", "Code")
                .MappingName = ds_ListeCodes.crmks_consolidation.cod_sourceColumn.ColumnName ' "cod_source"
                .ColumnType = eTextBoxColumnType.Text
                .ReadOnly = True
                .Width = 120
            End With

            With _gtcs(3) ' Libellé source
                .HeaderText = g_Local.GetText(Asy.IdRes, "_#0092", "Libellé")
                .MappingName = ds_ListeCodes.crmks_consolidation.lib_sourceColumn.ColumnName '"lib_Source"
                .ColumnType = eTextBoxColumnType.Text
                .ReadOnly = True
                .Autosize = True
            End With

        End With

        gri_ListeTemoin.CalcAutosize()

    End Sub

    Private Sub Temoin_Deconnecter_Evenements()
        Dim _ts As DataGridTableStyle
        Try
            If gri_ListeTemoin.TableStyles.Count > 0 Then
                _ts = gri_ListeTemoin.TableStyles(0)
                For Each _gcs As DataGridColumnStyle In _ts.GridColumnStyles
                    If TypeOf _gcs Is VSDataGridTextBoxColumn Then
                        RemoveHandler DirectCast(_gcs, VSDataGridTextBoxColumn).CellFormat, AddressOf Temoin_FormatterCellules
                    End If
                Next
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Second view over the same codes table, so consolidated codes written into ds_ListeCodes
    ''' appear here after refiltering, without a reload.
    ''' </summary>
    Private Sub Temoin_Charger_Liste()

        dv_ListeTemoin = New DataView
        dv_ListeTemoin.Table = ds_ListeCodes.Tables(0)
        gri_ListeTemoin.DataSource = dv_ListeTemoin
        gri_ListeTemoin.DataMember = ""

    End Sub

    ''' <summary>
    ''' Shows every other row with the current row's consolidated code, the current row being
    ''' excluded only when both source code and environment match, limited to the selected parent
    ''' for child tables. Example: current row env 1, code A12, consolidated GRP lists rows with GRP
    ''' except env 1 / A12; an env 2 row with code A12 stays.
    ''' </summary>
    Private Sub Temoin_Filtrer_Liste()

        Dim _cod_consolidation_courant As String = ""
        Dim _cod_source_courant As String = ""
        Dim _id_env_source_courant As Short = 0
        Dim sqlFilter As String = ""

        Dim _drv As DataRowView
        Dim _drw As dsConsolidation1.crmks_consolidationRow

        ' With no current row the three values stay empty or zero, which hides the témoin label
        ' and grid below.
        If gri_ListeCodes.CurrentRowIndex > -1 Then
            _drv = dv_ListeCodes.Item(gri_ListeCodes.CurrentRowIndex)
            _drw = _drv.Row
            _id_env_source_courant = _drw.id_env_source
            _cod_source_courant = _drw.cod_source
            _cod_consolidation_courant = _drw.cod_consolidation
        End If

        If _cod_consolidation_courant.Length > 0 Then
            ' La ligne courante fait partie d'une consolidation.
            ' On va rechercher quels autres éléments de la liste ont aussi ce même code consolidé.
            sqlFilter = "cod_consolidation = " & SqlTools.PrepareString(_cod_consolidation_courant, True) &
                        " AND (cod_source <> " & SqlTools.PrepareString(_cod_source_courant, True) &
                        " OR id_env_source <> " & _id_env_source_courant & ")"


            If _oSchemaTable.Id_Table_Parent > 0 Then
                If ds_ListeParent.Tables(0).Rows.Count > 0 Then
                    SqlTools.addAnd(sqlFilter, "cod_parent_consolidation = " & SqlTools.PrepareString(CStr(cbo_Filtre.SelectedValueMember), True))
                Else
                    SqlTools.addAnd(sqlFilter, "1=2")
                End If
            End If

            dv_ListeTemoin.RowFilter = sqlFilter

            If dv_ListeTemoin.Count > 0 Then
                ' Il y a des éléments associés au code consolidé courant.
                ' On les affiche.
                dv_ListeTemoin.Sort = dv_ListeCodes.Sort
                ' The label names the shared code, and the grid is shown only when at least one
                ' other row carries it.
                lbl_Temoin.Text = g_Local.GetText(Asy.IdRes, "_#1510", "Le code consolidé '%1' de la ligne courante est aussi associé aux lignes suivantes", _cod_consolidation_courant) & " :"
                lbl_Temoin.Visible = True
                gri_ListeTemoin.Visible = True
            Else
                ' Le code consolidé de la ligne courante n'est associé à aucune autre ligne
                ' On ne montre donc pas la liste Témoin.
                lbl_Temoin.Text = g_Local.GetText(Asy.IdRes, "_#1511",
                    "Le code consolidé '%1' de la ligne courante n'est associé à aucune autre ligne.", _
                    _cod_consolidation_courant)
                lbl_Temoin.Visible = True
                gri_ListeTemoin.Visible = False
            End If
        Else
            ' La ligne courante ne fait pas partie d'une consolidation.
            ' On ne montre donc pas la liste Témoin.
            lbl_Temoin.Visible = False
            gri_ListeTemoin.Visible = False
        End If
    End Sub

    Private Sub Temoin_FormatterCellules(ByVal sender As Object, ByVal e As CalreVo.Controls.VSFormatCellEventArgs)
        gri_ListeTemoin.SetRowBrushes(e)
    End Sub

#End Region

    ''' <summary>
    ''' On a table change, reloads the data and parent list, reapplies the kept sort and the
    ''' filters, empties the basket since its rows belong to the old table, and returns focus to the
    ''' codes grid.
    ''' </summary>
    Private Sub Action_Changer_Table()
        Codes_Charger_Liste()
        Codes_Filtrer_Liste()
        Temoin_Filtrer_Liste()
        Action_RAZ_Consolidation()
        gri_ListeCodes.SetFocus()
    End Sub

    ''' <summary>
    ''' A parent change needs no reload, because narrowing to the parent is done by the view filter
    ''' on cod_parent_consolidation; the basket is emptied as well.
    ''' </summary>
    Private Sub Action_Changer_Parent()
        Codes_Filtrer_Liste()
        Temoin_Filtrer_Liste()
        Action_RAZ_Consolidation()
        gri_ListeCodes.SetFocus()
    End Sub

    ''' <summary>
    ''' Copies every selected codes row into the basket in selection order, then updates the basket
    ''' buttons. Returns False with a message when nothing is selected; the chained callers ignore
    ''' the result and rely on the next step exiting on an empty basket.
    ''' </summary>
    Private Function Action_Ajouter_Codes_a_Consolider() As Boolean
        Dim _dv As DataView = gri_ListeCodes.DataSource
        Dim _RowIndex As Integer
        Dim _Row As DataRow

        If gri_ListeCodes.GetSelection_Count() = 0 And gri_ListeCodes.RowSelectionEnabled Then
            MsgBox(g_Local.GetText(Asy.IdRes, "_#0405", "Merci de sélectionner une ligne au préalable."), MsgBoxStyle.Information, "")
            Return False
        End If

        _RowIndex = gri_ListeCodes.GetSelection_FirstRowIndex

        Do While _RowIndex > -1
            _Row = _dv(_RowIndex).Row
            Conso_Ajouter_Row_a_Consolider(_Row)
            _RowIndex = gri_ListeCodes.GetSelection_NextRowIndex(_RowIndex)
        Loop

        Conso_Agencer()

        Return True
    End Function

    ''' <summary>
    ''' Removes the selected basket rows walking from the last selected index back to the first, so
    ''' each removal only shifts rows already visited; walking forward would leave later indexes
    ''' pointing at the wrong rows.
    ''' </summary>
    Private Function Action_Retirer_Codes_a_Consolider() As Boolean
        Dim _dv As DataView = gri_ListeConso.DataSource
        Dim _RowIndex As Integer
        Dim _Row As DataRow

        If gri_ListeConso.GetSelection_Count() = 0 And gri_ListeConso.RowSelectionEnabled Then
            Return False
        End If

        _RowIndex = gri_ListeConso.GetSelection_LastRowIndex

        Do While _RowIndex > -1
            _Row = _dv(_RowIndex).Row
            ds_ListeConso.crmks_consolidation.Removecrmks_consolidationRow(_Row)
            _RowIndex = gri_ListeConso.GetSelection_PrevRowIndex(_RowIndex)
        Loop

        Conso_Agencer()

        Return True
    End Function


    ''' <summary>
    ''' Empties the basket dataset and disables its buttons.
    ''' </summary>
    Private Sub Action_RAZ_Consolidation()
        ds_ListeConso.Clear()
        Conso_Agencer()
    End Sub

    ''' <summary>
    ''' Searches from after the last selected row when several are selected, from the selected row
    ''' when only one is, otherwise from the current row or the first row. It finds the first run of
    ''' adjacent rows whose trimmed source labels match ignoring case, and selects that run.
    ''' </summary>
    Private Sub Action_Selectionner_Libelles_Identiques()
        Dim _dv As DataView = gri_ListeCodes.DataSource
        Dim _row As DataRow
        Dim _lib_source As String = ""
        Dim _SelCount As Integer
        Dim _IndexDebut As Integer = 0
        Dim _IndexDeb_Repere As Integer = -1
        Dim _IndexFin_Repere As Integer = -1
        Dim i As Integer

        If _dv.Count < 2 Then Exit Sub

        _SelCount = gri_ListeCodes.GetSelection_Count()

        If _SelCount > 0 Then
            _IndexDebut = gri_ListeCodes.GetSelection_LastRowIndex() + 1
            If _SelCount = 1 Then
                ' S'il n'y a qu'une seule ligne sélectionnée, on repart de cette ligne
                _IndexDebut = _IndexDebut - 1
            End If
        Else
            _IndexDebut = gri_ListeCodes.CurrentRowIndex()
            If _IndexDebut = -1 Then _IndexDebut = 0
        End If

        ' Starting on the last row leaves no following row to compare with, so no run can be
        ' found.
        If _IndexDebut >= _dv.Count - 1 Then Exit Sub

        ' Example from index 2 with labels A, B, b, C at 2 to 5: A opens a run; B differs with no
        ' match yet, so a new run opens at 3; b matches B ignoring case, so the run ends at 4; C
        ' differs after a match, so the loop stops and rows 3 to 4 are selected.
        For i = _IndexDebut To _dv.Count - 1
            _row = _dv.Item(i).Row

            If _IndexDeb_Repere = -1 Then
                ' Ligne de repère
                _IndexDeb_Repere = i
                _lib_source = _row("lib_source").trim
            Else
                If String.Compare(_row("lib_source").trim, _lib_source, True) = 0 Then
                    ' Ligne trouvée
                    _IndexFin_Repere = i
                Else
                    If _IndexFin_Repere > -1 Then Exit For
                    ' Nouvelle ligne de repère
                    _IndexDeb_Repere = i
                    _lib_source = _row("lib_source").trim
                End If
            End If
        Next

        If _IndexFin_Repere > -1 Then
            ' The selection is reset, the range selected, then each end is passed to Select, the
            ' first row last.
            gri_ListeCodes.UnSelectAllRows()
            gri_ListeCodes.SelectRange(_IndexDeb_Repere, _IndexFin_Repere)
            gri_ListeCodes.Select(_IndexFin_Repere)
            gri_ListeCodes.Select(_IndexDeb_Repere)
        End If
    End Sub

    ''' <summary>
    ''' Consolidates the basket using one codes row as reference, which must lie within the selected
    ''' range. With p_flag_code_consolide set and a consolidated code already on that row, the
    ''' basket joins that code and label; otherwise the row's own source code and label become the
    ''' consolidated code and label.
    ''' </summary>
    Private Sub Action_Modification_Rapide_Consolidation(ByVal p_RowIndex_ref As Integer, _
                                                        ByVal p_flag_code_consolide As Boolean)
        Dim _Row As ReflexClient.Common.dsConsolidation1.crmks_consolidationRow
        Dim _cod_parent As String = String.Empty
        Dim _cod_consolidation As String = String.Empty
        Dim _lib_consolidation As String = String.Empty

        If ds_ListeConso.crmks_consolidation.Count = 0 Then Exit Sub
        If gri_ListeCodes.GetSelection_Count() = 0 Then Exit Sub
        If p_RowIndex_ref = -1 Then Exit Sub
        If p_RowIndex_ref < gri_ListeCodes.GetSelection_FirstRowIndex Then Exit Sub
        If p_RowIndex_ref > gri_ListeCodes.GetSelection_LastRowIndex Then Exit Sub

        ' For child tables, the parent code chosen in cbo_Filtre is passed with the consolidation.
        If _oSchemaTable.Id_Table_Parent > 0 Then
            _cod_parent = CType(cbo_Filtre.SelectedValueMember, String)
        End If

        _Row = dv_ListeCodes.Item(p_RowIndex_ref).Row

        If p_flag_code_consolide = True _
            AndAlso String.IsNullOrWhiteSpace(_Row.cod_consolidation) = False Then
            _cod_consolidation = _Row.cod_consolidation
            _lib_consolidation = _Row.lib_consolidation
        Else
            _cod_consolidation = _Row.cod_source
            _lib_consolidation = _Row.lib_source
        End If

        ' On success the same code and label are written into the matching codes rows, which also
        ' empties the basket; on failure the layer's error message is shown and the codes rows and
        ' basket keep their contents.
        If _App_Conso.Update_Liste_Conso(ds_ListeConso, _
                                        _oSchemaTable, _
                                        _cod_parent, _
                                        _cod_consolidation, _
                                        _lib_consolidation) Then
            ' Succès..
            Action_MAJ_Dataset_Codes(_cod_consolidation, _lib_consolidation)
        Else
            ' Echec..
            MsgBox(g_Local.GetText(Asy.IdRes, "_#1499", "Consolidation impossible") & " : " & _App_Conso.ErrorMsg, MsgBoxStyle.Critical, Me.Text)
        End If

    End Sub


    ''' <summary>
    ''' Opens the entry dialog on the basket. The dialog receives the same basket dataset and view
    ''' objects, the current row's source code as preferred code and, for child tables, the selected
    ''' parent code. Only an OK result writes the chosen code and label back into the codes rows.
    ''' </summary>
    Private Sub Action_Saisie_Consolidation(ByVal p_Focus_btn_OK As Boolean)
        Dim _frm As frmCubeConsoSaisie
        Dim _Row As ReflexClient.Common.dsConsolidation1.crmks_consolidationRow
        Dim _cod_parent As String = String.Empty

        ' An empty basket opens nothing, which is how the chained callers end after an empty
        ' selection.
        If ds_ListeConso.crmks_consolidation.Count = 0 Then Exit Sub

        _frm = New frmCubeConsoSaisie
        _frm.ds_ListeConso = Me.ds_ListeConso
        _frm.dv_ListeConso = Me.dv_ListeConso
        If gri_ListeCodes.CurrentRowIndex > -1 Then
            _Row = dv_ListeCodes.Item(gri_ListeCodes.CurrentRowIndex).Row
            _frm.Cod_Prefere = _Row.cod_source
        End If
        _frm.Flag_Focus_btn_OK = p_Focus_btn_OK

        If _oSchemaTable.Id_Table_Parent > 0 Then
            _cod_parent = CType(cbo_Filtre.SelectedValueMember, String)
        End If

        _frm.Formulaire_Configurer(_oBag,
                                    _oSchemaTable,
                                    _cod_parent)

        If _frm.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Action_MAJ_Dataset_Codes(_frm.Cod_Consolidation,
                                    _frm.Lib_Consolidation)
        End If

        _frm.Dispose()

    End Sub

    ''' <summary>
    ''' For each basket row, finds the codes row with the same environment, parent and source code
    ''' and writes the new code and label into it, so the grids show the change without a reload;
    ''' then refreshes the témoin list and empties the basket.
    ''' </summary>
    Private Sub Action_MAJ_Dataset_Codes(ByVal p_cod_consolidation As String, _
                                        ByVal p_lib_consolidation As String)
        Dim _Row_source As ReflexClient.Common.dsConsolidation1.crmks_consolidationRow
        Dim _Row_dest As ReflexClient.Common.dsConsolidation1.crmks_consolidationRow

        For Each _drv As DataRowView In dv_ListeConso
            _Row_source = _drv.Row

            _Row_dest = ds_ListeCodes.crmks_consolidation.FindByid_env_sourcecod_parent_sourcecod_source(
                                            _Row_source.id_env_source,
                                            _Row_source.cod_parent_source,
                                            _Row_source.cod_source)

            _Row_dest.cod_consolidation = p_cod_consolidation
            _Row_dest.lib_consolidation = p_lib_consolidation
        Next

        Temoin_Filtrer_Liste()

        ' Effacer liste à consolider
        Action_RAZ_Consolidation()

    End Sub

    ''' <summary>
    ''' Collects only the selected rows that already have a consolidated code into a temporary
    ''' dataset and asks for confirmation. It then sends them to the application layer with an empty
    ''' parent, code and label and, on success, blanks the code and label of the matching codes
    ''' rows.
    ''' </summary>
    Private Sub Action_Supprimer_Consolidation()

        Dim _dv As DataView = gri_ListeCodes.DataSource
        Dim _dsConso As ReflexClient.Common.dsConsolidation1 = New dsConsolidation1
        Dim _Row As ReflexClient.Common.dsConsolidation1.crmks_consolidationRow
        Dim _RowIndex As Integer
        Dim _Titre_Message As String = g_Local.GetText(Asy.IdRes, "_#1512", "Suppression d'une consolidation")

        If gri_ListeCodes.GetSelection_Count() = 0 And gri_ListeCodes.RowSelectionEnabled Then
            MsgBox(g_Local.GetText(Asy.IdRes, "_#0405", "Merci de sélectionner une ligne au préalable."), MsgBoxStyle.Information, _Titre_Message)
            Exit Sub
        End If

        ' Garder seulement les lignes qui sont consolidées
        _RowIndex = gri_ListeCodes.GetSelection_FirstRowIndex

        Do While _RowIndex > -1
            _Row = _dv(_RowIndex).Row
            If _Row.cod_consolidation.Length > 0 Then
                _dsConso.crmks_consolidation.ImportRow(_Row)
            End If
            _RowIndex = gri_ListeCodes.GetSelection_NextRowIndex(_RowIndex)
        Loop

        If _dsConso.crmks_consolidation.Rows.Count = 0 Then
            MsgBox(g_Local.GetText(Asy.IdRes, "_#1513", "Aucune des lignes sélectionnées n'est consolidée."), MsgBoxStyle.Information, _Titre_Message)
            Exit Sub
        End If

        If MsgBox(g_Local.GetText(Asy.IdRes, "_#1514", "Les codes de consolidation des éléments sélectionnés vont être supprimés.") & vbNewLine & _
                    g_Local.GetText(Asy.IdRes, "_#0044", "Confirmez-vous ?"), MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, _Titre_Message) = MsgBoxResult.No Then
            Exit Sub
        End If

        ' La consolidation à supprimer est stockée dans _dsConso.
        ' Enregistrer les modifications de la table consolidation
        ' et mettre à jour les codes consolidés dans la liste des codes.
        If _App_Conso.Update_Liste_Conso(_dsConso, _
                                            _oSchemaTable, _
                                            "", "", "") Then
            For Each _Row In _dsConso.crmks_consolidation.Rows
                Dim _row_Codes As dsConsolidation1.crmks_consolidationRow = ds_ListeCodes.crmks_consolidation.FindByid_env_sourcecod_parent_sourcecod_source(_Row.id_env_source, _Row.cod_parent_source, _Row.cod_source)
                _row_Codes.cod_consolidation = ""
                _row_Codes.lib_consolidation = ""
            Next
        Else
            _Titre_Message = Me.Text
            MsgBox(g_Local.GetText(Asy.IdRes, "_#0051", "Suppression impossible") & " : " & _App_Conso.ErrorMsg, MsgBoxStyle.Critical, _Titre_Message)
            Exit Sub
        End If

        ' Reached only on success; the basket is cleared as in the other consolidating actions.
        Action_RAZ_Consolidation()

    End Sub


    ''' <summary>
    ''' Asks for confirmation and deletes all consolidation codes of the current table through the
    ''' application layer, then reloads that table through Action_Changer_Table so the grid shows
    ''' the emptied codes; on failure the lists are left as they were.
    ''' </summary>
    Private Sub Action_Supprimer_1_table()

        ' Enregistrer les modifications de la table consolidation
        ' et mettre à jour les codes consolidés dans la liste des codes.

        Dim _Titre_Message As String = g_Local.GetText(Asy.IdRes, "_#1512", "Suppression d'une consolidation")
        Dim _libTable As String = ""

        _App_Schema.LibellesTables.TryGetValue(_oSchemaTable.Id_Table, _libTable)
        If MsgBox(g_Local.GetText(Asy.IdRes, "_#1568", "Les codes de consolidation de la table '%1' vont être définitivement supprimés.", _libTable) &
            vbCrLf &
                  g_Local.GetText(Asy.IdRes, "_#0044", "Confirmez-vous ?"), MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, _Titre_Message) = MsgBoxResult.No Then
            Exit Sub
        End If

        If _App_Conso.RAZ_TableConso_1_Table(_oSchemaTable.Id_Table) Then
            ' Succès..
            MsgBox(g_Local.GetText(Asy.IdRes, "_#1569", "Les codes consolidés ont été supprimés."), MsgBoxStyle.Information, _Titre_Message)
        Else
            ' Echec..
            _Titre_Message = Me.Text
            MsgBox(g_Local.GetText(Asy.IdRes, "_#0051", "Suppression impossible") & " : " & _App_Conso.ErrorMsg, MsgBoxStyle.Critical, _Titre_Message)
            Exit Sub
        End If

        Action_RAZ_Consolidation()
        Action_Changer_Table()
    End Sub

    ''' <summary>
    ''' Works like deleting one table but for every table, and asks for two confirmations before
    ''' calling the layer; afterwards the current table is reloaded.
    ''' </summary>
    Private Sub Action_Supprimer_Toutes_tables()

        ' Pour toutes les tables
        ' Enregistrer les modifications de la table consolidation
        ' et mettre à jour les codes consolidés dans la liste des codes.

        Dim _Titre_Message As String = g_Local.GetText(Asy.IdRes, "_#1512", "Suppression d'une consolidation")

        If MsgBox(g_Local.GetText(Asy.IdRes, "_#1570", "Les codes de consolidation de TOUTES LES TABLES vont être définitivement supprimés.") &
            vbCrLf &
                 g_Local.GetText(Asy.IdRes, "_#0044", "Confirmez-vous ?"), MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, _Titre_Message) = MsgBoxResult.No Then
            Exit Sub
        End If

        If MsgBox(g_Local.GetText(Asy.IdRes, "_#1571", "Tous les codes consolidés vont être effacés.") & vbCrLf &
                    g_Local.GetText(Asy.IdRes, "_#1572", "Attention, cette opération est irréversible.") & vbCrLf & vbCrLf &
                    g_Local.GetText(Asy.IdRes, "_#1573", "Voulez-vous vraiment faire cela ?"), MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, _Titre_Message) = MsgBoxResult.No Then
            Exit Sub
        End If

        If _App_Conso.RAZ_TableConso_Entiere() Then
            ' Succès..
            MsgBox(g_Local.GetText(Asy.IdRes, "_#1569", "Les codes consolidés ont été supprimés."), MsgBoxStyle.Information, _Titre_Message)
        Else
            ' Echec..
            _Titre_Message = Me.Text
            MsgBox(g_Local.GetText(Asy.IdRes, "_#0051", "Suppression impossible") & " : " & _App_Conso.ErrorMsg, MsgBoxStyle.Critical, _Titre_Message)
            Exit Sub
        End If

        Action_RAZ_Consolidation()
        Action_Changer_Table()
    End Sub

    ''' <summary>
    ''' Closes the drop-down and records the chosen type as selected, so the main button repeats it
    ''' next time. It then runs the spreadsheet or file export and updates the button's look when an
    ''' item was given.
    ''' </summary>
    Private Sub Action_Exporter(ByVal p_Id_Export As dicTypeExportFichier.eTypeExportFichier,
                                ByVal p_Item As ToolStripItem)

        btn_ts_Source_Export.HideDropDown()


        _dicTypeExportFichier.Select(p_Id_Export)

        If p_Id_Export = dicTypeExportFichier.eTypeExportFichier.Tableur Then
            Grille_Exporter_Tableur()
        Else
            Grille_Exporter_Fichier()
        End If

        Formulaire_Agencer_Export(p_Id_Export, p_Item)
    End Sub

    ''' <summary>
    ''' Shows the waiting window on a separate thread and blocks until the wait handle is set, then
    ''' exports the codes grid to the user's spreadsheet software. In every case it asks the waiting
    ''' window to close through Invoke on its own thread, ignoring errors from that call.
    ''' </summary>
    Private Sub Grille_Exporter_Tableur()

        Dim _Titre As String

        If _oBag.UserGlobalSettings.Tableur.Logiciel = eVSLogicielTableur.Microsoft_Excel Then
            _Titre = g_Local.GetText(Asy.IdRes, "_#0944", "Export %1 de la liste", "Excel")
        Else
            _Titre = g_Local.GetText(Asy.IdRes, "_#0944", "Export %1 de la liste", "OpenOffice")
        End If

        ' Any previous handle is closed before a new unsignalled auto-reset handle replaces it.
        If _EventHandle(0) IsNot Nothing Then _EventHandle(0).Close()
        _EventHandle(0) = New System.Threading.EventWaitHandle(False, System.Threading.EventResetMode.AutoReset)
        Dim _thread As New System.Threading.Thread(AddressOf Thread_Fenetre_Attente)
        _thread.Start(_Titre)
        System.Threading.WaitHandle.WaitAny(_EventHandle)

        Try
            If _oBag.UserGlobalSettings.Tableur.Logiciel = eVSLogicielTableur.Microsoft_Excel Then
                gri_ListeCodes.ExportExcel()
            Else
                gri_ListeCodes.ExportOpenOffice()
            End If
        Finally
            Try
                _frmAttente.Invoke(_frmAttente.Delegate_Attente_Fermer)
            Catch
            End Try
        End Try

    End Sub

    ''' <summary>
    ''' Asks for a target file, then exports the codes grid in the selected format while the waiting
    ''' window is shown, and reports success only when the export returned True.
    ''' </summary>
    Private Sub Grille_Exporter_Fichier()

        Dim _NomFichierExport As String
        Dim _resExport As Boolean

        Dim oDlg As New System.Windows.Forms.SaveFileDialog
        With oDlg
            .Title = g_Local.GetText(Asy.IdRes, "_#1727", "Exporter dans un fichier")
            .FileName = g_Local.GetText(Asy.IdRes, "_#1467", "Consolidation")
            ' Example: with the label Consolidation, a table named Ventes Pays and extension csv,
            ' the proposed name is Consolidation_Ventes_Pays.csv, and the filter offers that type
            ' first, then all files.
            .FileName = .FileName & "_" & _oSchemaTable.Nom_Table.Replace(" ", "_") & "." & _dicTypeExportFichier.SelectedItem.Extension
            .DefaultExt = _dicTypeExportFichier.SelectedItem.Extension
            .Filter = _dicTypeExportFichier.SelectedItem.Description & "|*." & _dicTypeExportFichier.SelectedItem.Extension & "|" & g_Local.GetText(Asy.IdRes, "_#0924", "Tous les fichiers") & " (*.*)|*.*"
            .FilterIndex = 1
            .RestoreDirectory = True
            If oDlg.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then
                Return
            End If
        End With

        _NomFichierExport = oDlg.FileName
        oDlg = Nothing

        If _EventHandle(0) IsNot Nothing Then _EventHandle(0).Close()
        _EventHandle(0) = New System.Threading.EventWaitHandle(False, System.Threading.EventResetMode.AutoReset)
        Dim _thread As New System.Threading.Thread(AddressOf Thread_Fenetre_Attente)
        _thread.Start(g_Local.GetText(Asy.IdRes, "_#1727", "Exporter dans un fichier"))
        System.Threading.WaitHandle.WaitAny(_EventHandle)

        Try
            ' XLSX uses the Open XML export; the three text formats share ExportCSV with a
            ' semicolon, comma or tab as separator; any other type gives False and no success
            ' message.
            Select Case _dicTypeExportFichier.SelectedItem.Id
                Case dicTypeExportFichier.eTypeExportFichier.XLSX
                    _resExport = gri_ListeCodes.ExportOpenXML(_NomFichierExport)
                Case dicTypeExportFichier.eTypeExportFichier.CSV_pointvirgule
                    _resExport = gri_ListeCodes.ExportCSV(_NomFichierExport, ";")
                Case dicTypeExportFichier.eTypeExportFichier.CSV_virgule
                    _resExport = gri_ListeCodes.ExportCSV(_NomFichierExport, ",")
                Case dicTypeExportFichier.eTypeExportFichier.TXT_tab
                    _resExport = gri_ListeCodes.ExportCSV(_NomFichierExport, vbTab)
                Case Else
                    _resExport = False
            End Select

        Catch ex As System.Exception
            ' An exception is reported, and the waiting window is still closed below.
            MessageBox.Show(g_Local.GetText(Asy.IdRes, "_#1032", "Echec à l'enregistrement du fichier") & " :" & vbNewLine & ex.Message, "ReflexClient", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

        Try
            _frmAttente.Invoke(_frmAttente.Delegate_Attente_Fermer)
        Catch
        End Try

        ' Lets pending window messages be processed after the waiting window closes, before the
        ' success box appears.
        Windows.Forms.Application.DoEvents()

        If _resExport Then
            MessageBox.Show(g_Local.GetText(Asy.IdRes, "_#1729", "Le fichier d'export a été créé avec succès."), "ReflexClient", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub


#Region "Main"

    ''' <summary>
    ''' Ignored until setup is complete.
    ''' </summary>
    Private Sub cbo_Table_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbo_Table.SelectedIndexChanged
        If _FormulaireCharge Then
            Action_Changer_Table()

        End If
    End Sub

    ''' <summary>
    ''' Ignored while Codes_Charger_Liste rebinds the parent combo, because that rebinding fires
    ''' this event before the codes view is rebuilt.
    ''' </summary>
    Private Sub cbo_Filtre_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbo_Filtre.SelectedIndexChanged
        If _Chargement_EnCours = False Then
            Action_Changer_Parent()
        End If
    End Sub


    Private Sub chk_Filtre_NonConsolide_CheckedChanged(sender As Object, e As EventArgs) Handles chk_Filtre_NonConsolide.CheckedChanged
        Codes_Filtrer_Liste()
        Temoin_Filtrer_Liste()
    End Sub

    Private Sub grf_ListeCodes_FilterChanged() Handles grf_ListeCodes.FilterChanged
        If Not _Chargement_EnCours Then
            Codes_Filtrer_Liste()
            Temoin_Filtrer_Liste()
        End If
    End Sub

    ''' <summary>
    ''' A double-click replaces the basket with the current selection and opens the entry dialog
    ''' with focus on OK.
    ''' </summary>
    Private Sub gri_ListeCodes_DoubleClick(ByVal sender As Object, ByVal e As CalreVo.Controls.VSCellPositionEventArgs) Handles gri_ListeCodes.DoubleClick
        If Not _Chargement_EnCours Then
            Action_RAZ_Consolidation()
            Action_Ajouter_Codes_a_Consolider()
            Action_Saisie_Consolidation(True)
        End If
    End Sub

    ''' <summary>
    ''' F3, F4 and F6 call the toolbar click handlers directly, so keyboard and toolbar share one
    ''' path; F4 does not go through the context menu's Opening checks.
    ''' </summary>
    Private Sub gri_ListeCodes_KeyDown(ByVal sender As Object, _
                                        ByVal e As System.Windows.Forms.KeyEventArgs) Handles gri_ListeCodes.KeyDown
        Select Case e.KeyCode
            Case Keys.F3
                btn_ts_Source_Next_Click(New Object, New EventArgs)
            Case Keys.F4
                btn_ts_Source_Valider_Click(New Object, New EventArgs)
            Case Keys.F6
                btn_ts_Source_Modifier_Click(New Object, New EventArgs)
        End Select
    End Sub

    ''' <summary>
    ''' The témoin list follows the current row.
    ''' </summary>
    Private Sub gri_ListeCodes_SelectionChanged() Handles gri_ListeCodes.SelectionChanged
        If Not _Chargement_EnCours Then
            Temoin_Filtrer_Liste()
        End If
    End Sub

    Private Sub gri_ListeConso_DoubleClick(ByVal sender As Object, ByVal e As CalreVo.Controls.VSCellPositionEventArgs) Handles gri_ListeConso.DoubleClick

        If Not _Chargement_EnCours Then
            Action_Retirer_Codes_a_Consolider()
        End If
    End Sub

    ''' <summary>
    ''' Decides which quick-consolidate entries the context menu shows. The first uses the current
    ''' row's source code and needs a non-empty selection and a current row inside the selected
    ''' range. The second uses the reference row's existing consolidated code and is shown only when
    ''' that code differs from the current row's source code, since otherwise both entries would do
    ''' the same.
    ''' </summary>
    Private Sub popr_ts_ListeCodes_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles popr_ts_ListeCodes.Opening
        Dim _Row As dsConsolidation1.crmks_consolidationRow
        Dim _ok As Boolean = True
        Dim _cod_parent As String = String.Empty

        _RowIndex_Reference_Selection = -1

        If gri_ListeCodes.GetSelection_Count() = 0 Then
            _ok = False
        ElseIf gri_ListeCodes.CurrentRowIndex = -1 Then
            _ok = False
        End If

        If _ok Then
            If gri_ListeCodes.CurrentRowIndex < gri_ListeCodes.GetSelection_FirstRowIndex OrElse _
                gri_ListeCodes.CurrentRowIndex > gri_ListeCodes.GetSelection_LastRowIndex Then
                _ok = False
            End If
        End If
        If _ok Then
            Conso_Definir_RowIndex_Reference_Selection()
        End If

        If _ok Then
            _Row = dv_ListeCodes.Item(gri_ListeCodes.CurrentRowIndex).Row
            pop_ts_Source_Valider.Text = g_Local.GetText(Asy.IdRes, "_#1820", "Consolider avec [%1] %2",
                                                                           _Row.cod_source.Trim,
                                                                           _Row.lib_source.Trim) &
                                                                 " (F4)"
            pop_ts_Source_Valider.Visible = True

            ' _cod_parent holds the current row's trimmed source code here, for comparison below
            ' with the reference row's consolidated code.
            _cod_parent = _Row.cod_source.Trim
        Else
            pop_ts_Source_Valider.Visible = False
        End If
        If _RowIndex_Reference_Selection > -1 Then
            _Row = dv_ListeCodes.Item(_RowIndex_Reference_Selection).Row
            ' Example: a current source code A1 and a reference consolidated under GRP show the
            ' extra entry for GRP; a reference consolidated under A1 hides it.
            If _cod_parent <> _Row.cod_consolidation.Trim Then
                pop_ts_Source_Etendre.Text = g_Local.GetText(Asy.IdRes, "_#1820", "Consolider avec [%1] %2",
                                                                               _Row.cod_consolidation.Trim,
                                                                               _Row.lib_consolidation.Trim)
                pop_ts_Source_Etendre.Visible = True
            Else
                pop_ts_Source_Etendre.Visible = False

            End If
        Else
            pop_ts_Source_Etendre.Visible = False
        End If

    End Sub
#End Region
#Region "Boutons principaux"
    Private Sub btn_Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Fermer.Click
        _Btn_Escape_clic = True
        Close()
    End Sub
#End Region


#Region "Barre de menu"

    Private Sub btn_ts_Source_Trier_Lib_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_ts_Source_Trier_Lib.Click
        Codes_Trier_par_Lib_Source()
    End Sub

    Private Sub btn_ts_Source_Trier_Code_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_ts_Source_Trier_Code.Click
        Codes_Trier_par_Cod_Consolidation()
    End Sub

    Private Sub btn_ts_Source_Next_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_ts_Source_Next.Click
        Action_Selectionner_Libelles_Identiques()
    End Sub

    ''' <summary>
    ''' Replaces the basket with the selection and consolidates it under the current row's own
    ''' source code and label, since the flag is False.
    ''' </summary>
    Private Sub btn_ts_Source_Valider_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_ts_Source_Valider.Click, pop_ts_Source_Valider.Click
        Action_RAZ_Consolidation()
        Action_Ajouter_Codes_a_Consolider()
        Action_Modification_Rapide_Consolidation(gri_ListeCodes.CurrentRowIndex, False)
    End Sub

    ''' <summary>
    ''' Uses the reference row found when the menu opened, so the selection joins that row's
    ''' existing consolidated code and label.
    ''' </summary>
    Private Sub btn_ts_Source_Etendre_Click(sender As Object, e As EventArgs) Handles pop_ts_Source_Etendre.Click
        Action_RAZ_Consolidation()
        Action_Ajouter_Codes_a_Consolider()
        Action_Modification_Rapide_Consolidation(_RowIndex_Reference_Selection, True)
    End Sub

    ''' <summary>
    ''' Same path as a double-click on the codes grid.
    ''' </summary>
    Private Sub btn_ts_Source_Modifier_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_ts_Source_Modifier.Click, pop_ts_Source_Modifier.Click
        Action_RAZ_Consolidation()
        Action_Ajouter_Codes_a_Consolider()
        Action_Saisie_Consolidation(True)
    End Sub

    Private Sub btn_ts_Source_Supprimer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_ts_Source_Supprimer.Click, pop_ts_Source_Supprimer.Click
        Action_Supprimer_Consolidation()
    End Sub

    ''' <summary>
    ''' Adds to the basket without clearing it, so several selections can be gathered before
    ''' btn_Consolider.
    ''' </summary>
    Private Sub btn_ts_Source_Ajouter_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_ts_Source_Ajouter.Click, pop_ts_Source_Ajouter.Click
        Action_Ajouter_Codes_a_Consolider()
    End Sub

    ''' <summary>
    ''' The main export button repeats the selected type and passes no item, so its look is
    ''' unchanged.
    ''' </summary>
    Private Sub btn_ts_Actions_Export_Click(sender As Object, e As EventArgs) Handles btn_ts_Source_Export.ButtonClick
        Me.Select(True, True)
        Action_Exporter(_dicTypeExportFichier.SelectedItem.Id, Nothing)
    End Sub

    ''' <summary>
    ''' The clicked item's Tag holds the export type Id set in Formulaire_Configurer_Export.
    ''' </summary>
    Private Sub btn_ts_Actions_Export_DropDownItemClicked(sender As Object, e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles btn_ts_Source_Export.DropDownItemClicked
        Me.Select(True, True)
        Action_Exporter(e.ClickedItem.Tag, e.ClickedItem)
    End Sub

#End Region

#Region "Boutons zone conso"
    Private Sub btn_RAZ_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_RAZ.Click
        Action_RAZ_Consolidation()
    End Sub

    ''' <summary>
    ''' Opens the entry dialog on the basket as gathered, without putting focus on OK.
    ''' </summary>
    Private Sub btn_Consolider_Click(sender As Object, e As EventArgs) Handles btn_Consolider.Click
        Action_Saisie_Consolidation(False)
    End Sub
#End Region

#Region "Zone administrateur"
    Private Sub btn_Supprimer_table_Click(sender As Object, e As EventArgs) Handles btn_Supprimer_table.Click
        Action_Supprimer_1_table()
    End Sub
    Private Sub btn_Supprimer_toutes_tables_Click(sender As Object, e As EventArgs) Handles btn_Supprimer_toutes_tables.Click
        Action_Supprimer_Toutes_tables()
    End Sub
#End Region

#Region "Dropzone"
    ''' <summary>
    ''' Accepts only grid drag data whose originating grid is the codes grid, and then adds the
    ''' codes grid's current selection rather than anything carried in the drag data.
    ''' </summary>
    Private Sub pan_DropZone_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles pan_DropZone.DragDrop
        ' Il ne faut pas accepter les drops venant d'un autre composant que le source;
        If Not e.Data.GetDataPresent(GetType(CalreVo.Controls.VSGridDragEventArgs)) Then
            e.Effect = DragDropEffects.None
        Else
            ' Récupérer la grille d’origine
            Dim originatingGridDragInfo As VSGridDragEventArgs = CType(e.Data.GetData(GetType(VSGridDragEventArgs)), VSGridDragEventArgs)
            Dim originatingGrid As VSDataGrid = originatingGridDragInfo.Grid
            If originatingGrid Is gri_ListeCodes Then
                ' rechercher les lignes sélectionnées
                Action_Ajouter_Codes_a_Consolider()
            End If
        End If
    End Sub
    ''' <summary>
    ''' DragEnter allows Move only for tree-node data, DragOver below sets Move on every movement,
    ''' and the drop handler does the check of the data.
    ''' </summary>
    Private Sub pan_DropZone_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles pan_DropZone.DragEnter
        If e.Data.GetDataPresent("System.Windows.Forms.TreeNode", True) Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub pan_DropZone_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles pan_DropZone.DragOver
        e.Effect = DragDropEffects.Move
    End Sub

#End Region

#Region "Grille dragdrog conso"

    ''' <summary>
    ''' Dropping cells dragged from the codes grid onto the basket grid adds the codes selection to
    ''' the basket.
    ''' </summary>
    Private Sub gri_ListeConso_DragDrop(ByVal Source As CalreVo.Controls.VSGridDragEventArgs, ByVal Target As CalreVo.Controls.VSGridDragEventArgs) Handles gri_ListeConso.DragDrop
        ' Vérifier que Source.Grid est gri_ListeCodes
        If Not Source.Grid Is Nothing _
         AndAlso Not Source.Grid Is Target.Grid _
         AndAlso Source.Grid Is gri_ListeCodes _
         AndAlso Source.HitType = DataGrid.HitTestType.Cell _
         Then
            Action_Ajouter_Codes_a_Consolider()
        End If
    End Sub

    ''' <summary>
    ''' The reverse drag, from a basket cell onto the codes grid, removes the selected basket rows.
    ''' </summary>
    Private Sub gri_ListeCodes_DragDrop(ByVal Source As CalreVo.Controls.VSGridDragEventArgs, ByVal Target As CalreVo.Controls.VSGridDragEventArgs) Handles gri_ListeCodes.DragDrop

        ' Vérifier que Source.Grid est gri_ListeConso
        If Not Source.Grid Is Nothing _
         AndAlso Not Source.Grid Is Target.Grid _
         AndAlso Source.Grid Is gri_ListeConso _
         AndAlso Source.HitType = DataGrid.HitTestType.Cell _
         Then
            Action_Retirer_Codes_a_Consolider()
        End If

    End Sub

#End Region

End Class
