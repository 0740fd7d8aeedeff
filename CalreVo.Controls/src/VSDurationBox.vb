Option Explicit On
Option Strict On

''' <summary>
''' A duration input stored in minutes and shown as hours and minutes, or as days. It draws its own
''' caption and unit labels and lays out its boxes on every paint.
''' </summary>
Public Class VSDurationBox
    Inherits System.Windows.Forms.UserControl

#Region " Constructeur "

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call
        InitializeDefaults()
    End Sub

    ''' <summary>
    ''' UserPaint with AllPaintingInWmPaint lets OnPaint draw the caption and unit labels itself.
    ''' DoubleBuffer avoids flicker while doing so.
    ''' </summary>
    Private Sub InitializeDefaults()
        ' Self-draw the control.
        Me.SetStyle( _
            ControlStyles.DoubleBuffer Or _
            ControlStyles.UserPaint Or _
            ControlStyles.AllPaintingInWmPaint _
        , True)

        ' Create the string format used when drawing the label.
        _stringFormat = New StringFormat
        _labelAlignment = StringAlignment.Near
        With (_stringFormat)
            .Alignment = StringAlignment.Near
            .LineAlignment = StringAlignment.Center
            .Trimming = StringTrimming.EllipsisCharacter
            .FormatFlags = StringFormatFlags.NoWrap
        End With

        ' Setup default values
        _readOnlyValue = False
        _boxBackColor = SystemColors.Window
        _boxForeColor = SystemColors.WindowText
        _boxROBackColor = System.Drawing.Color.LemonChiffon
        _boxRoForeColor = System.Drawing.Color.Black
        _lineColor = SystemColors.Window
        Me.FirstValueBox.BackColor = _boxBackColor
        Me.FirstValueBox.ForeColor = _boxForeColor
        Me.SecondValueBox.BackColor = _boxBackColor
        Me.SecondValueBox.ForeColor = _boxForeColor
        Me.FirstValueBox.Visible = True
        Me.SecondValueBox.Visible = True
        Me.FirstUnitBox.BackColor = _boxROBackColor
        Me.FirstUnitBox.ForeColor = _boxRoForeColor
        Me.SecondUnitBox.BackColor = _boxROBackColor
        Me.SecondUnitBox.ForeColor = _boxRoForeColor
        ' The read-only text boxes start hidden because the control starts editable.
        Me.FirstUnitBox.Visible = False
        Me.SecondUnitBox.Visible = False
        _boxUnit = eDurationBoxUnit.HourMinute
        _minDuration = 0
        ' Upper bound in minutes for a leap year: 366 days × 1440 minutes = 527040. The box maxima
        ' set in ApplyInternalData are derived from it.
        _maxDuration = 527040
    End Sub
#End Region

