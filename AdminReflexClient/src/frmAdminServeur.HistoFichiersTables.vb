' Sets up and fills three read-only grids of the server administration form. The first is the
' modification history, shown as a master table of changed records with a detail table of changed
' fields reached through the dataset's first relation. The other two list the physical database
' files and the database tables. Each grid has an Init_Grille step that builds its column styles
' and hooks every column's CellFormat event to a handler forwarding to the grid's SetRowBrushes,
' and a matching Deconnecter_Evenements step that detaches those same handlers. The history is
' refetched from _App_Serveur with the filter values, its styles are then renamed to the new table
' names, and its filters cascade: the table combo drives the column combo and the key box, gated
' by the form-wide _FormulaireCharge flag.
Imports ReflexClient.Common

Partial Public Class frmAdminServeur
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds a five-column style for the changed records and a six-column style for their changed
    ''' fields. A DataGrid picks a style by matching its MappingName against the name of the table
    ''' it shows, so once data is loaded the styles are reached by position rather than by name.
    ''' </summary>
    Private Sub ModifHisto_Init_Grille()
        Dim ts_Modif_Histo_e As New DataGridTableStyle
        Dim ts_Modif_Histo_d As New DataGridTableStyle
        Dim col_Modif_Histo_e(4) As CalreVo.Controls.VSDataGridTextBoxColumn
        Dim col_Modif_Histo_d(5) As CalreVo.Controls.VSDataGridTextBoxColumn
        Dim i As Integer


        For i = 0 To 4
            ' The first constructor argument is 0 for each header column and 1 for each detail
            ' column, the same positions at which the two styles are added to the grid below. The
            ' second argument is the column's index within its style.
            col_Modif_Histo_e(i) = New CalreVo.Controls.VSDataGridTextBoxColumn(0, i)
            AddHandler col_Modif_Histo_e(i).CellFormat, AddressOf ModifHisto_FormatterCellules
        Next

        For i = 0 To 5
            col_Modif_Histo_d(i) = New CalreVo.Controls.VSDataGridTextBoxColumn(1, i)
            AddHandler col_Modif_Histo_d(i).CellFormat, AddressOf ModifHisto_FormatterCellules
        Next

        ' Two styles of one grid may not share a name under Mono, even an empty one: each starts on
        ' its table's own name until ModifHisto_Charger_liste names them again.
        ts_Modif_Histo_e.MappingName = "crmx_modif_histo_e"
        ts_Modif_Histo_d.MappingName = "crmx_modif_histo_d"

        ' The add order matters: ModifHisto_Charger_liste and the Navigate handler reach these
        ' styles as TableStyles(0) for the header and TableStyles(1) for the detail.
        With gri_ListeModifHisto
            .TableStyles.Add(ts_Modif_Histo_e)
            .TableStyles.Add(ts_Modif_Histo_d)


            .ParentRowsBackColor = Color.LightBlue
            .ParentRowsForeColor = Color.SteelBlue

            .RowSelectionEnabled = True


            With ts_Modif_Histo_e
                .GridColumnStyles.AddRange(col_Modif_Histo_e)
                .GridLineStyle = DataGridLineStyle.None
                .HeaderForeColor = SystemColors.ControlText
                .ReadOnly = True
                .RowHeadersVisible = True
                .AllowSorting = True
                .AlternatingBackColor = Color.Cyan

                With col_Modif_Histo_e(0)
                    .HeaderText = g_Local.GetText(IdRes, "_#0019", "Id Session")
                    .MappingName = "id_session"
                    .Width = 60
                    .ColumnType = CalreVo.Controls.eTextBoxColumnType.Integer
                    .TextAlignment = StringAlignment.Far
                End With

                With col_Modif_Histo_e(1)
                    .HeaderText = g_Local.GetText(IdRes, "_#0041", "Id Base")
                    .MappingName = "id_base"
                    .Width = 60
                    .ColumnType = CalreVo.Controls.eTextBoxColumnType.Integer
                    .TextAlignment = StringAlignment.Far
                End With

                With col_Modif_Histo_e(2)
                    .HeaderText = g_Local.GetText(IdRes, "_#0007", "Table")
                    .MappingName = "lib_table"
                    .Width = 120
                    .ColumnType = CalreVo.Controls.eTextBoxColumnType.String
                End With

                With col_Modif_Histo_e(3)
                    .HeaderText = g_Local.GetText(IdRes, "_#0008", "Id Clé Table")
                    .MappingName = "id_cle_table"
                    .Width = 80
                    .ColumnType = CalreVo.Controls.eTextBoxColumnType.Integer
                    .TextAlignment = StringAlignment.Far
                End With

                With col_Modif_Histo_e(4)
                    .HeaderText = g_Local.GetText(IdRes, "_#0009", "Nb de champs modifiés")
                    .MappingName = "nb_champs"
                    .Width = 80
                    .ColumnType = CalreVo.Controls.eTextBoxColumnType.Integer
                    .TextAlignment = StringAlignment.Far
                End With
            End With


            ' Detail style, one row per changed field with its before and after values. Unlike the
            ' header style, it hides row headers.
            With ts_Modif_Histo_d
                .GridColumnStyles.AddRange(col_Modif_Histo_d)
                .GridLineStyle = DataGridLineStyle.None
                .HeaderForeColor = SystemColors.ControlText
                .ReadOnly = True
                .RowHeadersVisible = False
                .AllowSorting = True
                .AlternatingBackColor = Color.DarkCyan

                With col_Modif_Histo_d(0)
                    .HeaderText = g_Local.GetText(IdRes, "_#0110", "Id Modif Histo")
                    .MappingName = "id_modif_histo"
                    .Width = 60
                    .ColumnType = CalreVo.Controls.eTextBoxColumnType.Integer
                    .TextAlignment = StringAlignment.Far
                End With

                With col_Modif_Histo_d(1)
                    .HeaderText = g_Local.GetText(IdRes, "_#0060", "Numéro Modif")
                    .MappingName = "num_modif_session"
                    .Width = 60
                    .ColumnType = CalreVo.Controls.eTextBoxColumnType.Integer
                    .TextAlignment = StringAlignment.Far
                End With

                With col_Modif_Histo_d(2)
                    .HeaderText = g_Local.GetText(IdRes, "_#0011", "Colonne")
                    .MappingName = "lib_colonne"
                    .Width = 120
                    .ColumnType = CalreVo.Controls.eTextBoxColumnType.String
                End With

                With col_Modif_Histo_d(3)
                    .HeaderText = g_Local.GetText(IdRes, "_#0061", "Avant")
                    .MappingName = "val_avant"
                    .Width = 80
                    .Autosize = True
                    .DBNullVisible = True
                    .ColumnType = CalreVo.Controls.eTextBoxColumnType.Text
                End With

                With col_Modif_Histo_d(4)
                    .HeaderText = g_Local.GetText(IdRes, "_#0062", "Après")
                    .MappingName = "val_apres"
                    .Width = 80
                    .Autosize = True
                    .DBNullVisible = True
                    .ColumnType = CalreVo.Controls.eTextBoxColumnType.Text
                End With


                With col_Modif_Histo_d(5)
                    .HeaderText = g_Local.GetText(IdRes, "_#0013", "date modif")
                    .MappingName = "date_modif"
                    .Width = 120
                    .ColumnType = CalreVo.Controls.eTextBoxColumnType.DateTime
                    ' Minutes are the finest unit shown, so the seconds of date_modif are not
                    ' displayed.
                    .Format = "yyyy-MM-dd HH:mm"
                End With

            End With

            ' Called last, once every column's width and Autosize flag is set on both styles.
            gri_ListeModifHisto.CalcAutosize()
        End With

    End Sub
    ''' <summary>
    ''' The column styles of every table style are walked. Any error raised while detaching is
    ''' swallowed.
    ''' </summary>
    Private Sub ModifHisto_Deconnecter_Evenements()

        Try

            If gri_ListeModifHisto.TableStyles.Count > 0 Then
                Dim col As DataGridColumnStyle
                Dim ts As DataGridTableStyle
                ' Both the header and the detail style received handlers in
                ' ModifHisto_Init_Grille. That is why every style is walked here, while the file
                ' and table grids only walk their single style.
                For Each ts In gri_ListeModifHisto.TableStyles
                    For Each col In ts.GridColumnStyles
                        If TypeOf col Is CalreVo.Controls.VSDataGridTextBoxColumn Then
                            ' RemoveHandler with AddressOf the same method detaches the delegate
                            ' added in ModifHisto_Init_Grille. Columns of any other type were
                            ' never hooked and are skipped.
                            RemoveHandler CType(col, CalreVo.Controls.VSDataGridTextBoxColumn).CellFormat, AddressOf ModifHisto_FormatterCellules
                        End If
                    Next
                Next
            End If

        Catch
        End Try

    End Sub
    ''' <summary>
    ''' Every column of both history styles raises this, and the event arguments are passed
    ''' unchanged to the grid's own SetRowBrushes.
    ''' </summary>
    Private Sub ModifHisto_FormatterCellules(ByVal sender As Object, ByVal e As CalreVo.Controls.VSFormatCellEventArgs)
        gri_ListeModifHisto.SetRowBrushes(e)
    End Sub

    ''' <summary>
    ''' After a load, TableStyles(0).MappingName holds the renamed header table name. A match
    ''' therefore means the header rows are shown, and any other name means the user has moved down
    ''' into a detail list. ModifHisto_Charger_liste also calls this directly, so the caption is set
    ''' without waiting for a navigation.
    ''' </summary>
    Private Sub gri_ListeModifHisto_Navigate(sender As Object, ne As NavigateEventArgs) Handles gri_ListeModifHisto.Navigate
        If gri_ListeModifHisto.GetCurrentTableName = gri_ListeModifHisto.TableStyles(0).MappingName Then
            gri_ListeModifHisto.CaptionText = g_Local.GetText(IdRes, "_#0063", "Historique des enregistrements modifiés sur le serveur")
        Else
            gri_ListeModifHisto.CaptionText = g_Local.GetText(IdRes, "_#0015", "Détail des champs modifiés sur un enregistrement")
        End If

    End Sub

    Private Sub ModifHisto_Charger_liste()

        ' A new dataset is made on every call, so earlier rows and any navigation into details are
        ' dropped.
        ds_ListeModifHisto = New dsModifHisto2


        ' Val turns the text boxes into numbers and gives 0 for empty or non-numeric text:
        ' Val("12a") is 12 and Val("") is 0. The two combo values are converted with CInt.
        _App_Serveur.Fill_Liste_Modif_Histo(ds_ListeModifHisto, Val(txt_FiltreModifHistoSession.BoxText), Val(txt_FiltreModifHistoBase.BoxText), CInt(cbo_FiltreModifHistoTable.SelectedValueMember), CInt(cbo_FiltreModifHistoColonne.SelectedValueMember), Val(txt_FiltreModifHistoCleTable.BoxText))

        ' The header table is renamed to a localized label plus two trailing spaces. DataMember
        ' and the first style's MappingName below are both built from this same name, so they stay
        ' equal whatever the label text is.
        ds_ListeModifHisto.crmx_modif_histo_e.TableName = g_Local.GetText(IdRes, "_#0016", "Enregistrement modifié") & "  "
        ' The DataGrid shows relation names as the links from a header row to its child rows, so
        ' this text is what the user clicks to reach the field detail.
        ds_ListeModifHisto.Relations(0).RelationName = g_Local.GetText(IdRes, "_#0017", "Détail des champs modifiés")

        ' The server's Result_Limit is read after the fill and kept in _ModifHisto_Limit.
        _ModifHisto_Limit = _App_Serveur.Result_Limit

        With gri_ListeModifHisto


            ' The whole dataset is bound and display starts on the header table; the detail table
            ' is reached through the relation.
            .DataSource = ds_ListeModifHisto
            .DataMember = ds_ListeModifHisto.crmx_modif_histo_e.TableName

            ' Remapping must follow every load because the table names come from the new dataset.
            ' Without it, neither style would match the shown tables, and the columns built in
            ' ModifHisto_Init_Grille would not be used.
            .TableStyles(0).MappingName = ds_ListeModifHisto.crmx_modif_histo_e.TableName
            .TableStyles(1).MappingName = ds_ListeModifHisto.crmx_modif_histo_d.TableName

            ' The handler only reads the current table name, so the NavigateEventArgs passed here
            ' do not affect the caption it picks.
            gri_ListeModifHisto_Navigate(Me, New NavigateEventArgs(True))
            Formulaire_afficher_statut()

        End With
    End Sub
    ''' <summary>
    ''' Asks for a cut-off date, has the server delete the older history rows, reports how many were
    ''' removed and reloads the list. Cancelling the dialog leaves the method before the server is
    ''' called.
    ''' </summary>
    Private Sub ModifHisto_Purge()
        Dim cla_Dialog_Purge As New frmDialogPurge
        Dim d_date_modif As Date
        Dim nb_enreg_purge As Integer = 0

        Cursor.Current = Cursors.WaitCursor


        With cla_Dialog_Purge
            .Titre = g_Local.GetText(IdRes, "_#0064", "Purge de la table 'Historique Modifications'")
            ' The dialog opens on the date three months before today, and the user may change it
            ' before confirming.
            .Date_Purge = Today.AddMonths(-3)
            .Text_Purge = g_Local.GetText(IdRes, "_#0065", "Les enregistrements antérieurs à la date suivante seront supprimés") & " :"
            .StartPosition = FormStartPosition.CenterParent
            .Formulaire_Configurer()

            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' The date is read before Dispose, since the dialog is released on both branches.
                d_date_modif = .Date_Purge
                .Dispose()
            Else
                .Dispose()
                Exit Sub
            End If
        End With

        nb_enreg_purge = _App_Serveur.Purge_Modif_Histo(d_date_modif)

        ' The wait cursor is dropped while the message box waits for the user, then set again for
        ' the reload.
        Cursor.Current = Cursors.Default
        ' %1 in the localized text is replaced by nb_enreg_purge, the count returned by the
        ' server.
        MsgBox(g_Local.GetText(IdRes, "_#0066", "%1 enregistrements ont été supprimés de la table crmx_modifhisto", {nb_enreg_purge}), MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "")

        Cursor.Current = Cursors.WaitCursor

        ' Reloads with the current filters so the purged rows disappear from the grid.
        ModifHisto_Charger_liste()

        Cursor.Current = Cursors.Default
    End Sub
    ''' <summary>
    ''' Fills the table filter from _App_Modif and picks the first entry. The key box stays disabled
    ''' until the SelectedIndexChanged handler sees an entry after the first one.
    ''' </summary>
    Public Sub Init_Combobox_FiltreModifHistoTable()

        dt_FiltreModifHistoTable = New DataTable

        _App_Modif.Fill_Liste_Tables_Modif(dt_FiltreModifHistoTable)

        With cbo_FiltreModifHistoTable
            .DataSource = dt_FiltreModifHistoTable
            .DisplayMember = "libelle"
            .ValueMember = "id"

            ' The list must hold at least one row for index 0 to exist. Setting the index can
            ' raise SelectedIndexChanged, which does work only while _FormulaireCharge is True.
            .SelectedIndex = 0
        End With

        txt_FiltreModifHistoCleTable.Enabled = False

    End Sub
    ''' <summary>
    ''' Loads the columns of the table selected in cbo_FiltreModifHistoTable, whose value is cast to
    ''' eSchemaTable, so the table combo has to be filled first.
    ''' </summary>
    Public Sub Init_Combobox_FiltreModifHistoColonne()
        dt_FiltreModifHistoColonne = New DataTable

        _App_Modif.Fill_Liste_Colonnes_Modif(dt_FiltreModifHistoColonne, CType(CInt(cbo_FiltreModifHistoTable.SelectedValueMember), eSchemaTable))

        With cbo_FiltreModifHistoColonne
            .DataSource = dt_FiltreModifHistoColonne
            .DisplayMember = "libelle"
            .ValueMember = "id"

            .SelectedIndex = 0
        End With

    End Sub

    ''' <summary>
    ''' Works only while _FormulaireCharge is True, and clears the flag for its own duration. This
    ''' keeps the changes it makes from starting this handler again; the flag is set back at the
    ''' end.
    ''' </summary>
    Private Sub cbo_FiltreModifHistoTable_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbo_FiltreModifHistoTable.SelectedIndexChanged
        If _FormulaireCharge = True Then

            _FormulaireCharge = False

            Init_Combobox_FiltreModifHistoColonne()

            ' Any previous key is reset to 0 on each table change. The box is editable only when
            ' an entry after the first is chosen: index 0 gives Enabled False, index 2 gives True.
            txt_FiltreModifHistoCleTable.BoxText = "0"
            txt_FiltreModifHistoCleTable.Enabled = If(cbo_FiltreModifHistoTable.SelectedIndex > 0, True, False)

            _FormulaireCharge = True
        End If
    End Sub


    ''' <summary>
    ''' Builds the single style of the files grid. The grid uses it only if the table at Tables(0)
    ''' of ds_ListeFichier, shown through a DataView, is named "datainfo", since the style is
    ''' matched by that name.
    ''' </summary>
    Private Sub Fichier_Init_Grille()
        Dim grid_fichier As New DataGridTableStyle
        Dim col_Fichier(4) As CalreVo.Controls.VSDataGridTextBoxColumn
        Dim i As Integer

        For i = 0 To 4
            ' The one-argument constructor takes the column's index within the style.
            col_Fichier(i) = New CalreVo.Controls.VSDataGridTextBoxColumn(i)
            AddHandler col_Fichier(i).CellFormat, AddressOf Fichier_FormatterCellules
        Next

        With gri_ListeFichiers
            .CaptionText = g_Local.GetText(IdRes, "_#0020", "Fichiers physiques")
            .TableStyles.Add(grid_fichier)
        End With

        With grid_fichier
            .GridColumnStyles.AddRange(col_Fichier)
            .GridLineStyle = DataGridLineStyle.None
            .HeaderForeColor = System.Drawing.SystemColors.ControlText
            .MappingName = "datainfo"
            .ReadOnly = True
            .RowHeadersVisible = False
            .AllowSorting = True
            .AlternatingBackColor = Color.Cyan

            With col_Fichier(0)
                .HeaderText = g_Local.GetText(IdRes, "_#0021", "Nom Fichier")
                .MappingName = "name"
                .Width = 150
                .Autosize = True
            End With

            With col_Fichier(1)
                .HeaderText = g_Local.GetText(IdRes, "_#0022", "Type")
                .MappingName = "type"
                .Width = 60
            End With

            With col_Fichier(2)
                .HeaderText = g_Local.GetText(IdRes, "_#0023", "Taille fichier (Ko)")
                .MappingName = "size_base"
                .Width = 90
                .ColumnType = CalreVo.Controls.eTextBoxColumnType.Integer
                .TextAlignment = StringAlignment.Far
                .ZeroValue = CalreVo.Controls.eTextBoxZero.ZeroYes
                .ThousandsVisible = True
            End With

            With col_Fichier(3)
                .HeaderText = g_Local.GetText(IdRes, "_#0024", "Taille maxi (Ko)")
                .MappingName = "size_max"
                .Width = 90
                .ColumnType = CalreVo.Controls.eTextBoxColumnType.Integer
                .TextAlignment = StringAlignment.Far
                .ZeroValue = CalreVo.Controls.eTextBoxZero.ZeroYesHide
                .ThousandsVisible = True
            End With

            With col_Fichier(4)
                .HeaderText = g_Local.GetText(IdRes, "_#0067", "Incrément")
                .MappingName = "increment"
                .Width = 90
            End With

            gri_ListeFichiers.CalcAutosize()
        End With
    End Sub
    ''' <summary>
    ''' Only TableStyles(0) is walked because Fichier_Init_Grille adds just one style. Errors raised
    ''' while detaching are swallowed.
    ''' </summary>
    Private Sub Fichier_Deconnecter_Evenements()

        Try

            If gri_ListeFichiers.TableStyles.Count > 0 Then
                Dim col As DataGridColumnStyle
                For Each col In gri_ListeFichiers.TableStyles(0).GridColumnStyles
                    If TypeOf col Is CalreVo.Controls.VSDataGridTextBoxColumn Then
                        RemoveHandler CType(col, CalreVo.Controls.VSDataGridTextBoxColumn).CellFormat, AddressOf Fichier_FormatterCellules
                    End If
                Next
            End If

        Catch
        End Try

    End Sub
    ''' <summary>
    ''' Each file column's format event goes unchanged to the grid's SetRowBrushes.
    ''' </summary>
    Private Sub Fichier_FormatterCellules(ByVal sender As Object, ByVal e As CalreVo.Controls.VSFormatCellEventArgs)
        gri_ListeFichiers.SetRowBrushes(e)
    End Sub
    ''' <summary>
    ''' A new DataView is made on each call, but ds_ListeFichier itself is handed to
    ''' Fill_Liste_Fichier as it stands. When the fill leaves no table, the grid and the two totals
    ''' keep their earlier values.
    ''' </summary>
    Private Sub Fichier_Charger_liste()
        Dim iTotal_Data As Integer = 0
        Dim iTotal_Log As Integer = 0
        Dim drow As DataRow

        dv_ListeFichier = New DataView
        _App_Serveur.Fill_Liste_Fichier(ds_ListeFichier)

        If ds_ListeFichier.Tables.Count <> 0 Then
            dv_ListeFichier.Table = ds_ListeFichier.Tables(0)

            gri_ListeFichiers.DataSource = dv_ListeFichier
            ' DataMember is cleared because the source is a single view, not a dataset to pick a
            ' table from.
            gri_ListeFichiers.DataMember = ""

            ' Sorting and selecting the first row happen only after the view is bound to the grid.
            Fichier_Filtrer_Liste()

            ' Totals run over the table's rows, so the view's sort order plays no part. Types are
            ' matched by case-sensitive prefix: "data" and "database" add to the data total, "log"
            ' to the log total, and other types to neither. For example, rows data 2048, log 512
            ' and other 100 give totals of 2048 and 512.
            For Each drow In ds_ListeFichier.Tables(0).Rows
                If drow.Item("type").ToString.StartsWith("data") Then
                    iTotal_Data += Val(drow.Item("size_base"))
                Else
                    If drow.Item("type").ToString.StartsWith("log") Then
                        iTotal_Log += Val(drow.Item("size_base"))
                    End If
                End If

            Next

            ' Both totals are in the unit of size_base, which the grid labels Ko.
            txt_InfoFileData.BoxText = iTotal_Data
            txt_InfoFileLog.BoxText = iTotal_Log
        End If

    End Sub
    ''' <summary>
    ''' Sorts the view by file name and selects the first row when the view has any rows, then
    ''' refreshes the form's status. Fichier_Charger_liste calls it after every bind.
    ''' </summary>
    Private Sub Fichier_Filtrer_Liste()

        dv_ListeFichier.Sort = "name"

        If dv_ListeFichier.Count > 0 Then
            gri_ListeFichiers.Select(0)
        End If

        Formulaire_afficher_statut()

    End Sub

    ''' <summary>
    ''' Builds the single six-column style of the tables grid. Its MappingName "datainfo" means
    ''' these columns are used only when the table bound to gri_ListeTables carries that name.
    ''' </summary>
    Private Sub Table_Init_Grille()
        Dim grid_table As New DataGridTableStyle
        Dim col_Table(5) As CalreVo.Controls.VSDataGridTextBoxColumn
        Dim i As Integer

        For i = 0 To 5
            col_Table(i) = New CalreVo.Controls.VSDataGridTextBoxColumn(i)
            AddHandler col_Table(i).CellFormat, AddressOf Table_FormatterCellules
        Next

        With gri_ListeTables
            .CaptionText = g_Local.GetText(IdRes, "_#0026", "Tables")
            .TableStyles.Add(grid_table)
        End With

        With grid_table
            .GridColumnStyles.AddRange(col_Table)
            .GridLineStyle = DataGridLineStyle.None
            .HeaderForeColor = System.Drawing.SystemColors.ControlText
            .MappingName = "datainfo"
            .ReadOnly = True
            .RowHeadersVisible = False
            .AllowSorting = True
            .AlternatingBackColor = Color.Cyan

            With col_Table(0)
                .HeaderText = g_Local.GetText(IdRes, "_#0027", "Nom table")
                .MappingName = "name"
                .Width = 140
                .Autosize = True
            End With

            With col_Table(1)
                .HeaderText = g_Local.GetText(IdRes, "_#0028", "Nombre enregistrements")
                .MappingName = "rows"
                .Width = 140
                .ColumnType = CalreVo.Controls.eTextBoxColumnType.Integer
                .TextAlignment = StringAlignment.Far
                .ZeroValue = CalreVo.Controls.eTextBoxZero.ZeroYes
                .Autosize = True
            End With

            With col_Table(2)
                .HeaderText = g_Local.GetText(IdRes, "_#0029", "Espace alloué (Ko)")
                .MappingName = "reserved"
                .Width = 120
                .ColumnType = CalreVo.Controls.eTextBoxColumnType.Integer
                .TextAlignment = StringAlignment.Far
                .ZeroValue = CalreVo.Controls.eTextBoxZero.ZeroYes
                .ThousandsVisible = True
            End With

            With col_Table(3)
                .HeaderText = g_Local.GetText(IdRes, "_#0030", "Taille données (Ko)")
                .MappingName = "size_data"
                .Width = 120
                .ColumnType = CalreVo.Controls.eTextBoxColumnType.Integer
                .TextAlignment = StringAlignment.Far
                .ZeroValue = CalreVo.Controls.eTextBoxZero.ZeroYes
                .ThousandsVisible = True
            End With

            With col_Table(4)
                .HeaderText = g_Local.GetText(IdRes, "_#0031", "Taille index (Ko)")
                .MappingName = "size_index"
                .Width = 120
                .ColumnType = CalreVo.Controls.eTextBoxColumnType.Integer
                .TextAlignment = StringAlignment.Far
                .ZeroValue = CalreVo.Controls.eTextBoxZero.ZeroYes
                .ThousandsVisible = True
            End With

            With col_Table(5)
                .HeaderText = g_Local.GetText(IdRes, "_#0032", "Espace inutilisé (Ko)")
                .MappingName = "unused"
                .Width = 120
                .ColumnType = CalreVo.Controls.eTextBoxColumnType.Integer
                .TextAlignment = StringAlignment.Far
                .ZeroValue = CalreVo.Controls.eTextBoxZero.ZeroYes
                .ThousandsVisible = True
            End With

            gri_ListeTables.CalcAutosize()
        End With
    End Sub
    ''' <summary>
    ''' Only TableStyles(0) is walked because Table_Init_Grille adds just one style. Errors raised
    ''' while detaching are swallowed.
    ''' </summary>
    Private Sub Table_Deconnecter_Evenements()

        Try

            If gri_ListeTables.TableStyles.Count > 0 Then
                Dim col As DataGridColumnStyle
                For Each col In gri_ListeTables.TableStyles(0).GridColumnStyles
                    If TypeOf col Is CalreVo.Controls.VSDataGridTextBoxColumn Then
                        RemoveHandler CType(col, CalreVo.Controls.VSDataGridTextBoxColumn).CellFormat, AddressOf Table_FormatterCellules
                    End If
                Next
            End If

        Catch
        End Try

    End Sub
    ''' <summary>
    ''' Each table column's format event goes unchanged to the grid's SetRowBrushes.
    ''' </summary>
    Private Sub Table_FormatterCellules(ByVal sender As Object, ByVal e As CalreVo.Controls.VSFormatCellEventArgs)
        gri_ListeTables.SetRowBrushes(e)
    End Sub

End Class
