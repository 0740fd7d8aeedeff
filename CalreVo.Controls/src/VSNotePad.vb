Imports System.ComponentModel

''' <summary>
''' A rich text memo box: a caption on the left, then a tool strip of format and edit buttons over
''' a VSRichTextBox. Buttons added with AddButton raise ButtonClick with the button as sender.
''' </summary>
Public Class VSNotePad
    Inherits UserControl

    ''' <summary>
    ''' Each member's name becomes the Name of its tool strip item in AddItem, and OnFormatClick
    ''' parses that Name back into a member. The name and the enum therefore stay matched without
    ''' any table. FormatStyle is the only member whose item gets no click handler.
    ''' </summary>
    Public Enum eVSNotePadControl
        FormatStyle
        FormatBold
        FormatItalic
        FormatUnderline
        FormatHighLight
        FormatColor
        FormatList
        EditCopy
        EditCut
        EditPast
        EditDelete
        AttachFiles
    End Enum

    ''' <summary>
    ''' The built-in format and edit buttons never raise this event; OnFormatClick acts on the box
    ''' directly for them.
    ''' </summary>
    Public Event ButtonClick As EventHandler

    Private WithEvents _toolStrip As New ToolStrip
    Private WithEvents _box As New VSRichTextBox
    ''' <summary>
    ''' The constructor fills this with one item for every enum member, so lookups in SetToolTip and
    ''' SetFontText always find their key. Buttons from AddButton are not stored here.
    ''' </summary>
    Private ReadOnly _items As New Dictionary(Of eVSNotePadControl, ToolStripItem)
    Private _styleButton As ToolStripDropDownButton
    Private _styleNormal As ToolStripMenuItem
    Private _styleTitle As ToolStripMenuItem
    ''' <summary>
    ''' The caption is painted in OnPaint, in the strip from x = 0 to _boxLeft.
    ''' </summary>
    Private _labelText As String = ""
    Private _labelFont As Font = Control.DefaultFont
    Private _boxLeft As Integer = 0
    ''' <summary>
    ''' The value 0 means the box runs from its left edge to the right edge of the display
    ''' rectangle; OnLayout and the BoxWidth getter both apply this rule.
    ''' </summary>
    Private _boxWidth As Integer = 0
    ''' <summary>
    ''' Both background colours are kept, and _readOnly decides which one is on the box.
    ''' BoxBackColor, BoxRoBackColor and ReadOnly each apply the matching colour.
    ''' </summary>
    Private _boxBackColor As Color = SystemColors.Window
    Private _boxRoBackColor As Color = Color.White
    Private _readOnly As Boolean = False
    Private _dataBinding As Binding

    ''' <summary>
    ''' Built-in items are added to the tool strip in a fixed order, with two separators that are
    ''' not in _items. The second separator closes the built-in set, so buttons from AddButton are
    ''' appended after it.
    ''' </summary>
    Public Sub New()
        _toolStrip.GripStyle = ToolStripGripStyle.Hidden
        _styleButton = New ToolStripDropDownButton("Style")
        _styleNormal = New ToolStripMenuItem("Normal", Nothing, AddressOf OnStyleClick)
        _styleTitle = New ToolStripMenuItem("Titre", Nothing, AddressOf OnStyleClick)
        _styleButton.DropDownItems.AddRange(New ToolStripItem() {_styleNormal, _styleTitle})
        ' AddItem attaches no Click handler to this drop-down button. Its two menu items use
        ' OnStyleClick instead.
        AddItem(eVSNotePadControl.FormatStyle, _styleButton)
        AddItem(eVSNotePadControl.FormatBold, New ToolStripButton("G"))
        AddItem(eVSNotePadControl.FormatItalic, New ToolStripButton("I"))
        AddItem(eVSNotePadControl.FormatUnderline, New ToolStripButton("S"))
        AddItem(eVSNotePadControl.FormatHighLight, New ToolStripButton("ab"))
        AddItem(eVSNotePadControl.FormatColor, New ToolStripButton("A"))
        AddItem(eVSNotePadControl.FormatList, New ToolStripButton("•"))
        _toolStrip.Items.Add(New ToolStripSeparator)
        AddItem(eVSNotePadControl.EditCopy, New ToolStripButton("Copy"))
        AddItem(eVSNotePadControl.EditCut, New ToolStripButton("Cut"))
        AddItem(eVSNotePadControl.EditPast, New ToolStripButton("Paste"))
        AddItem(eVSNotePadControl.EditDelete, New ToolStripButton("Del"))
        AddItem(eVSNotePadControl.AttachFiles, New ToolStripButton("@"))
        _toolStrip.Items.Add(New ToolStripSeparator)
        Me.Controls.Add(_box)
        Me.Controls.Add(_toolStrip)
        ' ResizeRedraw repaints the whole control on resize, which redraws the caption.
        Me.SetStyle(ControlStyles.ResizeRedraw, True)
    End Sub

    Private Sub AddItem(ByVal p_Control As eVSNotePadControl, ByVal p_Item As ToolStripItem)
        ' OnFormatClick relies on this Name to find which button was clicked.
        p_Item.Name = p_Control.ToString()
        p_Item.DisplayStyle = ToolStripItemDisplayStyle.Text
        ' Clicking the drop-down only opens its menu, so it needs no format handler.
        If Not TypeOf p_Item Is ToolStripDropDownButton Then AddHandler p_Item.Click, AddressOf OnFormatClick
        ' Dictionary.Add throws on a duplicate key, so each enum member can be added only once.
        _items.Add(p_Control, p_Item)
        _toolStrip.Items.Add(p_Item)
    End Sub

#Region "Properties"

    <DefaultValue(True)> Public Property Autoscaling As Boolean = True

    Public Property LabelText As String
        Get
            Return _labelText
        End Get
        Set(ByVal value As String)
            _labelText = value
            ' The caption is drawn in OnPaint, so a repaint is enough to show the new value.
            Invalidate()
        End Set
    End Property

    Public Property LabelFont As Font
        Get
            Return _labelFont
        End Get
        Set(ByVal value As Font)
            _labelFont = value
            Invalidate()
        End Set
    End Property

    ''' <summary>Left of the box; the caption takes the width before it.</summary>
    Public Property BoxLeft As Integer
        Get
            Return _boxLeft
        End Get
        Set(ByVal value As Integer)
            _boxLeft = value
            ' PerformLayout moves the tool strip and the box. Invalidate redraws the caption,
            ' whose width is this value.
            PerformLayout()
            Invalidate()
        End Set
    End Property

    ''' <summary>Width of the box; 0 runs it to the right edge.</summary>
    Public Property BoxWidth As Integer
        Get
            ' Only the stored value is returned when it is set. For 0 the getter computes a width,
            ' e.g. Width 300 and BoxLeft 100 give 200. OnLayout instead measures from
            ' DisplayRectangle, so padding can make the two differ.
            Return If(_boxWidth > 0, _boxWidth, Math.Max(0, Width - _boxLeft))
        End Get
        Set(ByVal value As Integer)
            _boxWidth = value
            PerformLayout()
        End Set
    End Property

    Public Property BoxForeColor As Color
        Get
            Return _box.ForeColor
        End Get
        Set(ByVal value As Color)
            _box.ForeColor = value
        End Set
    End Property

    Public Property BoxBackColor As Color
        Get
            Return _boxBackColor
        End Get
        Set(ByVal value As Color)
            _boxBackColor = value
            ' The colour is always stored but only shown while the box is editable. ReadOnly swaps
            ' it in when editing is turned back on.
            If Not _readOnly Then _box.BackColor = value
        End Set
    End Property

    Public Property BoxRoBackColor As Color
        Get
            Return _boxRoBackColor
        End Get
        Set(ByVal value As Color)
            _boxRoBackColor = value
            If _readOnly Then _box.BackColor = value
        End Set
    End Property

    <DefaultValue(False)> Public Property [ReadOnly] As Boolean
        Get
            Return _readOnly
        End Get
        Set(ByVal value As Boolean)
            _readOnly = value
            _box.ReadOnly = value
            ' Disabling the whole strip also disables buttons added with AddButton.
            _toolStrip.Enabled = Not value
            _box.BackColor = If(value, _boxRoBackColor, _boxBackColor)
        End Set
    End Property

    ''' <summary>
    ''' BindData binds this property by the name "BoxRtf", so renaming it breaks the binding.
    ''' </summary>
    <Browsable(False)> Public Property BoxRtf As String
        Get
            Return _box.Rtf
        End Get
        Set(ByVal value As String)
            ' Memos stored before rich text are plain text: they are shown as such.
            Try
                _box.Rtf = If(value, "")
            Catch ex As ArgumentException
                _box.Text = value
            End Try
        End Set
    End Property

    <Browsable(False)> Public Property BoxText As String
        Get
            Return _box.Text
        End Get
        Set(ByVal value As String)
            _box.Text = value
        End Set
    End Property

