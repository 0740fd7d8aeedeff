' Dialog for choosing the parameter that will replace one being deleted. The caller fills the
' public fields first: the dataset, the label column name, the deleted id and label, and the zero
' flag. It must then call Formulaire_Configurer before showing the form, because the grid, its
' DataView and the filter are all built from those fields there. Confirming with the button, a
' double-click or Enter copies the chosen row's id and label into _Id_Remplacement and
' _Libelle_Remplacement and returns OK. Escape or Annuler return Abort, and the cell-format
' handlers attached to the grid columns are detached when the form closes.
Imports CalreVo.Controls

Public Class frmAdminParamRemp

    ''' <summary>
    ''' Only Tables(0) is used; its column 0 must hold the integer id, which drives the first grid
    ''' column, the row filter and the returned id.
    ''' </summary>
    Public ds_ListeParam As DataSet
    ''' <summary>
    ''' Names the label column, used both for the second grid column and for reading the chosen
    ''' label.
    ''' </summary>
    Public _ColumnName_Libelle As String = ""
    Public _Id_Annule As Integer
    Public _Libelle_Annule As String

    Public _Id_Remplacement As Integer
    Public _Libelle_Remplacement As String

    ''' <summary>
    ''' When True, id 0 is offered as a replacement; otherwise it is filtered out with the deleted
    ''' id.
    ''' </summary>
    Public _Flag_Remplacement_0_Autorise As Boolean = False

    Private dv_ListeParam As DataView
    Private _FormulaireCharge As Boolean = False
    Private _ToolTip As New ToolTip

    Public Sub New()
        Me.InitializeComponent()
        ' Only data-independent setup happens here, since the public fields are not yet filled
        ' when the constructor runs.
        Me.Formulaire_Initialiser()
    End Sub

    Private Sub Formulaire_Initialiser()
        Me._ToolTip.AutoPopDelay = 2000
        Me._ToolTip.InitialDelay = 1000
        Me._ToolTip.ReshowDelay = 500
        Me._ToolTip.ShowAlways = True

        Formulaire_Localiser()
    End Sub

    Public Sub Formulaire_Configurer()
        Dim wa As System.Drawing.Rectangle

        ' Moves the form so it stays inside its screen's working area, e.g. right edge 1920, Left
        ' 1800 and Width 300 give Left 1620.
        wa = System.Windows.Forms.Screen.GetWorkingArea(Me.Location)
        If Me.Left + Me.Width > wa.Right Then Me.Left = wa.Right - Me.Width
        If Me.Top + Me.Height > wa.Bottom Then Me.Top = wa.Bottom - Me.Height

        Me.Text = g_Local.GetText(Asy.IdRes, "_#1335", "Suppression du paramètre") & " : " & Me._Libelle_Annule & " (id=" & Me._Id_Annule & ")"

        ' Order matters: the table style needs the dataset and label column, and the filter needs
        ' the DataView created by Param_ChargerListe.
        Param_InitGrille()
        Param_ChargerListe()
        Param_Filtrer_Liste()

        ' Starts with no choice, so the results only change when OK succeeds.
        Me._Id_Remplacement = -1
        Me._Libelle_Remplacement = ""

        Me._FormulaireCharge = True
    End Sub

    Private Sub Formulaire_Localiser()
        lbl_Titre.Text = g_Local.GetText(Asy.IdRes, "_#1336", "Dans les tables où ce paramètre est déjà utilisé, il sera remplacé par :")
        btn_OK.Text = g_Local.GetText(Asy.IdRes, "_#0087", "Sélectionner")
        btn_Annuler.Text = g_Local.GetText(Asy.IdRes, "_#0426", "Annuler")
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Escape Then
            ' Setting DialogResult closes a modally shown form.
            Me.DialogResult = System.Windows.Forms.DialogResult.Abort
        End If
    End Sub

    Private Sub frmAdminParamRemp_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Call Me.gri_ListeCodes_Deconnecter_Evenements()
    End Sub

