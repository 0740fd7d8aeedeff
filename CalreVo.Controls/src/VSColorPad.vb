' A user control that shows a drawn caption on the left and, on the right, a tool strip holding a
' colour-picker button. The selected colour is stored as one ARGB integer. Setting it rebuilds the
' button's swatch image and repaints the control. Clicking a palette colour that differs from the
' current one focuses the control, stores the colour and raises ColorChanged. Each paint works out
' scale factors from the parent form, sizes the control to the strip's height, places the strip,
' and then draws the caption and its optional underline in the space to the left of it.
Imports System.ComponentModel

Public Class VSColorPad
  Inherits UserControl

  ''' <summary>
  ''' Backing store for both SelectedColor and SelectedColorARGB, so the two properties always
  ''' agree.
  ''' </summary>
  Private argb As Integer
    Private tcp As VSToolStripColorPickerButton = New VSToolStripColorPickerButton
    ''' <summary>
    ''' -1 keeps the strip right-aligned. A non-negative value is an unscaled pixel offset that is
    ''' multiplied by m_ScaleWidth when the strip is placed.
    ''' </summary>
    Private _BoxLeft As Integer = -1
    ''' <summary>
    ''' Side length, in pixels, of the square swatch bitmap drawn for the button.
    ''' </summary>
    Private _ButtonHeight As Integer = 21
    Private _LabelText As String = ""
    Private sf As StringFormat
    Private _labelAlignment As StringAlignment
    Private underline As Boolean = True
    Private _lineColor As Color

    Protected _BindData As Binding

  <Browsable(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public Shadows ReadOnly Property Text As String
      Get
          ' Always empty and hidden from the designer, so the visible caption comes only from
          ' LabelText.
          Return ""
      End Get
  End Property

    ' Gets or sets the form scale factor.
    Private m_ScaleWidth As Single = 1
    ''' <summary>
    ''' Both factors are recomputed at every paint; 1 means no scaling.
    ''' </summary>
    Private m_ScaleHeight As Single = 1

    Public Delegate Sub ColorChangedEventHandler(sender As Object, e As EventArgs)

    Public Overloads Sub Dispose()
        ' The handler is detached only while the control is not yet disposed, and any failure to
        ' detach is ignored.
        If Not Me.IsDisposed Then
            Try
                RemoveHandler tcp.ColorClick, AddressOf tcp_ColorClick
            Catch ex As Exception
            End Try
        End If
        MyBase.Dispose()
    End Sub

  <Category("Libellé")>
  <DefaultValue("")>
  <Localizable(True)>
  <Description("Texte du libellé devant la boite de saisie de la valeur.")>
  Public Property LabelText As String
    Get
      Return _LabelText
    End Get
    Set(value As String)
      _LabelText = value
      Me.Invalidate()
    End Set
  End Property

  <Category("Libellé")>
  <DefaultValue(True)>
  <Description("Indique si le libellé doit être souligné.")>
  Public Property LabelUnderLine As Boolean
    Get
      Return underline
    End Get
    Set(value As Boolean)
      underline = value
      Me.Invalidate()
    End Set
  End Property

  <Category("Libellé")>
  <DefaultValue(GetType(StringAlignment), "Near")>
  <Description("Alignement horizontal du libellé.")>
  Public Property LabelAlignment As StringAlignment
    Get
      Return _labelAlignment
    End Get
    Set(value As StringAlignment)
      _labelAlignment = value
      Me.Invalidate()
    End Set
  End Property

  <Category("Couleurs")>
  <DefaultValue(GetType(Color), "Window")>
  <Description("Indique la couleur de la ligne sous le libellé.")>
  Public Property LineColor As Color
    Get
      Return _lineColor
    End Get
    Set(value As Color)
      ' No Invalidate here, so a new line colour shows only at the next repaint.
      _lineColor = value
    End Set
  End Property

  Public Property Colors As System.Collections.Generic.List(Of Color)
    Get
      Return tcp.Colors
    End Get
    Set(value As System.Collections.Generic.List(Of Color))
      ' The picker is rebuilt after the list is replaced so that the button shows the new palette.
      tcp.Colors = value
      tcp.InitializeColorPicker()
    End Set
  End Property

  Public Property RowCount As Integer
    Get
      Return tcp.RowCount
    End Get
    Set(value As Integer)
      ' Unlike the Colors setter, this does not call tcp.InitializeColorPicker.
      tcp.RowCount = value
    End Set
  End Property

  Public Property ColumnCount As Integer
    Get
      Return tcp.ColumnCount
    End Get
    Set(value As Integer)
      tcp.ColumnCount = value
    End Set
  End Property
  <Category("Appearance")>
  <DefaultValue(GetType(Color), "0, 255, 255, 255")>
  <Description("Obtient ou définit la couleur sélectionnée")>
  Public Property SelectedColor As Color
    Get
      ' Rebuilds the Color from the stored integer, keeping the alpha byte.
      Return Color.FromArgb(argb)
    End Get
    Set(value As Color)
      SelectedColorARGB = value.ToArgb
    End Set
  End Property

  <Category("Appearance")>
  <Bindable(True)>
  <DefaultValue(16777215)>
  <Description("Obtient ou définit la couleur sélectionnée (sous forme d'entier")>
  Public Property SelectedColorARGB As Integer
    Get
      Return argb
    End Get
    Set(value As Integer)
      argb = value
      ' The old image is captured before it is replaced and disposed only afterwards, so the
      ' button never holds a disposed image.
      Dim oldImage As Image = tcp.Image
      tcp.Image = CreateColorImage(Color.FromArgb(argb))
      If oldImage IsNot Nothing Then oldImage.Dispose()
      ' Refresh repaints at once, so the caption and layout update together with the swatch.
      Me.Refresh()
    End Set
  End Property

  <Category("Box")>
  <DefaultValue(-1)>
  <Description("Position gauche de la partie 'boite' du controle.")>
  Public Property BoxLeft As Integer
    Get
      Return _BoxLeft
    End Get
    Set(value As Integer)
      _BoxLeft = value
      Me.Invalidate()
    End Set
  End Property

  Public Sub New()
    InitializeComponent()
    InitializeColorPad()
  End Sub

  ''' <summary>
  ''' The colour button goes in the tool strip with its default palette; the caption is drawn
  ''' left-aligned and centred vertically.
  ''' </summary>
  Private Sub InitializeColorPad()
    sf = New StringFormat With {.Trimming = StringTrimming.EllipsisCharacter, .FormatFlags = StringFormatFlags.NoWrap}
    _labelAlignment = StringAlignment.Near
    _lineColor = SystemColors.Window
    ColorToolStrip.Items.Add(tcp)
    AddHandler tcp.ColorClick, AddressOf tcp_ColorClick
    InitializeColorPicker()
    ' Goes through the setter so the first swatch image is created. The value matches the designer
    ' default of alpha 0 with white RGB.
    SelectedColorARGB = 16777215
  End Sub

  Public Sub BindData(ByVal DataSource As Object, ByVal DataMember As String)
    ' The binding targets SelectedColorARGB by name, so the data member must hold an integer
    ' colour.
    _BindData = New Binding("SelectedColorARGB", DataSource, DataMember)
    Me.DataBindings.Add(_BindData)
    AddHandler _BindData.Format, AddressOf Convir_DataBinding
    AddHandler _BindData.Parse, AddressOf Convert_BindingComplete
  End Sub

  Private Sub InitializeColorPicker()
    ' A 3 by 4 grid has 12 cells and 11 colours are added. The colours are appended to the
    ' existing list, so calling this again would add duplicates.
    tcp.RowCount = 3
    tcp.ColumnCount = 4
    tcp.Colors.Add(Color.FromArgb(128, 255, 255))
    tcp.Colors.Add(Color.FromArgb(204, 255, 128))
    tcp.Colors.Add(Color.FromArgb(128, 255, 128))
    tcp.Colors.Add(Color.FromArgb(255, 255, 128))
    tcp.Colors.Add(Color.FromArgb(255, 204, 128))
    tcp.Colors.Add(Color.FromArgb(255, 128, 128))
    tcp.Colors.Add(Color.FromArgb(255, 0, 0))
    tcp.Colors.Add(Color.FromArgb(255, 128, 255))
    tcp.Colors.Add(Color.FromArgb(204, 128, 255))
    tcp.Colors.Add(Color.FromArgb(128, 128, 255))
    tcp.Colors.Add(Color.FromArgb(128, 204, 255))
    tcp.InitializeColorPicker()
  End Sub

  Private Function CreateColorImage(color As Color) As Image
    Dim width As Integer = 11
    Dim image As Image
    Dim graphics As Graphics

    ' The initial 11 is overwritten. With _ButtonHeight at 21 the bitmap is 21x21 and the
    ' rectangles are 20x20, which keeps the one-pixel border inside the bitmap.
    width = _ButtonHeight

    image = New Bitmap(width, width)
    ' Alpha is forced to 255 so that a transparent colour still shows its RGB. The default
    ' 16777215 therefore gives an opaque white swatch.
    Dim c As Color = color.FromArgb(255, color.R, color.G, color.B)
    graphics = graphics.FromImage(image)

    Using brush As New SolidBrush(c)
      graphics.FillRectangle(brush, New Rectangle(0, 0, width - 1, width - 1))
    End Using
    Using pen As New Pen(Brushes.Black, 1)
      graphics.DrawRectangle(pen, New Rectangle(0, 0, width - 1, width - 1))
    End Using


    graphics.Flush()
    graphics.Dispose()

    Return image
  End Function

  Private Sub AdjustComponentsLocation()
    Dim BoxLeft As Integer
    If _BoxLeft > -1 Then
      ' Example: with BoxLeft 100 and a Dpi-scaled form at 120 dpi, m_ScaleWidth is 1.25 and the
      ' strip starts at 125.
      BoxLeft = _BoxLeft * m_ScaleWidth
    Else
      ' Right-aligns the strip flush with the control's right edge.
      BoxLeft = Me.Width - ColorToolStrip.Width
    End If
    With ColorToolStrip
      .Visible = True
      .Top = 0
      .Left = BoxLeft
    End With
  End Sub

  Private Sub DrawLabelText(ByVal g As Graphics)

    Dim r As Rectangle

    With r
      'Choix de la couleur du texte
      Dim fc As SolidBrush
      If Me.Enabled Then
        fc = New SolidBrush(Me.ForeColor)
      Else
        fc = New SolidBrush(SystemColors.GrayText)
      End If
      .X = 0
      .Y = 0
      ' The caption ends where the strip begins, and the EllipsisCharacter trimming shortens it
      ' instead of letting it overlap the strip.
      .Width = ColorToolStrip.Left
      .Height = Me.Height
      sf.Alignment = _labelAlignment
      sf.LineAlignment = StringAlignment.Center
      '-------------------------------------------
      ' Dessine le texte de l'étiquette (labeltext)        
      g.DrawString(_LabelText, Me.Font, fc, r, sf)
      fc.Dispose()

      If underline Then
        Dim p1 As Point
        p1 = New Point(0, Me.Height - 1)
        Dim p2 As Point
        Dim pn As Pen

        ' The underline spans only the caption area, not the part under the strip.
        p2 = New Point(r.Width, Me.Height - 1)
        pn = New Pen(_lineColor)

        g.DrawLine(pn, p1, p2)
        pn.Dispose()
      End If

    End With

  End Sub

  Private Sub Convir_DataBinding(sender As Object, e As ConvertEventArgs)
    If IsDBNull(e.Value) Then
      ' A DBNull source value becomes 0, which is fully transparent black, so the swatch then
      ' shows opaque black.
      e.Value = 0
    End If
  End Sub
  Private Sub Convert_BindingComplete(sender As Object, e As ConvertEventArgs)

  End Sub

  Public Event ColorChanged As ColorChangedEventHandler


  Protected Overrides Sub OnPaint(pe As System.Windows.Forms.PaintEventArgs)
    If Me.ParentForm IsNot Nothing Then
      ' An empty CurrentAutoScaleDimensions falls back to no scaling.
      If Me.ParentForm.CurrentAutoScaleDimensions.IsEmpty Then
        m_ScaleWidth = 1
        m_ScaleHeight = 1
      Else
        If Me.ParentForm.AutoScaleMode = AutoScaleMode.Font Then
          ' In Font mode the factors are relative to a 6x13 base. A form reporting 7x15 gives
          ' factors of about 1.17 and 1.15.
          m_ScaleWidth = Me.ParentForm.CurrentAutoScaleDimensions.Width / 6
          m_ScaleHeight = Me.ParentForm.CurrentAutoScaleDimensions.Height / 13
        ElseIf Me.ParentForm.AutoScaleMode = AutoScaleMode.Dpi Then
          ' In Dpi mode the factors are relative to 96; at 144 dpi both become 1.5.
          m_ScaleWidth = Me.ParentForm.CurrentAutoScaleDimensions.Width / 96
          m_ScaleHeight = Me.ParentForm.CurrentAutoScaleDimensions.Height / 96
        Else
          m_ScaleWidth = 1
          m_ScaleHeight = 1
        End If
      End If
    Else
      m_ScaleWidth = 1
      m_ScaleHeight = 1
    End If

        ' The height is forced to the strip's height at every paint, so any other height set from
        ' outside is overridden.
        Me.Height = ColorToolStrip.Height

    ' The strip must be positioned before the caption is drawn, because the caption's width is
    ' read from ColorToolStrip.Left.
    AdjustComponentsLocation()
        DrawLabelText(pe.Graphics)
        MyBase.OnPaint(pe)
  End Sub

    Protected Overrides Sub OnResize(e As EventArgs)
        MyBase.OnResize(e)
        ' Invalidating causes a repaint, which repositions the strip for the new width.
        Me.Invalidate()
    End Sub

    Private Sub tcp_ColorClick(sender As Object, c As Color)
        Dim ARGBint As Integer = c.ToArgb()

        ' Clicking the colour that is already selected changes nothing and raises no event.
        If ARGBint <> argb Then
      ' Focus is taken before the value changes, so handlers of ColorChanged see the control
      ' already focused.
      MyBase.Select()
      Me.Focus()
      SelectedColorARGB = c.ToArgb
      RaiseEvent ColorChanged(Me, New EventArgs)
    End If
  End Sub

End Class
