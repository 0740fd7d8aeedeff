' Implements a Windows Forms user control that holds one date value and shows it through a date
' text box and a time text box, with a context menu built from the designer container. The
' constructor creates the child controls and then applies defaults. BoxDate and BoxTime both write
' the single _dateValue field and then call UpdateTextBoxes, so the visible text is refreshed from
' that field. MinDate and MaxDate keep an ordered range, and BoxDate uses that range to clamp what
' it stores. The caption, layout and colour settings only store their values and call Invalidate
' to request a repaint.
#Region " Imports "
Imports System.Text.RegularExpressions
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Globalization
Imports System.Drawing.Drawing2D
#End Region

Partial Public Class VSDateTimeBox
    Inherits System.Windows.Forms.UserControl

#Region " Constructeur "
    ''' <summary>
    ''' InitializeComponent must run first so that both text boxes and the context menu exist before
    ''' InitializeDefaults runs.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        InitializeDefaults()
    End Sub
#End Region

#Region " Déclarations "

#Region " - Controls "
    Private _components As System.ComponentModel.IContainer
    Friend WithEvents DateTextBox As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Shadows the inherited ContextMenu member with a ContextMenuStrip of the same name.
    ''' InitializeComponent passes the component container to its constructor, so the strip is added
    ''' to that container.
    ''' </summary>
    Friend Shadows WithEvents ContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents TimeTextBox As System.Windows.Forms.TextBox
#End Region

#Region " - Variables - "
    Private _colorManager As VSColorManager
    Private _dateFormatInfo As DateTimeFormatInfo
#End Region

#Region " - Propriétés - "
    ''' <summary>
    ''' The single backing value for both the date part and the time part; BoxTime reads and writes
    ''' only its time of day.
    ''' </summary>
    Private _dateValue As Date

    Private _dataType As eDateTimeBoxDataType
    Private _dateFormat As String
    Private _timeFormat As String
    Private _dateTimeFormat As String

    ''' <summary>
    ''' Holds the regular expression for input checking; it is declared alongside the date, time and
    ''' combined format strings.
    ''' </summary>
    Private _inputPattern As Regex

#Region " Layout "
    Private _boxLeft As Int32 = -1
    Private _boxWidth As Int32 = 80
    Private _timeBoxWidth As Int32 = 36
    Private _caption As String = ""
    Private _captionAlignment As StringAlignment
    Private _stringFormat As StringFormat
    Private _labelUnderLine As Boolean = True

    Private _labelFont As System.Drawing.Font
#End Region

#Region " Couleurs "
    Private _boxBackColorValue As Color
    Private _boxForeColor As Color
    Private _boxRoBackColor As Color
    Private _boxRoForeColorValue As Color
    Private _leftTextForeColor As Color
    Private _lineColor As Color
#End Region

    Private _calendar As VSPickerCalendar

    Private _calButtonsVisible As Boolean = False
    Private _calendarOpen As Boolean = False

#Region " Couleurs du calendrier "
    Private _calBackColorValue As Color
    Private _calForeColorValue As Color
    Private _calTitleBackValue As Color
    Private _calTitleForeValue As Color
    Private _calTrailingForeValue As Color
    Private _calShowWeekNumbersValue As Boolean
#End Region

#Region " Gestion des images "
    Private _imagesLoaded As Boolean = False
    Private _buttonImage As Image
    Private _buttonBounds As Rectangle
    Private _dateClicked As Boolean = False
    Private _timeButtonImage As Image
    Private _timeButtonBounds As Rectangle
#End Region

    Private _timeButtonPressed As Boolean = False
    Private _timeBtnVisible As Boolean = True
    Private _dayNameShown As Boolean = False
    Private _displayText As String = ""
    Private _selectOnFocus As Boolean = False

#Region " Gestion de la plage de date acceptée "
    Private _minDate As Date
    Private _maxDate As Date
#End Region

