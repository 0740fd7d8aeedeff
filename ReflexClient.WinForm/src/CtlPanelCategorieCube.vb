' Represents one field slot on a cube layout form. It holds the field name, its row or column
' dimension and its level, and shows sort, subtotal, score and highlight controls for that field.
' Initialiser must be called with the owning frmCube before the combos raise events, because the
' handlers and Select_Combo_Tri read that form's state. Agencer then sets control visibility from
' the field name through the Activate_ methods. Charger_Combo_Tri or Charger_Combo_Ecart fill the
' sort-name combo, and Get_SortValues turns the field and its selection into sort keys. Control
' events are raised again with this panel as sender.
Option Explicit On
Option Strict Off

Imports ReflexClient.Common
Imports CalreVo.Framework
Imports ReflexClient.Common.cPanelAttributes

Public Class CtlPanelCategorieCube

    Public Property FieldName As String
    Public Property FieldName_NEXT As String
    Public Property Dimension As eCubeDimension
    Public Property Level As Integer
    ''' <summary>
    ''' Records whether the subtotal checkbox is meant to be shown. Initialiser and Activate_Sum set
    ''' it, and RAZ leaves it unchanged.
    ''' </summary>
    Public ReadOnly Property ChkSumVisible As Boolean
    Public ReadOnly Property CboSortNameVisible As Boolean
    ''' <summary>
    ''' An empty field name means no field is placed in this slot.
    ''' </summary>
    Public ReadOnly Property IsFilled As Boolean
        Get
            Return Not String.IsNullOrEmpty(_FieldName)
        End Get
    End Property
    Public ReadOnly Property IsMeasureField As Boolean
        Get
            Return _FieldName = "measure"
        End Get
    End Property
    Public ReadOnly Property IsMeasureField_NEXT As Boolean
        Get
            Return _FieldName_NEXT = "measure"
        End Get
    End Property
    ''' <summary>
    ''' The prefix test ignores case, and every gap field ("date-gap") also passes this date test.
    ''' </summary>
    Public ReadOnly Property IsDateField As Boolean
        Get
            Return _FieldName.ToLower.StartsWith("date-")
        End Get
    End Property
    Public ReadOnly Property IsGapField As Boolean
        Get
            Return _FieldName.ToLower.StartsWith("date-gap")
        End Get
    End Property

    Private _frmCube As frmCube
    ''' <summary>
    ''' Maps each gap display mode to its localized label. It is bound to cbo_SortName only for gap
    ''' fields.
    ''' </summary>
    Private _dic_SortName As New Dictionary(Of eCubeEcart, String)

    Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        _FieldName = String.Empty
        _FieldName_NEXT = String.Empty
        ' Stays at -1 until Initialiser assigns a real level.
        _Level = -1

    End Sub

    Public Sub Initialiser(ByVal p_frmCube As frmCube, ByVal p_dimension As eCubeDimension, ByVal p_Level As Integer)

        _frmCube = p_frmCube
        _Dimension = p_dimension
        _Level = p_Level

        _FieldName = String.Empty
        _FieldName_NEXT = String.Empty

        lbl_LongName.Text = String.Empty
        lbl_SortName.Text = String.Empty
        chk_Sum.Checked = False
        chk_Score.Checked = False
        chk_Highlight.Checked = False

        _ChkSumVisible = True
        _CboSortNameVisible = True

        btn_Configurer.Visible = False

        ' Column panels use narrower sort controls, scaled by the form's horizontal factor. For
        ' example, an XScaleFactor of 1.5 shrinks the combo by 15 and the label by 147.
        If p_dimension = eCubeDimension.Col Then
            cbo_SortName.BoxWidth -= 10 * _frmCube.XScaleFactor
            lbl_SortName.Width -= 98 * _frmCube.XScaleFactor
        End If

        ' Adds Asc at index 0 and Desc at index 1. The Row handler and RAZ rely on those
        ' positions.
        f_Charger_Combo_SortOrder()
        Localiser()

    End Sub
    Public Sub Agencer()

        If _Dimension = eCubeDimension.Col Then
            If IsGapField Then
                ' Charger_Combo_Ecart rebinds the data source, which resets the selection. The
                ' index is therefore saved first and restored only if it is still in range;
                ' otherwise the first mode is chosen.
                Dim l_GAP_index As Integer = cbo_SortName.SelectedIndex
                Charger_Combo_Ecart()
                Activate_Sort(True)
                If l_GAP_index = -1 OrElse l_GAP_index > cbo_SortName.Items.Count - 1 Then
                    cbo_SortName.SelectedIndex = 0
                Else
                    cbo_SortName.SelectedIndex = l_GAP_index
                End If
            Else
                Activate_Sort(IsFilled AndAlso Not IsMeasureField)
            End If
            ' Column panels never show score or highlight, and hiding them also unchecks them.
            Activate_Score(False)
            Activate_HighLight(False)
        Else
            Activate_Sort(IsFilled AndAlso Not IsMeasureField)
        End If
        btn_RAZ.Visible = IsFilled
        btn_Configurer.Visible = IsMeasureField

        Me.Refresh()
    End Sub
    ''' <summary>
    ''' For a column gap field the combo lists gap modes and the order combo is hidden. Other column
    ''' fields show only a fixed label describing the sort, while row fields show the selectable
    ''' combo.
    ''' </summary>
    Public Sub Activate_Sort(ByVal p_Visible As Boolean)

        If _Dimension = eCubeDimension.Col Then
            If IsGapField Then
                _CboSortNameVisible = True
                cbo_SortName.Visible = True
                lbl_SortName.Visible = False
                cbo_SortOrder.Visible = False
                cbo_SortName.LabelText = g_Local.GetText(Asy.IdRes, "_#1580", "Ecart")
            Else
                _CboSortNameVisible = False
                cbo_SortName.Visible = False
                lbl_SortName.Visible = p_Visible
                cbo_SortOrder.Visible = p_Visible
                lbl_SortName.Text = g_Local.GetText(Asy.IdRes, "_#1581", "Tri par")
                If IsDateField Then
                    lbl_SortName.Text += " " & g_Local.GetText(Asy.IdRes, "_#1582", "Ordre chronologique")
                Else
                    lbl_SortName.Text += " " & g_Local.GetText(Asy.IdRes, "_#0092", "Libellé").ToLower
                End If
            End If
        Else
            _CboSortNameVisible = p_Visible
            cbo_SortName.Visible = p_Visible
            lbl_SortName.Visible = False
            cbo_SortOrder.Visible = p_Visible
            cbo_SortName.LabelText = g_Local.GetText(Asy.IdRes, "_#1581", "Tri par")
        End If
        ' Makes sure an order is always chosen, defaulting to Asc.
        If cbo_SortOrder.SelectedIndex = -1 Then cbo_SortOrder.SelectedIndex = 0
        cbo_SortOrder.Enabled = True

    End Sub
    Public Sub Activate_Sum(ByVal p_Visible As Boolean)

        chk_Sum.Visible = p_Visible
        _ChkSumVisible = p_Visible
        If Not p_Visible Then chk_Sum.Checked = False

    End Sub
    Public Sub Activate_Score(ByVal p_Visible As Boolean)

        chk_Score.Visible = p_Visible
        If Not p_Visible Then chk_Score.Checked = False

    End Sub
    Public Sub Activate_HighLight(ByVal p_Visible As Boolean)

        chk_Highlight.Visible = p_Visible
        If Not p_Visible Then chk_Highlight.Checked = False

    End Sub

    ''' <summary>
    ''' Rebuilds the sort-name list. The first entry is the default sort (chronological for date
    ''' fields, label otherwise), followed by the supplied names.
    ''' </summary>
    Public Sub Charger_Combo_Tri(ByVal p_tab_items() As String)

        ' Both selections are captured before Clear wipes the items, so they can be restored
        ' afterward.
        Dim SelectedItem As String = TryCast(cbo_SortName.SelectedItem, String)
        Dim SelectedIndex = cbo_SortOrder.SelectedIndex

        cbo_SortName.DataSource = Nothing
        cbo_SortName.Items.Clear()

        If IsDateField Then
            cbo_SortName.Items.Add(g_Local.GetText(Asy.IdRes, "_#1582", "Ordre chronologique"))
        Else
            cbo_SortName.Items.Add(g_Local.GetText(Asy.IdRes, "_#0092", "Libellé"))
        End If
        If p_tab_items IsNot Nothing Then
            cbo_SortName.Items.AddRange(p_tab_items)
        End If

        ' The combo is only usable when it holds more than the default entry.
        cbo_SortName.Enabled = cbo_SortName.Items.Count > 1
        cbo_SortOrder.Enabled = _FieldName.Length > 0

        ' Measure fields always reset to the default sort, ascending.
        If _FieldName = "measure" Then
            cbo_SortName.SelectedIndex = 0
            cbo_SortOrder.SelectedIndex = 0
            Exit Sub
        End If

        ' Restores the previous choice by its text. If that text is gone, the default entry is
        ' selected and the order combo is left as it is.
        Dim l_index = cbo_SortName.GetIndexOf(SelectedItem)
        If l_index = -1 Then
            cbo_SortName.SelectedIndex = 0
            Exit Sub
        End If

        cbo_SortName.SelectedIndex = l_index
        cbo_SortOrder.SelectedIndex = SelectedIndex

    End Sub
    ''' <summary>
    ''' Joins the parts with ";", so three empty parts give ";;", which the string overload treats
    ''' as no sort.
    ''' </summary>
    Public Sub Select_Combo_Tri(ByVal p_Value As String())

        Select_Combo_Tri(String.Join(";", p_Value))

    End Sub
    Public Sub Select_Combo_Tri(ByVal p_Value As String)

        ' Starts from the default entry so that a value with no match leaves the default selected.
        cbo_SortName.SelectedIndex = 0

        If p_Value.Length = 0 Then Exit Sub
        If p_Value = ";;" Then Exit Sub

        ' A match is found by position: the index of the matching row in the form's _RowSortValue
        ' list is used directly as the combo index.
        For L_RowIndex As Integer = 0 To _frmCube._RowSortValue.Count - 1
            Dim l_RowSortValue = CType(_frmCube._RowSortValue(L_RowIndex), String())
            If String.Join(";", l_RowSortValue) = p_Value Then
                ' Je verifie si ce tri existe dans le combo
                If L_RowIndex < cbo_SortName.Items.Count Then
                    cbo_SortName.SelectedIndex = L_RowIndex
                Else
                    'Si ce tri n'existe pas encore dans le combo
                    Exit Sub
                End If
                Exit For
            End If
        Next

    End Sub
    Public Sub Charger_Combo_Ecart()

        ' Clearing first allows repeated calls without duplicate-key errors.
        _dic_SortName.Clear()

        _dic_SortName.Add(eCubeEcart.Value, g_Local.GetText(Asy.IdRes, "_#1583", "En valeurs"))
        _dic_SortName.Add(eCubeEcart.Percent, g_Local.GetText(Asy.IdRes, "_#0594", "En pourcentages"))
        _dic_SortName.Add(eCubeEcart.ValueAndPercent, g_Local.GetText(Asy.IdRes, "_#1584", "En valeurs et pourcentages"))

        cbo_SortName.DataSource = Nothing
        cbo_SortName.Items.Clear()
        cbo_SortName.DataSource = New BindingSource(_dic_SortName, Nothing)
        cbo_SortName.ValueMember = "Key"
        cbo_SortName.DisplayMember = "Value"

    End Sub

    Public Sub Unselect()

        Me.BackColor = Color.White

    End Sub
    ''' <summary>
    ''' Empties the slot and hides its controls. It keeps Dimension, Level and the visibility flags.
    ''' </summary>
    Public Sub RAZ()

        _FieldName = String.Empty
        _FieldName_NEXT = String.Empty
        lbl_LongName.Text = String.Empty

        lbl_SortName.Visible = False
        cbo_SortName.Visible = False
        cbo_SortName.DataSource = Nothing
        cbo_SortName.Items.Clear()

        cbo_SortOrder.Visible = False
        cbo_SortOrder.SelectedIndex = 0

        chk_Sum.Visible = False
        chk_Sum.Checked = False
        chk_Score.Visible = False
        chk_Score.Checked = False
        chk_Highlight.Visible = False
        chk_Highlight.Checked = False

    End Sub
    ''' <summary>
    ''' Always returns at least one value; an empty string stands for "no sort key".
    ''' </summary>
    Public Function Get_SortValues() As List(Of String)

        Dim l_Values As New List(Of String)
        Dim l_Mesure As dsCubeConfig.dtCubeMesureSelectRow = Nothing

        If _FieldName.Length > 0 Then

            Select Case _FieldName

                Case "measure"
                    ' Measures are taken in the order of the position column. Those for which
                    ' IsUsingCumCalc is true are skipped.
                    Dim l_tab_Mesure = _frmCube._dt_MesureSelect.Select("", _frmCube._dt_MesureSelect.PositionColumn.ColumnName)
                    For Each l_Mesure In l_tab_Mesure
                        If Not _frmCube._dt_MesureRef.IsUsingCumCalc(l_Mesure) Then
                            l_Values.Add(l_Mesure.CubeName)
                        End If
                    Next

                ' This is a string range test, so a name such as "Date-Y0-Y1" matches.
                ' Substring(5) gives "Y0-Y1", which splits into "Y0" and "Y1". "Date-GAP-..."
                ' sorts before "Date-Y" and falls through to its own case.
                Case "Date-Y0" To "Date-Y9"
                    l_Values.AddRange(_FieldName.Substring(5).Split("-"c))

                Case "Date-GAP-Y0-Y1"
                    l_Values.Add("Y0")
                    l_Values.Add("Y1")
                    If cbo_SortName.SelectedItem IsNot Nothing Then
                        ' In gap mode the combo is bound to the dictionary, so the selected item
                        ' is a KeyValuePair. HasFlag tests bits, so a key that contains both bits
                        ' adds both "GAP" and "%GAP".
                        Dim l_KeyValuePair = CType(cbo_SortName.SelectedItem, KeyValuePair(Of eCubeEcart, String))
                        If l_KeyValuePair.Key.HasFlag(eCubeEcart.Value) Then l_Values.Add("GAP")
                        If l_KeyValuePair.Key.HasFlag(eCubeEcart.Percent) Then l_Values.Add("%GAP")
                    End If

                Case "*"
                    l_Values.Add(String.Empty)

                Case Else
                    l_Values.Add(String.Empty)

            End Select

        End If
        ' Covers a measure field whose measures were all skipped, and a gap field with nothing
        ' selected.
        If l_Values.Count = 0 Then l_Values.Add(String.Empty)

        Return l_Values

    End Function

    Private Sub Localiser()

        cbo_SortName.Text = g_Local.GetText(Asy.IdRes, "_#1581", "Tri par")
        chk_Sum.Text = g_Local.GetText(Asy.IdRes, "_#0718", "Sous-total")
        chk_Score.Text = g_Local.GetText(Asy.IdRes, "_#1585", "Tendances")
        chk_Highlight.Text = g_Local.GetText(Asy.IdRes, "_#1586", "Colorisation")
        btn_Configurer.Text = g_Local.GetText(Asy.IdRes, "_#1731", "Configurer")

    End Sub
    Private Sub f_Charger_Combo_SortOrder()

        cbo_SortOrder.Items.Add("Asc")
        cbo_SortOrder.Items.Add("Desc")

    End Sub

    ''' <summary>
    ''' Control events are exposed with this panel as sender, so the form can tell which slot
    ''' changed.
    ''' </summary>
    Public Event DragStart(ByVal sender As CtlPanelCategorieCube, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Event cbo_SortName_SelectedIndexChanged(ByVal sender As CtlPanelCategorieCube, ByVal e As System.EventArgs)
    Public Event cbo_SortOrder_SelectedIndexChanged(ByVal sender As CtlPanelCategorieCube, ByVal e As System.EventArgs)
    Public Event btn_RAZ_Click(ByVal sender As CtlPanelCategorieCube, ByVal e As System.EventArgs)
    Public Event btn_Configurer_Click(ByVal sender As CtlPanelCategorieCube, ByVal e As System.EventArgs)
    Public Event chk_Sum_CheckedChanged(ByVal sender As CtlPanelCategorieCube, ByVal e As System.EventArgs)
    Public Event chk_Score_CheckedChanged(ByVal sender As CtlPanelCategorieCube, ByVal e As System.EventArgs)
    Public Event chk_Barre_CheckedChanged(ByVal sender As CtlPanelCategorieCube, ByVal e As System.EventArgs)

    ''' <summary>
    ''' A mouse press on the panel or on either label starts a drag.
    ''' </summary>
    Private Sub Me_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        RaiseEvent DragStart(Me, e)
    End Sub
    Private Sub LongName_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles lbl_LongName.MouseDown
        RaiseEvent DragStart(Me, e)
    End Sub
    Private Sub SortName_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles lbl_SortName.MouseDown
        RaiseEvent DragStart(Me, e)
    End Sub
    Private Sub cbo_SortName_SelectedIndexChanged1(sender As Object, e As System.EventArgs) Handles cbo_SortName.SelectedIndexChanged
        ' Changes made while the form is loading or frozen are not passed on.
        If _frmCube.FormulaireCharge AndAlso Not _frmCube.FormulaireGele Then
            ' On rows, the default entry sorts ascending (index 0) and any other entry descending
            ' (index 1). Setting the order also fires its own handler, which raises the order
            ' event.
            If _Dimension = eCubeDimension.Row Then cbo_SortOrder.SelectedIndex = IIf(cbo_SortName.SelectedIndex = 0, 0, 1)
            RaiseEvent cbo_SortName_SelectedIndexChanged(Me, e)
        End If
    End Sub
    Private Sub cbo_SortOrder_SelectedIndexChanged1(sender As Object, e As System.EventArgs) Handles cbo_SortOrder.SelectedIndexChanged
        If _frmCube.FormulaireCharge AndAlso Not _frmCube.FormulaireGele Then
            RaiseEvent cbo_SortOrder_SelectedIndexChanged(Me, e)
        End If
    End Sub
    Private Sub btn_RAZ_Click1(sender As Object, e As System.EventArgs) Handles btn_RAZ.Click
        RaiseEvent btn_RAZ_Click(Me, e)
    End Sub
    Private Sub btn_Configurer_Click1(sender As Object, e As System.EventArgs) Handles btn_Configurer.Click
        RaiseEvent btn_Configurer_Click(Me, e)
    End Sub
    Private Sub Chk_Sum_CheckedChanged1(sender As Object, e As System.EventArgs) Handles chk_Sum.CheckedChanged
        RaiseEvent chk_Sum_CheckedChanged(Me, e)
    End Sub
    Private Sub Chk_Score_CheckedChanged1(sender As Object, e As System.EventArgs) Handles chk_Score.CheckedChanged
        RaiseEvent chk_Score_CheckedChanged(Me, e)
    End Sub
    ''' <summary>
    ''' The highlight checkbox is reported through chk_Barre_CheckedChanged.
    ''' </summary>
    Private Sub Chk_Barre_CheckedChanged1(sender As Object, e As System.EventArgs) Handles chk_Highlight.CheckedChanged
        RaiseEvent chk_Barre_CheckedChanged(Me, e)
    End Sub


End Class