#End Region

#Region "Methods"

    Public Sub BindData(ByVal DataSource As Object, ByVal DataMember As String)
        ' DataSourceUpdateMode.Never sends values only from the source to the control, so edits
        ' are never written back by the binding. Because a property can hold one binding only, a
        ' second call fails while the first binding is still in DataBindings.
        _dataBinding = New Binding("BoxRtf", DataSource, DataMember, True, DataSourceUpdateMode.Never)
        AddHandler _dataBinding.Format, AddressOf ConvertNullToEmpty
        Me.DataBindings.Add(_dataBinding)
    End Sub

    Private Sub ConvertNullToEmpty(ByVal sender As Object, ByVal e As ConvertEventArgs)
        ' DBNull from a data row becomes "" before it reaches BoxRtf. Other values pass through
        ' unchanged.
        If IsDBNull(e.Value) Then e.Value = ""
    End Sub

    Public Sub AddButton(ByVal p_Name As String, ByVal p_Image As Image, ByVal p_ToolTip As String)
        ' The name argument is p_Name and the click goes to OnCustomClick. The button is not in
        ' _items, so SetToolTip cannot reach it.
        Dim button As New ToolStripButton(p_Name, p_Image, AddressOf OnCustomClick, p_Name)
        button.DisplayStyle = If(p_Image Is Nothing, ToolStripItemDisplayStyle.Text, ToolStripItemDisplayStyle.Image)
        button.ToolTipText = p_ToolTip
        _toolStrip.Items.Add(button)
    End Sub

    Public Sub SetToolTip(ByVal p_Control As eVSNotePadControl, ByVal p_Text As String)
        ' This works only for built-in items; every enum member is present after construction.
        _items(p_Control).ToolTipText = p_Text
    End Sub

    Public Sub SetFontText(ByVal p_Bold As String, ByVal p_Italic As String, ByVal p_Underline As String)
        _items(eVSNotePadControl.FormatBold).Text = p_Bold
        _items(eVSNotePadControl.FormatItalic).Text = p_Italic
        _items(eVSNotePadControl.FormatUnderline).Text = p_Underline
    End Sub

    Public Sub SetStyleText(ByVal p_Style As String, ByVal p_Normal As String, ByVal p_Title As String)
        _styleButton.Text = p_Style
        _styleNormal.Text = p_Normal
        _styleTitle.Text = p_Title
    End Sub

    Public Sub InsertText(ByVal p_Text As String)
        _box.InsertText(p_Text)
    End Sub

    Public Overloads Sub AppendText(ByVal p_Text As String, ByVal p_NewLine As Boolean)
        _box.AppendText(p_Text, p_NewLine)
    End Sub