#Region " Time values "
    ''' <summary>
    ''' Created at declaration, so it is never Nothing when instance code first runs.
    ''' </summary>
    Private _timeSlots As List(Of VSTimeSlot) = New List(Of VSTimeSlot)()
    Private _creneau As Int16 = 30
#End Region

#Region "  Gestion du menu contextualisé  "
    Private _previousMenuItem As ToolStripMenuItem
    Private _clearMenuItem As ToolStripMenuItem

    Private _firstMenuItemBase As ToolStripItem
    Private _highlightedItem As ToolStripItem = Nothing
#End Region

    Private _hasFocus As Boolean = False
    Private _repeatCount As Integer = 0
    Private _widthScale As Single = 1.0F
    Private _heightScale As Single = 1.0F

#Region "  Variables de cache  "
    Private _binding As Binding
#End Region

#Region " Textes partagés "
    ''' <summary>
    ''' Declared Shared, so one copy of each text is used by every instance of the control.
    ''' </summary>
    Private Shared _txtMinuteSingulier As String
    Private Shared _txtMinutePluriel As String
    Private Shared _txtHeureSingulier As String
    Private Shared _txtHeurePluriel As String
    Private Shared _msgIncorrectValue As String
    Private Shared _msgIncorrectTime As String
    Private Shared _minMaxMessage As String
#End Region

    ''' <summary>
    ''' VB date literals are month/day/year, so this is 1 January 1900, the same value as the lowest
    ''' MinDate allowed.
    ''' </summary>
    Private Const _defaultDate As Date = #1/1/1900#

    Private _afficheEcart As Boolean
    Private _baseHour As Integer
    Private _otherBox As VSDateTimeBox

#Region " Gestionnaires "
    Private _enterHandler As EventHandler
    Private _keyPressHandler As KeyPressEventHandler
    Private _keyDownHandler As KeyEventHandler
    Private _keyUpHandler As KeyEventHandler
#End Region

#End Region

#End Region

