' Builds a composite control that shows a caption on the left and a row or grid of VSCheckBox
' children, each child standing for one bit of an Int32 flag value. Add creates the children and
' stores each one's bit mask in its Tag. SetValue and GetValue convert between the integer and the
' tick states with And and Or over those masks. Every paint recomputes the scale from the parent
' form, lays the children out from _boxLeft, _boxWidth and the column settings, and then draws the
' caption. Tick changes made by the user surface through the ValueChange event, while ticks set by
' SetValue are muted by _settingValue.
Option Explicit On

Imports System.collections.generic

Partial Public Class VsFlagsCheckBoxes

#Region "Variables privées"
    ''' <summary>
    ''' X offset where the first checkbox column begins; DrawLabel also uses it as the width of the
    ''' caption.
    ''' </summary>
    Private _boxLeft As Int32 = 100
    ''' <summary>
    ''' Unscaled width of each checkbox cell; OrganiseControls multiplies it by _scaleX.
    ''' </summary>
    Private _boxWidth As Int32 = 100
    Private _labelText As String = ""
    Private _labelAlignment As StringAlignment
    ''' <summary>
    ''' One StringFormat reused on each paint; DrawLabel copies _labelAlignment into it before
    ''' drawing, so a LabelAlignment change shows on the next paint.
    ''' </summary>
    Private _labelFormat As StringFormat
    Private _labelUnderLine As Boolean = True
    Private _labelFont As Font
    Private _lineColor As Color
    Private _readOnly As Boolean = False
    ''' <summary>
    ''' Index used by Add(text) when no index is given; it is one past the index of the last box
    ''' added.
    ''' </summary>
    Private _nextIndex As Int32 = 0
    Private _multiLignes As Boolean = False
    Private _nombreColonnes As Short = 1
    ''' <summary>
    ''' Boxes keyed by their bit index; the multi-row layout depends on this sorted order.
    ''' </summary>
    Private _checkBoxes As SortedList(Of Int32, VSCheckBox) = New SortedList(Of Int32, VSCheckBox)
    ''' <summary>
    ''' Scale factors taken from the parent form, recomputed on every paint and by SetNewWidth, and
    ''' 1 when there is no form or no font or DPI scaling.
    ''' </summary>
    Private _scaleX As Single = 1
    Private _scaleY As Single = 1
    ''' <summary>
    ''' True only while SetValue runs, so the CheckedChanged events that SetValue causes do not
    ''' raise ValueChange.
    ''' </summary>
    Private _settingValue As Boolean
