''' <summary>
''' A Windows Forms picker for choosing a NAF code from a grid, filtered by a division chosen in a
''' combo box. The constructor builds the grid style and loads the divisions from the cache. The
''' caller must fill ds_ListeNaf, may set _Id_Choisi to preselect a row, then must call
''' Formulaire_Configurer before showing the form. Confirming with the OK button, a double-click or
''' Enter copies the current row's id, code and label into the public _..._Choisi fields and sets
''' DialogResult to OK. Escape sets Abort.
''' </summary>
Public Class frmPickerNaf

    ' Objets liés au formulaire proprement dit ( gestion des données , etc...).
    Public ds_ListeNaf As ReflexClient.Common.dsNaf0

    ''' <summary>
    ''' -1 means no choice. Before Formulaire_Configurer it names the row to preselect.
    ''' Configuration then resets it, so after closing it holds a value only if a row was confirmed.
    ''' </summary>
    Public _Id_Choisi As Integer = -1
    Public _Cod_Choisi As String = ""
    Public _Lib_Choisi As String = ""

    Dim dv_ListeNaf As DataView                              ' DataView pour la liste des NAF

    Dim ds_ListeNafDivision As ReflexClient.Common.dsNafDivision0

    ''' <summary>
    ''' Stays False until configuration ends, so combo changes made while binding or preselecting do
    ''' not filter. Before Naf_ChargerListe runs, dv_ListeNaf is Nothing.
    ''' </summary>
    Private _FormulaireCharge As Boolean = False

    Private _ToolTip As New ToolTip()

    Private Sub frm_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        _ToolTip.Dispose()
    End Sub

    ''' <summary>
    ''' Detaches the CellFormat handlers that Naf_InitGrille attached.
    ''' </summary>
    Private Sub frm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Naf_Deconnecter_Evenements()
    End Sub

    Private Sub Formulaire_Initialiser()

        _ToolTip.AutoPopDelay = 2000
        _ToolTip.InitialDelay = 1000
        _ToolTip.ReshowDelay = 500
        _ToolTip.ShowAlways = True

        Formulaire_Localiser()
        Formulaire_Charger_ComboBox()

        Naf_InitGrille()

    End Sub

    Private Sub Formulaire_Localiser()
        Me.Text = g_Local.GetText(Asy.IdRes, "_#0090", "Recherche d'un code NAF")
        Me.cbo_Sect_Naf.LabelText = g_Local.GetText(Asy.IdRes, "_#0676", "Division")
        Me.btn_OK.Text = g_Local.GetText(Asy.IdRes, "_#0087", "Sélectionner")
    End Sub

    ''' <summary>
    ''' ds_ListeNaf must already be set. The order matters: the view is built first, then the
    ''' preselection is read from _Id_Choisi, and only then are the choice fields cleared.
    ''' </summary>
    Public Sub Formulaire_Configurer()

        Naf_ChargerListe()

        Naf_SelectLigneActuelle()

        _Id_Choisi = -1
        _Cod_Choisi = ""
        _Lib_Choisi = ""
        _FormulaireCharge = True

    End Sub

    Private Sub Formulaire_Charger_ComboBox()

        ds_ListeNafDivision = New ReflexClient.Common.dsNafDivision0

        g_AppLayer.Cache.Fill_Liste_NafDivision(ds_ListeNafDivision)

        With cbo_Sect_Naf
            .DataSource = ds_ListeNafDivision.crmp_naf_division
            .DisplayMember = "lib_naf_division"
            .ValueMember = "cod_naf_division"
        End With

    End Sub

    Private Sub frmPickerNaf_Activated(sender As Object, e As EventArgs) Handles MyBase.Activated
    End Sub

    Public Sub New()
        InitializeComponent()
        Formulaire_Initialiser()
    End Sub

    Protected Overrides Sub OnKeyDown(e As KeyEventArgs)

        If (e.KeyCode = Keys.Escape) Then
            Me.DialogResult = DialogResult.Abort
        End If

    End Sub

    Private Sub Naf_InitGrille()

        Dim tsDG As New DataGridTableStyle
        ' The array has three slots and slot 0 is never used. Slot 1 holds the code column and
        ' slot 2 holds the label column.
        Dim tcolDG(2) As CalreVo.Controls.VSDataGridTextBoxColumn

        For idx As Integer = 1 To 2
            tcolDG(idx) = New CalreVo.Controls.VSDataGridTextBoxColumn(idx)
            AddHandler tcolDG(idx).CellFormat, New CalreVo.Controls.VSFormatCellEventHandler(AddressOf Naf_FormatterCellules)
        Next

        With gri_ListeNaf
            .CaptionText = ""
            .TableStyles.Add(tsDG)
        End With

        With tsDG
            .GridColumnStyles.AddRange(New DataGridColumnStyle() {tcolDG(1), tcolDG(2)})
            .GridLineColor = System.Drawing.Color.White
            .GridLineStyle = DataGridLineStyle.None
            .HeaderBackColor = Color.Gold
            .HeaderForeColor = SystemColors.ControlText
            ' This must match the crmp_naf table name behind the bound view, or the grid ignores
            ' this style.
            .MappingName = "crmp_naf"
            .ReadOnly = True
            .RowHeadersVisible = False
            .AllowSorting = False
        End With

        With tcolDG(1)
            .HeaderText = g_Local.GetText(Asy.IdRes, "_#0091", "Code")
            .MappingName = "cod_naf"
            .ReadOnly = True
            .Width = 40
        End With

        With tcolDG(2)
            .HeaderText = g_Local.GetText(Asy.IdRes, "_#0092", "Libellé")
            .MappingName = "lib_naf"
            .ReadOnly = True
            .Width = 400
        End With

    End Sub

    Private Sub Naf_Deconnecter_Evenements()

        Try
            If gri_ListeNaf.TableStyles.Count > 0 Then
                For Each ColStyle As DataGridColumnStyle In gri_ListeNaf.TableStyles(0).GridColumnStyles
                    If TypeOf ColStyle Is CalreVo.Controls.VSDataGridTextBoxColumn Then
                        ' A new delegate to the same method on the same instance compares equal to
                        ' the one that was added, so this removes it. Any exception here is
                        ' swallowed.
                        RemoveHandler DirectCast(ColStyle, CalreVo.Controls.VSDataGridTextBoxColumn).CellFormat, New CalreVo.Controls.VSFormatCellEventHandler(AddressOf Naf_FormatterCellules)
                    End If
                Next
            End If
        Catch ex As Exception
        End Try

    End Sub

    Private Sub Naf_ChargerListe()

        dv_ListeNaf = New DataView

        ' The view has no filter or sort until Naf_FiltrerListe runs.
        dv_ListeNaf.Table = ds_ListeNaf.crmp_naf

        gri_ListeNaf.DataSource = dv_ListeNaf
        gri_ListeNaf.DataMember = ""

    End Sub

    Private Sub Naf_SelectLigneActuelle()

        Dim RowNaf As ReflexClient.Common.dsNaf0.crmp_nafRow = Nothing

        If _Id_Choisi > -1 Then

            ' id_naf is a Short key. CShort throws OverflowException if _Id_Choisi is above 32767.
            RowNaf = ds_ListeNaf.crmp_naf.FindByid_naf(CShort(_Id_Choisi))

            If Not RowNaf Is Nothing Then
                ' Moves the combo to the row's division, so the filter applied next keeps that row
                ' visible.
                cbo_Sect_Naf.SelectedValue = RowNaf.cod_naf_division
            End If

        End If

        Naf_FiltrerListe()

        If Not RowNaf Is Nothing Then

            ' Find searches the sort key, so it depends on Naf_FiltrerListe having just set Sort
            ' to cod_naf. It returns -1 when the code is not in the filtered view.
            Dim NewIdx As Integer = dv_ListeNaf.Find(RowNaf.cod_naf)

            If NewIdx > -1 Then
                gri_ListeNaf.Select(NewIdx)
            End If

        End If

    End Sub


    Private Sub Naf_FormatterCellules(ByVal sender As Object, ByVal e As CalreVo.Controls.VSFormatCellEventArgs)
        gri_ListeNaf.SetRowBrushes(e)
    End Sub

    Private Sub gri_ListeNaf_DoubleClick(ByVal sender As Object, ByVal e As CalreVo.Controls.VSCellPositionEventArgs) Handles gri_ListeNaf.DoubleClick
        btn_OK_Click(sender, New System.EventArgs)
    End Sub

    Private Sub gri_ListeNaf_LeftClick(ByVal sender As Object, ByVal e As CalreVo.Controls.VSCellPositionEventArgs) Handles gri_ListeNaf.LeftClick
        ' DBNull cells are skipped because CStr would throw on them.
        If Not IsDBNull(gri_ListeNaf.Item(e.Row, e.Column)) Then
            _ToolTip.SetToolTip(gri_ListeNaf, CStr(gri_ListeNaf.Item(e.Row, e.Column)))
        End If
    End Sub

    Private Sub gri_ListeNaf_KeyDown(sender As Object, e As KeyEventArgs) Handles gri_ListeNaf.KeyDown
        If (e.KeyCode = Keys.Enter) Then
            btn_OK_Click(sender, New System.EventArgs)
        End If
    End Sub

    Private Sub Naf_FiltrerListe()

        Dim CurrentFilter As String = ""

        If cbo_Sect_Naf.SelectedIndex = -1 Then
            CurrentFilter = ""
        Else
            ' The combo index is used directly as a row index in the table. This relies on the
            ' bound combo listing the rows in table order.
            Dim discriminantRow As ReflexClient.Common.dsNafDivision0.crmp_naf_divisionRow = DirectCast(ds_ListeNafDivision.crmp_naf_division.Rows(cbo_Sect_Naf.SelectedIndex), ReflexClient.Common.dsNafDivision0.crmp_naf_divisionRow)
            If discriminantRow Is Nothing Then
                CurrentFilter = ""
            Else
                ' For example, division code A gives the filter cod_naf_division = 'A'.
                CurrentFilter = "cod_naf_division = '" & discriminantRow.cod_naf_division & "'"
            End If
        End If

        Try
            ' Makes the string comparison in the filter ignore case.
            dv_ListeNaf.Table.CaseSensitive = False
            dv_ListeNaf.RowFilter = CurrentFilter
        Catch ex As Exception
            ' If the filter fails, every row is shown.
            dv_ListeNaf.RowFilter = ""
            MsgBox("Erreur interne !")
        End Try

        dv_ListeNaf.Sort = "cod_naf"

        ' Highlights the first row. Naf_SelectLigneActuelle may then move the highlight to the
        ' preselected row.
        If dv_ListeNaf.Count > 0 Then
            gri_ListeNaf.Select(0)
        End If

        ' Gives focus to the OK button, so pressing Enter confirms the highlighted row.
        btn_OK.Select()

    End Sub

    Private Sub btn_OK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_OK.Click

        ' CurrentRowIndex is a position in the filtered and sorted view, so the row is read
        ' through dv_ListeNaf rather than the table. Nothing happens when no row is current.
        If gri_ListeNaf.CurrentRowIndex > -1 Then

            Dim rowNaf As ReflexClient.Common.dsNaf0.crmp_nafRow = DirectCast(dv_ListeNaf(gri_ListeNaf.CurrentRowIndex).Row, ReflexClient.Common.dsNaf0.crmp_nafRow)

            _Id_Choisi = rowNaf.id_naf
            _Cod_Choisi = rowNaf.cod_naf
            _Lib_Choisi = rowNaf.lib_naf

            ' On a modal form, setting DialogResult closes it.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK

        End If

    End Sub

    Private Sub cbo_sect_naf_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbo_Sect_Naf.SelectedIndexChanged

        If _FormulaireCharge Then
            Naf_FiltrerListe()
        End If

    End Sub

End Class