#Region " Designer "
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Me.DateTextBox = New System.Windows.Forms.TextBox()
        Me.TimeTextBox = New System.Windows.Forms.TextBox()
        Me.ContextMenu = New System.Windows.Forms.ContextMenuStrip(Me._components)
        Me.SuspendLayout()
        '
        'DateTextBox
        '
        Me.DateTextBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.DateTextBox.Font = New System.Drawing.Font(Global.StringTable.cmj(35089), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DateTextBox.Location = New System.Drawing.Point(118, 8)
        Me.DateTextBox.Name = Global.StringTable.cmj(35098)
        Me.DateTextBox.Size = New System.Drawing.Size(88, 20)
        Me.DateTextBox.TabIndex = 0
        '
        'TimeTextBox
        '
        Me.TimeTextBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TimeTextBox.Font = New System.Drawing.Font(Global.StringTable.cmj(35089), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TimeTextBox.Location = New System.Drawing.Point(234, 7)
        Me.TimeTextBox.Name = Global.StringTable.cmj(35125)
        Me.TimeTextBox.Size = New System.Drawing.Size(36, 20)
        Me.TimeTextBox.TabIndex = 1
        Me.TimeTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'ContextMenu
        '
        Me.ContextMenu.AutoSize = False
        Me.ContextMenu.MaximumSize = New System.Drawing.Size(500, 200)
        Me.ContextMenu.Name = Global.StringTable.cmj(35084)
        Me.ContextMenu.ShowImageMargin = False
        Me.ContextMenu.ShowItemToolTips = False
        Me.ContextMenu.Size = New System.Drawing.Size(50, 200)
        Me.ContextMenu.Renderer = New cms_Renderer()
        '
        'VSDateTimeBox
        '
        Me.Controls.Add(Me.TimeTextBox)
        Me.Controls.Add(Me.DateTextBox)
        Me.Name = Global.StringTable.cmj(35107)
        Me.Size = New System.Drawing.Size(300, 40)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
#End Region

#Region " Propriétés "

    ''' <summary>
    ''' Read-only and hidden from the designer. It returns only the date box content, so any time
    ''' shown in TimeTextBox is not part of it.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows ReadOnly Property Text() As String
        Get
            Return DateTextBox.Text
        End Get
    End Property

    <Browsable(False), DefaultValue(GetType(Date), "#01/01/1900#")>
    Public Property BoxDate() As Date
        Get
            Return _dateValue
        End Get
        Set(ByVal value As Date)
            ' The 1900-01-01 value is exempt from clamping. For example, with a range of
            ' 2000-01-01 to 2010-12-31, setting 1995-06-01 stores 2000-01-01, while 1900-01-01 is
            ' stored unchanged.
            If value <> _defaultDate Then
                If value < _minDate Then
                    value = _minDate
                ElseIf value > _maxDate Then
                    value = _maxDate
                End If
            End If
            _dateValue = value
            UpdateTextBoxes()
        End Set
    End Property

    <Browsable(False), DefaultValue(GetType(Date), "#01/01/1900#"), Description("Valeur en heures uniquement (A utiliser avec BoxDataType=Time).")>
    Public Property BoxTime() As Date
        Get
            ' Rebuilds the time on day one of the calendar. For example, a stored 14:30 gives 870
            ' minutes, and the result is Date.MinValue plus 870 minutes, so the date part is
            ' thrown away.
            Return Date.MinValue.AddMinutes(_dateValue.TimeOfDay.TotalMinutes)
        End Get
        Set(ByVal value As Date)
            ' Keeps only the time of day and anchors it to _defaultDate. Because this bypasses
            ' BoxDate, no min/max clamping takes place.
            _dateValue = _defaultDate.AddMinutes(value.TimeOfDay.TotalMinutes)
            UpdateTextBoxes()
        End Set
    End Property

    <Category("Box"), DefaultValue(GetType(eDateTimeBoxDataType), "Date"), Description("Type de données de la valeur contenue dans ce controle.")>
    Public Property BoxDataType() As eDateTimeBoxDataType
        Get
            Return _dataType
        End Get
        Set(ByVal value As eDateTimeBoxDataType)
            ' ApplyBoxDataType runs before UpdateTextBoxes so the text is rebuilt under the new
            ' data type. Clearing _imagesLoaded before Invalidate means the repaint no longer sees
            ' the images as loaded.
            _dataType = value
            ApplyBoxDataType()
            UpdateTextBoxes()
            _imagesLoaded = False
            Me.Invalidate()
        End Set
    End Property

    <Category("Box"), DefaultValue(GetType(Date), "#01/01/1900#"), Description("Valeur minimale autorisée en saisie.")>
    Public Property MinDate() As Date
        Get
            Return _minDate
        End Get
        Set(ByVal value As Date)
            ' Values below 1900-01-01 are replaced by that floor. Only an accepted value can push
            ' _maxDate upward; the floor branch leaves _maxDate as it is.
            If value >= New Date(1900, 1, 1) Then
                _minDate = value
                ' Keeps min no greater than max. For example, with a max in 2005, setting a min in
                ' 2010 moves both to that 2010 date.
                If _maxDate < value Then
                    _maxDate = value
                End If
            Else
                _minDate = New Date(1900, 1, 1)
            End If
        End Set
    End Property

    <Category("Box"), DefaultValue(GetType(Date), "#12/31/2999#"), Description("Valeur maximale autorisée en saisie.")>
    Public Property MaxDate() As Date
        Get
            Return _maxDate
        End Get
        Set(ByVal value As Date)
            ' Mirrors MinDate: values above 2999-12-31 become that ceiling. An accepted value that
            ' falls below _minDate pulls _minDate down to match it.
            If value <= New Date(2999, 12, 31) Then
                _maxDate = value
                If _minDate > value Then
                    _minDate = value
                End If
            Else
                _maxDate = New Date(2999, 12, 31)
            End If
        End Set
    End Property

    <Category("Box"), DefaultValue(GetType(System.Windows.Forms.BorderStyle), "FixedSingle"), Description("Style de la bordure du controle.")>
    Public Shadows Property BorderStyle() As System.Windows.Forms.BorderStyle
        Get
            Return DateTextBox.BorderStyle
        End Get
        Set(ByVal value As System.Windows.Forms.BorderStyle)
            ' Applies only to DateTextBox; TimeTextBox keeps the FixedSingle style set in
            ' InitializeComponent.
            DateTextBox.BorderStyle = value
            Me.Invalidate()
        End Set
    End Property

    <Category("Box"), DefaultValue(GetType(HorizontalAlignment), "Left"), Description("Alignement horizontal de la partie date.")>
    Public Property TextAlign() As HorizontalAlignment
        Get
            Return DateTextBox.TextAlign
        End Get
        Set(ByVal value As HorizontalAlignment)
            ' Affects only the date box; TimeTextBox stays centred as set in InitializeComponent.
            DateTextBox.TextAlign = value
            Me.Invalidate()
        End Set
    End Property

    <Category("Libellé"), Localizable(True), DefaultValue(""), Description("Texte du libellé devant la boite de saisie de la valeur.")>
    Public Property LabelText() As String
        Get
            Return _caption
        End Get
        Set(ByVal value As String)
            ' Like the other caption and layout setters here, this only stores the value and
            ' invalidates. Child boxes are not moved or resized directly at this point.
            _caption = value
            Me.Invalidate()
        End Set
    End Property

    <Category("Libellé"), DefaultValue(""), Description("Fonte du libellé.")>
    Public Property LabelFont() As System.Drawing.Font
        Get
            Return _labelFont
        End Get
        Set(ByVal value As System.Drawing.Font)
            _labelFont = value
            Me.Invalidate()
        End Set
    End Property

    <Category("Libellé"), DefaultValue(True), Description("Indique si le libellé doit être souligné.")>
    Public Property LabelUnderLine() As Boolean
        Get
            Return _labelUnderLine
        End Get
        Set(ByVal value As Boolean)
            _labelUnderLine = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Defaults to -1 instead of a position; the value is stored as given without any range check.
    ''' </summary>
    <Category("Box"), DefaultValue(-1), Description("Position gauche de la partie 'boite' du controle.")>
    Public Property BoxLeft() As Integer
        Get
            Return _boxLeft
        End Get
        Set(ByVal value As Integer)
            _boxLeft = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Stored without validation, so zero or negative widths are accepted as they are.
    ''' </summary>
    <Category("Box"), Localizable(True), DefaultValue(80), Description("Largeur de la partie 'date' du controle.")>
    Public Property BoxWidth() As Integer
        Get
            Return _boxWidth
        End Get
        Set(ByVal value As Integer)
            _boxWidth = value
            Me.Invalidate()
        End Set
    End Property

    <Category("Box"), Localizable(True), DefaultValue(36), Description("Largeur de la partie 'heure' du controle.")>
    Public Property TimeBoxWidth() As Integer
        Get
            Return _timeBoxWidth
        End Get
        Set(ByVal value As Integer)
            _timeBoxWidth = value
            Me.Invalidate()
        End Set
    End Property

    <Category("Libellé"), DefaultValue(GetType(StringAlignment), "Near"), Description("Alignement horizontal du libellé.")>
    Public Property LabelAlignment() As StringAlignment
        Get
            Return _captionAlignment
        End Get
        Set(ByVal value As StringAlignment)
            ' The value is kept in _captionAlignment; _stringFormat is a separate field and is not
            ' updated by this setter.
            _captionAlignment = value
            Me.Invalidate()
        End Set
    End Property

#End Region

End Class
