' The control pairs a hosted CheckBox, whose automatic toggling is switched off, with a label it
' paints itself, an optional underline, a dotted focus box and an optional image button at the
' right edge. OnPaint drives the layout: it resolves the button image until a flag says it is
' done, computes the button and label rectangles, resizes the hosted checkbox and then draws. The
' mouse handlers hit-test those same rectangles, so a press then release on the label toggles
' Checked, and a press then release on the button raises RightButtonClick. ReadOnly blocks
' toggling and silences CheckedChanged. BindData binds Checked through converters that turn stored
' strings, numbers or DBNull into Boolean.
Imports System.ComponentModel

Public Class VSCheckBox

    ''' <summary>
    ''' Draws the pushed highlight and the greyed image of the right button.
    ''' </summary>
    Dim colorManager As VSColorManager
    ''' <summary>
    ''' Label text, reached through LabelText because the shadowed Text property ignores
    ''' assignments.
    ''' </summary>
    Dim m_Text As String = ""
    Dim m_LabelAlignment As StringAlignment
    Dim sf As StringFormat
    Dim m_LabelUnderLine As Boolean = True
    ''' <summary>
    ''' Recomputed on every paint and read both for drawing the label and for hit-testing in
    ''' OnMouseDown.
    ''' </summary>
    Dim m_LabelRect As Rectangle
    ''' <summary>
    ''' Set by a press inside the label and consumed by the next release, which toggles Checked.
    ''' </summary>
    Dim b_Label_mousedown As Boolean = False
    'Button
    Dim m_ImageList As ImageList
    ''' <summary>
    ''' Acts as an "image already resolved" flag: ResolveImageList always sets it True, and the
    ''' image setters and the list's RecreateHandle reset it so the next paint resolves again.
    ''' </summary>
    Dim m_NoImageDefined As Boolean = False
    ''' <summary>
    ''' -1 means no image chosen, which makes ResolveImageList fall back to the placeholder
    ''' resource.
    ''' </summary>
    Dim m_RbtnImageIndex As Integer = -1
    Dim m_RbtnImage As Image
    Dim m_RbtnButtonVisible As Boolean = False
    Dim m_RbtnButtonEnabled As Boolean = True
    ''' <summary>
    ''' Empty whenever the button is hidden, so the Contains tests in OnMouseDown can never match
    ''' it.
    ''' </summary>
    Dim m_RbtnButtonLocation As Rectangle
    ''' <summary>
    ''' Set when the mouse is pressed on an enabled button; while set, the button is drawn pushed,
    ''' and the release clears it.
    ''' </summary>
    Dim m_MouseOver_Chekcbox As Boolean = False
    Dim m_Line_Color As Color
    ''' <summary>
    ''' True while the hosted checkbox holds focus; it makes OnPaintChkBx draw the dotted box.
    ''' </summary>
    Dim m_Focus As Boolean = False
    Dim m_ReadOnlyColor As Color
    Dim m_ReadOnly As Boolean = False
    ''' <summary>
    ''' Updated only by ScaleAutoMode, which SetNewWidth calls.
    ''' </summary>
    Private m_scaleFactorHorizontal As Single = 1.0F 'Multiply by this number for new horizontal scale
    Private m_scaleFactorVertical As Single = 1.0F 'Multiply by this number for new vertical scale

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Sets the paint styles and drawing defaults that OnPaint depends on.
        InitializeControl()

    End Sub

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.CheckBoxControl = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        Me.CheckBoxControl.AutoCheck = False
        Me.CheckBoxControl.Location = New System.Drawing.Point(2, 1)
        Me.CheckBoxControl.Name = "CheckBoxControl"
        Me.CheckBoxControl.Size = New System.Drawing.Size(20, 18)
        Me.CheckBoxControl.TabIndex = 0
        Me.Controls.Add(Me.CheckBoxControl)
        Me.Name = "VSCheckBox"
        Me.Size = New System.Drawing.Size(150, 20)
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' Self-drawn label, left-aligned and centred vertically, as the properties declare.
    ''' </summary>
    Private Sub InitializeControl()
        ' All drawing happens in OnPaint into an off-screen buffer, so repainting the label on
        ' each state change does not flicker.
        Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.DoubleBuffer, True)
        colorManager = New VSColorManager()
        ' One StringFormat is reused by every paint. NoWrap plus EllipsisCharacter keeps a long
        ' label on one line, cut short with an ellipsis.
        sf = New StringFormat With {.Trimming = StringTrimming.EllipsisCharacter, .FormatFlags = StringFormatFlags.NoWrap}
        m_LabelAlignment = StringAlignment.Near
        ' Matches the "Window" default that LineColor declares to the designer.
        m_Line_Color = SystemColors.Window
        m_ReadOnlyColor = Color.Black
    End Sub

#Region " methodes "


    ''' <summary>
    ''' Measures the parent form's scaling against base units of 6x13 for font scaling and 96 for
    ''' DPI. For example, in Dpi mode at 144, 144/96 gives 1.5; in Font mode with dimensions 7x15,
    ''' the horizontal factor is 7/6, about 1.167.
    ''' </summary>
    Private Sub ScaleAutoMode()

        ' With no parent form or no recorded dimensions, both factors fall back to 1 and widths
        ' pass through unchanged.
        If Me.ParentForm Is Nothing OrElse Me.ParentForm.CurrentAutoScaleDimensions.IsEmpty Then
            m_scaleFactorHorizontal = 1.0F
            m_scaleFactorVertical = 1.0F
            Return
        End If

        If Me.ParentForm.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font Then
            m_scaleFactorHorizontal = Me.ParentForm.CurrentAutoScaleDimensions.Width / 6.0F
            m_scaleFactorVertical = Me.ParentForm.CurrentAutoScaleDimensions.Height / 13.0F
        ElseIf Me.ParentForm.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi Then
            m_scaleFactorHorizontal = Me.ParentForm.CurrentAutoScaleDimensions.Width / 96.0F
            m_scaleFactorVertical = Me.ParentForm.CurrentAutoScaleDimensions.Height / 96.0F
        Else
            m_scaleFactorHorizontal = 1.0F
            m_scaleFactorVertical = 1.0F
        End If
    End Sub


    ''' <summary>
    ''' The button is sized to its image, or otherwise to a square of Height-2. For example, at
    ''' Width 150 and Height 20 with no image, the size is 18x18, X=132, Y=(20-18)\2-1=0, and the
    ''' label gets X=22 and Width=150-18-25=107; without the button, the label Width is 128.
    ''' </summary>
    Private Sub CalculateRightButtonLocation()
        If m_RbtnButtonVisible Then
            Dim sizeBtnR As Size
            If Not m_RbtnImage Is Nothing Then
                sizeBtnR = m_RbtnImage.Size
            Else
                sizeBtnR = New Size(Me.Height - 2, Me.Height - 2)
            End If
            m_RbtnButtonLocation.X = Me.Width - sizeBtnR.Width
            m_RbtnButtonLocation.Height = sizeBtnR.Height
            ' Integer division centres the button, and the -1 lifts it one pixel.
            m_RbtnButtonLocation.Y = (Me.Height - sizeBtnR.Height) \ 2 - 1
            m_RbtnButtonLocation.Width = sizeBtnR.Width
        Else
            m_RbtnButtonLocation = New Rectangle(0, 0, 0, 0)
        End If
        With m_LabelRect
            ' 22 pixels clears the hosted checkbox, which sits at Left 2 with Width 20.
            .X = 22
            .Y = 0
            If m_RbtnButtonVisible Then
                .Width = Me.Width - m_RbtnButtonLocation.Width - 25
            Else
                .Width = Me.Width - 22
            End If
            .Height = Me.Height
        End With
    End Sub

    'If considered necessary this sub could be made more sophisticated to include bmp files'
    'and sizing into the control's available space appropriately
    'I've also deliberately left the returned icon as unsized from it's default size
    'following the idea that it is the programmers responsibility to match icon with control
    'which in this instance stipulates a 16x16 icon
    'that way you program for 24x24icons etc
    Private Sub ResolveImageList()
        ' When the button is visible and both an ImageList and an index are set, the image comes
        ' from the list. Otherwise an icon named "rbtn_NoImageDefined" is looked up in the
        ' "VSCtl10" resources of the control's own assembly and converted to a bitmap. If that
        ' lookup yields Nothing, the image stays Nothing and a plain box is drawn instead.
        If m_RbtnButtonVisible Then
            If Not m_ImageList Is Nothing AndAlso m_RbtnImageIndex <> -1 Then
                m_RbtnImage = m_ImageList.Images(m_RbtnImageIndex)
            Else
                Dim placeHolderImage As Icon
                Dim rm As New System.Resources.ResourceManager("VSCtl10", Me.GetType().Assembly)
                placeHolderImage = CType(rm.GetObject("rbtn_NoImageDefined"), Icon)
                If placeHolderImage Is Nothing Then
                    m_RbtnImage = Nothing
                Else
                    m_RbtnImage = placeHolderImage.ToBitmap
                End If
            End If
        Else
            m_RbtnImage = Nothing
        End If
        ' Set on every path, so OnPaint skips this work until a property setter or the list's
        ' RecreateHandle clears the flag.
        m_NoImageDefined = True
    End Sub

    Private Sub ResizeChildControls()

        ' Runs on every paint, pinning the checkbox to the left edge with its height tracking the
        ' control's height minus 2 pixels.
        With CheckBoxControl
            .Top = 1
            .Left = 2
            .Width = 20
            .Height = Me.Height - 2
        End With
        CheckBoxControl.Font = Me.Font
    End Sub

    ''' <summary>
    ''' The brush is chosen in this order: a disabled control uses GrayText even when it is
    ''' read-only, a read-only control uses RoForeColor, and any other uses ForeColor.
    ''' </summary>
    Private Sub OnPaintChkBx(ByVal GRAPHIC_Dwg As System.Drawing.Graphics)
        Dim Couleur_Fonte As SolidBrush

        If Me.Enabled = False Then
            Couleur_Fonte = New SolidBrush(SystemColors.GrayText)
        Else
            If m_ReadOnly = True Then
                Couleur_Fonte = New SolidBrush(m_ReadOnlyColor)
            Else
                Couleur_Fonte = New SolidBrush(Me.ForeColor)
            End If
        End If
        sf.Alignment = m_LabelAlignment
        ' The label rectangle spans the full height, so centring it vertically lines the text up
        ' with the checkbox.
        sf.LineAlignment = StringAlignment.Center
        GRAPHIC_Dwg.DrawString(m_Text, Me.Font, Couleur_Fonte, CType(m_LabelRect, RectangleF), sf)
        If m_LabelUnderLine Then
            'draw a line below the label
            Dim P1, P2 As Point
            ' The underline runs along the bottom pixel row from x=0, beneath the checkbox too, to
            ' the label's right edge.
            P1 = New Point(0, Me.Height - 1)
            P2 = New Point(m_LabelRect.Right, Me.Height - 1)
            Using P As New Pen(m_Line_Color)
                GRAPHIC_Dwg.DrawLine(P, P1, P2)
            End Using
        End If
        ' The dotted box takes its size from the measured text but is anchored at the label's
        ' top-left corner, whatever LabelAlignment is.
        If m_Focus Then
            Using P As New Pen(Couleur_Fonte)
                P.DashStyle = Drawing2D.DashStyle.Dot
                Dim TestRect As System.Drawing.Rectangle
                TestRect = New Rectangle
                Dim LabelBoundingBox As System.Drawing.SizeF
                LabelBoundingBox = GRAPHIC_Dwg.MeasureString(m_Text, Me.Font)
                TestRect.Height = CInt(LabelBoundingBox.Height + 1)
                TestRect.Width = CInt(LabelBoundingBox.Width)
                TestRect.X = m_LabelRect.Left
                TestRect.Y = m_LabelRect.Top
                GRAPHIC_Dwg.DrawRectangle(P, TestRect)
            End Using
        End If
        ' The brush is created on each paint and released here.
        Couleur_Fonte.Dispose()
    End Sub

    ''' <summary>
    ''' The pushed highlight is drawn before the image so the image stays on top. A disabled button
    ''' is drawn greyed against BackColor.
    ''' </summary>
    Private Sub OnPaintActiveButtons(ByVal GRAPHIC_Dwg As System.Drawing.Graphics)
        If m_RbtnButtonVisible Then
            If Not m_RbtnImage Is Nothing Then
                If Me.m_MouseOver_Chekcbox Then
                    colorManager.DrawButtonHighlight(GRAPHIC_Dwg, m_RbtnButtonLocation, False, VSColorManager.HighlightMode.Pushed)
                End If
                If m_RbtnButtonEnabled Then
                    GRAPHIC_Dwg.DrawImage(m_RbtnImage, m_RbtnButtonLocation)
                Else
                    colorManager.DrawImageDisabled(GRAPHIC_Dwg, m_RbtnImage, m_RbtnButtonLocation, Me.BackColor)
                End If
            Else
                'draw a box to denote the button in the absence of an image
                Using P As New Pen(Color.Black, 1)
                    GRAPHIC_Dwg.DrawRectangle(P, m_RbtnButtonLocation)
                End Using
            End If
        End If
    End Sub

#End Region

#Region " fonctions "
    ''' <summary>
    ''' Converts the button rectangle to screen coordinates and places the popup's top-left at the
    ''' button's top-left. It shifts the popup left or up only when it would cross the right or
    ''' bottom edge of the working area of the screen that contains the button. For example, with
    ''' the button at screen (1800, 500), a 300x200 popup and a working area ending at 1920x1040,
    ''' 1800+300 exceeds 1920, so X=1620, while Y stays 500.
    ''' </summary>
    Function f_Calculer_PopUp_Location(ByVal FormSize As System.Drawing.Size, ByVal BtnBounds As System.Drawing.Rectangle) As System.Drawing.Point
        'procedure modified so that forms default to bottom right of its controls area
        'therefore form sizing is essential (including control sizes)
        Dim Local_BtnBounds As System.Drawing.Rectangle
        Local_BtnBounds = Me.RectangleToScreen(m_RbtnButtonLocation)
        Dim targ_coordinates As System.Drawing.Point
        Dim iWorkingWidth As Integer
        Dim iWorkingHeight As Integer

        'test control & form all on screen
        Dim workingArea As Rectangle = Screen.FromRectangle(Local_BtnBounds).WorkingArea
        ' Right and Bottom are absolute screen coordinates, so the test also holds on a secondary
        ' monitor whose origin is not zero.
        iWorkingWidth = workingArea.Right
        iWorkingHeight = workingArea.Bottom

        'Only need to coded for below and default bottom right
        'Default Bottom Right aligned
        If (Local_BtnBounds.Left + FormSize.Width) > iWorkingWidth Then
            targ_coordinates.X = iWorkingWidth - FormSize.Width
        Else
            targ_coordinates.X = Local_BtnBounds.Left
        End If

        'default bottom right
        If (Local_BtnBounds.Top + FormSize.Height) > iWorkingHeight Then
            targ_coordinates.Y = iWorkingHeight - FormSize.Height
        Else
            targ_coordinates.Y = Local_BtnBounds.Top
        End If

        Return targ_coordinates
    End Function

    Public Function Get_RightPopUp_Location(ByVal FormSize As System.Drawing.Size) As System.Drawing.Point
        ' The button rectangle is computed only during painting, so before the first paint it is
        ' empty and the popup anchors at the control's screen origin.
        Return f_Calculer_PopUp_Location(FormSize, m_RbtnButtonLocation)
    End Function


