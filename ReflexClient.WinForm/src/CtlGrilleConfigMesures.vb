' A user control that lists measures from a DataTable in a styled grid, filters the list, and
' saves and restores the selected row by its FieldName. Callers fill dt_Mesure, optionally call
' Set_Configuration_Specifique, then call InitGrille, which reads that flag, and then
' Charger_Grille. Charger_Grille wraps the table in dv_Mesure, attaches the filter bar and runs
' Filtrer_Liste. Filtrer_Liste joins the Standard checkbox condition with the filter bar's
' expression and sorts by Generic then Position. Toolbar clicks and grid double-clicks are
' re-raised as the control's own events, and filter changes re-filter only once frmParent reports
' Formulaire_Charge.
Imports CalreVo.Controls
Imports CalreVo.Kernel

Public Class CtlGrilleConfigMesures
    '----------------------------------------------------------------------------------------------
    '--------------------------------------- VARIABLES PUBLIQUES ----------------------------------
    Public dt_Mesure As New DataTable
    ''' <summary>
    ''' Stays Nothing until Charger_Grille replaces it; Filtrer_Liste, the Memoriser methods and
    ''' Select_FieldName_Courant all read it.
    ''' </summary>
    Public dv_Mesure As DataView
    ''' <summary>
    ''' Must be assigned before the filter bar or either checkbox changes, because their handlers
    ''' read Formulaire_Charge from it.
    ''' </summary>
    Public frmParent As frmCubeMajAvance
    '--------------------------------------- VARIABLES PRIVÉES -----------------------------------
    Private _Option_Specifique As Boolean = False
    ''' <summary>
    ''' Carries a FieldName from the Memoriser methods to Select_FieldName_Courant; an empty string
    ''' means there is no row to restore.
    ''' </summary>
    Private _FieldName_Courant As String = ""
    '----------------------------------------------------------------------------------------------
    '--------------------------------------- EVENTS ET PROPRIÉTÉES - D'INFORMATION --------------------
    '----------------------------------------------------------------------------------------------
    Public Property FieldName_Courant() As String
        Get
            Return _FieldName_Courant
        End Get
        Set(value As String)
            _FieldName_Courant = value
        End Set
    End Property

    '----------------------------------------------------------------------------------------------
    '--------------------------------------- CONSTRUCTEURS ET DESTRUCTEURS ----------------------------
    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Me.lbl_ts_Titre.Text = ""
        Me.btn_ts_Actualiser.Visible = False

        ' The filter label and both checkboxes stay hidden unless Set_Configuration_Specifique is
        ' called.
        Me._Option_Specifique = False
        lbl_Filtre.Visible = False
        chk_Filtre_Specifique.Visible = False
        chk_Filtre_Standard.Visible = False
    End Sub

    '----------------------------------------------------------------------------------------------
    '--------------------------------------- METHODES PUBLIQUES ---------------------------------
    Public Sub Set_Configuration_Specifique()
        ' Call this before InitGrille, or column 3 is built with zero width and no mapping.
        Me._Option_Specifique = True
        Me.lbl_Filtre.Visible = True
        Me.chk_Filtre_Specifique.Visible = True
        Me.chk_Filtre_Standard.Visible = True
    End Sub

    Public Sub InitGrille()

        ' declare styles to add to grid
        Dim tsLinesGrid As New DataGridTableStyle()
        ' The four columns are indexes 0 to 3: code, name, group, and Standard. Each routes
        ' CellFormat to Grille_FormatterCellules, and Grille_Deconnecter_Evenements detaches these
        ' handlers.
        Dim tsCol_GridT(3) As VSDataGridTextBoxColumn

        For i As Int32 = 0 To 3
            tsCol_GridT(i) = New VSDataGridTextBoxColumn(i)
            AddHandler tsCol_GridT(i).CellFormat, AddressOf Grille_FormatterCellules
        Next i
        'add a table style to the datagrid
        gri_Mesure.TableStyles.Add(tsLinesGrid)

        'configure the table style
        With tsLinesGrid
            .GridColumnStyles.AddRange(tsCol_GridT)
            .GridLineColor = Color.White
            .GridLineStyle = DataGridLineStyle.None       ' to remove "line style"
            .HeaderBackColor = SystemColors.Control
            .HeaderForeColor = SystemColors.ControlText
            ' The grid picks a table style by matching this name against the bound list, so the
            ' bound table must carry the name dtMesure for these columns to appear.
            .MappingName = "dtMesure"
            .ReadOnly = True                             ' to remove "red borders"
            .RowHeadersVisible = False                   ' to set unset the row headers
            .AllowSorting = True
        End With

        'configure the column styles
        With tsCol_GridT(0)

            .HeaderText = g_Local.GetText(Asy.IdRes, "_#0091", "Code")
            .MappingName = "FieldName"
            .Width = 250
            .ReadOnly = True
            .ColumnType = eTextBoxColumnType.Text

        End With

        With tsCol_GridT(1)

            .HeaderText = g_Local.GetText(Asy.IdRes, "_#0315", "Nom")
            .MappingName = "LongName"
            .ReadOnly = True
            .Autosize = True

        End With

        With tsCol_GridT(2)

            .HeaderText = g_Local.GetText(Asy.IdRes, "_#0016", "Groupe")
            .MappingName = "GroupPath"
            .ReadOnly = True
            .Width = 200
            .Autosize = True

        End With

        With tsCol_GridT(3)
            ' In the default configuration this column gets no mapping and a width of 0, so it
            ' stays invisible.
            If Me._Option_Specifique Then
                .HeaderText = g_Local.GetText(Asy.IdRes, "_#1256", "Standard")
                .MappingName = "Standard"
                .Width = 60
                .ReadOnly = True
                .ColumnType = eTextBoxColumnType.[Boolean]
            Else
                .Width = 0
            End If
        End With
        gri_Mesure.CalcAutosize()

    End Sub

    Private Sub Grille_Deconnecter_Evenements()

        Try

            ' Only the first table style is examined, which is the one InitGrille adds. Any error
            ' while detaching is ignored by the empty Catch.
            If gri_Mesure.TableStyles.Count > 0 Then

                Dim Col As DataGridColumnStyle
                For Each Col In gri_Mesure.TableStyles(0).GridColumnStyles

                    If TypeOf Col Is VSDataGridTextBoxColumn Then
                        RemoveHandler CType(Col, VSDataGridTextBoxColumn).CellFormat, AddressOf Grille_FormatterCellules
                    End If

                Next

            End If

        Catch
        End Try
    End Sub

    Private Sub Grille_FormatterCellules(ByVal sender As Object, _
                                        ByVal e As CalreVo.Controls.VSFormatCellEventArgs)
        ' Each cell's colours are delegated to the grid's own SetRowBrushes.
        gri_Mesure.SetRowBrushes(e)
    End Sub

    Public Sub Charger_Grille()
        ' The filter bar is detached before the data source changes and reattached afterwards, so
        ' BuildFilter runs against the new view.
        Me.grf_Liste.DataGrid = Nothing
        Me.gri_Mesure.DataSource = Nothing
        Me.gri_Mesure.DataMember = Nothing

        ' Each load builds a new view, so any earlier RowFilter or Sort is dropped here and
        ' rebuilt by Filtrer_Liste.
        Me.dv_Mesure = New DataView(Me.dt_Mesure)
        Me.gri_Mesure.DataSource = Me.dv_Mesure
        Me.gri_Mesure.DataMember = "" ' Pour éviter un deuxieme renouvellement de la grille

        Me.grf_Liste.DataGrid = Me.gri_Mesure
        Me.grf_Liste.BuildFilter()

        Me.Filtrer_Liste()
    End Sub

    Public Sub Filtrer_Liste()

        Dim sWh As String = ""
        Cursor.Current = Cursors.WaitCursor
        Me.gri_Mesure.UnSelectAllRows()


        ' Example: with Standard checked and Specifique unchecked, sWh becomes "Standard=True"
        ' before the filter bar's part is added.
        If Me._Option_Specifique Then sWh = Construire_Filtre_Mesures(Me.chk_Filtre_Standard.Checked, Me.chk_Filtre_Specifique.Checked)


        ' The filter bar's expression is added only when it has no syntax error; otherwise the
        ' checkbox condition alone applies.
        If Not Me.grf_Liste.SyntaxError Then SqlTools.addAnd(sWh, Me.grf_Liste.Filter)

        ' Ajouter le tri par défaut
        Try

            ' Makes string comparisons in RowFilter ignore case.
            dv_Mesure.Table.CaseSensitive = False

            dv_Mesure.RowFilter = sWh

            ' The table must contain Generic and Position columns. If setting the filter or the
            ' sort throws, the Catch clears RowFilter so the whole list shows.
            dv_Mesure.Sort = "Generic,Position"

        Catch
            ' Annuler l'effet de la combinaison de filtre
            dv_Mesure.RowFilter = ""
        End Try

        Cursor.Current = Cursors.Default
    End Sub
    '
    Private Function Construire_Filtre_Mesures(ByVal p_Standard As Boolean, ByVal p_Specifique As Boolean) As String
        Dim strResultat As String = ""

        ' Truth table: both boxes checked gives "", meaning no restriction; only Standard gives
        ' Standard=True; only Specifique gives Standard=False; neither gives 1=2, which matches no
        ' row and empties the list.
        If p_Standard Then
            If Not p_Specifique Then
                SqlTools.addAnd(strResultat, "Standard=True")
            End If
        Else
            If p_Specifique Then
                SqlTools.addAnd(strResultat, "Standard=False")
            Else
                ' on veut rien avoir
                SqlTools.addAnd(strResultat, "1=2")
            End If
        End If

        Return strResultat
    End Function


    Public Sub Memoriser_FieldName_Courant()
        Dim IndexCourant As Integer = 0
        Dim drow As DataRow = Nothing
        ' CurrentRowIndex is a position in dv_Mesure's filtered, sorted order, and -1 means there
        ' is no current row.
        IndexCourant = gri_Mesure.CurrentRowIndex
        If IndexCourant = -1 Then
            _FieldName_Courant = ""
        Else
            drow = Me.dv_Mesure.Item(IndexCourant).Row
            _FieldName_Courant = CType(drow("FieldName"), String)
        End If

    End Sub

    Public Sub Memoriser_FieldName_Precedent()
        Dim IndexCourant As Integer = 0
        Dim drow As DataRow = Nothing
        IndexCourant = gri_Mesure.CurrentRowIndex
        ' Remembers the row above the current one. For row 0 or no row it stores "", so
        ' Select_FieldName_Courant falls back to the first row.
        If IndexCourant <= 0 Then
            _FieldName_Courant = ""
        Else
            drow = Me.dv_Mesure.Item(IndexCourant - 1).Row
            _FieldName_Courant = CType(drow("FieldName"), String)
        End If

    End Sub

    Public Sub Select_FieldName_Courant()
        Dim indexc As Integer = 0
        Dim trouve As Boolean = False

        Me.gri_Mesure.UnSelectAllRows()

        ' An empty view selects nothing. A single row is selected directly. With several rows, the
        ' remembered FieldName is searched in view order, and row 0 is selected when the name is
        ' empty or not found.
        If Me.dv_Mesure.Count = 1 Then
            Me.gri_Mesure.[Select](0)
        ElseIf Me.dv_Mesure.Count > 1 Then
            If _FieldName_Courant.Length > 0 Then
                For indexc = 0 To Me.dv_Mesure.Count - 1
                    ' The first match wins, so if FieldName values repeat, the earliest one in
                    ' sort order is selected.
                    If Me.dv_Mesure.Item(indexc)("FieldName") = _FieldName_Courant Then
                        Me.gri_Mesure.[Select](indexc)
                        trouve = True
                        Exit For
                    End If
                Next
            End If
            If trouve = False Then Me.gri_Mesure.[Select](0)

        End If
    End Sub

    '----------------------------------------------------------------------------------------------
    '--------------------------------------- EVENEMENTS DE LA CLASSE ----------------------------------
    'Declaration des variables evenements
    Public Event btn_Nouveau_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    ''' <summary>
    ''' These events relay the toolbar button clicks to the host without changing them.
    ''' </summary>
    Public Event btn_Modifier_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event btn_Dupliquer_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event btn_Supprimer_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event btn_Actualiser_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    '
    ' Concernant la barre d outil haut
    Private Sub btn_ts_Nouveau_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_ts_Nouveau.Click
        RaiseEvent btn_Nouveau_Click(sender, e)
    End Sub

    Private Sub btn_ts_Modifier_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_ts_Modifier.Click
        RaiseEvent btn_Modifier_Click(sender, e)
    End Sub

    Private Sub btn_ts_Dupliquer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_ts_Dupliquer.Click
        RaiseEvent btn_Dupliquer_Click(sender, e)
    End Sub

    Private Sub btn_ts_Supprimer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_ts_Supprimer.Click
        RaiseEvent btn_Supprimer_Click(sender, e)
    End Sub

    Private Sub btn_ts_Actualiser_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_ts_Actualiser.Click
        RaiseEvent btn_Actualiser_Click(sender, e)
    End Sub

    ''' <summary>
    ''' A double-click on the grid is reported as btn_Modifier_Click with a new EventArgs, so
    ''' listeners cannot tell it apart from the Modifier button by its arguments.
    ''' </summary>
    Private Sub gri_Mesuagre_DoubleClick(ByVal sender As Object, ByVal e As CalreVo.Controls.VSCellPositionEventArgs) Handles gri_Mesure.DoubleClick
        RaiseEvent btn_Modifier_Click(sender, New System.EventArgs())
    End Sub

    'Concernant le filtrage sur la liste
    Private Sub grf_Liste_FilterChanged() Handles grf_Liste.FilterChanged
        ' Filtering is skipped while the parent's Formulaire_Charge is False.
        If Me.frmParent.Formulaire_Charge Then Me.Filtrer_Liste()
    End Sub
    ''' <summary>
    ''' Both checkboxes share this handler, and either change rebuilds the whole filter from both
    ''' boxes' current states.
    ''' </summary>
    Private Sub chk_FiltreAgre_xxx_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk_Filtre_Standard.CheckedChanged, chk_Filtre_Specifique.CheckedChanged
        If Me.frmParent.Formulaire_Charge Then Me.Filtrer_Liste()
    End Sub

End Class
