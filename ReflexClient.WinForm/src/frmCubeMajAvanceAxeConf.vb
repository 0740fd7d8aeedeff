' Edits one configurable axis: a number or field name, long and short column names, a confidential
' flag, and an ordered list of feeding queries made of value/condition pairs. The caller sets the
' properties and both tables, then calls Formulaire_Configurer, which localizes labels, builds the
' grid, loads the fields, binds the query table through a view sorted by num_ordre, and sets the
' code box for the input mode. Query rows are created, edited, duplicated, deleted and reordered
' directly in the caller's query table through a second dialog. Closing with OK validates, copies
' the entries into the private fields read back through the properties and sets DialogResult to
' OK; every other close sets Abort.
Imports CalreVo.Kernel
Imports CalreVo.Controls
Public Class frmCubeMajAvanceAxeConf
    '-------------------------------------------------------------------------------------------------------------
    Public Property dt_AxeConf As DataTable '------------------------| La table des propriétés des axes configurables
        Get
            Return _dt_AxeConf
        End Get
        Set(value As DataTable)
            _dt_AxeConf = value
        End Set
    End Property
    ''' <summary>
    ''' Query table shared with the caller and edited in place; it must be set before
    ''' Formulaire_Configurer, because loading counts its rows and the grid binds a view over it,
    ''' and it needs the columns val, cond, l1_val, l1_cond and num_ordre.
    ''' </summary>
    Public Property dt_Req As DataTable '-----------------------------| La table des requêtes d'alimentation des axes
        Get
            Return _dtReq
        End Get
        Set(value As DataTable)
            _dtReq = value
        End Set
    End Property
    ''' <summary>
    ''' In the creation modes this is overwritten on save with "axe_conf_" followed by the chosen
    ''' number; in other modes it is shown read-only in the code box and kept unchanged.
    ''' </summary>
    Public Property FieldName As String
        Get
            Return _FieldName
        End Get
        Set(value As String)
            _FieldName = value
        End Set
    End Property
    ''' <summary>
    ''' Starting value of the code box in the creation modes, where the box accepts integers from 1
    ''' to 10; outside creation it is kept as given.
    ''' </summary>
    Public Property NumAxe As Integer
        Get
            Return _NumAxe
        End Get
        Set(value As Integer)
            _NumAxe = value
        End Set
    End Property
    Public Property LongName As String
        Get
            Return _LongName
        End Get
        Set(value As String)
            _LongName = value
        End Set
    End Property
    Public Property ShortName As String
        Get
            Return _ShortName
        End Get
        Set(value As String)
            _ShortName = value
        End Set
    End Property
    Public Property Confidentiel As Boolean
        Get
            Return _Confidentiel
        End Get
        Set(value As Boolean)
            _Confidentiel = value
        End Set
    End Property

    ''' <summary>
    ''' Bag and cube given by Formulaire_Configurer; the bag and the cube type are passed on to each
    ''' query dialog, and the cube runs the duplicate-name checks on save.
    ''' </summary>
    Private _oBag As ReflexClient.Common.claBag
    Private _App_cube As ReflexClient.AppLayer.claAppCubeAbstract
    Private _TypeCube As eTypeCube, _NumAxe As Integer = 0, _FieldName As String = "", _LongName As String = "", _ShortName As String = "", _Confidentiel As Boolean = False
    ''' <summary>
    ''' The grid shows _dvReq, not _dtReq, so every grid row index must be turned into a row through
    ''' _dvReq before touching the table.
    ''' </summary>
    Private _dtReq As DataTable, _dvReq As DataView, _NbReq_Origine As Integer
    Private _dt_AxeConf As DataTable
    Private _FormulaireCharge As Boolean = False, _ModeSaisie As eModeSaisie
    ''' <summary>
    ''' _Btn_OK_clic tells OnClosing whether the close came from OK; _SaisieEnregistree becomes True
    ''' only after every validation passes.
    ''' </summary>
    Private _SaisieEnregistree As Boolean = False, _Btn_OK_clic As Boolean = False, _Btn_Escape_clic As Boolean = False
    '-------------------------------------------------------------------------------------------------------------
    Public Sub New()

        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Call Formulaire_Initialiser()

    End Sub
    '------------------------------------------------------------------------------------------------| Input gestion
    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        ' Escape closes without setting the OK flag, so OnClosing takes the Abort branch and
        ' nothing is validated.
        Select Case e.KeyCode
            Case Keys.Escape
                _Btn_Escape_clic = True
                Me.Close()
        End Select
    End Sub
    '-------------------------------------------------------------------------------------------------------------
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        ' A close from OK runs validation first; any other close, such as Escape, Annuler or the
        ' window's close box, is an Abort.
        If _Btn_OK_clic Then
            If Me.Formulaire_Saisie_Enregistrer() Then
                ' Grid handlers are detached only when the form really closes; on a failed
                ' validation the grid stays in use, so they are left attached.
                Me.Requete_Deconnecter_Evenements()
                ' Formulaire_Saisie_Enregistrer sets _SaisieEnregistree just before returning
                ' True, so this branch yields OK.
                Me.DialogResult = IIf(_SaisieEnregistree, Windows.Forms.DialogResult.OK, Windows.Forms.DialogResult.Abort)
            Else
                ' Clearing the flag and cancelling keeps the form open for correction, and makes a
                ' later close by another route fall into the Abort branch.
                Me._Btn_OK_clic = False
                e.Cancel = True
            End If
        Else
            Me.Requete_Deconnecter_Evenements()
            Me.DialogResult = Windows.Forms.DialogResult.Abort
        End If
    End Sub
    '-------------------------------------------------------------------------------------------------------------
    Private Sub Formulaire_Localiser()
        '---------------------------------------------------------------------------------------------------------
        Me.Text = g_Local.GetText(Asy.IdRes, "_#2004", "Détails d'un axe configurable") 'Détails d'un axe configurable
        ' Every caption is fetched through g_Local.GetText with a resource key and a French
        ' default text, the same pattern used for all message boxes in this form.
        Me.grp_Proprietes.Text = g_Local.GetText(Asy.IdRes, "_#1006", "Propriétés de l'axe configurable") 'Propriétés de l'axe configurable
        Me.txt_Code.LabelText = g_Local.GetText(Asy.IdRes, "_#1270", "Nom de la variable") 'Nom de la variable
        Me.txt_LongName.LabelText = g_Local.GetText(Asy.IdRes, "_#0908", "Nom de la colonne") 'Nom de la colonne
        Me.txt_ShortName.LabelText = g_Local.GetText(Asy.IdRes, "_#0999", "Nom court") 'Nom court
        Me.chk_Confidentiel.Text = g_Local.GetText(Asy.IdRes, "_#1352", "Confidentiel") 'Confidentiel
        '
        Me.lbl_ts_Requete_Titre.Text = g_Local.GetText(Asy.IdRes, "_#0904", "Liste des requêtes") 'Liste des requêtes
        '
        Me.btn_ts_Requete_Nouveau.Text = g_Local.GetText(Asy.IdRes, "_#0905", "Nouvelle") 'Nouvelle
        Me.btn_ts_Requete_Modifier.Text = g_Local.GetText(Asy.IdRes, "_#0605", "Modifier") 'Modifier
        Me.btn_ts_Requete_Dupliquer.Text = g_Local.GetText(Asy.IdRes, "_#0906", "Dupliquer") 'Dupliquer
        Me.btn_ts_Requete_Supprimer.Text = g_Local.GetText(Asy.IdRes, "_#0948", "Supprimer") 'Supprimer
        '
        Me.btn_OK.Text = g_Local.GetText(Asy.IdRes, "_#0368", "OK") 'OK
        Me.btn_Annuler.Text = g_Local.GetText(Asy.IdRes, "_#0426", "Annuler") 'Annuler
    End Sub
    '-------------------------------------------------------------------------------------------------------------'
    Private Sub Formulaire_Initialiser()
        '---------------------------------------------------------------------------------------------------------
    End Sub
    '-------------------------------------------------------------------------------------------------------------
    Public Sub Formulaire_Configurer(ByVal p_oBag As Common.claBag, ByRef p_AppCube As AppLayer.claAppCubeAbstract,
                                     ByVal p_ModeSaisie As eModeSaisie)
        '---------------------------------------------------------------------------------------------------------
        _oBag = p_oBag
        ' The steps below run in order: labels, grid columns, field values, binding, then layout;
        ' the grid styles must exist before the view is bound, and loading reads the properties
        ' set by the caller.
        _ModeSaisie = p_ModeSaisie
        _App_cube = p_AppCube
        ' The cube type is kept apart because the query dialogs receive it rather than the cube
        ' itself.
        _TypeCube = p_AppCube.Info.TypeCube
        Call Formulaire_Localiser()
        Call Requete_InitGrille()
        Call Formulaire_Saisie_Charger()
        Call Requete_Charger_Grille()
        Call Formulaire_Agencer()
        _FormulaireCharge = True
        Me.txt_LongName.Focus()
        Me.txt_LongName.Select()
    End Sub
    '-------------------------------------------------------------------------------------------------------------
    Private Sub Formulaire_Agencer()
        '---------------------------------------------------------------------------------------------------------
        If _ModeSaisie = eModeSaisie.Consultation Then
            ' Consultation and every mode other than the two creation modes end up with the same
            ' settings: a read-only code box without its prefix label, widened to line up with the
            ' long-name box (its width minus 19, same box width).
            txt_Code.ReadOnly = True
            lbl_Prefixe_Code.Visible = False
            txt_Code.Width = txt_LongName.Width - 19
            txt_Code.BoxWidth = txt_LongName.BoxWidth
        ElseIf _ModeSaisie = eModeSaisie.Creation_Direct OrElse _
               _ModeSaisie = eModeSaisie.Creation_FromModele Then
            ' Only the creation modes let the user type the axis number.
            txt_Code.ReadOnly = False
        Else
            lbl_Prefixe_Code.Visible = False
            txt_Code.ReadOnly = True
            txt_Code.Width = txt_LongName.Width - 19
            txt_Code.BoxWidth = txt_LongName.BoxWidth
        End If
    End Sub
    '-------------------------------------------------------------------------------------------------------------
    Private Sub Formulaire_Saisie_Charger()
        '---------------------------------------------------------------------------------------------------------
        If _ModeSaisie = eModeSaisie.Creation_Direct OrElse
           _ModeSaisie = eModeSaisie.Creation_FromModele Then
            ' In the creation modes the code box is an integer field from 1 to 10 showing _NumAxe;
            ' otherwise it shows the field name as text.
            txt_Code.BoxDataType = eTextBoxDataType.[Integer]
            txt_Code.TextAlign = HorizontalAlignment.Right
            txt_Code.MinValue = 1
            txt_Code.MaxValue = 10
            txt_Code.BoxText = _NumAxe
        Else
            txt_Code.BoxDataType = eTextBoxDataType.[String]
            txt_Code.TextAlign = HorizontalAlignment.Left
            txt_Code.BoxText = _FieldName
        End If
        '
        txt_LongName.BoxText = _LongName
        txt_ShortName.BoxText = _ShortName
        chk_Confidentiel.Checked = _Confidentiel
        ' The starting row count of the query table is kept here when the fields are loaded.
        _NbReq_Origine = _dtReq.Rows.Count
    End Sub
    '-------------------------------------------------------------------------------------------------------------
    Public Function Formulaire_Saisie_Enregistrer() As Boolean
        ' Checks run in a fixed order and stop at the first failure, which focuses the faulty box,
        ' shows a message and returns False: axis number free (creation only), long name filled,
        ' long name not a duplicate, short name not a duplicate.
        Dim l_Titre As String = "", l_NumAxe As Integer, l_FieldName As String
        '---------------------------------------------------------------------------------------------------------

        ' Determination des parametres à tester
        If _ModeSaisie = eModeSaisie.Creation_Direct OrElse
           _ModeSaisie = eModeSaisie.Creation_FromModele Then
            l_Titre = g_Local.GetText(Asy.IdRes, "_#2005", "Création d'un axe configurable") 'Création d'un axe configurable
            l_NumAxe = txt_Code.GetIntegerValue
            ' The field name is built from the number, so number 3 gives "axe_conf_3".
            l_FieldName = "axe_conf_" & l_NumAxe.ToString
            For Each la As DataRow In _dt_AxeConf.Rows()
                ' Each existing axis row is compared on NumAxe; the first match ends validation
                ' before any name is checked.
                If la("NumAxe") = l_NumAxe Then
                    txt_Code.Focus()
                    MsgBox(g_Local.GetText(Asy.IdRes, "_#2006", "Il existe déjà un axe configurable avec ce numéro.") & vbCrLf & _
                           g_Local.GetText(Asy.IdRes, "_#1594", "Merci de choisir un numéro différent."), MsgBoxStyle.Critical, l_Titre) 'Il existe déjà un axe configurable avec ce numéro.|Merci de choisir un numéro différent.
                    Return False
                End If
            Next
        Else
            l_Titre = g_Local.GetText(Asy.IdRes, "_#2007", "Sauvegarde d'un axe configurable") 'Sauvegarde d'un axe configurable
            ' Outside creation the number and field name supplied by the caller are kept as they
            ' are.
            l_NumAxe = Me._NumAxe
            l_FieldName = Me._FieldName
        End If

        If String.IsNullOrEmpty(txt_LongName.BoxText) Then
            txt_LongName.Focus()
            MsgBox(g_Local.GetText(Asy.IdRes, "_#1008", "Le nom de la colonne doit être renseigné."), MsgBoxStyle.Critical, l_Titre) 'Le nom de la colonne doit être renseigné.
            Return False
        End If

        ' An empty short name takes the long name, so both the duplicate check and the saved value
        ' use the long name.
        If String.IsNullOrEmpty(txt_ShortName.BoxText) Then txt_ShortName.BoxText = txt_LongName.BoxText

        ' The cube's checks receive the candidate text together with this axis's field name; a
        ' False result is treated as a duplicate.
        If Not _App_cube.Controle_Doublon_LongName(txt_LongName.BoxText, l_FieldName) Then
            txt_LongName.Focus()
            MsgBox(g_Local.GetText(Asy.IdRes, "_#0914", "Il existe déjà une colonne portant ce nom.") & vbCrLf & _
                   g_Local.GetText(Asy.IdRes, "_#1595", "Merci de choisir un nom différent."), MsgBoxStyle.Critical, l_Titre) 'Il existe déjà une colonne portant ce nom.|Merci de choisir un nom différent.
            Return False
        End If
        If Not _App_cube.Controle_Doublon_ShortName(txt_ShortName.BoxText, l_FieldName) Then
            txt_ShortName.Focus()
            MsgBox(g_Local.GetText(Asy.IdRes, "_#1085", "Il existe déjà une colonne portant ce nom court.") & vbCrLf & _
                   g_Local.GetText(Asy.IdRes, "_#1596", "Merci de choisir un nom court différent."), MsgBoxStyle.Critical, l_Titre) 'Il existe déjà une colonne portant ce nom court.|Merci de choisir un nom court différent.
            Return False
        End If

        ' The private fields change only after every check has passed, so a failed validation
        ' leaves the properties as they were.
        Me._NumAxe = l_NumAxe
        Me._FieldName = l_FieldName
        Me._LongName = txt_LongName.BoxText
        Me._ShortName = txt_ShortName.BoxText
        Me._Confidentiel = chk_Confidentiel.Checked
        _SaisieEnregistree = True

        Return True
    End Function
    '-------------------------------------------------------------------------------------------------------------
    Public Sub Requete_InitGrille()
        ' Builds one table style with two read-only columns showing the first-line summaries
        ' l1_val and l1_cond rather than the full value and condition text.
        Dim tableStyle As DataGridTableStyle
        Dim l_Column(1) As VSDataGridTextBoxColumn, i As Int32
        '---------------------------------------------------------------------------------------------------------
        'Initialisation de la dataGrid
        tableStyle = New DataGridTableStyle()
        For i = 0 To 1
            l_Column(i) = New VSDataGridTextBoxColumn(i)

            'gestion des événements de la colonne
            AddHandler l_Column(i).CellFormat, AddressOf Me.Requete_FormatterCellules
        Next

        With gri_Req

            'configuration gestion des sélections dans la grille
            .AllowSorting = False
            ' Sorting is turned off on both the grid and the style, since the display order must
            ' follow num_ordre, which the move buttons rewrite.
            .RowSelectionEnabled = False

            .TableStyles.Add(tableStyle)
            With tableStyle
                .GridColumnStyles.AddRange(l_Column)
                .GridLineColor = Color.White
                .GridLineStyle = DataGridLineStyle.None

                .HeaderBackColor = SystemColors.Control
                .HeaderForeColor = SystemColors.ControlText

                .MappingName = ""

                .ReadOnly = True
                .RowHeadersVisible = False
                .AllowSorting = False

                'Définiton des colonnes de la datagrid
                With l_Column(0)
                    .HeaderText = g_Local.GetText(Asy.IdRes, "_#0619", "Valeur")  'Valeur
                    .MappingName = "l1_val"
                    .Width = 50
                    .ReadOnly = True
                    .Autosize = True
                End With

                'Définiton des colonnes de la datagrid
                With l_Column(1)
                    .HeaderText = g_Local.GetText(Asy.IdRes, "_#0915", "Condition") 'Condition
                    .MappingName = "l1_cond"
                    .Width = 50
                    .ReadOnly = True
                    .Autosize = True
                End With

            End With
            .CalcAutosize()
        End With
    End Sub
    '-------------------------------------------------------------------------------------------------------------
    Private Sub Requete_Charger_Grille()
        '---------------------------------------------------------------------------------------------------------
        _dvReq = New DataView(_dtReq)
        ' Sorting on num_ordre makes grid position equal to order position, and changing a row's
        ' num_ordre moves it in the grid.
        _dvReq.Sort = "num_ordre"
        gri_Req.DataSource = _dvReq
        gri_Req.DataMember = ""
    End Sub
    '-------------------------------------------------------------------------------------------------------------'
    Private Sub Requete_FormatterCellules(sender As Object, e As VSFormatCellEventArgs)
        ' Cell appearance is delegated to the grid's own row brushes.
        gri_Req.SetRowBrushes(e)
    End Sub
    '-------------------------------------------------------------------------------------------------------------'
    Private Sub Requete_Deconnecter_Evenements()
        '---------------------------------------------------------------------------------------------------------
        Try
            ' Only the first table style is walked, which is the one Requete_InitGrille adds; any
            ' exception is swallowed so closing never fails here.
            If gri_Req.TableStyles.Count > 0 Then
                For Each Col As DataGridColumnStyle In gri_Req.TableStyles(0).GridColumnStyles
                    If TypeOf (Col) Is VSDataGridTextBoxColumn Then
                        RemoveHandler DirectCast(Col, VSDataGridTextBoxColumn).CellFormat, AddressOf Me.Requete_FormatterCellules
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub

    '-------------------------------------------------------------------------------------------------------------'
    Private Sub Action_Creer_Requete()
        ' The new query dialog starts blank; if its Formulaire_Configurer returns False it is
        ' never shown and no row is added.
        Dim l_frmSaisieReq As New frmCubeMajAvanceSaisie
        '---------------------------------------------------------------------------------------------------------
        l_frmSaisieReq.txt_Condition.Text = ""
        l_frmSaisieReq.txt_Valeur.Text = ""
        If l_frmSaisieReq.Formulaire_Configurer(Me._oBag, Me._TypeCube, _FieldName) Then
            If l_frmSaisieReq.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Dim l_newRow As DataRow
                ' The new row receives the next order number, so it appears at the bottom of the
                ' sorted grid.
                l_newRow = f_Requete_Get_NewRow()
                l_newRow("val") = l_frmSaisieReq.txt_Valeur.Text
                l_newRow("cond") = l_frmSaisieReq.txt_Condition.Text
                ' The l1_ columns hold the first line of each text, for grid display only.
                l_newRow("l1_val") = StringTools.Get_1stLine(l_newRow("val"), True)
                l_newRow("l1_cond") = StringTools.Get_1stLine(l_newRow("cond"), True)
                _dtReq.Rows.Add(l_newRow)
            End If
        End If
        ' The dialog is disposed on every path, whether it was shown, cancelled or accepted.
        l_frmSaisieReq.Dispose()
    End Sub
    '-------------------------------------------------------------------------------------------------------------'
    Private Sub Action_Modifier_Requete()
        Dim l_frmSaisieReq As frmCubeMajAvanceSaisie
        Dim l_Row As DataRow
        '---------------------------------------------------------------------------------------------------------
        If gri_Req.CurrentRowIndex <> -1 Then
            l_frmSaisieReq = New frmCubeMajAvanceSaisie
            ' The index points into the sorted view, so the row comes from _dvReq rather than from
            ' _dtReq.Rows.
            l_Row = _dvReq(gri_Req.CurrentRowIndex).Row
            l_frmSaisieReq.txt_Valeur.Text = l_Row("val")
            l_frmSaisieReq.txt_Condition.Text = l_Row("cond")
            If l_frmSaisieReq.Formulaire_Configurer(Me._oBag, Me._TypeCube, _FieldName) Then
                If l_frmSaisieReq.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    ' On OK the existing row is updated in place; on any other result it is left
                    ' untouched.
                    l_Row("val") = l_frmSaisieReq.txt_Valeur.Text
                    l_Row("cond") = l_frmSaisieReq.txt_Condition.Text
                    l_Row("l1_val") = StringTools.Get_1stLine(l_Row("val"), True)
                    l_Row("l1_cond") = StringTools.Get_1stLine(l_Row("cond"), True)
                End If
            End If
            l_frmSaisieReq.Dispose()
        End If
    End Sub
    '-------------------------------------------------------------------------------------------------------------'
    Private Sub Action_Dupliquer_Requete()
        Dim l_frmSaisieReq As frmCubeMajAvanceSaisie
        Dim l_Row As DataRow
        '---------------------------------------------------------------------------------------------------------
        If gri_Req.CurrentRowIndex <> -1 Then
            l_frmSaisieReq = New frmCubeMajAvanceSaisie
            ' The dialog is prefilled from the selected row, which itself is never changed.
            l_Row = _dvReq(gri_Req.CurrentRowIndex).Row
            l_frmSaisieReq.txt_Valeur.Text = l_Row("val")
            l_frmSaisieReq.txt_Condition.Text = l_Row("cond")
            If l_frmSaisieReq.Formulaire_Configurer(Me._oBag, Me._TypeCube, _FieldName) Then
                If l_frmSaisieReq.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    ' On OK a new row is created with the edited values and the next order number,
                    ' so the copy lands at the bottom.
                    l_Row = f_Requete_Get_NewRow()
                    l_Row("val") = l_frmSaisieReq.txt_Valeur.Text
                    l_Row("cond") = l_frmSaisieReq.txt_Condition.Text
                    l_Row("l1_val") = StringTools.Get_1stLine(l_Row("val"), True)
                    l_Row("l1_cond") = StringTools.Get_1stLine(l_Row("cond"), True)
                    _dtReq.Rows.Add(l_Row)
                End If
            End If
            l_frmSaisieReq.Dispose()
        End If
    End Sub
    '-------------------------------------------------------------------------------------------------------------
    Private Sub Action_Supprimer_Requete()
        Dim l_Row As DataRow
        '---------------------------------------------------------------------------------------------------------
        If gri_Req.CurrentRowIndex <> -1 Then
            l_Row = _dvReq(gri_Req.CurrentRowIndex).Row
            ' The row is removed without renumbering; gaps in num_ordre are harmless because only
            ' the sort order and the maximum are used.
            _dtReq.Rows.Remove(l_Row)
        End If
    End Sub
    '-------------------------------------------------------------------------------------------------------------
    Sub Action_Echanger_Ordre(ByVal p_Descendre As Boolean)
        Dim lRow1 As DataRow
        Dim lRow2 As DataRow
        Dim iRow2 As Integer
        Dim lTempOrdre As Integer
        '----------------------------------------------------------------------------------------------------------
        If gri_Req.CurrentRowIndex <> -1 Then
            ' The first row cannot move up and the last cannot move down, so these cases do
            ' nothing.
            If gri_Req.CurrentRowIndex = 0 And Not p_Descendre Then
                'Déplacement déjà acquis => Rien à faire
            ElseIf gri_Req.CurrentRowIndex = dt_Req.Rows.Count - 1 And p_Descendre Then
                'Déplacement déjà acquis => Rien à faire
            Else
                ' The two adjacent rows swap num_ordre values, and the sorted view then swaps
                ' their places; for example, at index 1 moving down with orders 2 and 3, the
                ' current row takes 3 and the next one takes 2.
                lRow1 = _dvReq(gri_Req.CurrentRowIndex).Row
                iRow2 = IIf(p_Descendre, gri_Req.CurrentRowIndex + 1, gri_Req.CurrentRowIndex - 1)
                lRow2 = _dvReq(iRow2).Row
                lTempOrdre = lRow1.Item("num_ordre")
                lRow1.Item("num_ordre") = lRow2("num_ordre")
                lRow2.Item("num_ordre") = lTempOrdre
                ' The selection follows the moved row to its new position, so repeated clicks keep
                ' moving the same query.
                gri_Req.CurrentRowIndex = iRow2
                gri_Req.Select(iRow2)
            End If
        End If
    End Sub
    '-------------------------------------------------------------------------------------------------------------
    Private Function f_Requete_Get_NewRow() As DataRow
        ' Returns a row that is not yet in the table; the caller fills it and adds it.
        Dim drReq As DataRow
        '---------------------------------------------------------------------------------------------------------
        drReq = _dtReq.NewRow
        ' An empty table starts the order at 1; otherwise the maximum plus one is used, so orders
        ' 1, 2 and 5 give 6.
        If _dtReq.Rows.Count = 0 Then
            drReq("num_ordre") = 1
        Else
            drReq("num_ordre") = _dtReq.Compute("max(num_ordre)", "") + 1
        End If

        Return drReq
    End Function
    '-------------------------------------------------------------------------------------------------------------
    Private Sub txt_NomColonne_RightButton2Click() Handles txt_LongName.RightButton2Click
        '---------------------------------------------------------------------------------------------------------
        Me.txt_LongName.BoxText = ""
    End Sub
    '-------------------------------------------------------------------------------------------------------------
    Private Sub txt_ShortName_RightButton2Click() Handles txt_ShortName.RightButton2Click
        '---------------------------------------------------------------------------------------------------------
        Me.txt_ShortName.BoxText = ""
    End Sub
    '-------------------------------------------------------------------------------------------------------------
    Private Sub txt_ShortName_Enter(sender As Object, e As EventArgs) Handles txt_ShortName.Enter
        ' Entering an empty short-name box copies the long name into it, the same default that
        ' saving applies.
        If String.IsNullOrEmpty(txt_ShortName.BoxText) Then txt_ShortName.BoxText = txt_LongName.BoxText
    End Sub

    ''' <summary>
    ''' A double-click edits the current query, just like the Modifier button.
    ''' </summary>
    Private Sub gri_Req_DoubleClick(sender As Object, e As VSCellPositionEventArgs) Handles gri_Req.DoubleClick
        Call Action_Modifier_Requete()
    End Sub

    Private Sub btn_OK_Click(sender As Object, e As EventArgs) Handles btn_OK.Click
        ' The flag makes OnClosing validate and save; if validation fails the form stays open.
        _Btn_OK_clic = True
        Me.Close()
    End Sub

    Private Sub btn_Annuler_Click(sender As Object, e As EventArgs) Handles btn_Annuler.Click
        ' Closing without the OK flag makes OnClosing set Abort.
        _Btn_Escape_clic = True
        Me.Close()
    End Sub

    Private Sub btn_ts_Requete_Nouveau_Click(sender As Object, e As EventArgs) Handles btn_ts_Requete_Nouveau.Click
        '---------------------------------------------------------------------------------------------------------
        Call Action_Creer_Requete()
    End Sub

    Private Sub btn_ts_Requete_Modifier_Click(sender As Object, e As EventArgs) Handles btn_ts_Requete_Modifier.Click
        '---------------------------------------------------------------------------------------------------------
        Call Action_Modifier_Requete()
    End Sub

    Private Sub btn_ts_Requete_Dupliquer_Click(sender As Object, e As EventArgs) Handles btn_ts_Requete_Dupliquer.Click
        '---------------------------------------------------------------------------------------------------------
        Call Action_Dupliquer_Requete()
    End Sub

    Private Sub btn_ts_Requete_Supprimer_Click(sender As Object, e As EventArgs) Handles btn_ts_Requete_Supprimer.Click
        '---------------------------------------------------------------------------------------------------------
        Call Action_Supprimer_Requete()
    End Sub

    ''' <summary>
    ''' Monter swaps with the row above (p_Descendre False) and Descendre with the row below.
    ''' </summary>
    Private Sub btn_ts_Requete_Monter_Click(sender As Object, e As EventArgs) Handles btn_ts_Requete_Monter.Click
        '---------------------------------------------------------------------------------------------------------
        Call Action_Echanger_Ordre(False)
    End Sub

    Private Sub btn_ts_Requete_Descendre_Click(sender As Object, e As EventArgs) Handles btn_ts_Requete_Descendre.Click
        '---------------------------------------------------------------------------------------------------------
        Call Action_Echanger_Ordre(True)
    End Sub
End Class