#End Region

#Region " propriétés "


    ''' <summary>
    ''' Hidden from the designer and never serialized. The getter returns Nothing and the setter
    ''' discards its value, leaving LabelText as the only way to set the label.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Overloads Property Text() As String
        Get
            Return Nothing
        End Get
        Set(ByVal Value As String)
            'do nothing
        End Set
    End Property

    <Category("Box"), Description("Indique si la case est cochée ou n'est pas cochée."), _
    Bindable(True), DefaultValue(False)> _
    Public Property Checked() As Boolean
        Get
            ' The checked state lives only in the hosted checkbox.
            Return CheckBoxControl.Checked
        End Get
        Set(ByVal Value As Boolean)
            CheckBoxControl.Checked = Value
        End Set
    End Property

    <Category("Box"), Description("indique si la case est en lecture seule."), DefaultValue(False)> _
Public Property [ReadOnly]() As Boolean
        Get
            Return m_ReadOnly
        End Get

        Set(ByVal value As Boolean)
            m_ReadOnly = value
            ' Removing the Selectable style and disabling the hosted checkbox keep focus and
            ' clicks away from it. The mouse handlers also test m_ReadOnly, and Invalidate
            ' repaints the label in RoForeColor.
            Me.SetStyle(ControlStyles.Selectable, Not value)
            CheckBoxControl.Enabled = Not m_ReadOnly
            Me.Invalidate()
        End Set
    End Property

    <Category("Libellé"), DefaultValue(""), Localizable(True), Description("Texte du libellé devant la boite de saisie de la valeur.")> _
    Public Property LabelText() As String
        Get
            Return m_Text
        End Get
        Set(ByVal Value As String)
            m_Text = Value
            ' Each label setter invalidates because the label exists only as painted output.
            Me.Invalidate()
        End Set
    End Property
    <System.ComponentModel.Category("Libellé"), System.ComponentModel.DefaultValue(true), System.ComponentModel.Description("Indique si le libellé doit être souligné.")> _
    Public Property LabelUnderLine() As System.Boolean
        Get
            Return m_LabelUnderLine
        End Get
        Set(ByVal Value As System.Boolean)
            Me.m_LabelUnderLine = Value
            Me.Invalidate()
        End Set
    End Property

    <System.ComponentModel.Category("Libellé"), System.ComponentModel.DefaultValue(GetType(System.Drawing.StringAlignment), "Near"), System.ComponentModel.Description("Alignement horizontal du libellé.")> _
    Public Property LabelAlignment() As System.Drawing.StringAlignment
        Get
            Return Me.m_LabelAlignment
        End Get
        Set(ByVal Value As System.Drawing.StringAlignment)
            Me.m_LabelAlignment = Value
            Me.Invalidate()
        End Set
    End Property

    <System.ComponentModel.Category("Libellé"), System.ComponentModel.DefaultValue(GetType(System.Drawing.Color), "Window"), System.ComponentModel.Description("Indique la couleur de la ligne sous le libellé.")> _
    Public Property LineColor() As System.Drawing.Color
        Get
            Return Me.m_Line_Color
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_Line_Color = Value
        End Set
    End Property

    <System.ComponentModel.Category("Couleurs"), System.ComponentModel.DefaultValue(GetType(System.Drawing.Color), "Black"), System.ComponentModel.Description("Indique la couleur du libellé lorsque le controle est en lecture seule.")> _
    Public Property RoForeColor() As System.Drawing.Color
        Get
            Return Me.m_ReadOnlyColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            Me.m_ReadOnlyColor = Value
            ' The colour is used only in read-only mode, so a repaint is needed only then.
            If Me.m_ReadOnly Then Me.Invalidate()
        End Set
    End Property

    <System.ComponentModel.Category("Boutons"), System.ComponentModel.Description("Le contrôle ImageList associé.")> _
    Public Property ImageList() As System.Windows.Forms.ImageList
        Get
            Return m_ImageList
        End Get
        Set(ByVal Value As System.Windows.Forms.ImageList)
            ' The old list is unhooked before the swap so it can no longer trigger repaints here.
            ' The new list is hooked so that rebuilding its images clears the resolved flag.
            If Not (m_ImageList Is Nothing) Then
                RemoveHandler m_ImageList.RecreateHandle, AddressOf Me.listChangeHandler
            End If

            m_ImageList = Value
            If Not m_ImageList Is Nothing Then
                AddHandler m_ImageList.RecreateHandle, AddressOf Me.listChangeHandler
            Else
                ' Without a list an index has no meaning, so it is reset to -1.
                Me.m_RbtnImageIndex = -1
            End If
            Me.Invalidate()
        End Set
    End Property

    <System.ComponentModel.Category("Boutons"), System.ComponentModel.DefaultValue(- 1), System.ComponentModel.Description("Index de l'image du bouton droit."), System.ComponentModel.TypeConverter(GetType(System.Windows.Forms.ImageIndexConverter)), System.ComponentModel.Editor("System.Windows.Forms.Design.ImageIndexEditor", (GetType(System.Drawing.Design.UITypeEditor)))> _
    Public Property RbtnImageIndex() As System.Int32
        Get
            Return m_RbtnImageIndex
        End Get
        Set(ByVal Value As System.Int32)
            ' An index is stored only while an ImageList is assigned.
            If Not m_ImageList Is Nothing Then
                m_RbtnImageIndex = Value
            Else
                Value = -1
            End If
            ' Clearing the flag makes the next paint resolve the image for the new index.
            m_NoImageDefined = False
            Me.Invalidate()
        End Set
    End Property

    <System.ComponentModel.Category("Boutons"), System.ComponentModel.DefaultValue(False), System.ComponentModel.Description("Indique si le bouton droit doit etre visible.")> _
    Public ReadOnly Property RbtnButtonVisible() As System.Boolean
        Get
            Return m_RbtnButtonVisible
        End Get
    End Property

    <System.ComponentModel.Category("Boutons"), System.ComponentModel.DefaultValue(True), System.ComponentModel.Description("Indique si le bouton droit doit etre Enabled.")> _
    Public Property RbtnButtonEnabled() As System.Boolean
        Get
            Return m_RbtnButtonEnabled
        End Get
        Set(ByVal Value As System.Boolean)
            m_RbtnButtonEnabled = Value
            ' Clearing the flag makes the next paint resolve the image again.
            m_NoImageDefined = False
            Me.Invalidate()
        End Set
    End Property
#End Region

#Region " databinding "
    '------------------------------------------------------------------
    'databinding
    'a Value property of type ValueType is not databindable we have to bind the text prop instead
    '------------------------------------------------------------------

    Dim LabelBindingBehavior As Binding

    Public Sub BindData(ByVal DataSource As Object, ByVal DataMember As String)
        ' The binding targets Checked. The Format and Parse handlers convert between stored
        ' values and Boolean.
        LabelBindingBehavior = New Binding("Checked", DataSource, DataMember)
        Me.DataBindings.Add(LabelBindingBehavior)
        AddHandler LabelBindingBehavior.Format, New ConvertEventHandler(AddressOf Me.CustomFormatFunction)
        AddHandler LabelBindingBehavior.Parse, New ConvertEventHandler(AddressOf Me.CustomParseFunction)
    End Sub
#End Region

#Region " Methodes cachées "

    ''' <summary>
    ''' Définit la nouvelle largeur en fonction d'une largeur donnée.
    ''' </summary>
    ''' <param name="p_Width">Nouvelle largeur</param>
    ''' <returns>Nothing</returns>
    Public Sub SetNewWidth(ByVal p_Width As Integer)
        ' For example, at a factor of 1.25, SetNewWidth(120) sets Width to 150.
        ScaleAutoMode()
        Me.Width = CInt(p_Width * m_scaleFactorHorizontal)
    End Sub


