' Draws a caption and a combo box on one line, with up to two optional image buttons on either
' side of the box. The inner ImageComboBox is the only real child control; the caption, its
' underline and the buttons are painted by hand. OnPaint rebuilds the whole layout on every paint:
' it takes the parent form's scale, loads button images if needed, places the combo, draws the
' caption, computes the button rectangles and then draws the buttons. The mouse handlers hit-test
' against those rectangles and raise LeftButtonClick or RightButtonClick on release. Items can
' carry keys held in a hashtable, so callers can select by key.
Imports System.ComponentModel

Public Class VSComboBox

    ''' <summary>
    ''' Draws the pushed highlight and the greyed image for the two buttons in Build_Boutons.
    ''' </summary>
    Private ColorManager As VSColorManager
    ''' <summary>
    ''' Unscaled left edge of the combo. The value -1 means no fixed position: the combo is pushed
    ''' against the right edge, leaving room for the right button. Any other value is multiplied by
    ''' FormsXScale at paint time.
    ''' </summary>
    Private Item_LeftPos As Integer = -1
    ''' <summary>
    ''' Unscaled combo width. It is multiplied by FormsXScale in Build_Combo and Build_BoutonsRect.
    ''' </summary>
    Private Item_Width As Integer = 100
    Private Label_Text As String = ""
    Private Label_Align As StringAlignment
    Private LabelStringFormat As StringFormat
    Private Label_UnderLine As Boolean = True
    ''' <summary>
    ''' Taken from Me.Font once in InitControle, so later changes to Font do not reach the caption;
    ''' only LabelFont changes it.
    ''' </summary>
    Private Label_Font As Font
    ''' <summary>
    ''' Colour of the caption underline. It starts as SystemColors.Window.
    ''' </summary>
    Private _LineColor As Color

    Protected _ImageList As ImageList

    ''' <summary>
    ''' When False, the next OnPaint reruns Build_Image. Every button property setter and
    ''' ImageListRecreateHandle clear it.
    ''' </summary>
    Private _ButtonImages_Built As Boolean = False
    Private _ButtonLeft_image As Image
    Private _ButtonRight_image As Image
    Private _ButtonLeft_Visible As Boolean = False
    Private _ButtonRight_Visible As Boolean = False
    Private _ButtonLeft_Enabled As Boolean = True
    Private _ButtonRight_Enabled As Boolean = True
    ''' <summary>
    ''' Client-coordinate rectangles recomputed on every paint. Mouse hit-tests and pop-up positions
    ''' read them, and a hidden button gets an empty rectangle, so it can never be hit.
    ''' </summary>
    Private ButtonLeft_Rect As Rectangle
    Private ButtonRight_Rect As Rectangle
    ''' <summary>
    ''' Set on mouse down over an enabled button. Cleared on mouse up, which then raises the
    ''' matching click event.
    ''' </summary>
    Private _ButtonLeft_Pushed As Boolean = False
    Private _ButtonRight_Pushed As Boolean = False
    ''' <summary>
    ''' The normal and read-only colour pairs. Only the pair chosen by _ReadOnly is applied to the
    ''' inner combo.
    ''' </summary>
    Private _BoxBackColor As Color
    Private _BoxForeColor As Color
    Private _BoxRoBackColor As Color
    Private _BoxRoForeColor As Color
    Private _ReadOnly As Boolean = False
    Private _DropDownAutoSize As Boolean = False
    ''' <summary>
    ''' Read only by BindText_Parse to cut bound text. It is never passed to the inner combo.
    ''' </summary>
    Private _vsMaxLength As Integer = 32767

    ''' <summary>
    ''' Holds the binding made by the latest BindData or BindData_Text call; each call overwrites
    ''' it.
    ''' </summary>
    Private bind As System.Windows.Forms.Binding
    ''' <summary>
    ''' Maps each item object to its key. AddKey fills it, ClearKeys empties it, and SelectedKey and
    ''' SelectKey read it.
    ''' </summary>
    Protected _ColKey As Hashtable = New Hashtable

    ''' <summary>
    ''' Horizontal and vertical factors for the unscaled positions and sizes. ScaleCollection resets
    ''' them from the parent form before each layout.
    ''' </summary>
    Private FormsXScale As Single = 1
    Private FormsYScale As Single = 1

    ''' <summary>
    ''' InitializeComponent must run first, because InitControle writes colours onto ImageComboBox,
    ''' which must already exist.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        InitControle()
    End Sub

    'Redimensionnement des propriétés sur formulaire redimensionnable
