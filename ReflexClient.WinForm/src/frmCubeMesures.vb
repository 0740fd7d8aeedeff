' Edits the measure configuration of a cube document: the default measure, an ordered list of
' selected measures, the measure used by the trend indicator and how the reference date is chosen.
' Formulaire_Configurer must run after construction; it binds the form to a frmCube, shares that
' form's measure tables and fills two CtlPanelListeMesures trees, the selection list view and two
' combo boxes. Buttons, double-clicks and drag-and-drop add, remove and reorder rows. Each change
' writes Position into the dtCubeMesureSelect row and into the matching ListViewItem.Tag, and
' reordering reads those values back. On close, unless Escape was pressed, input is validated and
' written to ConfigTableau, and selection rows are rebuilt under fresh CubeNames.
Imports ReflexClient.Common
Imports CalreVo.Kernel

Public Class frmCubeMesures

#Region "Objets et Variables Formulaire frmCubeMesures"

    ''' <summary>
    ''' Document whose ConfigTableau is read in Formulaire_Configurer and written back by
    ''' Formulaire_Saisie_Enregistrer.
    ''' </summary>
    Private _oDoc As claCubeDoc
    Private _frmCube As frmCube
    Private _frmPopUp As frmPopUp

    ''' <summary>
    ''' Same table references as frmCube holds, so rows added, moved or removed here change that
    ''' form's tables directly.
    ''' </summary>
    Private _dt_MesureRef As dsCubeConfig.dtCubeMesureDataTable
    Private _dt_MesureSelect As dsCubeConfig.dtCubeMesureSelectDataTable

    ''' <summary>
    ''' Separate table built from the reference rows by Mesure_Charger_Combobox and bound to
    ''' cbo_MesureDefaut.
    ''' </summary>
    Private _dt_MesureSimple As DataTable
    ''' <summary>
    ''' Copy of the selection table sorted by Position, keyed on its first column and bound to
    ''' cbo_MesureScore; rebuilt on every refresh of that combo.
    ''' </summary>
    Private _dt_MesureScore As DataTable

    ''' <summary>
    ''' FieldName of the default measure; Formulaire_Activer uses it to preselect that node in the
    ''' cube panel.
    ''' </summary>
    Private _DefaultMeasure As String = ""

    ''' <summary>
    ''' Maps an integer key to arrays of CubeNames; on save every name that was regenerated is
    ''' replaced by its new name.
    ''' </summary>
    Private _SortName_Selected As New Dictionary(Of Integer, String())

    Private _ToolTip As New ToolTip
    ''' <summary>
    ''' Name of the control a drag started from (a panel name or the list view name); drop handlers
    ''' test it to know the source and reset it to "" once handled.
    ''' </summary>
    Private _DragObjectName As String = ""
    Private _ScreenOffset As Point

    ''' <summary>
    ''' These three flags record how closing was requested and are read by OnClosing to choose
    ''' between saving and aborting.
    ''' </summary>
    Private _Btn_OK_clic As Boolean = False
    Private _Btn_Appliquer_clic As Boolean = False
    Private _Btn_Escape_clic As Boolean = False
    ''' <summary>
    ''' Stays False until Formulaire_Configurer ends, so change handlers ignore the values set
    ''' during loading.
    ''' </summary>
    Private _FormulaireCharge As Boolean = False
    ''' <summary>
    ''' Set when a reference-date input changes after loading; returning to the measures tab then
    ''' triggers a reload.
    ''' </summary>
    Private _Flag_DateRef_Modifiee As Boolean = False

    Private pan_Dispo_Typ As CtlPanelListeMesures
    Private pan_Dispo_Gen As CtlPanelListeMesures

    ''' <summary>
    ''' Passed with the form to SystemTools.SetScaleFactor during initialisation.
    ''' </summary>
    Private _XScaleFactor As Single = 1.0!
    Private _YScaleFactor As Single = 1.0!

    ''' <summary>
    ''' Image indexes: 0 to 3 for reduced or expanded groups, 4 to 7 for measures, split by cube or
    ''' generic and standard or specific; the list view items here use only 4 to 7.
    ''' </summary>
    Const _cIndex_Groupe_Std_Reduit As Integer = 0
    Const _cIndex_Groupe_Spe_Reduit As Integer = 1
    Const _cIndex_Groupe_Std_Deploye As Integer = 2
    Const _cIndex_Groupe_Spe_Deploye As Integer = 3
    Const _cIndex_Mesure_Typ_Std As Integer = 4
    Const _cIndex_Mesure_Typ_Spe As Integer = 5
    Const _cIndex_Mesure_Gen_Std As Integer = 6
    Const _cIndex_Mesure_Gen_Spe As Integer = 7

#End Region

    ''' <summary>
    ''' Designer setup first, then the two measure panels are built in code; Formulaire_Configurer
    ''' still has to be called before the form is shown.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        Formulaire_Initialiser()
    End Sub

    ''' <summary>
    ''' Callers set the map before showing and read it after closing; saving replaces the dictionary
    ''' with a new instance, so an old reference held by a caller keeps the old names.
    ''' </summary>
    Public Property SortName_Selected As Dictionary(Of Integer, String())
        Get
            Return Me._SortName_Selected
        End Get
        Set(value As Dictionary(Of Integer, String()))
            Me._SortName_Selected = value
        End Set
    End Property

    ''' <summary>
    ''' Escape marks the close as an abort, so OnClosing returns DialogResult.Abort without saving
    ''' anything.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(p_Form As KeyEventArgs)
        If p_Form.KeyCode = Keys.Escape Then
            Me._Btn_Escape_clic = True
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Runs on every activation: clamps the form to the screen working area, then stacks the two
    ''' panels in pan_gauche with equal heights. Example: a pan_gauche 417 high gives (417 - 17) \ 2
    ''' = 200, the cube panel at y 6 and the generic panel at y 212, ending at 412.
    ''' </summary>
    Private Sub frmCubeMesures_Activated(sender As Object, e As System.EventArgs) Handles Me.Activated
        If Me.Width > My.Computer.Screen.WorkingArea.Width Then Me.Width = My.Computer.Screen.WorkingArea.Width
        If Me.Height > My.Computer.Screen.WorkingArea.Height Then Me.Height = My.Computer.Screen.WorkingArea.Height

        Dim _Width As Integer = Me.pan_gauche.Width - 2
        Dim _Height As Integer = (Me.pan_gauche.Height - 17) \ 2

        Me.pan_Dispo_Typ.Location = New Point(2, 6)
        Me.pan_Dispo_Gen.Location = New Point(2, _Height + 12)

        Me.pan_Dispo_Typ.Size = New Size(_Width, _Height)
        Me.pan_Dispo_Gen.Size = New Size(_Width, _Height)

        ' Its body does real work only on the first activation, guarded by the panels' Actif
        ' flags.
        Formulaire_Activer()
    End Sub

    ''' <summary>
    ''' Escape skips saving entirely. Otherwise the save runs; its argument is True only when the
    ''' close came from neither button (for example the title bar close box).
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)

        If Me._Btn_Escape_clic Then
            DialogResult = DialogResult.Abort
            Exit Sub
        End If

        If Formulaire_Saisie_Enregistrer((Not Me._Btn_OK_clic) AndAlso (Not Me._Btn_Appliquer_clic)) Then
            ' Appliquer yields Retry, Fermer or any other close yields OK, so the caller can tell
            ' the two apart.
            DialogResult = IIf(Me._Btn_Appliquer_clic, DialogResult.Retry, DialogResult.OK)
        Else
            ' Validation failed: the flags are cleared so the next close attempt is evaluated
            ' afresh, and the close is cancelled so the user can correct the input.
            Me._Btn_OK_clic = False
            Me._Btn_Appliquer_clic = False
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' When an earlier handler cancelled the close, handlers stay attached and the popup stays
    ''' alive so the form remains usable.
    ''' </summary>
    Private Sub frm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If e.Cancel Then Exit Sub
        Formulaire_Deconnecter_Evenements()
        Try
            ' The popup is created once in Formulaire_Initialiser and reused for every help click;
            ' any error while disposing it is ignored.
            Me._frmPopUp.Dispose()
        Catch _e As Exception
            Exit Try
        End Try
    End Sub

    ''' <summary>
    ''' Builds the two panels in code and wires their inner controls to this form's handlers. The
    ''' panel names set here are the values stored in _DragObjectName to identify a drag source.
    ''' </summary>
    Private Sub Formulaire_Initialiser()
        Me.pan_Dispo_Typ = New CtlPanelListeMesures
        Me.pan_Dispo_Gen = New CtlPanelListeMesures

        Me.pan_Dispo_Typ.Name = "pan_dispo_typ"
        Me.pan_Dispo_Gen.Name = "pan_dispo_gen"

        Me.pan_gauche.Controls.Add(Me.pan_Dispo_Typ)
        Me.pan_gauche.Controls.Add(Me.pan_Dispo_Gen)

        Me.pan_Dispo_Typ.Initialiser()
        Me.pan_Dispo_Gen.Initialiser()

        ' Both trees accept drops; their shared DragDrop handler acts only on list items dragged
        ' out of lvw_MesureSelect, which removes them from the selection.
        Me.pan_Dispo_Typ.tvw2.AllowDrop = True
        Me.pan_Dispo_Gen.tvw2.AllowDrop = True

        SystemTools.SetScaleFactor(Me, _XScaleFactor, _YScaleFactor)

        AddHandler Me.pan_Dispo_Typ.btn_Ajouter.Click, AddressOf btn_ajouter_Typ_Click
        AddHandler Me.pan_Dispo_Gen.btn_Ajouter.Click, AddressOf btn_ajouter_Gen_Click

        AddHandler Me.pan_Dispo_Typ.tvw2.NodeMouseDoubleClick, AddressOf tvw2_Typ_NodeMouseDoubleClick
        AddHandler Me.pan_Dispo_Gen.tvw2.NodeMouseDoubleClick, AddressOf tvw2_Gen_NodeMouseDoubleClick

        AddHandler Me.pan_Dispo_Typ.tvw2.ItemDrag, AddressOf tvw_MesureDispo_Typ_ItemDrag
        AddHandler Me.pan_Dispo_Gen.tvw2.ItemDrag, AddressOf tvw_MesureDispo_Gen_ItemDrag
        AddHandler Me.pan_Dispo_Typ.tvw2.DragDrop, AddressOf tvw_MesureDispo_xxx_DragDrop
        AddHandler Me.pan_Dispo_Gen.tvw2.DragDrop, AddressOf tvw_MesureDispo_xxx_DragDrop

        AddHandler Me.pan_Dispo_Typ.lbl_ts_Aide.Click, AddressOf pan_Dispo_Typ_Aide_Click
        AddHandler Me.pan_Dispo_Gen.lbl_ts_Aide.Click, AddressOf pan_Dispo_Gen_Aide_Click

        ' Delays are in milliseconds: a tooltip appears after 750 ms and stays up to 8 seconds.
        Me._ToolTip.AutoPopDelay = 8000
        Me._ToolTip.InitialDelay = 750
        Me._ToolTip.ReshowDelay = 500
        Me._ToolTip.ShowAlways = True

        Me._frmPopUp = New frmPopUp

        ' Every Sort() call in this form goes through this sorter; the single column spans the
        ' full list width.
        Me.lvw_MesureSelect.ListViewItemSorter = New frmCubeMesures_NodeSorter_Select
        Me.lvw_MesureSelect.Columns.Add("MesureName", Me.lvw_MesureSelect.Width)
        Me.lvw_MesureSelect.InsertionMark.Color = Color.Blue
    End Sub

    ''' <summary>
    ''' Mirrors the AddHandler calls of Formulaire_Initialiser one for one; any exception raised
    ''' while detaching is swallowed.
    ''' </summary>
    Private Sub Formulaire_Deconnecter_Evenements()
        Try
            RemoveHandler Me.pan_Dispo_Typ.btn_Ajouter.Click, AddressOf btn_ajouter_Typ_Click
            RemoveHandler Me.pan_Dispo_Gen.btn_Ajouter.Click, AddressOf btn_ajouter_Gen_Click

            RemoveHandler Me.pan_Dispo_Typ.tvw2.NodeMouseDoubleClick, AddressOf tvw2_Typ_NodeMouseDoubleClick
            RemoveHandler Me.pan_Dispo_Gen.tvw2.NodeMouseDoubleClick, AddressOf tvw2_Gen_NodeMouseDoubleClick

            RemoveHandler Me.pan_Dispo_Typ.tvw2.ItemDrag, AddressOf tvw_MesureDispo_Typ_ItemDrag
            RemoveHandler Me.pan_Dispo_Gen.tvw2.ItemDrag, AddressOf tvw_MesureDispo_Gen_ItemDrag
            RemoveHandler Me.pan_Dispo_Typ.tvw2.DragDrop, AddressOf tvw_MesureDispo_xxx_DragDrop
            RemoveHandler Me.pan_Dispo_Gen.tvw2.DragDrop, AddressOf tvw_MesureDispo_xxx_DragDrop

            RemoveHandler Me.pan_Dispo_Typ.lbl_ts_Aide.Click, AddressOf pan_Dispo_Typ_Aide_Click
            RemoveHandler Me.pan_Dispo_Gen.lbl_ts_Aide.Click, AddressOf pan_Dispo_Gen_Aide_Click

        Catch e As Exception
            Exit Try
        End Try
    End Sub

    ''' <summary>
    ''' Sets every caption and tooltip through g_Local, passing a key and a literal text. Reads
    ''' ConfigTableau, so it must run after _frmCube is set.
    ''' </summary>
    Private Sub Formulaire_Localiser()
        Me.Text = g_Local.GetText(Asy.IdRes, "_#1299", "Configuration des mesures")
        Me.ong_Mesures.Text = g_Local.GetText(Asy.IdRes, "_#1239", "Mesures")
        Me.lbl_ts_Titre_Defaut.Text = g_Local.GetText(Asy.IdRes, "_#1600", "Mesure par défaut (employée en l'absence de l'axe 'Mesures')")
        Me.lbl_ts_Titre_Select.Text = g_Local.GetText(Asy.IdRes, "_#1601", "Liste des mesures de l'axe 'Mesures'")
        Me.lbl_ts_Titre_Score.Text = g_Local.GetText(Asy.IdRes, "_#1602", "Mesure associée à l'indicateur de tendance")

        Me.ong_Options.Text = g_Local.GetText(Asy.IdRes, "_#1300", "Options d'affichage des mesures")
        Me.grp_RefDates.Text = g_Local.GetText(Asy.IdRes, "_#1702", "Redéfinition de la date de référence des mesures génériques")

        Dim _Message As String
        ' A zero Exercice_Mois selects the message about the current year, any other value the one
        ' about the current financial period.
        If Me._frmCube.WinCube.Doc.ConfigTableau.Exercice_Mois = 0 Then
            _Message = g_Local.GetText(Asy.IdRes, "_#1725", "Cette date détermine l'année courante, le mois M et le jour J.")
        Else
            _Message = g_Local.GetText(Asy.IdRes, "_#1726", "Cette date détermine l'exercice courant, le mois M et le jour J.")
        End If

        Me.lbl_AideDateRef.Text = g_Local.GetText(Asy.IdRes, "_#1703", "Les mesures génériques utilisent la date du jour comme référence.")
        Me.lbl_AideDateRef.Text &= vbNewLine & _Message
        Me.lbl_AideDateRef.Text &= vbNewLine & g_Local.GetText(Asy.IdRes, "_#1704", "Vous avez la possibilité de redéfinir cette date de référence.")

        Me.lbl_DateRef.Text = g_Local.GetText(Asy.IdRes, "_#1705", "La date de référence est") & " :"
        Me.rad_DateRef_Aujourdhui.Text = g_Local.GetText(Asy.IdRes, "_#1706", "Aujourd'hui").ToLower
        Me.rad_DateRef_Mois.Text = g_Local.GetText(Asy.IdRes, "_#1707", "aujourd'hui moins")
        ' Both relative options share the same caption key; the unit shown next to each comes from
        ' the month and year labels set below.
        Me.rad_DateRef_An.Text = g_Local.GetText(Asy.IdRes, "_#1707", "aujourd'hui moins")
        Me.rad_DateRef_Forcee.Text = g_Local.GetText(Asy.IdRes, "_#1708", "ce jour") & " :"
        Me.lbl_DateRef_Mois.Text = g_Local.GetText(Asy.IdRes, "_#0687", "Mois").ToLower
        Me.lbl_DateRef_An.Text = g_Local.GetText(Asy.IdRes, "_#0575", "Années").ToLower

        Me.btn_Fermer.Text = g_Local.GetText(Asy.IdRes, "_#0367", "Fermer")
        Me.btn_Appliquer.Text = g_Local.GetText(Asy.IdRes, "_#1298", "Fermer et Appliquer")

        Me._ToolTip.SetToolTip(Me.btn_Premier, g_Local.GetText(Asy.IdRes, "_#1603", "Déplacer cette mesure au début de la liste"))
        Me._ToolTip.SetToolTip(Me.btn_Dernier, g_Local.GetText(Asy.IdRes, "_#1604", "Déplacer cette mesure à la fin de la liste"))

        Me._ToolTip.SetToolTip(Me.btn_Monter, g_Local.GetText(Asy.IdRes, "_#1605", "Monter cette mesure dans la liste"))
        Me._ToolTip.SetToolTip(Me.btn_Descendre, g_Local.GetText(Asy.IdRes, "_#1606", "Descendre cette mesure dans la liste"))

        Me._ToolTip.SetToolTip(Me.btn_Retirer, g_Local.GetText(Asy.IdRes, "_#1709", "Supprimer les mesures sélectionnées de la liste"))
        Me._ToolTip.SetToolTip(Me.btn_ToutRetirer, g_Local.GetText(Asy.IdRes, "_#1710", "Supprimer toutes les mesures de la liste"))

        Me._ToolTip.SetToolTip(Me.pan_Dispo_Typ.btn_Ajouter, g_Local.GetText(Asy.IdRes, "_#1607", "Ajouter la ou les mesures du cube sélectionnées"))
        Me._ToolTip.SetToolTip(Me.pan_Dispo_Gen.btn_Ajouter, g_Local.GetText(Asy.IdRes, "_#1608", "Ajouter la ou les mesures génériques sélectionnées%/en association avec la ou les mesures du cube sélectionnées ci-dessus"))
    End Sub

    ''' <summary>
    ''' Must be called once after New and before showing. It binds to the cube form, fills panels,
    ''' list and combos, restores the saved settings and then arms the change handlers. Returns True
    ''' in every case.
    ''' </summary>
    Public Function Formulaire_Configurer(p_frmCube As frmCube) As Boolean
        Dim _ReturnValue As Boolean = True

        Me._frmCube = p_frmCube
        Me._oDoc = Me._frmCube.WinCube.Doc

        ' The tables are shared, not copied, so edits made here change frmCube's data immediately.
        Me._dt_MesureRef = Me._frmCube._dt_MesureRef
        Me._dt_MesureSelect = Me._frmCube._dt_MesureSelect

        Me.pan_Dispo_Typ.lbl_ts_Titre.Text = g_Local.GetText(Asy.IdRes, "_#1609", "Liste des mesures du cube '%1'", Me._frmCube.AppCube.Info.TitreCube)
        Me.pan_Dispo_Gen.lbl_ts_Titre.Text = g_Local.GetText(Asy.IdRes, "_#1610", "Liste des mesures génériques communes à tous les cubes")

        ' Lists and the default combo are filled before the saved values are applied, because
        ' those values are selected by key in the bound data.
        Mesure_Charger_Treeview_Dispo()
        Mesure_Charger_Listview_Select()
        Mesure_Charger_Combobox()

        With Me._oDoc

            ' Builds and binds the score combo before ScoreMeasure is restored into it.
            Mesure_Positionner_cbo_MesureScore()

            Try
                ' Any exception while restoring the saved default measure falls back to the first
                ' entry of the list.
                Me.cbo_MesureDefaut.SelectedValue = .ConfigTableau.DefaultMeasure
            Catch _e As Exception
                Me.cbo_MesureDefaut.SelectedIndex = 0
            End Try

            Try
                Me.cbo_MesureScore.SelectedValue = .ConfigTableau.ScoreMeasure
            Catch _e As Exception
                ' When the saved score measure cannot be restored, the combo is left with nothing
                ' selected.
                Me.cbo_MesureScore.SelectedIndex = -1
            End Try

            ' Captured here so Formulaire_Activer can preselect this measure in the cube panel on
            ' first activation.
            Me._DefaultMeasure = CStr(Me.cbo_MesureDefaut.SelectedValue)

            ' Both counters start at 1 and the date empty, so unused options show neutral values;
            ' the saved option below overwrites only its own input.
            Me.txt_DateRef_Mois.SetValue(1)
            Me.txt_DateRef_An.SetValue(1)
            Me.dat_DateRef_Forcee.SetNullDate()

            ' Code 1 pairs with the month option, 2 with the year option and 3 with the fixed
            ' date; any other value, including 0, selects today.
            Select Case .ConfigTableau.DateRef_Choix
                Case 1
                    Me.rad_DateRef_Mois.Checked = True
                    Me.txt_DateRef_Mois.SetValue(.ConfigTableau.DateRef_Nombre)
                Case 2
                    Me.rad_DateRef_An.Checked = True
                    Me.txt_DateRef_An.SetValue(.ConfigTableau.DateRef_Nombre)
                Case 3
                    Me.rad_DateRef_Forcee.Checked = True
                    Me.dat_DateRef_Forcee.BoxDate = .ConfigTableau.DateRef_Date
                Case Else
                    Me.rad_DateRef_Aujourdhui.Checked = True
            End Select

        End With

        ' Captions come after loading because one help text depends on ConfigTableau;
        ' Formulaire_Agencer enables only the input of the checked option.
        Formulaire_Localiser()
        Formulaire_Agencer()

        ' Set last so the CheckedChanged events raised by the assignments above do not flag a
        ' reference-date change.
        Me._FormulaireCharge = True
        Return _ReturnValue
    End Function

    ''' <summary>
    ''' Preselects, once, the default measure in the cube panel and the generic measure of the first
    ''' selection row (by Position) that has one. Both panels' Actif flags act as the guard against
    ''' repeating this.
    ''' </summary>
    Private Sub Formulaire_Activer()
        If Not Me.pan_Dispo_Gen.Actif Then
            ' Lets pending window messages be processed before nodes are selected in the freshly
            ' laid-out panels.
            Application.DoEvents()
            Me.pan_Dispo_Typ.Selectionner_Mesure(Me._DefaultMeasure, True)
            With Me._dt_MesureSelect
                ' An empty filter with Position as sort returns all rows in display order, so the
                ' first generic found is the topmost one in the list.
                Dim _rows_Mesure As DataRow() = .Select("", .PositionColumn.ColumnName)
                For _i_Node As Integer = 0 To _rows_Mesure.Length - 1
                    Dim _row_Mesure As dsCubeConfig.dtCubeMesureSelectRow = CType(_rows_Mesure(_i_Node), dsCubeConfig.dtCubeMesureSelectRow)
                    If _row_Mesure.FieldName_Gen.Length > 0 Then
                        Me.pan_Dispo_Gen.Selectionner_Mesure(_row_Mesure.FieldName_Gen, False)
                        Exit For
                    End If
                Next
            End With
            Me.pan_Dispo_Gen.Actif = True
            Me.pan_Dispo_Typ.Actif = True
        End If
    End Sub


    ''' <summary>
    ''' Returns False only when validation fails; otherwise writes default measure, score measure,
    ''' regenerated selection and reference date into ConfigTableau and returns True.
    ''' </summary>
    Private Function Formulaire_Saisie_Enregistrer(ByVal p_Confirmer As Boolean) As Boolean
        If Not Formulaire_Saisie_Valider() Then Return False

        With Me._oDoc.ConfigTableau
            ' With nothing selected the first measure becomes the default, so DefaultMeasure
            ' always receives a value when the list has rows.
            If Me.cbo_MesureDefaut.SelectedIndex = -1 Then Me.cbo_MesureDefaut.SelectedIndex = 0
            .DefaultMeasure = CStr(Me.cbo_MesureDefaut.SelectedValueMember)
            If Me.cbo_MesureScore.SelectedIndex > -1 Then
                ' ScoreMeasure holds the CubeName of a selection row; it is set before
                ' regeneration so the rename map can translate it to that row's new name.
                .ScoreMeasure = CStr(Me.cbo_MesureScore.SelectedValueMember)
            Else
                .ScoreMeasure = ""
            End If
        End With

        Formulaire_Saisie_Regenerer_Selection()

        With Me._oDoc.ConfigTableau
            ' Number and date are cleared first so only the chosen option's value persists.
            ' Example: the year option with 3 stores choice 2, number 3 and no date.
            .DateRef_Nombre = 0
            .DateRef_Date = Nothing
            If Me.rad_DateRef_Mois.Checked Then
                .DateRef_Choix = 1
                .DateRef_Nombre = Me.txt_DateRef_Mois.GetIntegerValue
            ElseIf rad_DateRef_An.Checked Then
                .DateRef_Choix = 2
                .DateRef_Nombre = Me.txt_DateRef_An.GetIntegerValue
            ElseIf rad_DateRef_Forcee.Checked Then
                .DateRef_Choix = 3
                .DateRef_Date = Me.dat_DateRef_Forcee.BoxDate
            Else
                .DateRef_Choix = 0
            End If
        End With

        Return True
    End Function

    ''' <summary>
    ''' Rebuilds every selection row under a new CubeName, inserting them in Position order, and
    ''' records each old-to-new pair. That map then translates ScoreMeasure and every array of
    ''' SortName_Selected.
    ''' </summary>
    Private Sub Formulaire_Saisie_Regenerer_Selection()
        Dim _d_RenommagePosition As New Dictionary(Of String, String)
        Dim _d_SortName_Nouveaux As New Dictionary(Of Integer, String())

        Dim _row_MesureSelect As dsCubeConfig.dtCubeMesureSelectRow
        Dim _row_Nouveau As dsCubeConfig.dtCubeMesureSelectRow
        Dim _array_SortName As String()

        ' The rows come from a copy because the table is cleared just after; rows of the cleared
        ' table itself could no longer be read.
        Dim _rows_MesureSelect As DataRow() = Me._dt_MesureSelect.Copy.Select("", Me._dt_MesureSelect.PositionColumn.ColumnName)
        Me._dt_MesureSelect.Clear()

        For Each _row_MesureSelect In _rows_MesureSelect
            _row_Nouveau = Me._dt_MesureSelect.NewRow
            DatasetTools.CopyRow(_row_MesureSelect, _row_Nouveau)
            ' Names are requested one by one in display order. Example: X at position 0 and Y at
            ' position 1 are copied in that order, and the map ends with X and Y pointing to their
            ' new names.
            _row_Nouveau.CubeName = Me._dt_MesureSelect.GetNewCubeName
            Me._dt_MesureSelect.Rows.Add(_row_Nouveau)
            _d_RenommagePosition.Add(_row_MesureSelect.CubeName, _row_Nouveau.CubeName)
        Next

        If _d_RenommagePosition.ContainsKey(Me._oDoc.ConfigTableau.ScoreMeasure) Then
            Me._oDoc.ConfigTableau.ScoreMeasure = _d_RenommagePosition.Item(Me._oDoc.ConfigTableau.ScoreMeasure)
        End If

        For Each _kvp_SortName As KeyValuePair(Of Integer, String()) In Me._SortName_Selected
            ' Same length as the source array; an empty array has upper bound -1, giving an empty
            ' copy and a skipped inner loop.
            ReDim _array_SortName(_kvp_SortName.Value.GetUpperBound(0))
            For _i As Integer = 0 To _kvp_SortName.Value.GetUpperBound(0)
                If _d_RenommagePosition.ContainsKey(_kvp_SortName.Value(_i)) Then
                    _array_SortName(_i) = _d_RenommagePosition.Item(_kvp_SortName.Value(_i))
                Else
                    ' Names that are not old CubeNames of the selection are kept unchanged.
                    _array_SortName(_i) = _kvp_SortName.Value(_i)
                End If
            Next
            _d_SortName_Nouveaux.Add(_kvp_SortName.Key, _array_SortName)
        Next

        ' The whole dictionary is replaced, with the same integer keys as before.
        Me._SortName_Selected = _d_SortName_Nouveaux

    End Sub

    ''' <summary>
    ''' The only rule checked: the fixed-date option needs a date. On failure a message is shown and
    ''' focus moves to the date box.
    ''' </summary>
    Private Function Formulaire_Saisie_Valider() As Boolean
        If Me.rad_DateRef_Forcee.Checked AndAlso Me.dat_DateRef_Forcee.IsNullDate Then
            MsgBox(g_Local.GetText(Asy.IdRes, "_#1246", "Veuillez choisir la date de référence"), vbExclamation, Me.Text)
            Me.dat_DateRef_Forcee.Select()
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Enables only the input that belongs to the checked reference-date option.
    ''' </summary>
    Private Sub Formulaire_Agencer()

        Me.txt_DateRef_Mois.Enabled = Me.rad_DateRef_Mois.Checked
        Me.txt_DateRef_An.Enabled = Me.rad_DateRef_An.Checked
        Me.dat_DateRef_Forcee.Enabled = Me.rad_DateRef_Forcee.Checked

    End Sub

    ''' <summary>
    ''' Shows the single shared popup modally at a screen position; it is disposed when the form
    ''' closes.
    ''' </summary>
    Private Sub Formulaire_Ouvrir_Popup(ByVal p_location As Point, ByVal p_titre As String, ByVal p_texte As String)

        Me._frmPopUp.Location = p_location
        Me._frmPopUp.Titre = p_titre
        Me._frmPopUp.Texte = p_texte
        Me._frmPopUp.ShowDialog()

    End Sub

    ''' <summary>
    ''' Keeps reference rows whose operat column is empty and whose FieldName does not start with
    ''' mesure_gen, sorted by PositionDispo. ToTable makes an independent table, so later edits to
    ''' the reference table do not reach the combo.
    ''' </summary>
    Private Sub Mesure_Charger_Combobox()
        Dim _dv_MesureSimple As New DataView

        With _dv_MesureSimple
            .Table = Me._dt_MesureRef
            .RowFilter = "[operat]='' AND " & Me._dt_MesureRef.FieldNameColumn.ColumnName & " NOT LIKE 'mesure_gen%'"
            .Sort = "PositionDispo"
            Me._dt_MesureSimple = .ToTable
        End With

        With Me.cbo_MesureDefaut
            .DataSource = Me._dt_MesureSimple
            ' The combo shows LongName and returns FieldName as its value.
            .DisplayMember = Me._dt_MesureRef.LongNameColumn.ColumnName
            .ValueMember = Me._dt_MesureRef.FieldNameColumn.ColumnName
        End With
    End Sub

    ''' <summary>
    ''' Both panels share the group, reference and selection tables; the first Configurer argument
    ''' is False for the cube panel and True for the generic one.
    ''' </summary>
    Private Sub Mesure_Charger_Treeview_Dispo()
        Dim _bln_AvecPeriode As Boolean

        With Me._frmCube
            ' The period flag given to both panels is True whenever Exercice_Mois is non-zero.
            If .WinCube.Doc.ConfigTableau.Exercice_Mois = 0 Then
                _bln_AvecPeriode = False
            Else
                _bln_AvecPeriode = True
            End If
        End With

        Me.pan_Dispo_Typ.dt_Groupe = Me._frmCube._dt_CatGroupe
        Me.pan_Dispo_Typ.dt_MesureRef = Me._dt_MesureRef
        Me.pan_Dispo_Typ.dt_MesureSelect = Me._dt_MesureSelect
        Me.pan_Dispo_Typ.Configurer(False, _bln_AvecPeriode)

        Me.pan_Dispo_Gen.dt_Groupe = Me._frmCube._dt_CatGroupe
        Me.pan_Dispo_Gen.dt_MesureRef = Me._dt_MesureRef
        Me.pan_Dispo_Gen.dt_MesureSelect = Me._dt_MesureSelect
        Me.pan_Dispo_Gen.Configurer(True, _bln_AvecPeriode)
    End Sub

    ''' <summary>
    ''' Called when returning to the measures tab after a reference-date change. It first writes the
    ''' current input to ConfigTableau, has frmCube rebuild its tables, then re-reads the table
    ''' references and refills panels and list.
    ''' </summary>
    Public Sub Mesure_Recharger_Onglet_Mesures()
        Me.Formulaire_Saisie_Enregistrer(False)

        Me._frmCube.Mesure_Remplacer_MotsCles_Tables()
        ' References are fetched again so this form follows whatever tables frmCube now holds.
        Me._dt_MesureRef = Me._frmCube._dt_MesureRef
        Me._dt_MesureSelect = Me._frmCube._dt_MesureSelect

        Mesure_Charger_Treeview_Dispo()
        Mesure_Charger_Listview_Select()

        ' The combos are not refilled here; only the panels and the selection list.
        Me._Flag_DateRef_Modifiee = False

    End Sub

    ''' <summary>
    ''' Refills the list with one item per row, then renumbers positions to 0..n-1 keeping their
    ''' current order, commits and sorts. Example: stored positions 3, 7 and 9 become 0, 1 and 2.
    ''' </summary>
    Private Sub Mesure_Charger_Listview_Select()

        Me.lvw_MesureSelect.SuspendLayout()
        Me.lvw_MesureSelect.Items.Clear()

        Dim _row_MesureSelect As dsCubeConfig.dtCubeMesureSelectRow

        For Each _row_MesureSelect In Me._dt_MesureSelect.Rows
            Mesure_Ajouter_Node_Listview_Select(_row_MesureSelect)
        Next

        Mesure_Renumeroter_Ordre("", True)
        ' Commits the renumbering and the LongName values written while adding items.
        Me._dt_MesureSelect.AcceptChanges()

        Me.lvw_MesureSelect.Sort()
        Me.lvw_MesureSelect.ResumeLayout()

    End Sub

    ''' <summary>
    ''' Adds one list item for a selection row. The item key is the CubeName (used by RemoveByKey,
    ''' Items.Find and Mesure_Changer_Index), its Tag is the Position, and its image follows the
    ''' cube-side reference row.
    ''' </summary>
    Private Sub Mesure_Ajouter_Node_Listview_Select(ByRef p_row_mesure_select As dsCubeConfig.dtCubeMesureSelectRow)
        Dim _row_mesure_typ As dsCubeConfig.dtCubeMesureRow = Nothing
        Dim _row_mesure_gen As dsCubeConfig.dtCubeMesureRow = Nothing

        Me._dt_MesureRef.FindSelectedMeasures(p_row_mesure_select, _row_mesure_typ, _row_mesure_gen)

        ' Writes the display name back onto the row itself, which is why the parameter is ByRef
        ' and the table later needs AcceptChanges.
        p_row_mesure_select.LongName = Me._dt_MesureRef.GetCondensedLongName(p_row_mesure_select)

        Dim _i_Image_Index As Integer

        ' Example: a non-generic standard measure gets index 4, a generic specific one index 7.
        If _row_mesure_typ.Generic Then ' Mesure Generique
            _i_Image_Index = IIf(_row_mesure_typ.Standard, _cIndex_Mesure_Gen_Std, _cIndex_Mesure_Gen_Spe)
        Else
            _i_Image_Index = IIf(_row_mesure_typ.Standard, _cIndex_Mesure_Typ_Std, _cIndex_Mesure_Typ_Spe)
        End If

        Dim _lvi_MesureSelect As ListViewItem = Me.lvw_MesureSelect.Items.Add(p_row_mesure_select.CubeName, p_row_mesure_select.LongName, _i_Image_Index)
        _lvi_MesureSelect.Tag = p_row_mesure_select.Position
        _lvi_MesureSelect.ToolTipText = p_row_mesure_select.LongName

    End Sub

    ''' <summary>
    ''' Adds cube measures either at the end (empty target) or next to the target item. A name is
    ''' skipped when it already appears alone in the selection or is missing from the reference
    ''' table.
    ''' </summary>
    Private Sub Mesure_Ajouter_Tab_Mesures_Typ(ByVal p_Items As List(Of String), ByVal p_CubeNameCible As String, ByVal p_Apres As Boolean)
        Me.lvw_MesureSelect.SuspendLayout()

        Dim _FieldName As String
        Dim _row_Nouveau As dsCubeConfig.dtCubeMesureSelectRow
        Dim _Position As Integer

        For Each _FieldName In p_Items
            ' Exists_FieldNames with an empty generic name checks for a row that already holds
            ' this cube measure without a generic.
            If Not Me._dt_MesureSelect.Exists_FieldNames(_FieldName, String.Empty) AndAlso Me._dt_MesureRef.Rows.Find(_FieldName) IsNot Nothing Then
                If p_CubeNameCible.Length = 0 Then
                    _Position = Me._dt_MesureSelect.Rows.Count
                Else
                    ' Renumbering opens a one-slot gap beside the target and returns that slot.
                    ' Example: A and B dropped before T at position 2 put A at 2, push T to 3,
                    ' then B lands after A at 3 and T moves to 4.
                    _Position = Mesure_Renumeroter_Ordre(p_CubeNameCible, p_Apres)
                End If
                ' Each new row becomes the next target with p_Apres True, so several items are
                ' inserted one after the other in list order.
                p_CubeNameCible = Me._dt_MesureSelect.GetNewCubeName
                _row_Nouveau = Me._dt_MesureSelect.AddNewRow(p_CubeNameCible, _Position)
                _row_Nouveau.FieldName_Gen = ""
                _row_Nouveau.FieldName_Typ = _FieldName
                Mesure_Ajouter_Node_Listview_Select(_row_Nouveau)
                p_Apres = True
            End If
        Next

        ' Commit, sort, then refresh the score combo so the new rows can be chosen there.
        Me._dt_MesureSelect.AcceptChanges()
        Me.lvw_MesureSelect.Sort()
        Me.lvw_MesureSelect.ResumeLayout()

        Mesure_Positionner_cbo_MesureScore()
        Me.btn_Fermer.Focus()
    End Sub

    ''' <summary>
    ''' Adds one row per pair of a generic measure and a cube measure. The cube measures are those
    ''' selected in the cube panel or, when none is selected, the default measure.
    ''' </summary>
    Private Sub Mesure_Ajouter_Tab_Mesures_Gen(ByVal p_Items As List(Of String), ByVal p_CubeNameCible As String, ByVal p_Apres As Boolean)
        Dim _list_FieldName_Typ As New List(Of String)

        Me.lvw_MesureSelect.SuspendLayout()

        If Me.pan_Dispo_Typ.tvw2.SelectedNodesList.Count = 0 Then
            If Me.cbo_MesureDefaut.SelectedIndex = -1 Then Me.cbo_MesureDefaut.SelectedIndex = 0
            ' Falls back to the first default-measure entry when the combo has no selection.
            _list_FieldName_Typ.Add(CStr(Me.cbo_MesureDefaut.SelectedValueMember))
        Else
            _list_FieldName_Typ = Me.pan_Dispo_Typ.tvw2.Get_SelectedNodeNames
        End If

        Dim _FieldName_Gen As String
        Dim _FieldName_Typ As String
        Dim _row_Nouveau As dsCubeConfig.dtCubeMesureSelectRow
        Dim _Position As Integer

        For Each _FieldName_Gen In p_Items
            If Me._dt_MesureRef.Rows.Find(_FieldName_Gen) IsNot Nothing Then
                ' Pairs are made generic by generic. Example: generics G1, G2 and cube measures
                ' T1, T2 give G1/T1, G1/T2, G2/T1 and G2/T2 in that order.
                For Each _FieldName_Typ In _list_FieldName_Typ
                    If Me._dt_MesureRef.Rows.Find(_FieldName_Typ) IsNot Nothing Then
                        ' Position handling matches Mesure_Ajouter_Tab_Mesures_Typ: append when no
                        ' target, otherwise open a gap and chain later pairs after the previous
                        ' one.
                        If p_CubeNameCible.Length = 0 Then
                            _Position = Me._dt_MesureSelect.Rows.Count
                        Else
                            _Position = Mesure_Renumeroter_Ordre(p_CubeNameCible, p_Apres)
                        End If
                        p_CubeNameCible = Me._dt_MesureSelect.GetNewCubeName
                        _row_Nouveau = Me._dt_MesureSelect.AddNewRow(p_CubeNameCible, _Position)
                        _row_Nouveau.FieldName_Gen = _FieldName_Gen
                        _row_Nouveau.FieldName_Typ = _FieldName_Typ
                        Mesure_Ajouter_Node_Listview_Select(_row_Nouveau)
                        p_Apres = True
                    End If
                Next
            End If
        Next

        Me._dt_MesureSelect.AcceptChanges()
        Me.lvw_MesureSelect.Sort()
        Me.lvw_MesureSelect.ResumeLayout()

        Mesure_Positionner_cbo_MesureScore()
        Me.btn_Fermer.Focus()
    End Sub

    ''' <summary>
    ''' Removes the list item and the row for each CubeName, then closes the gaps in positions.
    ''' Names that do not match a row are ignored. Example: removing position 1 from 0, 1 and 2
    ''' leaves 0 and 1.
    ''' </summary>
    Private Sub Mesure_Retirer(ByVal p_Items As ArrayList)
        Me.lvw_MesureSelect.SuspendLayout()
        Me.lvw_MesureSelect.SelectedItems.Clear()

        Dim _CubeName As String
        Dim _row_MesureSelect As dsCubeConfig.dtCubeMesureSelectRow

        For Each _CubeName In p_Items
            _row_MesureSelect = CType(Me._frmCube._dt_MesureSelect.Rows.Find(_CubeName), dsCubeConfig.dtCubeMesureSelectRow)
            If _row_MesureSelect IsNot Nothing Then
                Me.lvw_MesureSelect.Items.RemoveByKey(_row_MesureSelect.CubeName)
                Me._dt_MesureSelect.RemovedtCubeMesureSelectRow(_row_MesureSelect)
            End If
        Next

        ' An empty insertion name never matches a row, so this call only compacts positions to
        ' 0..n-1.
        Mesure_Renumeroter_Ordre("", True)
        Me._frmCube._dt_MesureSelect.AcceptChanges()
        Me.lvw_MesureSelect.ResumeLayout()

        Mesure_Positionner_cbo_MesureScore()
        Me.btn_Fermer.Focus()
    End Sub

    ''' <summary>
    ''' Reassigns consecutive positions from 0 in current order and updates each item's Tag to
    ''' match. With a target name it reserves a free slot and returns it: before the target, or
    ''' right after it. With no match it returns the row count, meaning append.
    ''' </summary>
    Public Function Mesure_Renumeroter_Ordre(ByVal p_CubeName_Insertion As String, ByVal p_Apres As Boolean) As Integer
        Dim _list_CubeName As New List(Of String)
        Dim _row_MesureSelect As dsCubeConfig.dtCubeMesureSelectRow
        Dim _Position As Integer = -1
        Dim _Position_Insertion As Integer = Me._dt_MesureSelect.Count
        Dim _array_lvi As ListViewItem()

        For Each _row_MesureSelect In Me._dt_MesureSelect.Select("", Me._dt_MesureSelect.PositionColumn.ColumnName)
            _list_CubeName.Add(_row_MesureSelect.CubeName)
        Next

        For Each _CubeName As String In _list_CubeName
            _Position += 1
            ' Example for A, B, C with target B and before: A gets 0, slot 1 is reserved, B gets
            ' 2, C 3, and 1 is returned.
            If p_CubeName_Insertion = _CubeName AndAlso Not p_Apres Then
                _Position_Insertion = _Position
                _Position += 1
            End If
            _row_MesureSelect = Me._dt_MesureSelect.FindByCubeName(_CubeName)
            _row_MesureSelect.Position = _Position
            _array_lvi = Me.lvw_MesureSelect.Items.Find(_CubeName, True)
            If _array_lvi.Length > 0 Then
                _array_lvi(0).Tag = _Position
            End If
            If p_CubeName_Insertion = _CubeName Then
                ' Example with target B and after: A gets 0, B 1, slot 2 is reserved and returned,
                ' and C gets 3.
                If p_Apres Then
                    _Position += 1
                    _Position_Insertion = _Position
                End If
            End If
        Next

        Return _Position_Insertion
    End Function

    ''' <summary>
    ''' Moves the selected items to the top (False) or bottom (True), keeping their relative order
    ''' and that of the others. Example: five items with 1 and 3 selected, to top: 1 becomes 0, 3
    ''' becomes 1, then 0, 2 and 4 become 2, 3 and 4.
    ''' </summary>
    Private Sub Mesure_Placer_Extremite(ByVal p_Descendre As Boolean)
        Dim _sl_Selection As New SortedList(Of Integer, ListViewItem)
        Dim _sl_Autres As New SortedList(Of Integer, ListViewItem)
        Dim _lvi As ListViewItem = Nothing
        Dim _Position As Integer = -1

        If Me.lvw_MesureSelect.SelectedItems.Count <> 0 Then
            Me.lvw_MesureSelect.SuspendLayout()

            For Each _lvi In Me.lvw_MesureSelect.SelectedItems
                ' Keys are current positions, so the sorted lists give display order; positions
                ' must be unique, since SortedList.Add throws on a repeated key.
                _sl_Selection.Add(CInt(Val(_lvi.Tag)), _lvi)
            Next

            For Each _lvi In Me.lvw_MesureSelect.Items
                If Not _sl_Selection.ContainsKey(CInt(Val(_lvi.Tag))) Then
                    _sl_Autres.Add(CInt(Val(_lvi.Tag)), _lvi)
                End If
            Next

            If Not p_Descendre Then
                For _i As Integer = 0 To _sl_Selection.Count - 1
                    _lvi = _sl_Selection.Values(_i)
                    _Position += 1
                    Mesure_Changer_Index(_lvi, _Position)
                Next
            End If

            For _i As Integer = 0 To _sl_Autres.Count - 1
                _lvi = _sl_Autres.Values(_i)
                _Position += 1
                Mesure_Changer_Index(_lvi, _Position)
            Next

            If p_Descendre Then
                For _i As Integer = 0 To _sl_Selection.Count - 1
                    _lvi = _sl_Selection.Values(_i)
                    _Position += 1
                    Mesure_Changer_Index(_lvi, _Position)
                Next
            End If

            Me._frmCube._dt_MesureSelect.AcceptChanges()
            Me.lvw_MesureSelect.Sort()
            Mesure_Positionner_cbo_MesureScore()
            Me.lvw_MesureSelect.ResumeLayout()
            Me.lvw_MesureSelect.Select()
        End If
    End Sub

    ''' <summary>
    ''' Moves the selected block beside a target item. Non-selected items are split into those
    ''' before and after the drop point; the target itself goes before when dropping after it, and
    ''' after otherwise. Positions are then reassigned: before, block, after.
    ''' </summary>
    Private Sub Mesure_Deplacer_Bloc(ByVal p_CubeNameCible As String, ByVal p_Apres As Boolean)
        Dim _sl_Selection As New SortedList(Of Integer, ListViewItem)
        Dim _sl_Avant As New SortedList(Of Integer, ListViewItem)
        Dim _sl_Apres As New SortedList(Of Integer, ListViewItem)
        Dim _lvi As ListViewItem
        Dim _Position As Integer = -1
        Dim _bln_CibleTrouvee As Boolean = False

        If Me.lvw_MesureSelect.SelectedItems.Count <> 0 Then
            Me.lvw_MesureSelect.SuspendLayout()

            For Each _lvi In Me.lvw_MesureSelect.SelectedItems
                _sl_Selection.Add(CInt(Val(_lvi.Tag)), _lvi)
            Next

            For Each _lvi In Me.lvw_MesureSelect.Items
                If Not _sl_Selection.ContainsKey(CInt(Val(_lvi.Tag))) Then
                    If Not _bln_CibleTrouvee Then
                        ' Items are walked in list order, so everything met before the target
                        ' belongs to the leading part.
                        If _lvi.Name = p_CubeNameCible Then
                            _bln_CibleTrouvee = True
                            If p_Apres Then
                                _sl_Avant.Add(CInt(Val(_lvi.Tag)), _lvi)
                            Else
                                _sl_Apres.Add(CInt(Val(_lvi.Tag)), _lvi)
                            End If
                        Else
                            _sl_Avant.Add(CInt(Val(_lvi.Tag)), _lvi)
                        End If
                    Else
                        _sl_Apres.Add(CInt(Val(_lvi.Tag)), _lvi)
                    End If
                End If
            Next

            ' With an empty target every other item falls before the block, so the block moves to
            ' the end. A named target not found among the non-selected items leaves all positions
            ' unchanged.
            If p_CubeNameCible.Length <= 0 OrElse _bln_CibleTrouvee Then
                For _i As Integer = 0 To _sl_Avant.Count - 1
                    _lvi = _sl_Avant.Values(_i)
                    _Position += 1
                    Mesure_Changer_Index(_lvi, _Position)
                Next
                ' Example: A0, B1, C2, D3 with B selected dropped after D gives A0, C1, D2, B3.
                For _i As Integer = 0 To _sl_Selection.Count - 1
                    _lvi = _sl_Selection.Values(_i)
                    _Position += 1
                    Mesure_Changer_Index(_lvi, _Position)
                Next
                For _i As Integer = 0 To _sl_Apres.Count - 1
                    _lvi = _sl_Apres.Values(_i)
                    _Position += 1
                    Mesure_Changer_Index(_lvi, _Position)
                Next

                Me._frmCube._dt_MesureSelect.AcceptChanges()
                Me.lvw_MesureSelect.Sort()
                Mesure_Positionner_cbo_MesureScore()
                Me.lvw_MesureSelect.ResumeLayout()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Moves each selected item one step up or down. Moving down processes the highest position
    ''' first and moving up the lowest, so selected neighbours never swap with each other.
    ''' </summary>
    Public Sub Mesure_Echanger_Ordre(ByVal p_Descendre As Boolean)
        Dim _sl_Selection As New SortedList(Of Integer, ListViewItem)
        Dim _lvi As ListViewItem = Nothing

        If Me.lvw_MesureSelect.SelectedItems.Count <> 0 Then
            Me.lvw_MesureSelect.SuspendLayout()

            For Each _lvi In Me.lvw_MesureSelect.SelectedItems
                _sl_Selection.Add(CInt(Val(_lvi.Tag)), _lvi)
            Next

            If p_Descendre Then
                For _i As Integer = _sl_Selection.Count - 1 To 0 Step -1
                    _lvi = _sl_Selection.Values(_i)
                    ' The first item that cannot move stops the loop, so a block touching the edge
                    ' stays intact. Example: selected 0 and 2 moving up: 0 fails at the top and 2
                    ' is not moved.
                    If Not Mesure_Echanger_Ordre_1_Item(p_Descendre, _lvi) Then Exit For
                Next
            Else
                For _i As Integer = 0 To _sl_Selection.Count - 1
                    _lvi = _sl_Selection.Values(_i)
                    If Not Mesure_Echanger_Ordre_1_Item(p_Descendre, _lvi) Then Exit For
                Next
            End If

            Me._frmCube._dt_MesureSelect.AcceptChanges()
            Mesure_Positionner_cbo_MesureScore()
            Me.lvw_MesureSelect.ResumeLayout()
            Me.lvw_MesureSelect.Select()
        End If
    End Sub

    ''' <summary>
    ''' Swaps an item with its neighbour one position away, updating both rows and both Tags and
    ''' re-sorting. Returns False at the top or bottom edge or when no item holds the neighbouring
    ''' position.
    ''' </summary>
    Private Function Mesure_Echanger_Ordre_1_Item(ByVal p_Descendre As Boolean, ByRef p_Node_A As ListViewItem) As Boolean
        Dim _lvi_B As ListViewItem
        Dim _Position_A As Integer = CInt(Val(p_Node_A.Tag))

        If _Position_A = 0 And Not p_Descendre Then Return False
        If _Position_A = Me.lvw_MesureSelect.Items.Count - 1 And p_Descendre Then Return False

        Dim _Position_B As Integer = IIf(p_Descendre, _Position_A + 1, _Position_A - 1)
        _lvi_B = Mesure_Chercher_ParIndex(_Position_B)
        If _lvi_B Is Nothing Then Return False

        Mesure_Changer_Index(p_Node_A, _Position_B)
        Mesure_Changer_Index(_lvi_B, _Position_A)
        Me.lvw_MesureSelect.Sort()

        Return True
    End Function

    ''' <summary>
    ''' Linear search on Tag compared numerically; returns Nothing when no item holds that position.
    ''' </summary>
    Private Function Mesure_Chercher_ParIndex(ByVal p_Position As Integer) As ListViewItem
        For Each _lvi As ListViewItem In Me.lvw_MesureSelect.Items
            If Val(_lvi.Tag) = p_Position Then Return _lvi
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Keeps the row's Position and the item's Tag in step; when no row has the item's CubeName,
    ''' the item is left untouched.
    ''' </summary>
    Private Sub Mesure_Changer_Index(ByRef p_Node As ListViewItem, ByVal p_Position As Integer)
        Dim _row_MesureSelect As dsCubeConfig.dtCubeMesureSelectRow = Me._dt_MesureSelect.FindByCubeName(p_Node.Name)
        If _row_MesureSelect IsNot Nothing Then
            _row_MesureSelect.Position = p_Position
            p_Node.Tag = p_Position
        End If
    End Sub

    ''' <summary>
    ''' Rebinds the score combo to the current selection and keeps the chosen measure when it still
    ''' exists, otherwise picks the first row. With an empty selection it is disabled and left
    ''' blank.
    ''' </summary>
    Private Sub Mesure_Positionner_cbo_MesureScore()
        Dim _CubeName As String = ""

        With Me.cbo_MesureScore
            If Me._dt_MesureSelect.Count = 0 Then
                Mesure_Connecter_cbo_MesureScore()
                .Enabled = False
                .SelectedIndex = -1
            ElseIf .SelectedIndex > -1 Then
                ' Read before rebinding, because rebinding replaces the list the selection refers
                ' to.
                _CubeName = CStr(Me.cbo_MesureScore.SelectedValueMember)
                Mesure_Connecter_cbo_MesureScore()
                .Enabled = True
                If Me._dt_MesureScore.Rows.Contains(_CubeName) Then
                    .SelectedValue = _CubeName
                Else
                    .SelectedIndex = 0
                End If
            Else
                Mesure_Connecter_cbo_MesureScore()
                .Enabled = True
                .SelectedIndex = 0
            End If
        End With
    End Sub

    ''' <summary>
    ''' Copies the selection table sorted by Position, so the combo lists measures in display order,
    ''' and makes the first column the key that Mesure_Positionner_cbo_MesureScore searches with a
    ''' CubeName.
    ''' </summary>
    Private Sub Mesure_Connecter_cbo_MesureScore()
        Dim _dv_MesureSelect As New DataView

        With _dv_MesureSelect
            .Table = Me._dt_MesureSelect
            .Sort = Me._dt_MesureSelect.PositionColumn.ColumnName
        End With

        With Me.cbo_MesureScore
            Me._dt_MesureScore = _dv_MesureSelect.ToTable
            Me._dt_MesureScore.PrimaryKey = New DataColumn() {Me._dt_MesureScore.Columns(0)}
            .DataSource = Me._dt_MesureScore
            .DisplayMember = Me._dt_MesureSelect.LongNameColumn.ColumnName
            ' Shows LongName and returns the CubeName, the value stored in ScoreMeasure.
            .ValueMember = Me._dt_MesureSelect.CubeNameColumn.ColumnName
        End With
    End Sub

    ''' <summary>
    ''' Keeps _DefaultMeasure equal to the combo's current value after every change of selection.
    ''' </summary>
    Private Sub cbo_MesureRef_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbo_MesureDefaut.SelectedIndexChanged
        Me._DefaultMeasure = CStr(Me.cbo_MesureDefaut.SelectedValueMember)
    End Sub

    ''' <summary>
    ''' When generic measures are also selected, the click is routed to the generic add, which pairs
    ''' them with the cube measures selected here.
    ''' </summary>
    Private Sub btn_ajouter_Typ_Click(sender As Object, e As EventArgs)
        If Me.pan_Dispo_Gen.tvw2.SelectedNodesList.Count > 0 Then
            btn_ajouter_Gen_Click(sender, e)
            Exit Sub
        End If

        Dim _list_Items As List(Of String) = Me.pan_Dispo_Typ.tvw2.Get_SelectedNodeNames
        If _list_Items.Count > 0 Then
            Mesure_Ajouter_Tab_Mesures_Typ(_list_Items, "", True)
        End If
        Me.pan_Dispo_Typ.btn_Ajouter.Focus()
    End Sub

    Private Sub btn_ajouter_Gen_Click(sender As Object, e As EventArgs)
        Dim _list_Items As List(Of String) = Me.pan_Dispo_Gen.tvw2.Get_SelectedNodeNames
        If _list_Items.Count > 0 Then
            Mesure_Ajouter_Tab_Mesures_Gen(_list_Items, "", True)
        End If
        Me.pan_Dispo_Gen.btn_Ajouter.Focus()
    End Sub

    ''' <summary>
    ''' Collects the CubeName keys of the selected items and removes them; focus returns to the
    ''' button.
    ''' </summary>
    Private Sub btn_retirer_Click(sender As Object, e As EventArgs) Handles btn_Retirer.Click
        Dim _list_CubeName As New ArrayList

        If Me.lvw_MesureSelect.SelectedItems.Count > 0 Then
            For Each _lvi As ListViewItem In Me.lvw_MesureSelect.SelectedItems
                _list_CubeName.Add(_lvi.Name)
            Next
            Mesure_Retirer(_list_CubeName)
        End If
        Me.btn_Retirer.Focus()
    End Sub

    ''' <summary>
    ''' Lists every row's CubeName from the table, so the whole selection is removed even when no
    ''' item is selected.
    ''' </summary>
    Private Sub btn_toutRetirer_Click(sender As Object, e As EventArgs) Handles btn_ToutRetirer.Click
        Dim _list_CubeName As New ArrayList

        For Each _row_MesureSelect As dsCubeConfig.dtCubeMesureSelectRow In Me._dt_MesureSelect.Rows
            _list_CubeName.Add(_row_MesureSelect.CubeName)
        Next
        Mesure_Retirer(_list_CubeName)
        Me.btn_ToutRetirer.Focus()
    End Sub

    Private Sub btn_Monter_Click(sender As Object, e As EventArgs) Handles btn_Monter.Click
        Mesure_Echanger_Ordre(False)
    End Sub

    Private Sub btn_Descendre_Click(sender As Object, e As EventArgs) Handles btn_Descendre.Click
        Mesure_Echanger_Ordre(True)
    End Sub

    ''' <summary>
    ''' False moves the selection to the top of the list and True to the bottom.
    ''' </summary>
    Private Sub btn_Premier_Click(sender As Object, e As EventArgs) Handles btn_Premier.Click
        Mesure_Placer_Extremite(False)
    End Sub

    Private Sub btn_Dernier_Click(sender As Object, e As EventArgs) Handles btn_Dernier.Click
        Mesure_Placer_Extremite(True)
    End Sub

    ''' <summary>
    ''' Both buttons only set a flag and close; saving happens in OnClosing.
    ''' </summary>
    Private Sub btn_Fermer_Click(sender As Object, e As EventArgs) Handles btn_Fermer.Click
        Me._Btn_OK_clic = True
        Me.Close()
    End Sub

    Private Sub btn_Appliquer_Click(sender As Object, e As EventArgs) Handles btn_Appliquer.Click
        Me._Btn_Appliquer_clic = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Ignored during loading; afterwards it updates which input is enabled and flags the change
    ''' for a reload.
    ''' </summary>
    Private Sub rad_DateRef_x_CheckedChanged(sender As Object, e As EventArgs) Handles rad_DateRef_Aujourdhui.CheckedChanged, rad_DateRef_Forcee.CheckedChanged, rad_DateRef_An.CheckedChanged, rad_DateRef_Mois.CheckedChanged
        If Me._FormulaireCharge Then
            Formulaire_Agencer()
            Me._Flag_DateRef_Modifiee = True
        End If
    End Sub

    ''' <summary>
    ''' Reloads the measure lists only when returning to the measures tab after a reference-date
    ''' change.
    ''' </summary>
    Private Sub ongr_Mesures_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ongr_Mesures.SelectedIndexChanged
        If Me.ongr_Mesures.SelectedTab Is Me.ong_Mesures AndAlso Me._FormulaireCharge AndAlso Me._Flag_DateRef_Modifiee Then
            Mesure_Recharger_Onglet_Mesures()
        End If
    End Sub

    ''' <summary>
    ''' Hooked to Validated, so the flag is set when the date box is left after editing, not on each
    ''' keystroke.
    ''' </summary>
    Private Sub dat_DateRef_Forcee_DateChanged(sender As Object, e As EventArgs) Handles dat_DateRef_Forcee.Validated
        If Me._FormulaireCharge Then
            Me._Flag_DateRef_Modifiee = True
        End If
    End Sub

    Private Sub txt_DateRef_An_Validated(sender As Object, e As EventArgs) Handles txt_DateRef_An.Validated, txt_DateRef_Mois.Validated
        If Me._FormulaireCharge Then
            Me._Flag_DateRef_Modifiee = True
        End If
    End Sub

    ''' <summary>
    ''' Only measure nodes react. If generic measures are also selected, pairs are added instead of
    ''' the single cube measure. With an empty target the position is the row count, so the
    ''' insertion mark setting has no effect here.
    ''' </summary>
    Private Sub tvw2_Typ_NodeMouseDoubleClick(sender As Object, e As TreeNodeMouseClickEventArgs)
        If Me.pan_Dispo_Typ.tvw2.IsSelectedNode_Mesure Then
            Dim _list_Items As New List(Of String)
            If Me.pan_Dispo_Gen.tvw2.SelectedNodesList.Count > 0 Then
                _list_Items = Me.pan_Dispo_Gen.tvw2.Get_SelectedNodeNames
                Mesure_Ajouter_Tab_Mesures_Gen(_list_Items, "", Me.lvw_MesureSelect.InsertionMark.AppearsAfterItem)
                Exit Sub
            End If
            _list_Items.Add(Me.pan_Dispo_Typ.tvw2.SelectedNode.Name)
            Mesure_Ajouter_Tab_Mesures_Typ(_list_Items, "", True)
        End If
    End Sub

    ''' <summary>
    ''' Adds the double-clicked generic paired with the cube measures selected in the other panel,
    ''' or with the default measure when none is selected.
    ''' </summary>
    Private Sub tvw2_Gen_NodeMouseDoubleClick(sender As Object, e As TreeNodeMouseClickEventArgs)
        If Me.pan_Dispo_Gen.tvw2.IsSelectedNode_Mesure Then
            Dim _list_Items As New List(Of String)
            _list_Items.Add(Me.pan_Dispo_Gen.tvw2.SelectedNode.Name)
            Mesure_Ajouter_Tab_Mesures_Gen(_list_Items, "", True)
        End If
    End Sub

    ''' <summary>
    ''' Double-click and the Delete key both reuse the remove button's handler on the selected
    ''' items.
    ''' </summary>
    Private Sub lvw_MesureSelect_DoubleClick(sender As Object, e As EventArgs) Handles lvw_MesureSelect.DoubleClick
        btn_retirer_Click(sender, e)
    End Sub

    Private Sub lvw_MesureSelect_KeyDown(sender As Object, e As KeyEventArgs) Handles lvw_MesureSelect.KeyDown
        If e.KeyCode = Keys.Delete Then
            btn_retirer_Click(sender, New EventArgs)
        End If
    End Sub

    ''' <summary>
    ''' Left button only. A dragged node outside the current selection becomes the selected node,
    ''' because drop handlers read the selection rather than the dragged item; the panel name marks
    ''' the drag source.
    ''' </summary>
    Private Sub tvw_MesureDispo_Typ_ItemDrag(sender As Object, e As ItemDragEventArgs)
        If Control.MouseButtons = MouseButtons.Left Then
            Dim _Node As TreeNode = CType(e.Item, TreeNode)
            If Not Me.pan_Dispo_Typ.tvw2.SelectedNodesList.Contains(_Node) Then
                Me.pan_Dispo_Typ.tvw2.SelectedNode = _Node
            End If
            Me._DragObjectName = Me.pan_Dispo_Typ.Name
            Me.DoDragDrop(e.Item, DragDropEffects.Move)
        End If
    End Sub

    Private Sub tvw_MesureDispo_Gen_ItemDrag(sender As Object, e As ItemDragEventArgs)
        If Control.MouseButtons = MouseButtons.Left Then
            Dim _Node As TreeNode = CType(e.Item, TreeNode)
            If Not Me.pan_Dispo_Gen.tvw2.SelectedNodesList.Contains(_Node) Then
                Me.pan_Dispo_Gen.tvw2.SelectedNode = _Node
            End If
            Me._DragObjectName = Me.pan_Dispo_Gen.Name
            Me.DoDragDrop(e.Item, DragDropEffects.Move)
        End If
    End Sub

    ''' <summary>
    ''' Shared by both trees: a list item dragged from the selection list and dropped on either tree
    ''' removes the selected items.
    ''' </summary>
    Private Sub tvw_MesureDispo_xxx_DragDrop(sender As Object, e As DragEventArgs)
        Dim _list_CubeName As New ArrayList

        If e.Data.GetDataPresent("System.Windows.Forms.ListViewItem", True) AndAlso e.Effect = DragDropEffects.Move AndAlso Me._DragObjectName = Me.lvw_MesureSelect.Name Then
            If Me.lvw_MesureSelect.SelectedItems.Count > 0 Then
                For Each _lvi As ListViewItem In Me.lvw_MesureSelect.SelectedItems
                    _list_CubeName.Add(_lvi.Name)
                Next
                Mesure_Retirer(_list_CubeName)
            End If
            Me._DragObjectName = ""
            Me.btn_Retirer.Select()
            Me.btn_Retirer.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Only a drag from the cube panel with exactly one selected node changes the default measure;
    ''' if setting it throws, the previous value is restored.
    ''' </summary>
    Private Sub cbo_MesureDefaut_DragDrop(sender As Object, e As DragEventArgs) Handles cbo_MesureDefaut.DragDrop
        Dim _Node As TreeNode
        Dim _DefaultMeasure_Avant As String = CStr(Me.cbo_MesureDefaut.SelectedValue)

        If e.Data.GetDataPresent(GetType(TreeNode)) AndAlso e.Effect = DragDropEffects.Move AndAlso Me._DragObjectName = Me.pan_Dispo_Typ.Name Then
            If Me.pan_Dispo_Typ.tvw2.SelectedNodesList.Count = 1 Then
                _Node = Me.pan_Dispo_Typ.tvw2.SelectedNodesList(0)
                Try
                    Me.cbo_MesureDefaut.SelectedValue = _Node.Name
                Catch ex As Exception
                    Me.cbo_MesureDefaut.SelectedValue = _DefaultMeasure_Avant
                End Try
            End If
            Me._DragObjectName = ""
            Me.cbo_MesureDefaut.Select()
            Me.cbo_MesureDefaut.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Accepts tree nodes on entry; DragOver then reports Move for any data, and the drop handler
    ''' filters by source.
    ''' </summary>
    Private Sub cbo_MesureDefaut_DragEnter(sender As Object, e As DragEventArgs) Handles cbo_MesureDefaut.DragEnter
        If e.Data.GetDataPresent("System.Windows.Forms.TreeNode", True) Then
            e.Effect = e.AllowedEffect
            Exit Sub
        End If
        e.Effect = DragDropEffects.None
    End Sub

    Private Sub cbo_MesureDefaut_DragOver(sender As Object, e As DragEventArgs) Handles cbo_MesureDefaut.DragOver
        e.Effect = DragDropEffects.Move
    End Sub

    ''' <summary>
    ''' The dragged item is passed as data, but drop handlers act on SelectedItems.
    ''' </summary>
    Private Sub lvw_MesureSelect_ItemDrag(sender As Object, e As ItemDragEventArgs) Handles lvw_MesureSelect.ItemDrag
        If Control.MouseButtons = MouseButtons.Left Then
            Me._DragObjectName = Me.lvw_MesureSelect.Name
            Me.DoDragDrop(e.Item, DragDropEffects.Move)
        End If
    End Sub

    Private Sub lvw_MesureSelect_DragEnter(sender As Object, e As DragEventArgs) Handles lvw_MesureSelect.DragEnter
        If e.Data.GetDataPresent("System.Windows.Forms.TreeNode", True) OrElse e.Data.GetDataPresent("System.Windows.Forms.ListViewItem", True) Then
            e.Effect = DragDropEffects.Move
            Exit Sub
        End If
        e.Effect = DragDropEffects.None
    End Sub

    ''' <summary>
    ''' Places the insertion mark on the nearest item, before it when the pointer is in the upper
    ''' half. Example: an item with Top 40 and Height 17 has its middle at 48.5, so Y 45 marks
    ''' before and Y 50 after.
    ''' </summary>
    Private Sub lvw_MesureSelect_DragOver(sender As Object, e As DragEventArgs) Handles lvw_MesureSelect.DragOver
        e.Effect = DragDropEffects.Move

        Dim _Point As Point = Me.lvw_MesureSelect.PointToClient(New Point(e.X, e.Y))
        Dim _Index As Integer = Me.lvw_MesureSelect.InsertionMark.NearestIndex(_Point)

        If _Index > -1 Then
            Dim _Rect As Rectangle = Me.lvw_MesureSelect.GetItemRect(_Index)
            If _Point.Y < _Rect.Top + _Rect.Height / 2 Then
                Me.lvw_MesureSelect.InsertionMark.AppearsAfterItem = False
            Else
                Me.lvw_MesureSelect.InsertionMark.AppearsAfterItem = True
            End If
        Else
            ' With no nearest item (for example an empty list) the mark index is -1 and "after" is
            ' kept.
            Me.lvw_MesureSelect.InsertionMark.AppearsAfterItem = True
        End If

        Me.lvw_MesureSelect.InsertionMark.Index = _Index
    End Sub

    Private Sub lvw_MesureSelect_DragLeave(sender As Object, e As EventArgs) Handles lvw_MesureSelect.DragLeave
        lvw_MesureSelect_Hide_InsertionMark()
    End Sub

    ''' <summary>
    ''' Takes the target from the insertion mark and dispatches on the drag source: cube panel,
    ''' generic panel or a reorder inside the list. The mark is hidden at the end in every case.
    ''' </summary>
    Private Sub lvw_Mesureselect_DragDrop(sender As Object, e As DragEventArgs) Handles lvw_MesureSelect.DragDrop
        Dim _list_Items As New List(Of String)
        Dim _lvi_Cible As ListViewItem
        Dim _CubeNameCible As String = ""

        If e.Data.GetDataPresent(GetType(TreeNode)) OrElse e.Data.GetDataPresent("System.Windows.Forms.ListViewItem", True) Then
            If e.Effect = DragDropEffects.Move Then
                Dim _Index As Integer = Me.lvw_MesureSelect.InsertionMark.Index
                If _Index > -1 Then
                    _lvi_Cible = Me.lvw_MesureSelect.Items(_Index)
                    If _lvi_Cible IsNot Nothing Then
                        _CubeNameCible = _lvi_Cible.Name
                    End If
                Else
                    _CubeNameCible = ""
                End If

                ' From the cube panel, a selection in the generic panel turns the drop into adding
                ' pairs; otherwise the cube measures are added alone.
                If Me._DragObjectName = Me.pan_Dispo_Typ.Name Then
                    If Me.pan_Dispo_Typ.tvw2.SelectedNodesList.Count > 0 Then
                        If Me.pan_Dispo_Gen.tvw2.SelectedNodesList.Count > 0 Then
                            _list_Items = Me.pan_Dispo_Gen.tvw2.Get_SelectedNodeNames
                            Mesure_Ajouter_Tab_Mesures_Gen(_list_Items, _CubeNameCible, Me.lvw_MesureSelect.InsertionMark.AppearsAfterItem)
                        Else
                            _list_Items = Me.pan_Dispo_Typ.tvw2.Get_SelectedNodeNames
                            Mesure_Ajouter_Tab_Mesures_Typ(_list_Items, _CubeNameCible, Me.lvw_MesureSelect.InsertionMark.AppearsAfterItem)
                        End If
                    End If
                    Me._DragObjectName = ""
                    Me.pan_Dispo_Typ.btn_Ajouter.Select()
                    Me.pan_Dispo_Typ.btn_Ajouter.Focus()
                ElseIf Me._DragObjectName = Me.pan_Dispo_Gen.Name Then
                    If Me.pan_Dispo_Gen.tvw2.SelectedNodesList.Count > 0 Then
                        _list_Items = Me.pan_Dispo_Gen.tvw2.Get_SelectedNodeNames
                        Mesure_Ajouter_Tab_Mesures_Gen(_list_Items, _CubeNameCible, Me.lvw_MesureSelect.InsertionMark.AppearsAfterItem)
                    End If
                    Me._DragObjectName = ""
                    Me.pan_Dispo_Gen.btn_Ajouter.Select()
                    Me.pan_Dispo_Gen.btn_Ajouter.Focus()
                ElseIf Me._DragObjectName = Me.lvw_MesureSelect.Name Then
                    If Me.lvw_MesureSelect.SelectedItems.Count > 0 Then
                        Mesure_Deplacer_Bloc(_CubeNameCible, Me.lvw_MesureSelect.InsertionMark.AppearsAfterItem)
                    End If
                    Me._DragObjectName = ""
                End If
            End If
        End If

        lvw_MesureSelect_Hide_InsertionMark()
    End Sub

    ''' <summary>
    ''' An index of -1 hides the insertion mark.
    ''' </summary>
    Private Sub lvw_MesureSelect_Hide_InsertionMark()
        Me.lvw_MesureSelect.InsertionMark.Index = -1
    End Sub

    ''' <summary>
    ''' Each help link builds its text from keyed lines and opens the popup at a point computed from
    ''' the toolstrip's right edge minus the popup width, converted with PointToScreen.
    ''' </summary>
    Private Sub lbl_ts_Aide_Defaut_Click(sender As Object, e As EventArgs) Handles lbl_ts_Aide_Defaut.Click
        Dim _Texte As String = g_Local.GetText(Asy.IdRes, "_#1711", "Si, dans la construction du cube, vous n'employez pas l'axe 'Mesures', alors c'est cette mesure qui sera affichée dans le cube.")
        Formulaire_Ouvrir_Popup(Me.ts_Defaut.PointToScreen(New Point(Me.ts_Defaut.Right - Me._frmPopUp.Width, Me.ts_Defaut.Location.Y)), Me.lbl_ts_Titre_Defaut.Text, _Texte)
    End Sub

    Private Sub lbl_ts_Aide_Select_Click(sender As Object, e As EventArgs) Handles lbl_ts_Aide_Select.Click
        Dim _Texte As String = g_Local.GetText(Asy.IdRes, "_#1712", "Si, dans la construction du cube, vous employez l'axe 'Mesures', la liste ci-dessous définit les mesures qui seront affichées dans cet axe.")
        _Texte &= vbNewLine & vbNewLine & g_Local.GetText(Asy.IdRes, "_#1713", "Pour renseigner cette liste, vous pouvez procéder à des glisser-déplacer, soit depuis la liste des mesures du cube (en haut à gauche),%/soit depuis la liste des mesures génériques (en bas à gauche).")
        _Texte &= " " & g_Local.GetText(Asy.IdRes, "_#1714", "Vous pouvez modifier l'ordre de ces mesures dans la liste,%/ sachant que l'ordre 'haut-bas' dans cette liste correspondra à l'ordre 'gauche-droite' dans le cube affiché.")
        Formulaire_Ouvrir_Popup(Me.ts_Select.PointToScreen(New Point(Me.ts_Select.Right - Me._frmPopUp.Width, Me.ts_Select.Location.Y)), Me.lbl_ts_Titre_Select.Text, _Texte)
    End Sub

    Private Sub lbl_ts_Aide_Score_Click(sender As Object, e As EventArgs) Handles lbl_ts_Aide_Score.Click
        Dim _Texte As String = g_Local.GetText(Asy.IdRes, "_#1715", "Si, dans la construction du cube, vous employez l'axe 'Mesures', vous pouvez ici choisir la mesure à laquelle s'appliquera l'indicateur visuel 'tendance'.")
        _Texte &= vbNewLine & g_Local.GetText(Asy.IdRes, "_#1716", "Vous pouvez choisir parmi l'ensemble des mesures que vous avez sélectionnées dans la liste ci-dessus.")
        Formulaire_Ouvrir_Popup(Me.ts_Score.PointToScreen(New Point(Me.ts_Score.Right - Me._frmPopUp.Width, Me.ts_Score.Location.Y)), Me.lbl_ts_Titre_Score.Text, _Texte)
    End Sub

    ''' <summary>
    ''' Same popup placement as the other help links, 4 pixels higher, using the panel's own
    ''' toolstrip and title.
    ''' </summary>
    Private Sub pan_Dispo_Typ_Aide_Click(sender As Object, e As EventArgs)
        Dim _Texte As String = g_Local.GetText(Asy.IdRes, "_#1717", "Les mesures de cette liste sont spécifiques au cube '%1'.", Me._frmCube.AppCube.Info.TitreCube)
        _Texte &= vbNewLine & vbNewLine & g_Local.GetText(Asy.IdRes, "_#1718", "Vous pouvez glisser-déplacer une ou plusieurs mesures dans la liste des mesures choisies,%/sur la droite de l'écran.")
        _Texte &= vbNewLine & g_Local.GetText(Asy.IdRes, "_#1719", "Utilisez les touches Ctrl ou Shift pour sélectionner plusieurs mesures simultanément.")
        Formulaire_Ouvrir_Popup(Me.pan_Dispo_Typ.ts.PointToScreen(New Point(Me.pan_Dispo_Typ.ts.Right - Me._frmPopUp.Width, Me.pan_Dispo_Typ.ts.Location.Y - 4)), Me.pan_Dispo_Typ.lbl_ts_Titre.Text, _Texte)
    End Sub

    Private Sub pan_Dispo_Gen_Aide_Click(sender As Object, e As EventArgs)
        Dim _Texte As String = g_Local.GetText(Asy.IdRes, "_#1720", "Les mesures génériques sont communes à tous les cubes.")
        _Texte &= vbNewLine & g_Local.GetText(Asy.IdRes, "_#1721", "Elles s'utilisent toujours en association avec une ou plusieurs mesures du cube.")
        _Texte &= vbNewLine & vbNewLine & g_Local.GetText(Asy.IdRes, "_#1722", "Commencez par sélectionner une au plusieurs mesures du cube (dans la liste ci-dessus).")
        _Texte &= vbNewLine & g_Local.GetText(Asy.IdRes, "_#1723", "Sélectionnez ensuite une ou plusieurs mesures génériques que vous pourrez glisser-déplacer dans la liste des mesures choisies, sur la droite de l'écran.")
        Formulaire_Ouvrir_Popup(Me.pan_Dispo_Gen.ts.PointToScreen(New Point(Me.pan_Dispo_Gen.ts.Right - Me._frmPopUp.Width, Me.pan_Dispo_Gen.ts.Location.Y - 4)), Me.pan_Dispo_Gen.lbl_ts_Titre.Text, _Texte)
    End Sub

End Class