#End Region

#Region "Events and layout"

    Private Sub OnCustomClick(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent ButtonClick(sender, e)
    End Sub

    Private Sub ToggleStyle(ByVal p_Style As FontStyle)
        ' SelectionFont is Nothing when the selection mixes fonts. The box's own font is then
        ' applied to the whole selection, which drops any other sizes or families in it.
        Dim current As Font = If(_box.SelectionFont, _box.Font)
        ' Xor flips only the requested flag. For example, Bold or Italic Xor Bold gives Italic.
        _box.SelectionFont = New Font(current, current.Style Xor p_Style)
    End Sub

    Private Function PickColor(ByVal p_Color As Color) As Color
        Using dialog As New ColorDialog With {.Color = p_Color}
            ' On Cancel the original colour is returned, so the caller's assignment changes
            ' nothing.
            If dialog.ShowDialog(Me) = DialogResult.OK Then Return dialog.Color
        End Using
        Return p_Color
    End Function

    Private Sub OnFormatClick(ByVal sender As Object, ByVal e As EventArgs)
        ' Only items added through AddItem carry this handler, and their Names are enum names, so
        ' Parse always succeeds here.
        Select Case CType([Enum].Parse(GetType(eVSNotePadControl), CType(sender, ToolStripItem).Name), eVSNotePadControl)
            Case eVSNotePadControl.FormatBold : ToggleStyle(FontStyle.Bold)
            Case eVSNotePadControl.FormatItalic : ToggleStyle(FontStyle.Italic)
            Case eVSNotePadControl.FormatUnderline : ToggleStyle(FontStyle.Underline)
            Case eVSNotePadControl.FormatHighLight : _box.SelectionBackColor = PickColor(_box.SelectionBackColor)
            Case eVSNotePadControl.FormatColor : _box.SelectionColor = PickColor(_box.SelectionColor)
            Case eVSNotePadControl.FormatList : _box.SelectionBullet = Not _box.SelectionBullet
            Case eVSNotePadControl.EditCopy : _box.Copy()
            Case eVSNotePadControl.EditCut : _box.Cut()
            Case eVSNotePadControl.EditPast : _box.Paste()
            ' Assigning an empty string removes the selection without touching the clipboard,
            ' unlike Cut.
            Case eVSNotePadControl.EditDelete : _box.SelectedText = ""
            Case eVSNotePadControl.AttachFiles
                ' Inserts a link to each chosen file at the caret.
                Using dialog As New OpenFileDialog With {.Multiselect = True}
                    If dialog.ShowDialog(Me) = DialogResult.OK Then
                        For Each path As String In dialog.FileNames
                            _box.InsertText(New Uri(path).AbsoluteUri & " ")
                        Next
                    End If
                End Using
        End Select
    End Sub

    Private Sub OnStyleClick(ByVal sender As Object, ByVal e As EventArgs)
        If sender Is _styleTitle Then
            ' The title size comes from the box's base font, not the selection's: a 10-point box
            ' font gives 15-point bold.
            _box.SelectionFont = New Font(_box.Font.FontFamily, _box.Font.Size * 1.5F, FontStyle.Bold)
        Else
            _box.SelectionFont = _box.Font
        End If
    End Sub

    Protected Overrides Sub OnEnter(ByVal e As EventArgs)
        MyBase.OnEnter(e)
        ' Focus is passed on so that entering the control lands the caret in the text.
        _box.Focus()
    End Sub

    Protected Overrides Sub OnLayout(ByVal e As LayoutEventArgs)
        MyBase.OnLayout(e)
        Dim inner As Rectangle = Me.DisplayRectangle
        ' The box never starts left of the display rectangle, even when BoxLeft is smaller.
        Dim left As Integer = Math.Max(inner.Left, _boxLeft)
        Dim width As Integer = If(_boxWidth > 0, _boxWidth, inner.Right - left)
        ' ToolStrip docks at the top by default. A docked control would ignore the SetBounds
        ' below, so docking is turned off on every layout.
        _toolStrip.Dock = DockStyle.None
        _toolStrip.SetBounds(left, inner.Top, width, _toolStrip.PreferredSize.Height)
        ' The box fills the rest below the strip, with its height floored at 0. For example,
        ' display 300×200, BoxLeft 100, BoxWidth 0 and strip height 25 give a strip at
        ' (100,0,200,25) and a box at (100,25,200,175).
        _box.SetBounds(left, _toolStrip.Bottom, width, Math.Max(0, inner.Bottom - _toolStrip.Bottom))
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        ' The caption is drawn only when it has room and text. Its rectangle is BoxLeft wide and
        ' one font height plus 4 tall, and EndEllipsis cuts text that is too long.
        If _boxLeft > 0 AndAlso _labelText.Length > 0 Then
            TextRenderer.DrawText(e.Graphics, _labelText, _labelFont, New Rectangle(0, Padding.Top, _boxLeft, _labelFont.Height + 4), ForeColor, TextFormatFlags.Left Or TextFormatFlags.EndEllipsis)
        End If
    End Sub

#End Region

End Class