#End Region

#Region " evenements "

    ''' <summary>
    ''' Raised by OnMouseUp after a press that started on the enabled button.
    ''' </summary>
    Public Event RightButtonClick()
    ''' <summary>
    ''' Forwards the hosted checkbox's CheckedChanged, with this control as the sender.
    ''' </summary>
    Public Event CheckedChanged As EventHandler

    Private Sub listChangeHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The list rebuilt its images, so the next paint must fetch them again.
        m_NoImageDefined = False
        Me.Invalidate()
    End Sub

    Protected Overrides Sub OnPaint(ByVal pe As System.Windows.Forms.PaintEventArgs)
        ' Layout runs before drawing because both the painting code and the mouse hit tests read
        ' the rectangles computed here.
        If Not m_NoImageDefined Then
            'Populate m_RbtnImage member
            'populates flag m_NoImageDefined
            ResolveImageList()
        End If
        'Calculate required sizes of buttons given present visulal state
        CalculateRightButtonLocation()
        ResizeChildControls()
        OnPaintChkBx(pe.Graphics)
        OnPaintActiveButtons(pe.Graphics)
        MyBase.OnPaint(pe)
    End Sub

    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        MyBase.OnResize(e)
        ' Layout is computed only in OnPaint, so a resize must force a paint to move the button
        ' and label.
        Me.Invalidate()
    End Sub