#Region "Conditionnement à la redéfinition des grandeurs"
    ''' <summary>
    ''' Derives the factors from the form's current auto-scale dimensions. In Font mode, dimensions
    ''' of 7x15 give 7/6 ≈ 1.167 and 15/13 ≈ 1.154. In Dpi mode, 120x120 gives 1.25 on both axes.
    ''' Any other mode yields 1.
    ''' </summary>
    Private Sub ScaleCollection()
        ' With no parent form, for example before the control is placed on a form, the layout
        ' falls back to unscaled values.
        If ParentForm Is Nothing Then
            FormsXScale = 1 : FormsYScale = 1 : Exit Sub
        End If

        Dim ScaleDim As SizeF = ParentForm.CurrentAutoScaleDimensions
        ' An empty size would give zero factors and collapse the layout, so it is treated as a
        ' scale of 1.
        If ScaleDim.IsEmpty Then
            FormsXScale = 1 : FormsYScale = 1 : Exit Sub
        End If

        If ParentForm.AutoScaleMode = AutoScaleMode.Font Then
            FormsXScale = ParentForm.CurrentAutoScaleDimensions.Width / 6
            FormsYScale = ParentForm.CurrentAutoScaleDimensions.Height / 13
        ElseIf ParentForm.AutoScaleMode = AutoScaleMode.Dpi Then
            FormsXScale = ParentForm.CurrentAutoScaleDimensions.Width / 96
            FormsYScale = ParentForm.CurrentAutoScaleDimensions.Height / 96
        Else
            FormsXScale = 1 : FormsYScale = 1
        End If

    End Sub
#End Region
    Private Sub InitControle()
        ' User painting with double buffering lets OnPaint draw the caption and buttons without
        ' flicker.
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.DoubleBuffer Or ControlStyles.UserPaint, True)

        ' Vertically centred, single-line text with an ellipsis when cut. Alignment is overwritten
        ' from Label_Align on every paint.
        LabelStringFormat = New StringFormat
        Label_Align = StringAlignment.Near
        Label_Font = Me.Font
        With LabelStringFormat
            .Alignment = StringAlignment.Near
            .LineAlignment = StringAlignment.Center
            .Trimming = StringTrimming.EllipsisCharacter
            .FormatFlags = StringFormatFlags.NoWrap
        End With
        ' Empty rectangles until the first paint, so the mouse handlers and pop-up positions find
        ' no button before then.
        ButtonLeft_Rect = New System.Drawing.Rectangle(0, 0, 0, 0)
        ButtonRight_Rect = New System.Drawing.Rectangle(0, 0, 0, 0)
        _BoxBackColor = System.Drawing.SystemColors.Window
        _BoxForeColor = System.Drawing.SystemColors.WindowText
        _BoxRoBackColor = System.Drawing.Color.FromArgb(248, 248, 248)
        _BoxRoForeColor = System.Drawing.Color.Black
        ' The normal colours are applied at start, since _ReadOnly begins as False.
        ImageComboBox.BackColor = _BoxBackColor
        ImageComboBox.ForeColor = _BoxForeColor
        _DropDownAutoSize = False
        ColorManager = New VSColorManager()
        _LineColor = System.Drawing.SystemColors.Window
    End Sub

    ''' <summary>
    ''' For each visible button with no image, loads a default image from the assembly's resource
    ''' set. A hidden button loses its image, so an image given through LbtnImage or RbtnImage while
    ''' the button is hidden is dropped on the next paint. Showing the button again brings back the
    ''' resource default.
    ''' </summary>
    Private Sub Build_Image()
        Dim ico As Icon = Nothing
        Dim rm As System.Resources.ResourceManager = Nothing
        If _ButtonLeft_Visible Then
            If _ButtonLeft_image Is Nothing Then
                rm = New System.Resources.ResourceManager("RESOURCE_SET_NAME", Me.GetType().Assembly)
                ' The left default is stored as an icon and turned into a bitmap. If no icon comes
                ' back, the image stays Nothing and Build_Boutons draws a plain outline instead.
                ico = CType(rm.GetObject("LEFT_BUTTON_ICON"), Icon)
                If ico Is Nothing Then
                    _ButtonLeft_image = Nothing
                Else
                    _ButtonLeft_image = ico.ToBitmap()
                End If
            End If
        Else
            _ButtonLeft_image = Nothing
        End If
        If _ButtonRight_Visible Then
            If _ButtonRight_image Is Nothing Then
                ' Reuses the manager created for the left button, if one was made.
                If rm Is Nothing Then
                    rm = New System.Resources.ResourceManager("RESOURCE_SET_NAME", Me.GetType().Assembly)
                End If
                ' The right default is read directly as an Image, unlike the left one.
                _ButtonRight_image = CType(rm.GetObject("RIGHT_BUTTON_IMAGE"), Image)
            End If
        Else
            _ButtonRight_image = Nothing
        End If
        ' Marks the images as done so later paints skip this method until a setter clears the
        ' flag.
        _ButtonImages_Built = True
    End Sub

    ''' <summary>
    ''' Positions and sizes the inner combo. With BoxLeft 80, BoxWidth 100, scale 1.25, control
    ''' width 200 and a 20-pixel right button, the combo gets Left 100 and Width min(125,
    ''' 200-100-23) = 77. With BoxLeft -1, width 200, scale 1 and no button, it gets Left 100 and
    ''' Width 100.
    ''' </summary>
    Private Sub Build_Combo()
        Dim iLeft As Integer = CInt(Item_LeftPos * FormsXScale)
        Dim iWidth As Integer = CInt(Item_Width * FormsXScale)
        Dim iButton As Integer
        If _ButtonRight_Visible Then
            ' ButtonRight_Rect still holds the previous paint's value, because OnPaint runs
            ' Build_BoutonsRect after this method. On the first paint with the button shown, the
            ' reserve is only 3.
            iButton = ButtonRight_Rect.Width + 3
        Else
            iButton = 0
        End If
        With ImageComboBox
            .Font = Me.Font
            .Top = 0
            If Item_LeftPos > -1 Then
                .Left = iLeft
                .Width = Math.Min(iWidth, Me.Width - iLeft - iButton)
            Else
                .Left = Me.Width - iWidth - iButton
                .Width = iWidth
            End If
        End With
    End Sub

    ''' <summary>
    ''' Draws the caption in the strip from x=0 to the combo's left edge. When the left button is
    ''' shown, that button's width plus a 3-pixel gap is taken off. A disabled control, which
    ''' includes a read-only one, draws the caption in GrayText.
    ''' </summary>
    Private Sub Build_Libelle(ByVal g As Graphics)
        Dim rect As Rectangle = New Rectangle
        Dim brush As SolidBrush
        If Me.Enabled Then
            brush = New SolidBrush(Me.ForeColor)
        Else
            brush = New SolidBrush(SystemColors.GrayText)
        End If
        rect.X = 0
        rect.Y = 0
        If _ButtonLeft_Visible Then
            ' ButtonLeft_Rect comes from the previous paint, since Build_BoutonsRect runs after
            ' this. For example, a combo Left of 100 and an 18-pixel button give a caption width
            ' of 79.
            rect.Width = ImageComboBox.Left - ButtonLeft_Rect.Width - 3
        Else
            rect.Width = ImageComboBox.Left
        End If
        rect.Height = Me.Height
        LabelStringFormat.Alignment = Label_Align
        g.DrawString(Label_Text, Label_Font, brush, rect, LabelStringFormat)
        brush.Dispose()
        ' The underline spans the same width as the caption strip, on the bottom pixel row.
        If Label_UnderLine Then
            Dim p1 As New Point(0, Me.Height - 1)
            Dim p2 As New Point(rect.Width, Me.Height - 1)
            Using p As New Pen(_LineColor)
                g.DrawLine(p, p1, p2)
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Sizes each visible button from its image, or as a square of Height-2 when it has none, then
    ''' scales it. For Height 22, no image and scale 1, the button is 20x20 with Y = (22-20)\2-1 =
    ''' 0.
    ''' </summary>
    Private Sub Build_BoutonsRect()
        Dim sz As System.Drawing.Size
        Dim iWidth As Integer
        If _ButtonLeft_Visible Then
            If _ButtonLeft_image Is Nothing Then
                sz = New System.Drawing.Size(Me.Height - 2, Me.Height - 2)
            Else
                sz = _ButtonLeft_image.Size
            End If
            sz.Width = CInt(sz.Width * FormsXScale)
            sz.Height = CInt(sz.Height * FormsYScale)
            ' The left button sits 3 pixels to the left of the combo, so Build_Combo must already
            ' have placed the combo.
            ButtonLeft_Rect.X = ImageComboBox.Left - sz.Width - 3
            ButtonLeft_Rect.Y = (Me.Height - sz.Height) \ 2 - 1
            ButtonLeft_Rect.Width = sz.Width
            ButtonLeft_Rect.Height = sz.Height
        Else
            ButtonLeft_Rect = New System.Drawing.Rectangle(0, 0, 0, 0)
        End If
        If _ButtonRight_Visible Then
            If _ButtonRight_image Is Nothing Then
                sz = New System.Drawing.Size(Me.Height - 2, Me.Height - 2)
            Else
                sz = _ButtonRight_image.Size
            End If
            sz.Width = CInt(sz.Width * FormsXScale)
            sz.Height = CInt(sz.Height * FormsYScale)
            ' With a fixed BoxLeft, the right button goes 3 pixels past the scaled combo width,
            ' not past the clamped width set in Build_Combo. Otherwise it is flush with the right
            ' edge.
            If Item_LeftPos > -1 Then
                iWidth = CInt(Item_Width * FormsXScale)
                ButtonRight_Rect.X = CInt(Item_LeftPos * FormsXScale) + iWidth + 3
            Else
                ButtonRight_Rect.X = Me.Width - sz.Width
            End If
            ButtonRight_Rect.Y = (Me.Height - sz.Height) \ 2 - 1
            ButtonRight_Rect.Width = sz.Width
            ButtonRight_Rect.Height = sz.Height
        Else
            ButtonRight_Rect = New System.Drawing.Rectangle(0, 0, 0, 0)
        End If
    End Sub

    ''' <summary>
    ''' A button with no image is only outlined, with no pushed or disabled look. With an image, the
    ''' pushed highlight is drawn first, then the image on top of it. The image is greyed when
    ''' either the button's own flag or the control's Enabled is off.
    ''' </summary>
    Private Sub Build_Boutons(ByVal g As Graphics)
        Dim p As Pen = Nothing
        If _ButtonLeft_Visible Then
            If _ButtonLeft_image Is Nothing Then
                p = New Pen(Color.Black, 1)
                g.DrawRectangle(p, ButtonLeft_Rect)
                p.Dispose()
            Else
                If _ButtonLeft_Pushed Then
                    ColorManager.DrawButtonHighlight(g, ButtonLeft_Rect, False, VSColorManager.HighlightMode.Pushed)
                End If
                If _ButtonLeft_Enabled AndAlso Me.Enabled Then
                    g.DrawImage(_ButtonLeft_image, ButtonLeft_Rect)
                Else
                    ColorManager.DrawImageDisabled(g, _ButtonLeft_image, ButtonLeft_Rect, Me.BackColor)
                End If
            End If
        End If
        If _ButtonRight_Visible Then
            If _ButtonRight_image Is Nothing Then
                p = New Pen(Color.Black, 1)
                g.DrawRectangle(p, ButtonRight_Rect)
                p.Dispose()
            Else
                If _ButtonRight_Pushed Then
                    ColorManager.DrawButtonHighlight(g, ButtonRight_Rect, False, VSColorManager.HighlightMode.Pushed)
                End If
                If _ButtonRight_Enabled AndAlso Me.Enabled Then
                    g.DrawImage(_ButtonRight_image, ButtonRight_Rect)
                Else
                    ColorManager.DrawImageDisabled(g, _ButtonRight_image, ButtonRight_Rect, Me.BackColor)
                End If
            End If
        End If
    End Sub

    ' Propriétés destinées aux controles combo
#Region "Propriétés destinées aux controles combo"
    ''' <summary>
    ''' Read by ImageComboBox_DropDown each time the list opens.
    ''' </summary>
    <Category("Comportement"), DefaultValue(False), Description("Indique si la liste déroulante se redimensionne automatiquement pour s'ajuster à son contenu.")> _
    Public Property DropDownAutoSize() As Boolean
        Get
            Return _DropDownAutoSize
        End Get
        Set(ByVal Value As Boolean)
            _DropDownAutoSize = Value
        End Set
    End Property
#End Region

    <Category("Comportement"), DefaultValue(False), Description("Hauteur de la liste déroulante.")> _
    Public Property DropDownHeight() As Integer
        Get
            Return ImageComboBox.DropDownHeight
        End Get
        Set(ByVal Value As Integer)
            ImageComboBox.DropDownHeight = Value
        End Set
    End Property

    <Category("Comportement"), DefaultValue(False), Description("Largeur de la liste déroulante.")> _
    Public Property DropDownWidth() As Integer
        Get
            Return ImageComboBox.DropDownWidth
        End Get
        Set(ByVal Value As Integer)
            ImageComboBox.DropDownWidth = Value
        End Set
    End Property

    <Category("Comportement"), DefaultValue(False), Description("Style de la liste déroulante.")> _
    Public Property DropDownStyle() As ComboBoxStyle
        Get
            Return ImageComboBox.DropDownStyle
        End Get
        Set(ByVal Value As ComboBoxStyle)
            ImageComboBox.DropDownStyle = Value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property SelectedDisplayMember() As Object
        Get
            ' DisplayMember.Length is used as a Boolean, so any non-empty name passes the test.
            ' DataSource must be a DataTable whose row order matches the list, and an item must be
            ' selected; otherwise the cast or the row lookup fails.
            If Not DataSource Is Nothing AndAlso DisplayMember.Length Then
                Dim dt As DataTable = DataSource
                Return dt.Rows(ImageComboBox.SelectedIndex)(DisplayMember)
            Else
                Return Nothing
            End If
        End Get
    End Property

    <Bindable(True), Browsable(False)> _
    Public ReadOnly Property SelectedValueMember() As Object
        Get
            ' Follows the same rules as SelectedDisplayMember, reading the ValueMember column of
            ' the row at SelectedIndex.
            If Not DataSource Is Nothing AndAlso ValueMember.Length Then
                Dim dt As DataTable = DataSource
                Return dt.Rows(ImageComboBox.SelectedIndex)(ValueMember)
            Else
                Return Nothing
            End If
        End Get
    End Property

    <Bindable(True), Browsable(False), DefaultValue(GetType(Object), Nothing)> _
    Public Property SelectedValue() As Object
        Get
            Return ImageComboBox.SelectedValue
        End Get
        Set(ByVal Value As Object)
            ImageComboBox.SelectedValue = Value
        End Set
    End Property


    <Browsable(False), DefaultValue(-1)> _
    Public Property SelectedIndex() As Integer
        Get
            Return ImageComboBox.SelectedIndex
        End Get
        Set(ByVal Value As Integer)
            ImageComboBox.SelectedIndex = Value
        End Set
    End Property

    <Browsable(False)> _
    Public ReadOnly Property SelectedItem() As Object
        Get
            Return ImageComboBox.SelectedItem
        End Get
    End Property

    <Browsable(False)> _
    Public ReadOnly Property Items() As ComboBox.ObjectCollection
        Get
            Return ImageComboBox.Items
        End Get
    End Property

    ''' <summary>
    ''' The index recorded by VSComboBox_GotFocus when focus arrives. Callers can compare it with
    ''' SelectedIndex to see whether the user changed the choice. It starts at 0.
    ''' </summary>
    Private _SelectedIndex As Integer = 0

    <Browsable(False)> _
    Public ReadOnly Property OriginalSelectedIndex() As Integer
        Get
            Return _SelectedIndex
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property SelectionStart() As Integer
        Get
            Return ImageComboBox.SelectionStart
        End Get
        Set(ByVal Value As Integer)
            ImageComboBox.SelectionStart = Value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property SelectionLength() As Integer
        Get
            Return ImageComboBox.SelectionLength
        End Get
        Set(ByVal Value As Integer)
            ImageComboBox.SelectionLength = Value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property SelectedText() As String
        Get
            Return ImageComboBox.SelectedText
        End Get
        Set(ByVal Value As String)
            ImageComboBox.SelectedText = Value
        End Set
    End Property

    ' Property destinée la gestion du label
#Region "Property destinées au label"
    <Category("Libellé"), Localizable(True), DefaultValue(""), Description("Texte du libellé devant la boite de saisie de la valeur.")> _
    Public Property LabelText() As String
        Get
            Return Label_Text
        End Get
        Set(ByVal Value As String)
            ' Invalidate makes the next paint redraw the caption and redo the layout.
            Label_Text = Value : Invalidate()
        End Set
    End Property
    <Category("Libellé"), DefaultValue(GetType(StringAlignment), "Near"), Description("Alignement horizontal du libellé.")> _
    Public Property LabelAlignment() As StringAlignment
        Get
            Return Label_Align
        End Get
        Set(ByVal Value As StringAlignment)
            Label_Align = Value : Invalidate()
        End Set
    End Property
    <Category("Libellé"), DefaultValue(""), Description("Fonte du libellé.")> _
    Public Property LabelFont() As Font
        Get
            Return Label_Font
        End Get
        Set(ByVal Value As Font)
            Label_Font = Value : Invalidate()
        End Set
    End Property
#End Region


    <Category("Box"), DefaultValue(""), Description("Obtient ou définit la propriété 'Text' du combo."), Bindable(True)> _
    Public Property BoxText() As String
        Get
            Return ImageComboBox.Text
        End Get
        Set(ByVal Value As String)
            ImageComboBox.Text = Value
        End Set
    End Property

    ''' <summary>
    ''' The colour is always stored but only shown while not read-only. The ReadOnly setter swaps
    ''' between the two pairs.
    ''' </summary>
    <Category("Couleurs"), DefaultValue(GetType(Color), "Window"), Description("Indique la couleur d'arrière-plan de la boite de saisie.")> _
    Public Property BoxBackColor() As Color
        Get
            Return _BoxBackColor
        End Get
        Set(ByVal Value As Color)
            _BoxBackColor = Value
            If Not _ReadOnly Then ImageComboBox.BackColor = Value
        End Set
    End Property

    <Category("Couleurs"), DefaultValue(GetType(Color), "WindowText"), Description("Indique la couleur du texte de la valeur dans la boite de saisie.")> _
    Public Property BoxForeColor() As Color
        Get
            Return _BoxForeColor
        End Get
        Set(ByVal Value As Color)
            _BoxForeColor = Value
            If Not _ReadOnly Then ImageComboBox.ForeColor = Value
        End Set
    End Property

    ''' <summary>
    ''' Shown only while read-only; otherwise it waits for the ReadOnly setter.
    ''' </summary>
    <Category("Couleurs"), DefaultValue(GetType(Color), "LemonChiffon"), Description("Indique la couleur d'arrière-plan de la boite de saisie lorsque le controle est en lecture seule.")> _
    Public Property BoxRoBackColor() As Color
        Get
            Return _BoxRoBackColor
        End Get
        Set(ByVal Value As Color)
            _BoxRoBackColor = Value
            If _ReadOnly Then ImageComboBox.BackColor = Value
        End Set
    End Property

    <Category("Couleurs"), DefaultValue(GetType(Color), "Black"), Description("Indique la couleur du texte de la valeur dans la boite de saisie lorsque le controle est en lecture seule.")> _
    Public Property BoxRoForeColor() As Color
        Get
            Return _BoxRoForeColor
        End Get
        Set(ByVal Value As Color)
            _BoxRoForeColor = Value
            If _ReadOnly Then ImageComboBox.ForeColor = Value
        End Set
    End Property


    ' Property destinées à la gestion de la boite de saisie
#Region "Property destinées à la gestion de la boite de saisie"
    ''' <summary>
    ''' In unscaled units; -1 pushes the combo to the right edge. The new layout takes effect on the
    ''' repaint that Invalidate requests.
    ''' </summary>
    <Category("Box"), DefaultValue(-1), Description("Position gauche de la partie 'boite' du controle.")> _
    Public Property BoxLeft() As Integer
        Get
            Return Item_LeftPos
        End Get
        Set(ByVal Value As Integer)
            Item_LeftPos = Value : Invalidate()
        End Set
    End Property
    <Category("Box"), DefaultValue(100), Localizable(True), Description("Largeur de la partie 'combo' du controle.")> _
    Public Property BoxWidth() As Integer
        Get
            Return Item_Width
        End Get
        Set(ByVal Value As Integer)
            Item_Width = Value : Invalidate()
        End Set
    End Property
    ''' <summary>
    ''' Only the Text binding made by BindData_Text enforces this, through BindText_Parse.
    ''' </summary>
    <Category("Box"), DefaultValue(32767), Description("Longueur maximale du texte saisi.")> _
    Public Property MaxLength() As Integer
        Get
            Return _vsMaxLength
        End Get
        Set(ByVal Value As Integer)
            _vsMaxLength = Value
        End Set
    End Property
    ''' <summary>
    ''' Read-only disables the whole control and removes its Selectable style, then applies the
    ''' read-only colour pair. Clearing it sets Enabled back to True, even if Enabled had been
    ''' turned off separately.
    ''' </summary>
    <Category("Box"), DefaultValue(False), Description("indique si le combobox est en lecture seule.")> _
    Public Property [ReadOnly]() As Boolean
        Get
            Return _ReadOnly
        End Get
        Set(ByVal Value As Boolean)
            _ReadOnly = Value
            Me.Enabled = Not Value
            SetStyle(ControlStyles.Selectable, Not Value)
            If Value Then
                ImageComboBox.BackColor = _BoxRoBackColor
                ImageComboBox.ForeColor = _BoxRoForeColor
            Else
                ImageComboBox.BackColor = _BoxBackColor
                ImageComboBox.ForeColor = _BoxForeColor
            End If
        End Set
    End Property

    ''' <summary>
    ''' No Invalidate here, so the new colour shows at the next repaint.
    ''' </summary>
    <Category("Couleurs"), DefaultValue(GetType(Color), "Window"), Description("Indique la couleur de la ligne sous le libellé.")> _
    Public Property LineColor() As Color
        Get
            Return _LineColor
        End Get
        Set(ByVal Value As Color)
            _LineColor = Value
        End Set
    End Property

    <Category("Libellé"), DefaultValue(True), Description("Indique si le libellé doit être souligné.")> _
    Public Property LabelUnderLine() As Boolean
        Get
            Return Label_UnderLine
        End Get
        Set(ByVal Value As Boolean)
            Label_UnderLine = Value : Invalidate()
        End Set
    End Property

    <Category("Box"), DefaultValue(8), Description("Le nombre maximal d'entrées à afficher dans la liste déroulante.")> _
    Public Property MaxDropDownItems() As Integer
        Get
            Return ImageComboBox.MaxDropDownItems
        End Get
        Set(ByVal Value As Integer)
            ImageComboBox.MaxDropDownItems = Value
        End Set
    End Property

    <Category("Box"), DefaultValue(False), Description("Indique si une image doit être dessinée devant chaque élément.")> _
    Public Property ImageItemVisible() As Boolean
        Get
            Return ImageComboBox.ImageItemVisible
        End Get
        Set(ByVal Value As Boolean)
            ImageComboBox.ImageItemVisible = Value : Invalidate()
        End Set
    End Property

    <Category("Box"), DefaultValue(""), Description("Indique le texte forcé de l'élément dont ValueMember='0'."), Localizable(True)> _
    Public Property Item0Text() As String
        Get
            Return ImageComboBox.Item0Text
        End Get
        Set(ByVal Value As String)
            ImageComboBox.Item0Text = Value
        End Set
    End Property

    <Category("Box"), DefaultValue(""), Description("Indique la couleur du texte de l'élément dont ValueMember='0'.")> _
    Public Property Item0ForeColor() As Color
        Get
            Return ImageComboBox.Item0ForeColor
        End Get
        Set(ByVal Value As Color)
            ImageComboBox.Item0ForeColor = Value
        End Set
    End Property
    ''' <summary>
    ''' The old list's RecreateHandle is unhooked before the swap so it no longer triggers repaints
    ''' here. The new list is hooked so its handle changes force a redraw.
    ''' </summary>
    <Category("Box"), Description("Le contrôle ImageList associé.")> _
    Public Property ImageList() As ImageList
        Get
            Return _ImageList
        End Get
        Set(ByVal Value As ImageList)
            If Not _ImageList Is Nothing Then
                RemoveHandler _ImageList.RecreateHandle, AddressOf ImageListRecreateHandle
            End If

            _ImageList = Value
            ImageComboBox.ImageList = Value

            If Not _ImageList Is Nothing Then
                AddHandler _ImageList.RecreateHandle, AddressOf ImageListRecreateHandle
            End If

            Invalidate()

        End Set
    End Property

#End Region


    ' Propriétés destinées à la gestion des bouttons
#Region "Propriétés destinées à la gestion des bouttons"
    ''' <summary>
    ''' Each button setter clears _ButtonImages_Built so the next paint reruns Build_Image with the
    ''' new state.
    ''' </summary>
    <Category("Boutons"), DefaultValue(GetType(Image), "nothing"), Description("Image du bouton gauche.")> _
    Public Property LbtnImage() As Image
        Get
            Return _ButtonLeft_image
        End Get
        Set(ByVal Value As Image)
            _ButtonLeft_image = Value : _ButtonImages_Built = False : Invalidate()
        End Set
    End Property
    <Category("Boutons"), DefaultValue(GetType(Image), "nothing"), Description("Image du bouton droit.")> _
    Public Property RbtnImage() As Image
        Get
            Return _ButtonRight_image
        End Get
        Set(ByVal Value As Image)
            _ButtonRight_image = Value : _ButtonImages_Built = False : Invalidate()
        End Set
    End Property
    <Category("Boutons"), DefaultValue(False), Description("Indique si le bouton gauche doit etre visible.")> _
    Public Property LbtnButtonVisible() As Boolean
        Get
            Return _ButtonLeft_Visible
        End Get
        Set(ByVal Value As Boolean)
            _ButtonLeft_Visible = Value : _ButtonImages_Built = False : Invalidate()
        End Set
    End Property
    <Category("Boutons"), DefaultValue(False), Description("Indique si le bouton droit doit etre visible.")> _
    Public Property RbtnButtonVisible() As Boolean
        Get
            Return _ButtonRight_Visible
        End Get
        Set(ByVal Value As Boolean)
            _ButtonRight_Visible = Value : _ButtonImages_Built = False : Invalidate()
        End Set
    End Property
    <Category("Boutons"), DefaultValue(True), Description("Indique si le bouton gauche doit etre Enabled.")> _
    Public Property LbtnButtonEnabled() As Boolean
        Get
            Return _ButtonLeft_Enabled
        End Get
        Set(ByVal Value As Boolean)
            _ButtonLeft_Enabled = Value : _ButtonImages_Built = False : Invalidate()
        End Set
    End Property
    <Category("Boutons"), DefaultValue(True), Description("Indique si le bouton droit doit etre Enabled.")> _
    Public Property RbtnButtonEnabled() As Boolean
        Get
            Return _ButtonRight_Enabled
        End Get
        Set(ByVal Value As Boolean)
            _ButtonRight_Enabled = Value : _ButtonImages_Built = False : Invalidate()
        End Set
    End Property
#End Region


    ' Propriétés gérant l'aliment du controle
#Region "Property gérant l'aliment du controle"
    <Category("Données"), DefaultValue(GetType(Object), Nothing), Description("La source de données que le controle utilisera pour charger la liste déroulante."), TypeConverter("System.Windows.Forms.Design.DataSourceConverter, System.Design")> _
    Public Property DataSource() As Object
        Get
            Return ImageComboBox.DataSource
        End Get
        Set(ByVal Value As Object)
            ImageComboBox.DataSource = Value
        End Set
    End Property

    <Category("Données"), DefaultValue(""), Description("La colonne que le controle affichera dans la liste déroulante."), Editor("System.Windows.Forms.Design.DataMemberListEditor, System.Design", GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property DisplayMember() As String
        Get
            Return ImageComboBox.DisplayMember
        End Get
        Set(ByVal Value As String)
            ImageComboBox.DisplayMember = Value
        End Set
    End Property

    <Category("Données"), DefaultValue(""), Description("La colonne que le controle utilisera pour lier la liste déroulante avec le contexte de données du formulaire."), Editor("System.Windows.Forms.Design.DataMemberListEditor, System.Design", GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property ValueMember() As String
        Get
            Return ImageComboBox.ValueMember
        End Get
        Set(ByVal Value As String)
            ImageComboBox.ValueMember = Value
        End Set
    End Property

    ''' <summary>
    ''' Looks up the selected item in the key map. It returns Nothing when the item has no key. With
    ''' no selection, SelectedItem is Nothing and ContainsKey throws, which the Catch also turns
    ''' into Nothing. The setter hands the value to SelectKey.
    ''' </summary>
    <Browsable(False), DefaultValue("")> _
    Public Property SelectedKey() As Object
        Get
            If _ColKey Is Nothing Then Return Nothing
            Try
                If _ColKey.ContainsKey(ImageComboBox.SelectedItem) Then
                    Return _ColKey(ImageComboBox.SelectedItem)
                Else
                    Return Nothing
                End If
            Catch
                Return Nothing
            End Try
        End Get
        Set(ByVal Value As Object)
            SelectKey(Value)
        End Set
    End Property

    ''' <summary>
    ''' Returns the map itself, so changes made by the caller affect SelectedKey and SelectKey.
    ''' </summary>
    Public ReadOnly Property Keys() As Hashtable
        Get
            Return _ColKey
        End Get
    End Property

#End Region


    ' Definition des procédures modifiant l'aliment
#Region "Définition des procédures modifiant l'aliment"
    ''' <summary>
    ''' Binds the control's SelectedValue to DataMember. Bind_Format turns a DBNull bound to an
    ''' Integer into -1.
    ''' </summary>
    Public Sub BindData(ByVal DataSource As Object, ByVal DataMember As String)
        bind = New System.Windows.Forms.Binding("SelectedValue", DataSource, DataMember)
        Me.DataBindings.Add(bind)
        AddHandler bind.Format, AddressOf Bind_Format
    End Sub

    ''' <summary>
    ''' Binds the control's Text. Format turns DBNull into an empty string, and Parse cuts the text
    ''' to MaxLength before it is written back.
    ''' </summary>
    Public Sub BindData_Text(ByVal DataSource As Object, ByVal DataMember As String)
        bind = New System.Windows.Forms.Binding("Text", DataSource, DataMember)
        Me.DataBindings.Add(bind)
        AddHandler bind.Format, AddressOf BindText_Format
        AddHandler bind.Parse, AddressOf BindText_Parse
    End Sub

    ''' <summary>
    ''' Both pop-up positions use the button rectangles from the last paint, so they are empty
    ''' until the control has painted with that button visible.
    ''' </summary>
    ''' <summary>
    ''' The pop-up opens at the button's top-left corner, in screen coordinates, pulled back so
    ''' it stays inside the working area.
    ''' </summary>
    Private Function f_Calculer_PopUp_Location(ByVal FormSize As Size, ByVal BtnBounds As Rectangle) As Point
        Dim screenBounds As Rectangle = Me.RectangleToScreen(BtnBounds)
        Dim workingArea As Rectangle = Screen.FromRectangle(screenBounds).WorkingArea
        Dim location As Point
        ' For example, with a button left at 1800 on screen, a pop-up 300 wide and a working area
        ' ending at 1920, 2100 > 1920, so X becomes 1620. Y follows the same rule against the
        ' bottom edge.
        location.X = If(screenBounds.Left + FormSize.Width > workingArea.Right, workingArea.Right - FormSize.Width, screenBounds.Left)
        location.Y = If(screenBounds.Top + FormSize.Height > workingArea.Bottom, workingArea.Bottom - FormSize.Height, screenBounds.Top)
        Return location
    End Function

    Public Function Get_LeftPopUp_Location(ByVal FormSize As Size) As Point
        Return f_Calculer_PopUp_Location(FormSize, ButtonLeft_Rect)
    End Function

    Public Function Get_RightPopUp_Location(ByVal FormSize As Size) As Point
        Return f_Calculer_PopUp_Location(FormSize, ButtonRight_Rect)
    End Function

    ''' <summary>
    ''' Returns the first index whose item converted with CStr equals Item, or -1. Each item must
    ''' convert with CStr.
    ''' </summary>
    Public Function GetIndexOf(ByVal Item As String) As Integer
        Dim _index As Integer = -1
        For i As Integer = 0 To ImageComboBox.Items.Count - 1
            If CStr(ImageComboBox.Items(i)) = Item Then _index = i : Exit For
        Next
        Return _index
    End Function

    ''' <summary>
    ''' Clears the list and the key map together so no key points at a removed item.
    ''' </summary>
    Public Sub ClearKeys()
        ImageComboBox.Items.Clear()
        If Not _ColKey Is Nothing Then _ColKey.Clear()
    End Sub

    ''' <summary>
    ''' The item is always added to the list, but its pair is stored only when neither the item nor
    ''' the key is already mapped. After AddKey("A", 1) and AddKey("B", 1), "B" is listed without a
    ''' key: SelectedKey gives Nothing for it and SelectKey(1) selects "A". Returns the new item's
    ''' list index.
    ''' </summary>
    Public Overridable Function AddKey(ByVal Item As Object, ByVal Key As Object) As Integer
        If _ColKey Is Nothing Then _ColKey = New Hashtable()
        Dim i As Integer = ImageComboBox.Items.Add(Item)
        If Not _ColKey.ContainsKey(Item) And Not _ColKey.ContainsValue(Key) Then
            _ColKey.Add(Item, Key)
        End If
        Return i
    End Function

    ''' <summary>
    ''' Scans the map for the entry whose key equals Key and selects its item, returning True. An
    ''' unknown key selects the first item and writes that item's key, possibly Nothing, back into
    ''' Key, returning False. An empty list or a missing map changes nothing and returns False.
    ''' </summary>
    Public Function SelectKey(ByRef Key As Object) As Boolean
        If ImageComboBox.Items.Count > 0 Then
            If Not _ColKey Is Nothing Then
                If _ColKey.ContainsValue(Key) Then
                    Dim EnumHT As System.Collections.IDictionaryEnumerator = _ColKey.GetEnumerator()
                    While EnumHT.MoveNext()
                        If EnumHT.Value.Equals(Key) Then
                            ImageComboBox.SelectedItem = EnumHT.Key : Exit While
                        End If
                    End While
                    Return True
                Else
                    SelectFirstItem()
                    Key = SelectedKey
                    Return False
                End If
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Tries a normal selection by value. If the assignment throws, or leaves SelectedValue as
    ''' Nothing because no item matches, it falls back to the first item.
    ''' </summary>
    Public Function SelectValue(ByVal Value As Object) As Boolean
        ' on essaie une séléction normale
        Try
            SelectedValue = Value
        Catch
            SelectFirstItem() ' la séléction à partir de la valeur n'as pas fonctionnée donc on sèléctionne le premier element de la liste
        End Try
        ' on vérifie la valeur de la séléction (peut être non cohérente si l'élément séléctionné n'as plus de partenaire en bdd)
        If SelectedValue Is Nothing Then
            SelectFirstItem()
        End If
    End Function

    ''' <summary>
    ''' A negative or too-large index does not clear the selection; it selects the first item
    ''' instead. With 3 items, both 5 and -1 select item 0.
    ''' </summary>
    Public Function SelectIndex(ByVal Index As Integer) As Boolean
        If Index >= 0 Then
            If Index < ImageComboBox.Items.Count Then
                Try
                    ImageComboBox.SelectedIndex = Index
                Catch
                    SelectFirstItem()
                End Try
            Else
                SelectFirstItem()
            End If
        Else
            SelectFirstItem()
        End If
    End Function

    ''' <summary>
    ''' On an empty list, setting index 0 throws, so the selection is cleared to -1 instead.
    ''' </summary>
    Public Sub SelectFirstItem()
        Try
            ImageComboBox.SelectedIndex = 0
        Catch
            ImageComboBox.SelectedIndex = -1
        End Try
    End Sub

    ''' <summary>
    ''' Scales a design-time width by the parent form's horizontal factor. For example, 200 in Dpi
    ''' mode at 120 gives 250.
    ''' </summary>
    Public Sub SetNewWidth(ByVal p_Width As Integer)
        ScaleCollection()
        Width = CInt(p_Width * FormsXScale)
    End Sub
#End Region


    ' Handle liés aux boutons
    Public Event LeftButtonClick As EventHandler
    ''' <summary>
    ''' Raised from OnMouseUp after a press on the matching enabled button.
    ''' </summary>
    Public Event RightButtonClick As EventHandler

    'Handle liés au combo image
    Public Event SelectedIndexChanged As EventHandler
    ''' <summary>
    ''' The re-declared events are raised by the VSComboBox_ handlers with Me as sender, so
    ''' subscribers see this control and not the inner combo.
    ''' </summary>
    Public Shadows Event Validating As System.ComponentModel.CancelEventHandler 'On re-délcare l'event qui est "unshared"
    Public Shadows Event Validated As EventHandler
    Public Shadows Event GotFocus As EventHandler

    Private Sub VSComboBox_GotFocus(ByVal sender As Object, ByVal e As EventArgs)
        ' The index is recorded before GotFocus is raised, so handlers already see the new
        ' OriginalSelectedIndex.
        _SelectedIndex = ImageComboBox.SelectedIndex
        RaiseEvent GotFocus(Me, e)
    End Sub

    Private Sub VSComboBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        RaiseEvent Validating(Me, e)
    End Sub

    Private Sub VSComboBox_Validated(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent Validated(Me, e)
    End Sub

    ''' <summary>
    ''' After a change of selection, focus moves to the next tab stop on the form, wrapping at the
    ''' end. Failures, such as no parent form or no active control, are ignored.
    ''' SelectedIndexChanged is raised in every case.
    ''' </summary>
    Private Sub VSComboBox_SelectedValueChanged(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Me.ParentForm.SelectNextControl(Me, True, True, True, True)
            Me.ParentForm.ActiveControl.Focus()
        Catch
        End Try
        RaiseEvent SelectedIndexChanged(Me, e)
    End Sub

    Private Sub ImageComboBox_DropDown(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim objEnumerator As System.Collections.IEnumerator
        ' With auto-size off, the list is only made at least as wide as the combo and never
        ' narrower.
        If DropDownAutoSize = False Then
            ImageComboBox.DropDownWidth = Math.Max(ImageComboBox.DropDownWidth, ImageComboBox.Width)
            Exit Sub
        End If

        Dim g As Graphics = ImageComboBox.CreateGraphics()

        objEnumerator = ImageComboBox.Items.GetEnumerator()
        Dim tempWidth As Single = 0.0F
        Dim hSize As SizeF
        Dim widest As Single = 0.0F

        Try
            While objEnumerator.MoveNext()
                ' Measures each item's ToString in the combo's font and keeps the widest.
                hSize = g.MeasureString(objEnumerator.Current.ToString(), _
                   ImageComboBox.Font)
                tempWidth = hSize.Width
                If widest < tempWidth Then
                    widest = tempWidth
                End If
            End While
            'Ajoute une marge à gauche égale à la marge à droite
            ImageComboBox.DropDownWidth = CType(widest, Integer) + 5
            If ImageComboBox.Items.Count > ImageComboBox.MaxDropDownItems Then
                ImageComboBox.DropDownWidth = ImageComboBox.DropDownWidth + 22
            End If
        Catch
        Finally
            ' Measuring errors are ignored, but the Graphics is still released.
            g.Dispose()
        End Try
    End Sub

    Private Sub ImageListRecreateHandle(ByVal sender As Object, ByVal e As EventArgs)
        'Re dessiner les éléments image
        _ButtonImages_Built = False
        Invalidate()
        Return
    End Sub

    Protected Overrides Sub OnPaint(ByVal pe As System.Windows.Forms.PaintEventArgs)
        ScaleCollection()
        If Not _ButtonImages_Built Then Build_Image()
        ' The combo's height is matched to the control's height before placing the combo.
        ImageComboBox.Height = Me.Height

        ' Order matters: Build_Combo sets the combo's Left, which Build_Libelle and
        ' Build_BoutonsRect both read, and Build_Boutons draws into the rectangles just computed.
        Build_Combo()
        Build_Libelle(pe.Graphics)
        Build_BoutonsRect()
        Build_Boutons(pe.Graphics)
        MyBase.OnPaint(pe)
    End Sub

    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        MyBase.OnResize(e)
        ' Repaints so the layout, which is only computed in OnPaint, follows the new size.
        Invalidate()
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)
        ' Ignored in the designer so clicks there do not push the buttons.
        If Me.DesignMode Then Exit Sub
        ' Uses the rectangles from the last paint. Leaving early after a hit on the left button
        ' means one press can never push both buttons.
        If ButtonLeft_Rect.Contains(e.X, e.Y) Then
            If _ButtonLeft_Enabled Then
                _ButtonLeft_Pushed = True
                Invalidate(ButtonLeft_Rect)
                Exit Sub
            End If
        End If
        If ButtonRight_Rect.Contains(e.X, e.Y) Then
            If _ButtonRight_Enabled Then
                _ButtonRight_Pushed = True
                Invalidate(ButtonRight_Rect)
            End If
        End If
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
        If Me.DesignMode Then Exit Sub
        ' The click fires on release wherever the pointer is, as long as a button was pushed.
        If _ButtonLeft_Pushed = True Then
            _ButtonLeft_Pushed = False : Invalidate(ButtonLeft_Rect)
            RaiseEvent LeftButtonClick(Me, New EventArgs())
        ElseIf _ButtonRight_Pushed = True Then
            _ButtonRight_Pushed = False : Invalidate(ButtonRight_Rect)
            RaiseEvent RightButtonClick(Me, New EventArgs())
        End If
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)
        ' Only the visible, enabled left button shows a hand cursor; everywhere else, including
        ' the right button, the default cursor is used.
        If _ButtonLeft_Visible Then
            If _ButtonLeft_Enabled Then
                If ButtonLeft_Rect.Contains(e.X, e.Y) Then
                    Me.Cursor = Cursors.Hand
                    Exit Sub
                End If
            End If
        End If

        Me.Cursor = Cursors.Default
    End Sub

    Private Sub Bind_Format(ByVal sender As Object, ByVal e As System.Windows.Forms.ConvertEventArgs)
        ' Only Integer targets change: DBNull becomes -1 and any other value passes through as it
        ' is.
        If e.DesiredType Is GetType(Integer) Then
            If Not IsDBNull(e.Value) Then
            Else
                e.Value = -1
            End If
        End If
    End Sub

    Private Sub BindText_Format(ByVal sender As Object, ByVal e As System.Windows.Forms.ConvertEventArgs)
        ' DBNull becomes an empty string; other values are left alone.
        If Not IsDBNull(e.Value) Then Return
        e.Value = ""
    End Sub


    Private Sub BindText_Parse(ByVal sender As Object, ByVal e As System.Windows.Forms.ConvertEventArgs)
        ' Cuts longer text, so with MaxLength 5, "abcdefg" is stored as "abcde".
        If e.Value.ToString.Length > _vsMaxLength Then
            e.Value = e.Value.ToString.Substring(0, _vsMaxLength)
        End If
    End Sub

End Class