#Region " Attributs internes "
    ''' <summary>
    ''' Stored value in minutes, whatever unit is displayed.
    ''' </summary>
    Private _duration As Integer

    ' Proprietes
    Private _boxUnit As eDurationBoxUnit

    Private _Text As String = ""

    Private _labelAlignment As System.Drawing.StringAlignment
    Private _LabelUnderLine As Boolean = True

    ' Couleur d'arrière-plan de la boite de saisie :
    ' Window pour grille par defaut et une autre selon les cas.
    Private _boxBackColor As System.Drawing.Color

    ' Couleur du texte de la boite de saisie
    Private _boxForeColor As System.Drawing.Color
    Private _boxROBackColor As System.Drawing.Color
    Private _boxRoForeColor As System.Drawing.Color
    Private _lineColor As System.Drawing.Color
    Private _label1Text As String = "" 'Texte du libellé derrière la boite de saisie 1.
    Private _label2Text As String = "" 'Texte du libellé derrière la boite de saisie 2.
    Private _box1LabelWidth As Integer = 50 'Largeur du libellé derrière la zone de saisie1
    Private _box2LabelWidth As Integer = 50 'Largeur du libellé derrière la zone de saisie2
    Private _box1Width As Integer = 80 'Largeur de la zone de saisie1.
    Private _box2Width As Integer = 40 'Largeur de la zone de saisie2.
    Private _readOnlyValue As Boolean = False    'Determine si la valeur est en lecture seule.

    ' Bornes de la duree (en minutes)
    Private _minDuration As Integer
    Private _maxDuration As Integer

    ' Format des chaine de caracteres
    Private _stringFormat As StringFormat

    ' Indique si la seconde zone de saisie est affichee
    Private _showSecondBox As Boolean = False
    Private _isObjBinding As Boolean = False

    ' Informations relatives à la mise à l'echelle du controle.
    Private Const _DPIASPECTUNIT_FONTFACTOR_ As Single = 6.0F
    Private Const _DPIASPECTUNIT_HEIGHTFACTOR_ As Single = 13.0F
    Private _dpiAspectXRatio As Single = 1.0F
    Private _dpiAspectYRatio As Single = 1.0F

    ' Binding object attache au controle
    Private objBinding As System.Windows.Forms.Binding

#End Region

#Region " "

    Private Sub UpdateControlSize()
        Dim boxWidth As Integer
        Dim boxWidth2 As Integer
        Dim boxLeft As Integer

        ' Calculer les largeurs de chaque zone
        boxWidth = CInt(_box1Width * _dpiAspectXRatio)
        ' Box widths follow the ratio computed in OnPaint. At 1.25 the first box is 100 and the
        ' second 50.
        boxWidth2 = CInt(_box2Width * _dpiAspectXRatio)

        ' Selon l'unité
        If _boxUnit = eDurationBoxUnit.HourMinute Then
            ' Only the hour/minute unit uses the second pair of boxes. Days fit in the first box
            ' alone.
            _showSecondBox = True
        Else
            _showSecondBox = False
        End If

        ' The boxes are pushed to the right edge, leaving the caption whatever is left on the
        ' left. Label widths are not scaled by the DPI ratio. Example at ratio 1 with a width of
        ' 332: 332 - 80 - 50 = 202, and with the second box 202 - (40 + 50) = 112.
        boxLeft = Me.Width - boxWidth - _box1LabelWidth
        If _showSecondBox Then boxLeft -= (boxWidth2 + _box2LabelWidth)

        With Me.FirstUnitBox
            ' The read-only text box and the editable NumericUpDown take the same place. Only one
            ' of each pair is visible, chosen by _readOnlyValue.
            .Visible = _readOnlyValue
            .Top = 0
            .Width = boxWidth
            .Left = boxLeft
            .Font = Me.Font
        End With

        With Me.FirstValueBox
            .Visible = Not _readOnlyValue
            .Top = 0
            .Width = boxWidth
            .Left = boxLeft
            .Font = Me.Font
        End With

        ' Seconde zone visible ou non ?
        If _showSecondBox Then
            With Me.SecondUnitBox
                .Visible = _readOnlyValue
                .Top = 0
                ' The second pair starts after the first box plus the room kept for its unit
                ' label.
                .Left = Me.FirstUnitBox.Left + Me.FirstUnitBox.Width + Unit1LabelWidth
                .Width = boxWidth2
                .Font = Me.Font
            End With

            With Me.SecondValueBox
                .Visible = Not _readOnlyValue
                .Top = 0
                .Left = Me.FirstValueBox.Left + Me.FirstValueBox.Width + Unit1LabelWidth
                .Width = boxWidth2
                .Font = Me.Font
            End With
        Else
            Me.SecondValueBox.Visible = False
            Me.SecondUnitBox.Visible = False
        End If
    End Sub

    ' Dessine les libelles du controle.
    Private Sub RenderCustomLabel(ByVal dc As System.Drawing.Graphics)
        ' Draw the Label!
        Dim rc As New Rectangle
        With rc
            Dim isEnabled As Boolean = Me.Enabled
            ' Make a brush for rendering the text
            Dim brush As System.Drawing.SolidBrush
            If isEnabled Then
                brush = New System.Drawing.SolidBrush(Me.ForeColor)
            Else
                brush = New System.Drawing.SolidBrush(System.Drawing.SystemColors.GrayText)
            End If

            ' Draw the Text...
            .X = 0
            .Y = 0
            ' The caption takes the space left of the boxes. FirstUnitBox and FirstValueBox share
            ' the same Left, so either one gives the edge.
            .Width = Me.FirstUnitBox.Left
            .Height = Me.Height

            ' _stringFormat is shared with the unit labels, which force Near below. The caption
            ' alignment must therefore be set again on every paint.
            Me._stringFormat.Alignment = Me._labelAlignment
            Me._stringFormat.LineAlignment = StringAlignment.Center
            dc.DrawString(Me._Text, Me.Font, brush, rc, _stringFormat)

            If (Me._LabelUnderLine) Then
                Dim LineSelectedControl As System.Drawing.Graphics
                ' The underline runs along the bottom pixel row, under the caption area only.
                Dim onePoint As System.Drawing.Point = New System.Drawing.Point(0, Me.Height - 1)
                Dim twoPoint As System.Drawing.Point = New System.Drawing.Point(rc.Width, Me.Height - 1)
                LineSelectedControl = dc

                Using pen As Pen = New Pen(Me._lineColor)
                    ' Draw line to screen.
                    LineSelectedControl.DrawLine(pen, onePoint, twoPoint)
                End Using
            End If

            ' Draw the label string 1 (First field)
            .X = CInt(Me.FirstUnitBox.Left + Me.FirstUnitBox.Width) + 2
            ' The unit label starts 2 pixels after its box, and its width is reduced by 4, leaving
            ' a 2-pixel margin on each side.
            .Y = 0
            .Width = _box1LabelWidth - 4
            .Height = Me.Height

            Me._stringFormat.Alignment = StringAlignment.Near
            _stringFormat.LineAlignment = StringAlignment.Center
            ' Next, draw the string
            dc.DrawString(Me._label1Text, Me.Font, brush, rc, _stringFormat)

            If _showSecondBox Then
                ' Draw the label string 2 (Second field)
                .X = CInt(Me.SecondUnitBox.Left + Me.SecondUnitBox.Width) + 2
                .Y = 0
                .Width = _box2LabelWidth - 4
                .Height = Me.Height

                Me._stringFormat.Alignment = StringAlignment.Near
                _stringFormat.LineAlignment = StringAlignment.Center
                ' Next, draw the string
                dc.DrawString(Me._label2Text, Me.Font, brush, rc, _stringFormat)
            End If

            ' The brush is created on every paint and must be released here. The pen is released
            ' by its Using block.
            brush.Dispose()
        End With
    End Sub

    ' Cette procedure prepare les data du controle en fonction de la valeur (duree en minutes)
    Private Sub ApplyInternalData()

        Dim currentHours As Integer
        Dim currentMinutes As Integer

        ' Raised while the boxes are being filled from the stored duration, and lowered again once
        ' the display is refreshed.
        Me._isObjBinding = True

        ' Each branch sets the box maxima before the values are assigned below.
        ' NumericUpDown.Value throws ArgumentOutOfRangeException when it falls outside
        ' Minimum..Maximum, and the default Maximum is 100. In HourMinute the hours box goes up to
        ' 8784 (527040 / 60) and the minutes box to 59. In Day the first box goes up to 366
        ' (527040 / 1440).
        Select Case _boxUnit
            Case eDurationBoxUnit.HourMinute
                ' Avoir les heures et les minutes depuis la valeur totale
                currentHours = _duration \ 60
                ' Example: 135 minutes gives 2 hours and 15 minutes.
                currentMinutes = _duration Mod 60

                ' Assigner
                Me.FirstValueBox.Maximum = 8784
                Me.SecondValueBox.Maximum = 59

            ' Integer division drops the rest. 2000 minutes shows as 1 day, and the remaining 560
            ' minutes are not displayed but stay in _duration.
            Case eDurationBoxUnit.Day
                ' Avoir les jours depuis la valeur totale
                currentHours = _duration \ 1440
                currentMinutes = 0

                ' Assigner 
                Me.FirstValueBox.Maximum = 366

            ' Any other unit shows zero in both boxes and keeps whatever maxima the boxes already
            ' had.
            Case Else
                currentHours = 0
                currentMinutes = 0

        End Select

        ' Asssigner les autres
        Me.FirstValueBox.Value = currentHours
        Me.SecondValueBox.Value = currentMinutes
        ' The read-only text boxes mirror the same numbers, so switching ReadOnly never needs a
        ' recompute.
        Me.FirstUnitBox.Text = CStr(currentHours)
        Me.SecondUnitBox.Text = CStr(currentMinutes)
        Me.Invalidate()
        Me._isObjBinding = False
    End Sub
#End Region

#Region " Proprietes "
    <System.ComponentModel.Browsable(False), _
        System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
        Public ReadOnly Property Text() As String
        Get
            Return ""
        End Get
    End Property

    <System.ComponentModel.DefaultValue(0), System.ComponentModel.Browsable(False)> _
    Public Property BoxDuration() As Integer
        Get
            Return _duration
        End Get
        Set(ByVal Value As Integer)
            ' Values outside _minDuration.._maxDuration are clamped, not rejected. With the
            ' defaults, -5 becomes 0 and 600000 becomes 527040.
            If Value < _minDuration Then
                Value = _minDuration
            ElseIf Value > _maxDuration Then
                Value = _maxDuration
            End If

            _duration = Value
            ApplyInternalData()
        End Set
    End Property


    <System.ComponentModel.Category("Box"),
    System.ComponentModel.DefaultValue(GetType(eDurationBoxUnit), "HourMinute"),
    System.ComponentModel.Description("Unité de durée en saisie.")>
    Public Property BoxUnit() As eDurationBoxUnit
        Get
            Return _boxUnit
        End Get
        Set(ByVal Value As eDurationBoxUnit)
            _boxUnit = Value
            ApplyInternalData()
        End Set
    End Property

    <System.ComponentModel.Category("Box"), _
    System.ComponentModel.DefaultValue(GetType(System.Windows.Forms.BorderStyle), "Fixed3D"), _
    System.ComponentModel.Description("Style de la bordure du controle.")> _
    Public Property BorderStyle() As System.Windows.Forms.BorderStyle
        Get
            Return Me.FirstValueBox.BorderStyle
        End Get
        Set(ByVal Value As System.Windows.Forms.BorderStyle)
            Me.FirstValueBox.BorderStyle = Value
            Me.SecondValueBox.BorderStyle = Value
            Me.FirstUnitBox.BorderStyle = Value
            Me.SecondUnitBox.BorderStyle = Value
            Me.Invalidate()
        End Set
    End Property

    <System.ComponentModel.Category("Box"), System.ComponentModel.Localizable(True), _
        System.ComponentModel.DefaultValue(80), _
        System.ComponentModel.Description("Largeur de la partie 'Unité 1' du controle.")> _
    Public Property Box1Width() As Integer
        Get
            Return _box1Width
        End Get
        Set(ByVal Value As Integer)
            ' The new width takes effect on the next paint, when UpdateControlSize runs.
            _box1Width = Value

            ' Update the control surface
            Me.Invalidate()
        End Set
    End Property

    <System.ComponentModel.Category("Box"), System.ComponentModel.Localizable(True), _
        System.ComponentModel.DefaultValue(40), _
        System.ComponentModel.Description("Largeur de la partie 'Unité 2' du controle.")> _
    Public Property Box2Width() As Integer
        Get
            Return _box2Width
        End Get
        Set(ByVal Value As Integer)
            _box2Width = Value

            ' Update the control surface
            Me.Invalidate()
        End Set
    End Property

    ' Libelle devant la boite de saisie
    <System.ComponentModel.Category("Libellé"), System.ComponentModel.Localizable(True), _
        System.ComponentModel.DefaultValue(""), _
        System.ComponentModel.Description("Texte du libellé devant la boite de saisie de la valeur.")> _
    Public Property LabelText() As String
        Get
            Return _Text
        End Get
        Set(ByVal Value As String)
            _Text = Value

            ' Update the control surface
            Me.Invalidate()
        End Set
    End Property

    ' Libelle derriere la boite de saisie 1
    <System.ComponentModel.Category("Libellé"), System.ComponentModel.Localizable(True), _
        System.ComponentModel.DefaultValue(""), _
        System.ComponentModel.Description("Texte du libellé derrière la boite de saisie 1.")> _
    Public Property Unit1LabelText() As String
        Get
            Return _label1Text
        End Get
        Set(ByVal Value As String)
            _label1Text = Value

            ' Update the control surface
            Me.Invalidate()
        End Set
    End Property

    ' Libelle derriere la boite de saisie 2
    <System.ComponentModel.Category("Libellé"), System.ComponentModel.Localizable(True), _
        System.ComponentModel.DefaultValue(""), _
        System.ComponentModel.Description("Texte du libellé derrière la boite de saisie 2.")> _
    Public Property Unit2LabelText() As String
        Get
            Return _label2Text
        End Get
        Set(ByVal Value As String)
            _label2Text = Value

            ' Update the control surface
            Me.Invalidate()
        End Set
    End Property

    ' Soulignement du libelle
    <System.ComponentModel.Category("Libellé"), _
    System.ComponentModel.DefaultValue(True),
    System.ComponentModel.Description("Indique si le libellé doit être souligné.")>
    Public Property LabelUnderLine() As Boolean
        Get
            Return Me._LabelUnderLine
        End Get
        Set(ByVal Value As Boolean)
            Me._LabelUnderLine = Value

            ' Update the control surface
            Me.Invalidate()
        End Set
    End Property

    ' Taille du libelle 1
    <System.ComponentModel.Category("Libellé"), System.ComponentModel.Localizable(True), _
         System.ComponentModel.DefaultValue(50), _
         System.ComponentModel.Description("Largeur de la partie 'libellé Unité 1' du controle.")> _
     Public Property Unit1LabelWidth() As Integer
        Get
            Return _box1LabelWidth
        End Get
        Set(ByVal Value As Integer)
            _box1LabelWidth = Value

            ' Update the control surface
            Me.Invalidate()
        End Set
    End Property

    ' Taille du libelle 2
    <System.ComponentModel.Category("Libellé"), System.ComponentModel.Localizable(True), _
        System.ComponentModel.DefaultValue(50), _
        System.ComponentModel.Description("Largeur de la partie 'libellé Unité 2' du controle.")> _
    Public Property Unit2LabelWidth() As Integer
        Get
            Return _box2LabelWidth
        End Get
        Set(ByVal Value As Integer)
            _box2LabelWidth = Value

            ' Update the control surface
            Me.Invalidate()
        End Set
    End Property

    ' Alignement du libelle
    <System.ComponentModel.Category("Libellé"), _
        System.ComponentModel.DefaultValue(GetType(System.Drawing.StringAlignment), "Near"), _
        System.ComponentModel.Description("Alignement horizontal du libellé.")>
    Public Property LabelAlignment() As System.Drawing.StringAlignment
        Get
            Return _labelAlignment
        End Get
        Set(ByVal Value As System.Drawing.StringAlignment)
            _labelAlignment = Value
            ' Update the control surface
            Me.Invalidate()
        End Set
    End Property

    'Propriété     Description
    'BoxBackColor     Indique la couleur d'arrière - plan de la boite de saisie.
    '********************************************************************
    <System.ComponentModel.Category("Couleurs"),
    System.ComponentModel.DefaultValue(GetType(Color), "Window"),
    System.ComponentModel.Description("Indique la couleur d'arrière-plan de la boite de saisie.")>
    Public ReadOnly Property BoxBackColor() As Color
        Get
            Return _boxBackColor
        End Get
    End Property

    'Propriété     Description
    'BoxForeColor     Indique la couleur du texte de la valeur dans la boite de saisie
    '********************************************************************
    '   Gestion des couleurs
    <System.ComponentModel.Category("Couleurs"),
    System.ComponentModel.DefaultValue(GetType(Color), "WindowText"),
    System.ComponentModel.Description("Indique la couleur du texte de la valeur dans la boite de saisie.")>
    Public Property BoxForeColor() As Color
        Get
            Return _boxForeColor
        End Get
        Set(ByVal Value As Color)
            _boxForeColor = Value
            ' Only the editable boxes take this colour. The read-only boxes use BoxRoForeColor.
            Me.FirstValueBox.ForeColor = Value
            Me.SecondValueBox.ForeColor = Value
        End Set
    End Property

    ' Propriété             Description
    '********************************************************************
    'BoxRoBackColor     Indique la couleur d'arrière - plan de la boite de saisie lorsque le contrôle est en lecture seule.
    <System.ComponentModel.Category("Couleurs"),
    System.ComponentModel.DefaultValue(GetType(Color), "LemonChiffon"),
    System.ComponentModel.Description("Indique la couleur d'arrière-plan de la boite de saisie lorsque le controle est en lecture seule.")>
    Public Property BoxRoBackColor() As Color
        Get
            Return _boxROBackColor
        End Get
        Set(ByVal Value As Color)
            ' Read-only colours apply only to the unit text boxes, which are the ones shown in
            ' read-only mode.
            _boxROBackColor = Value
            Me.FirstUnitBox.BackColor = Value
            Me.SecondUnitBox.BackColor = Value
        End Set
    End Property

    'Propriété     Description
    'BoxRoForeColor     Indique la couleur du texte de la valeur dans la boite de saisie lorsque le contrôle  est en lecture seule.
    '********************************************************************

    <System.ComponentModel.Category("Couleurs"),
    System.ComponentModel.DefaultValue(GetType(Color), "Black"),
    System.ComponentModel.Description("Indique la couleur du texte de la valeur dans la boite de saisie lorsque le controle est en lecture seule.")>
    Public ReadOnly Property BoxRoForeColor() As Color
        Get
            Return _boxRoForeColor
        End Get
     End Property

    'Propriété       Description
    'LineColor      Indique la couleur de la ligne sous le libellé
    <System.ComponentModel.Category("Couleurs"),
            System.ComponentModel.DefaultValue(GetType(Color), "Window"),
    System.ComponentModel.Description("Indique la couleur de la ligne sous le libellé.")>
    Public Property LineColor() As Color
        Get
            Return _lineColor
        End Get
        Set(ByVal Value As Color)
            Me._lineColor = Value
            Me.Invalidate()
        End Set
    End Property

    <System.ComponentModel.Category("Box"), 
    System.ComponentModel.DefaultValue(False), 
    System.ComponentModel.Description("indique si la valeur est en lecture seule.")>
    Public Property [ReadOnly]() As Boolean
        Get
            Return _readOnlyValue
        End Get
        Set(ByVal Value As Boolean)
            _readOnlyValue = Value

            ' Switch some elements...
            Me.FirstUnitBox.Visible = Value
            ' OnPaint applies the same visibility again from _readOnlyValue, so both places must
            ' stay in agreement.
            Me.SecondUnitBox.Visible = Value
            Me.FirstValueBox.Visible = Not Value
            Me.SecondValueBox.Visible = Not Value
            ' Set style
            Me.SetStyle(ControlStyles.Selectable, Not Value)
        End Set
    End Property

#End Region

#Region " Autres methodes "
    'Methode Bind d'acces aux donnees de l'objet qui suivra la colonne source
    Public Sub BindData(ByVal DataSource As Object, ByVal DataMember As String)
        ' The binding targets the control's BoxDuration member and reads DataMember from
        ' DataSource. The Format handler below converts null values.
        objBinding = New Binding("BoxDuration", DataSource, DataMember)

        ' Add binding
        Me.DataBindings.Add(Me.objBinding)

        ' Add some extra code to catch the formatting event
        AddHandler objBinding.Format, AddressOf Binding_Format
        AddHandler objBinding.Parse, AddressOf Binding_Parse
    End Sub

#End Region

#Region "    Events    "

    Public Event LeftButtonClick As EventHandler
    Public Shadows Event KeyPress As System.Windows.Forms.KeyPressEventHandler
    Public Shadows Event KeyDown As System.Windows.Forms.KeyEventHandler
    Public Shadows Event KeyUp As System.Windows.Forms.KeyEventHandler
    Public Shadows Event Validating As System.ComponentModel.CancelEventHandler
    Public Shadows Event Validated As EventHandler

#End Region
#Region " Interne methode "

    Private Sub Binding_Format(ByVal sender As Object, ByVal cevent As System.Windows.Forms.ConvertEventArgs)
        ' A database null is shown as a zero duration.
        If IsDBNull(cevent.Value) Then cevent.Value = 0
    End Sub

    Private Sub Binding_Parse(ByVal sender As Object, ByVal cevent As System.Windows.Forms.ConvertEventArgs)
    End Sub

#End Region

    Protected Overrides Sub OnPaint(ByVal pe As System.Windows.Forms.PaintEventArgs)

        ' Scale components based on DPI:
        ' Graphic units for custom painting are 1/96th of an inch.
        ' Based on this size, the value is adjusted up 
        ' by the ratio between the Graphics object reported value, and the current units
        ' More information: http://msdn.microsoft.com/library/en-us/dnwinforms/html/windowsdpi.asp

        If Me.ParentForm IsNot Nothing Then
            ' An empty CurrentAutoScaleDimensions means no scaling information, so sizes stay as
            ' designed.
            Dim nullState As Boolean = Me.ParentForm.CurrentAutoScaleDimensions.IsEmpty
            If nullState Then
                Me._dpiAspectXRatio = 1.0F
                Me._dpiAspectYRatio = 1.0F
            Else
                If Me.ParentForm.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font Then
                    ' Scale off of the font settings... This only handles font size
                    Me._dpiAspectXRatio = Me.ParentForm.CurrentAutoScaleDimensions.Width / _DPIASPECTUNIT_FONTFACTOR_
                    ' Example: dimensions of 7 × 15 give ratios 7 / 6 ≈ 1.17 and 15 / 13 ≈ 1.15.
                    Me._dpiAspectYRatio = Me.ParentForm.CurrentAutoScaleDimensions.Height / _DPIASPECTUNIT_HEIGHTFACTOR_

                ElseIf Me.ParentForm.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi Then
                    ' Base 1/96th of an inch
                    Me._dpiAspectXRatio = CSng(Me.ParentForm.CurrentAutoScaleDimensions.Width / 96.0F)
                    ' Example: 120 dpi gives 120 / 96 = 1.25.
                    Me._dpiAspectYRatio = CSng(Me.ParentForm.CurrentAutoScaleDimensions.Height / 96.0F)
                Else
                    '... No changes, we are using the default unit values.
                    Me._dpiAspectXRatio = 1.0F
                    Me._dpiAspectYRatio = 1.0F
                End If
            End If
        Else
            Me._dpiAspectXRatio = 1.0F
            Me._dpiAspectYRatio = 1.0F
        End If

        ' Definition du controle (hauteur pour le moment)
        Me.Height = Me.FirstValueBox.Height

        ' Doit restaurer la position des zones de saisie
        UpdateControlSize()

        ' Drawing on own or system
        Me.RenderCustomLabel(pe.Graphics)

    End Sub

    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        MyBase.OnResize(e)
        ' Layout is recomputed only in OnPaint through UpdateControlSize, so a resize just
        ' requests a repaint.
        Invalidate()
    End Sub


    Private Sub FirstValueBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles FirstValueBox.KeyDown
        ' Propager
        RaiseEvent KeyDown(Me, e)

        ' Traiter le keydown
        If Not e.Handled Then
            ' KeyDown is forwarded first, so an outer handler that sets Handled stops the Enter,
            ' Escape and Ctrl+A handling below.
            Select Case e.KeyValue
                Case Keys.Enter
                    ' Enter moves to the next control in tab order only when the check passes.
                    ' Otherwise focus stays in the first box.
                    If ValidatesDestinationAreas() Then
                        Me.ParentForm.SelectNextControl(Me, True, True, True, True)
                    Else
                        FirstValueBox.Focus()
                    End If

                    e.Handled = True
                    Exit Sub

                Case Keys.Escape
                    ' Escape refills the boxes from the stored duration, dropping what was typed.
                    ApplyInternalData()

                    e.Handled = True
                    Exit Sub

                Case Keys.A
                    If e.Control Then
                        Dim len As Integer = CType(sender, NumericUpDown).ToString().Length
                        CType(sender, NumericUpDown).Select(0, len)

                        e.Handled = True
                    End If

            End Select
        End If
    End Sub

    ''' <summary>
    ''' Reads the typed boxes back into the duration in minutes. A total outside the bounds is
    ''' refused and the stored duration kept. In days, the minutes beyond whole days are kept.
    ''' </summary>
    Private Function ValidatesDestinationAreas() As Boolean
        Dim minutes As Integer
        Select Case _boxUnit
            Case eDurationBoxUnit.HourMinute
                minutes = CInt(Me.FirstValueBox.Value) * 60 + CInt(Me.SecondValueBox.Value)
            Case eDurationBoxUnit.Day
                minutes = CInt(Me.FirstValueBox.Value) * 1440 + _duration Mod 1440
            Case Else
                minutes = _duration
        End Select
        If minutes < _minDuration OrElse minutes > _maxDuration Then
            Return False
        End If
        _duration = minutes
        Return True
    End Function

    Private Sub FirstValueBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles FirstValueBox.Validating
        ' A failed check cancels validation and keeps focus. The outer Validating is raised only
        ' when the check passes.
        If Not ValidatesDestinationAreas() Then
            e.Cancel = True
        Else
            RaiseEvent Validating(Me, e)
        End If
    End Sub

    Private Sub FirstValueBox_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles FirstValueBox.Validated
        ' L'evenement doit etre propage
        RaiseEvent Validated(Me, e)
    End Sub

    Private Sub FirstValueBox_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles FirstValueBox.GotFocus
        If Me.FirstValueBox.ReadOnly Then
            Try
                ' A read-only first box passes focus on to the next control. The Try block ignores
                ' failures, such as there being no parent form.
                Me.ParentForm.SelectNextControl(Me, True, True, True, True)
                Me.ParentForm.ActiveControl.Focus()
            Catch
            End Try
        Else
            Dim len As Integer = CType(sender, NumericUpDown).ToString().Length
            CType(sender, NumericUpDown).Select(0, len)
        End If
    End Sub

    ''' <summary>
    ''' The unit text boxes are display-only, so focus arriving there is moved on to the next
    ''' control.
    ''' </summary>
    Private Sub UnitBox_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles FirstUnitBox.GotFocus, SecondUnitBox.GotFocus
        Try
            Me.ParentForm.SelectNextControl(Me, True, True, True, True)
            Me.ParentForm.ActiveControl.Focus()
        Catch
        End Try
    End Sub

End Class