#Region " checkbox "
    ''' <summary>
    ''' Focus is tracked from the hosted checkbox, because it is the part that actually takes focus.
    ''' </summary>
    Private Sub Chk_ValeurBooleen_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxControl.Enter
        m_Focus = True
        Me.Invalidate()
    End Sub

    Private Sub Chk_ValeurBooleen_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxControl.Leave
        ' Retrait du focus
        m_Focus = False
        Me.Invalidate()
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)
        If Me.DesignMode Then Exit Sub
        ' The label is tested first. It ends 3 pixels before the button (for example at 129
        ' against the button's 132), so the two areas do not overlap.
        If (m_LabelRect.Contains(e.X, e.Y)) Then
            'click on the label
            b_Label_mousedown = True
            Exit Sub
        End If

        If Not m_RbtnButtonLocation.Contains(e.X, e.Y) Then Exit Sub
        ' A disabled button ignores presses, so it never shows the pushed state.
        If Not m_RbtnButtonEnabled Then Exit Sub

        'go ahead and do the click
        m_MouseOver_Chekcbox = True
        Me.Invalidate(m_RbtnButtonLocation)

    End Sub


    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
        If Me.DesignMode Then Exit Sub
        ' Toggling needs a focused child, so a release while ActiveControl is Nothing does
        ' nothing.
        If m_ReadOnly Then Exit Sub
        If Me.ActiveControl Is Nothing Then Exit Sub
        If b_Label_mousedown Then
            b_Label_mousedown = False
            ' The label release toggles the hosted checkbox's value directly, which raises
            ' CheckedChanged through its handler.
            CheckBoxControl.Checked = Not CheckBoxControl.Checked
            Exit Sub
        End If
        ' The release position is not checked, so any release that follows a press on the button
        ' completes the click.
        If Not Me.m_MouseOver_Chekcbox Then Exit Sub

        'go ahead and do the click
        Me.m_MouseOver_Chekcbox = False
        Me.Invalidate(m_RbtnButtonLocation)
        RaiseEvent RightButtonClick()

    End Sub

    ''' <summary>
    ''' The hosted checkbox has AutoCheck off, so clicks on it toggle the value here, subject to the
    ''' same design-mode, read-only and focus checks as the label.
    ''' </summary>
    Private Sub Chk_ValeurBooleen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CheckBoxControl.Click
        If Me.DesignMode Then Exit Sub
        If m_ReadOnly Then Exit Sub
        If Me.ActiveControl IsNot Nothing Then
            CheckBoxControl.Checked = Not CheckBoxControl.Checked
        End If
    End Sub

    Private Sub Chk_ValeurBooleen_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxControl.CheckedChanged
        ' Read-only changes, such as values pushed by data binding, are not reported to listeners.
        If m_ReadOnly Then Exit Sub
        RaiseEvent CheckedChanged(Me, e)
    End Sub

#End Region

#Region " binding "

    ''' <summary>
    ''' A DBNull becomes False. Strings "true" and "false" match in any case, and other strings go
    ''' through Val, so "1" and "2.5" give True while "0" and "abc" give False. A value that is not
    ''' a string, such as a Boolean, passes through unchanged.
    ''' </summary>
    Private Sub CustomFormatFunction(ByVal sender As Object, ByVal e As ConvertEventArgs)
        '------------------------------------------------------------------------------------
        'this converts from database value to display format
        '------------------------------------------------------------------------------------
        If IsDBNull(e.Value) Then
            e.Value = False
        Else
            Dim sDBValue As String = TryCast(e.Value, String)
            If sDBValue IsNot Nothing Then
                Dim sValue As String = CStr(e.Value)
                If sValue.ToLower = "false" Then
                    e.Value = False
                ElseIf sValue.ToLower = "true" Then
                    e.Value = True
                Else
                    e.Value = Not (Val(e.Value) = 0)
                End If
            End If
        End If
    End Sub

    Private Sub CustomParseFunction(ByVal sender As Object, ByVal e As ConvertEventArgs)
        '------------------------------------------------------------------------------------
        'this converts from form value to database value
        'not guaranteed to work for oddball bindings but should be fine for Access and SQLServer 
        'using ADO.NET
        '------------------------------------------------------------------------------------
        If e.DesiredType Is GetType(String) Then
            ' "True" or "False" is written only for a string target; for any other type, the
            ' Boolean is left for the binding to convert.
            e.Value = IIf(CBool(e.Value), "True", "False")
        End If
    End Sub
#End Region

#End Region

End Class