#Region "Grille Param"

    Private Sub Param_InitGrille()
        Dim cs As New DataGridTableStyle
        ' Declares two columns, indices 0 and 1.
        Dim csCol(1) As VSDataGridTextBoxColumn
        Dim i As Integer

        For i = 0 To 1
            csCol(i) = New VSDataGridTextBoxColumn(i)
            AddHandler csCol(i).CellFormat, AddressOf Me.Codes_FormatterCellules
        Next

        With Me.gri_Param
            .CaptionText = ""
            .CaptionVisible = False
            .RowSelectionEnabled = False
            .TableStyles.Add(cs)

            With cs
                .GridColumnStyles.AddRange(csCol)
                .GridLineColor = Color.White
                .GridLineStyle = DataGridLineStyle.None
                .HeaderBackColor = SystemColors.Control
                .HeaderForeColor = SystemColors.ControlText
                ' The style only applies when its MappingName equals the bound table's name.
                .MappingName = Me.ds_ListeParam.Tables(0).TableName
                .ReadOnly = True
                .RowHeadersVisible = False
                .AllowSorting = True

                With csCol(0)
                    .HeaderText = g_Local.GetText(Asy.IdRes, "_#0499", "Identifiant")
                    .MappingName = ds_ListeParam.Tables(0).Columns(0).ColumnName
                    .ColumnType = eTextBoxColumnType.[Integer]
                    .TextAlignment = StringAlignment.Far
                    .ZeroValue = eTextBoxZero.ZeroYes
                    .ReadOnly = True
                    .Width = 60
                End With

                With csCol(1)
                    .HeaderText = g_Local.GetText(Asy.IdRes, "_#0092", "Libellé")
                    .MappingName = Me._ColumnName_Libelle
                    .ColumnType = eTextBoxColumnType.Text
                    .ReadOnly = True
                    .Autosize = True
                End With

            End With
        End With

        Me.gri_Param.CalcAutosize()
    End Sub

    Private Sub Param_ChargerListe()
        Me.dv_ListeParam = New DataView
        Me.dv_ListeParam.Table = Me.ds_ListeParam.Tables(0)

        Me.gri_Param.DataSource = Me.dv_ListeParam
        Me.gri_Param.DataMember = ""
    End Sub

    Private Sub Param_Filtrer_Liste()
        Me.gri_Param.UnSelectAllRows()

        If Me._Flag_Remplacement_0_Autorise = True Then
            ' With id column "Id" and deleted id 5, this gives "Id <> 5"; the other branch gives
            ' "Id NOT IN (0,5)".
            Me.dv_ListeParam.RowFilter = Me.ds_ListeParam.Tables(0).Columns(0).ColumnName & " <> " & Me._Id_Annule
        Else
            Me.dv_ListeParam.RowFilter = Me.ds_ListeParam.Tables(0).Columns(0).ColumnName & " NOT IN (0," & Me._Id_Annule & ")"
        End If

        ' An empty Sort keeps the rows in table order.
        Me.dv_ListeParam.Sort = ""

        ' The first row is selected only when the filter leaves at least one row.
        If Me.dv_ListeParam.Count > 0 Then
            Me.gri_Param.Select(0)
        End If
    End Sub

#End Region

#Region "Grille des schémas de codes"

    Private Sub Codes_FormatterCellules(ByVal sender As Object, ByVal e As VSFormatCellEventArgs)
        ' Row colouring is delegated to the grid for every cell of both columns.
        Me.gri_Param.SetRowBrushes(e)
    End Sub

    Private Sub gri_ListeCodes_Deconnecter_Evenements()
        Try

            ' Handlers were attached only to the columns of the first table style, so that is the
            ' only one walked.
            If Me.gri_Param.TableStyles.Count > 0 Then
                For Each cs As DataGridColumnStyle In Me.gri_Param.TableStyles(0).GridColumnStyles
                    If TypeOf cs Is VSDataGridTextBoxColumn Then
                        RemoveHandler DirectCast(cs, VSDataGridTextBoxColumn).CellFormat, AddressOf Me.Codes_FormatterCellules
                    End If

                Next cs
            End If

        Catch
        End Try
    End Sub

    Private Sub gri_ListeCodes_DoubleClick(ByVal sender As Object, ByVal e As VSCellPositionEventArgs) Handles gri_Param.DoubleClick
        ' Double-click and Enter reuse the OK logic, so all three confirm paths behave the same.
        Me.btn_OK_Click(sender, New System.EventArgs)
    End Sub

    Private Sub gri_ListeCodes_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles gri_Param.KeyDown
        If e.KeyCode = Keys.Enter Then
            Me.btn_OK_Click(sender, New System.EventArgs)
        End If
    End Sub

#End Region

    Private Sub btn_OK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_OK.Click
        Dim dr As DataRow

        ' -1 means no current row; nothing is set and the dialog stays open.
        If Me.gri_Param.CurrentRowIndex <> -1 Then
            ' lecture de la ligne sélectionnée dans la grille 
            dr = Me.dv_ListeParam.Item(Me.gri_Param.CurrentRowIndex).Row
            Me._Id_Remplacement = CType(dr(0), Integer)
            Me._Libelle_Remplacement = CType(dr.Item(Me._ColumnName_Libelle), String)

            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Sub btn_Annuler_Click(sender As Object, e As EventArgs) Handles btn_Annuler.Click
        ' Annuler returns Abort, the same result as Escape.
        Me.DialogResult = System.Windows.Forms.DialogResult.Abort
    End Sub
End Class