#End Region

    Public Sub New()
        InitializeControl()
        InitializeLabelFormat()
    End Sub

    Private Sub InitializeControl()
        mi = New System.ComponentModel.Container()
        Me.SuspendLayout()
        Me.Name = "VsFlagsCheckBoxes"
        ' A height of 24 holds one row, since boxes sit at y = 2 and are 20 high.
        Me.Size = New Size(300, 24)
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' Default caption drawing: left-aligned, centred vertically on one line, in the control's font.
    ''' </summary>
    Private Sub InitializeLabelFormat()
        _labelAlignment = StringAlignment.Near
        ' A caption too long for its width ends in an ellipsis instead of wrapping to a second
        ' line.
        _labelFormat = New StringFormat With {.Alignment = _labelAlignment, .LineAlignment = StringAlignment.Center, .Trimming = StringTrimming.EllipsisCharacter, .FormatFlags = StringFormatFlags.NoWrap}
        ' The font is captured once here, so a later change to the control's Font reaches the
        ' caption only if LabelFont is also set.
        _labelFont = Me.Font
        _lineColor = SystemColors.Window
    End Sub

#Region "Propriétés"
#Region "Libellé"
    <ComponentModel.Category("Libellé"), _
     ComponentModel.Localizable(True), _
     ComponentModel.DefaultValue(""), _
     ComponentModel.Description("Texte du libellé devant la boite de saisie de la valeur.")> _
    Public Property LabelText() As String
        Get
            Return _labelText
        End Get
        Set(ByVal value As String)
            _labelText = value
            Invalidate()
        End Set
    End Property

    <ComponentModel.Category("Libellé"), _
     ComponentModel.DefaultValue(GetType(StringAlignment), "Near"), _
     ComponentModel.Description("Alignement horizontal du libellé.")> _
    Public Property LabelAlignment() As StringAlignment
        Get
            Return _labelAlignment
        End Get
        Set(ByVal value As StringAlignment)
            _labelAlignment = value
            Invalidate()
        End Set
    End Property
    <ComponentModel.Category("Libellé"), _
ComponentModel.DefaultValue(""), _
ComponentModel.Description("Fonte du libellé.")> _
    Public Property LabelFont() As Font
        Get
            Return _labelFont
        End Get
        Set(ByVal value As Font)
            _labelFont = value
            Invalidate()
        End Set
    End Property
#End Region
#Region "Box"
    <ComponentModel.Category("Box"), _
    ComponentModel.DefaultValue(-1), _
    ComponentModel.Description("Position gauche de la partie 'boite' du controle.")> _
   Public Property BoxLeft() As Int32
        Get
            Return _boxLeft
        End Get
        Set(ByVal value As Int32)
            ' Moving BoxLeft shifts every box and resizes the caption area; both take effect on
            ' the next paint.
            _boxLeft = value
            Invalidate()
        End Set
    End Property

    <ComponentModel.Category("Box"), _
     ComponentModel.Localizable(True), _
     ComponentModel.DefaultValue(100), _
     ComponentModel.Description("Largeur de la partie 'combo' du controle.")> _
    Public Property BoxWidth() As Int32
        Get
            Return _boxWidth
        End Get
        Set(ByVal value As Int32)
            _boxWidth = value
            Invalidate()
        End Set
    End Property

    <ComponentModel.Category("Box"), _
     ComponentModel.DefaultValue(False), _
     ComponentModel.Description("indique si le combobox est en lecture seule.")> _
    Public ReadOnly Property [ReadOnly]() As Boolean
        Get
            Return _readOnly
        End Get
    End Property
#End Region
#Region "Couleurs"
    <ComponentModel.Category("Couleurs"), _
     ComponentModel.DefaultValue(GetType(Color), "Window"), _
     ComponentModel.Description("Indique la couleur de la ligne sous le libellé.")> _
    Public Property LineColor() As Color
        Get
            Return _lineColor
        End Get
        Set(ByVal value As Color)
            _lineColor = value
        End Set
    End Property

    <ComponentModel.Category("Libellé"), _
     ComponentModel.DefaultValue(True), _
     ComponentModel.Description("Indique si le libellé doit être souligné.")> _
    Public Property LabelUnderLine() As Boolean
        Get
            Return _labelUnderLine
        End Get
        Set(ByVal value As Boolean)
            _labelUnderLine = value
            Invalidate()
        End Set
    End Property
    <ComponentModel.Category("Box"), _
     ComponentModel.DefaultValue(False), _
     ComponentModel.Description("Indique si les checkBox sont fichable sur plusieurs lignes.")> _
    Public Property MultiLignes() As Boolean
        Get
            Return _multiLignes
        End Get
        Set(ByVal value As Boolean)
            ' Repaints only on a real change; multi-row mode makes OrganiseControls wrap the boxes
            ' by NombreColonnes.
            If Not _multiLignes = value Then
                _multiLignes = value
                Invalidate()
            End If
        End Set
    End Property
    <ComponentModel.Category("Box"), _
     ComponentModel.DefaultValue(True), _
     ComponentModel.Description("Indique si le nombre de colonnes sur lesquelles on affiche les checkBox .")> _
    Public Property NombreColonnes() As Short
        Get
            Return _nombreColonnes
        End Get
        Set(ByVal value As Short)
            ' Read only in multi-row mode, as the number of boxes per row before wrapping.
            If Not _nombreColonnes = value Then
                _nombreColonnes = value
                Invalidate()
            End If
        End Set
    End Property
#End Region
#End Region

#Region "Private Function/Sub"
    Private Sub ResizeBasedOnParentsScale()
        ' Without a parent form, or with empty scale dimensions, no scaling is applied.
        If ParentForm Is Nothing OrElse ParentForm.CurrentAutoScaleDimensions.IsEmpty Then
            _scaleX = 1
            _scaleY = 1
        Else
            ' For example, a form in Font mode whose CurrentAutoScaleDimensions are 12 x 26 gives
            ' _scaleX = 2 and _scaleY = 2.
            If ParentForm.AutoScaleMode = AutoScaleMode.Font Then
                '' Scale based on parent form scale if font scaling is used
                _scaleX = ParentForm.CurrentAutoScaleDimensions.Width / 6.0! '6 being the system AutoScaleDimensions for Font-based scaling
                _scaleY = ParentForm.CurrentAutoScaleDimensions.Height / 13.0! '13 being the system AutoScaleDimensions for Font-based scaling
            ElseIf ParentForm.AutoScaleMode = AutoScaleMode.Dpi Then
                ' With DPI scaling, 120 dpi gives _scaleX = _scaleY = 1.25.
                _scaleX = ParentForm.CurrentAutoScaleDimensions.Width / 96.0! '96 being the system AutoScaleDimensions for DPI-based scaling
                _scaleY = ParentForm.CurrentAutoScaleDimensions.Height / 96.0! '96 being the system AutoScaleDimensions for DPI-based scaling
            Else
                ' The remaining modes, None and Inherit, leave the layout unscaled.
                _scaleX = 1
                _scaleY = 1
            End If
        End If
    End Sub
    Private Sub DrawLabel(ByVal g As Graphics)
        Dim rStaticText As Rectangle
        With rStaticText
            ' The caption turns grey when the control is disabled.
            Dim br As New SolidBrush(If(Enabled, ForeColor, SystemColors.GrayText))
            .X = 0
            .Y = 0
            ' The caption is confined to the space left of the boxes, so a caption wider than _boxLeft
            ' is clipped.
            .Width = _boxLeft
            ' A height of 22 matches the row pitch used by OrganiseControls, so the caption lines
            ' up with the first row of boxes.
            .Height = 22
            _labelFormat.Alignment = _labelAlignment
            g.DrawString(_labelText, _labelFont, br, rStaticText, _labelFormat)
            br.Dispose()
            If _labelUnderLine Then
                Dim pCoord As New Point
                ' The underline runs at y = 21 from x = 0 to _boxLeft, just under the caption
                ' area.
                pCoord = New Point(0, 21)
                Dim underlinePen As New Pen(_lineColor)
                g.DrawLine(underlinePen, pCoord, New Point(.Width, 21))
                underlinePen.Dispose()
            End If
        End With
    End Sub
    ''' <summary>
    ''' Positions every box from its TabIndex, which Add sets to the bit index; it reads the scale
    ''' factors, so it must run after ResizeBasedOnParentsScale.
    ''' </summary>
    Private Sub OrganiseControls()
        Dim loNewSize As Point
        ' Scales the per-box width and converts it to Int32. For example, _boxWidth = 100 with _scaleX = 1.25
        ' gives 125.
        Dim vWidth As Int32 = CType((Me._boxWidth * Me._scaleX), Int32)

        If Not _multiLignes Then
            ' Every child control must be a VSCheckBox, or the cast in this loop fails.
            For Each lCtrl As VSCheckBox In Me.Controls
                ' In a single row, TabIndex is the column position. With _boxLeft = 100 and vWidth =
                ' 100, TabIndex 2 lands at x = 300.
                lCtrl.Location = New Point(Me._boxLeft + vWidth * lCtrl.TabIndex, 2)
                lCtrl.Size = New Size(vWidth, 20)
            Next
        Else
            ' Ligne counts rows, and oIndex is the TabIndex of the first box in the current row.
            Dim Ligne As Int32 = 0, oIndex As Int32 = 0
            For Each lChk As VSCheckBox In Me._checkBoxes.Values
                ' A new row starts once TabIndex reaches the first index of the current row plus
                ' _nombreColonnes. With _nombreColonnes = 3, indexes 0–2 go on row 0 and 3–5 on row 1. This relies on _checkBoxes
                ' yielding boxes in ascending key order.
                If lChk.TabIndex >= oIndex + (_nombreColonnes) Then
                    ' With gaps, a new row starts at the box that overflows: indexes 0, 1 and 5
                    ' with three columns put 5 at column 0 of row 1.
                    oIndex = lChk.TabIndex
                    Ligne += (1)
                End If
                ' The column is the offset from the row's first index. The row height of 22 is
                ' scaled by _scaleY, so with _scaleY = 1.5 row 2 sits at y = 2 + 66 = 68.
                loNewSize = New Point(Me._boxLeft + vWidth * (lChk.TabIndex - oIndex), CType(2 + 22 * _scaleY * Ligne, Int32))

                lChk.Location = loNewSize
                ' The box height stays 20 unscaled while the row pitch is scaled.
                lChk.Size = New Size(vWidth, 20)
            Next
        End If
    End Sub
#End Region

#Region "Sub/Fonctions Public"
    ''' <summary>
    ''' Removes the boxes from the control and restarts automatic indexing at 0.
    ''' </summary>
    Public Sub Clear()
        Me.Controls.Clear()
        _nextIndex = 0
    End Sub

    Public Sub Add(ByVal p_Texte As String)
        ' Appends after the last index added, so Add("a", 5) followed by Add("b") places b at
        ' index 6.
        Add(p_Texte, _nextIndex)
    End Sub

    ''' <summary>
    ''' Adds a box at position p_Index; it stands for the flag bit 2 ^ p_Index.
    ''' </summary>
    Public Sub Add(ByVal p_Texte As String, ByVal p_Index As Int32)
        Dim lChk As New VSCheckBox
        lChk.LabelText = p_Texte
        ' TabIndex doubles as the layout position read by OrganiseControls.
        lChk.TabIndex = p_Index
        ' For example, p_Index = 3 gives Tag = 8; Tag is an Object, so SetValue and GetValue
        ' combine it through late binding.
        lChk.Tag = 1 << p_Index
        AddHandler lChk.CheckedChanged, AddressOf FC_ValueChange
        ' Assigning through the indexer means a second Add with the same index overwrites the list
        ' entry for that key.
        _checkBoxes(p_Index) = lChk
        Me.Controls.Add(lChk)
        _nextIndex = p_Index + 1
        Invalidate()
    End Sub

    Public Sub SetValue(ByVal p_Flags As Int32)
        _settingValue = True
        For Each loObj As VSCheckBox In Me.Controls
            ' A box is ticked when its bit is set in p_Flags, so 5 ticks the boxes tagged 1 and 4
            ' and unticks the one tagged 2.
            loObj.Checked = (p_Flags And loObj.Tag) > 0
        Next
        _settingValue = False
    End Sub

    Public Function GetValue() As Int32
        Dim Res As Int32 = 0
        ' Or-combines the masks of the ticked boxes: with the boxes tagged 1 and 4 ticked the
        ' result is 5, and with none ticked it is 0.
        For Each loObj As VSCheckBox In Me.Controls
            If loObj.Checked Then

                Res = CType(Res Or loObj.Tag, Int32)
            End If
        Next
        Return Res

    End Function

    Public Sub SetNewWidth(ByVal p_Width As Int32)
        ' The scale is refreshed first so the width follows the current form scaling; 200 at
        ' _scaleX = 1.25 gives 250.
        Me.ResizeBasedOnParentsScale()
        Width = CType(Me._scaleX * p_Width, Int32)
    End Sub
#End Region
#Region "Evenements"
    Protected Overrides Sub OnPaint(ByVal pe As System.Windows.Forms.PaintEventArgs)
        ' In the designer, an empty control gets a sample box so something is visible; Add
        ' invalidates, so another paint follows.
        If Me.DesignMode Then
            If Me.Controls.Count = 0 Then
                Add("Exemple 1")
            End If
        End If

        ' The scale must be computed before OrganiseControls, which reads _scaleX and _scaleY. The layout is
        ' redone on every paint.
        Me.ResizeBasedOnParentsScale()
        Me.OrganiseControls()
        Me.DrawLabel(pe.Graphics)
        MyBase.OnPaint(pe)
    End Sub

    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        MyBase.OnResize(e)
        ' Forces a repaint, which redoes the layout and the caption.
        Invalidate()
    End Sub

    ''' <summary>
    ''' Raised once per changed box; it carries no flag value, so a handler reads GetValue for the
    ''' new mask.
    ''' </summary>
    Public Event ValueChange(ByRef sender As Object, ByRef e As EventArgs)

    Private Sub FC_ValueChange(ByVal sender As Object, _
                     ByVal e As System.EventArgs)
        ' SetValue sets _settingValue while it ticks boxes from code, so ValueChange is raised only for user
        ' changes.
        If _settingValue Then Exit Sub
        RaiseEvent ValueChange(Me, e)
    End Sub

    ''' <summary>
    ''' Detaches the handler that Add attached, but only from children whose exact type is
    ''' VSCheckBox, because the Is comparison does not match subclasses.
    ''' </summary>
    Protected Sub f_Remove_Handlers()
        If Not Me.IsDisposed Then
            If Not Me.Controls Is Nothing Then
                For Each lCtrl As Control In Me.Controls
                    If lCtrl.GetType Is GetType(VSCheckBox) Then
                        RemoveHandler CType(lCtrl, VSCheckBox).CheckedChanged, AddressOf FC_ValueChange
                    End If
                Next
            End If
        End If
    End Sub
#End Region

End Class

''' <summary>
''' Cancellable event arguments that also carry a value, exposed read-only through Value.
''' </summary>
Public Class VSCancelEventArgs
    Inherits System.ComponentModel.CancelEventArgs

#Region "Members"

    Private moNewValue As Object

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Leaves Cancel at its default and Value at Nothing.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal Cancel As Boolean, ByVal Value As Object)
        MyBase.New(Cancel)
        Me.moNewValue = Value
    End Sub

#End Region

#Region "Properties"

    Public ReadOnly Property Value() As Object
        Get
            Return Me.moNewValue
        End Get
    End Property

#End Region

End Class
