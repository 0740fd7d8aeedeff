' A Windows Forms user control pairs an upper-case code text box with a read-only label text box
' and a small radio button, all placed at fixed positions on one line. The constructor builds the
' children first and then applies the default colors, formats and numeric range, and hooks the
' mouse and enabled-state handlers. Disposal goes through two entry points: the overridden
' Dispose(Boolean) sends a first disposing call to the public Dispose. The public Dispose clears
' the caches, the color manager and the binding handlers, then re-enters the override through the
' base Dispose to release the child components.
#Region "Imports"

Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Data
Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports System.Globalization


#End Region

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class VsCodeLibellePicker
    Inherits System.Windows.Forms.UserControl

#Region "Déclarations"


    ''' <summary>
    ''' Container of the designer components; only Dispose(Boolean) releases it, and only when
    ''' disposing.
    ''' </summary>
    Private _components As System.ComponentModel.IContainer
    Friend WithEvents CodeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents LabelTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SelectRadioButton As System.Windows.Forms.RadioButton

    Private _colorManager As VSColorManager
    Private _numberFormat As NumberFormatInfo

    Private _boxLeft As Integer = -1

    Private _boxWidth As Integer = 100

    Private _displayFormat As String = ""
    Private _validationRegex As Regex
    Private _entryValidated As Boolean = True

    ''' <summary>
    ''' Protected, so derived controls can read and set the box text directly.
    ''' </summary>
    Protected _BoxText As String = ""

    Private _defaultText As String = ""

    Private _labelAlign As StringAlignment
    Private _stringFormat As StringFormat
    Private _labelUnderLine As Boolean = True

    Private _boxBackColor As Color
    Private _boxForeColor As Color
    Private _boxRoBackColor As Color
    Private _boxRoForeColor As Color
    Private _lineColor As Color
    Private _leftUnit As String = ""
    Private _rightUnit As String = ""
    Private _imagesLoaded As Boolean = False
    Private _leftButtonImage As Image = Nothing
    Private _rightButtonImage As Image = Nothing
    Private _leftButtonVisible As Boolean = False
    Private _rightButtonVisible As Boolean
    Private _leftButtonEnabled As Boolean = True
    Private _rightButtonEnabled As Boolean = True
    Private _leftButtonBounds As Rectangle
    Private _rightButtonBounds As Rectangle
    Private _leftButtonPressed As Boolean = False
    Private _rightButtonPressed As Boolean = False
    Private _dataType As eTextBoxDataType
    Private _decimalDigits As Integer

    Private _formatInitialized As Boolean = False
    Private _minValue As Integer
    Private _maxValue As Integer
    Private _zeroDisplay As eTextBoxZero
    Private _thousandsVisible As Boolean = False
    Private _toolTip As ToolTip
    Private _decimalKeyDown As Boolean = False
    Private _autoscaling As Boolean = True
    Private _readOnly As Boolean = False
    ''' <summary>
    ''' Shared, so these message texts are common to every instance of the control.
    ''' </summary>
    Private Shared _msgIncorrectValue As String = ""
    Private Shared _msgMinMax As String = ""
    Private Shared _copyMessage As String = ""
    Private _dataBinding As Binding
    Private _rightButton2Bounds As Rectangle
    Private _rightButton2Pressed As Boolean = False
    Private _rightButton2Image As Image
    Private _buttonSpacing As Integer = 6
    Private _keepRightButtonSpace As Boolean = False
    Private _selectOnFocus As Boolean = False
    ''' <summary>
    ''' Both scale factors start at 1, which leaves sizes unchanged until they are set.
    ''' </summary>
    Private _scaleX As Single = 1.0!
    Private _scaleY As Single = 1.0!
    Private _contextMenu As ContextMenuStrip
    Private _dataSet As DataSet
    Private _tableName As String = ""
    Private _pickerForm As IfrmPickerCodeLib
    Private _codeColumnName As String = String.Empty
    Private _labelColumnName As String = String.Empty
    Private _colorColumn As String = "Libellé"
    Private _codeLocalisation As String = String.Empty
    Private _helpText As String = String.Empty
    Private _titrePicker As String = ""
    Private _baseFilter As String = ""
    Private _selectionnable As Boolean = False
    Private _codeTextFocused As Boolean
    Private _labelTextFocused As Boolean = False
    Private _isSelected As Boolean = False
    Private _libelleSeul As Boolean = False
    Private _autoCheck As Boolean = False
    Private _afficheCouleur As Boolean = False

    ''' <summary>
    ''' Besides holding the entries, a non-Nothing value tells Dispose(Boolean) that the public
    ''' Dispose has not yet run.
    ''' </summary>
    Private _codeOptions As New SortedList(Of Integer, CodeEntry)
    Private _cachedItems As New SortedList(Of Integer, FilterEntry)

    Private _isLoading As Boolean = False
    Private _hasCustomValidation As Boolean = False
    Private _backgroundImage As Image = Nothing
    Private _libelleBoxWidth As Integer = 150

    Private _colorValue As Color = Color.White
    Private _labelText As String = String.Empty
    Private _hoverBackColor As Color = Color.LightSkyBlue
    Private _activeBackColor As Color = SystemColors.Control
    Private _checkBoxBounds As Rectangle = New Rectangle(0, 2, 150, 18)
    Private _lastCode As String = String.Empty
    Private _isSelecting As Boolean = False
    Private _selectionPressed As Boolean = False

#End Region

#Region "Inits"

    ''' <summary>
    ''' InitializeComponent must run first, because InitializeDefaults colors CodeTextBox and
    ''' attaches handlers to the child controls it creates.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        InitializeDefaults()
    End Sub

    ''' <summary>
    ''' When disposing is False, as from a finalizer, the redirect is skipped and only the base
    ''' Dispose runs.
    ''' </summary>
    <DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' While the caches are still set, the public Dispose has not run yet; it clears them
        ' and then comes back here through the base Dispose.
        If disposing AndAlso _codeOptions IsNot Nothing Then
            Dispose()
            ' Without this Return, the rest would dispose the components and the base a second
            ' time, since the public Dispose has already done both.
            Return
        End If
        ' The Finally clause still disposes the base if disposing the components throws.
        Try
            If (disposing) Then
                If _components IsNot Nothing Then _components.Dispose()
            End If
        Finally : MyBase.Dispose(disposing)
        End Try
    End Sub

    <DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.CodeTextBox = New TextBox
        Me.LabelTextBox = New TextBox
        Me.SelectRadioButton = New RadioButton
        Me.SuspendLayout()
        '
        'txt_Code
        '
        With Me.CodeTextBox
            .BorderStyle = BorderStyle.FixedSingle
            .CharacterCasing = CharacterCasing.Upper
            .Location = New Point(148, 2)
            .Name = "txt_Code"
            .Size = New Size(100, 20)
            .TabIndex = 0
        End With
        '
        'txt_Libelle
        '
        With Me.LabelTextBox
            .BackColor = Color.LemonChiffon
            .BorderStyle = BorderStyle.FixedSingle
            .Location = New Point(255, 2)
            .Name = "txt_Libelle"
            .ReadOnly = True
            .Size = New Size(176, 20)
            .TabIndex = 1
            .TabStop = False
        End With
        '
        'rdo_Code
        '
        With Me.SelectRadioButton
            .AutoCheck = False
            .BackColor = Color.Transparent
            .Location = New Point(3, 3)
            .Name = "rdo_Code"
            .Size = New Size(14, 20)
            .TabIndex = 2
            .TabStop = True
            .UseVisualStyleBackColor = False
        End With
        '
        'VsCodeLibellePicker
        '
        Me.AutoScaleDimensions = New SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = AutoScaleMode.Font
        Me.Controls.Add(Me.LabelTextBox)
        Me.Controls.Add(Me.CodeTextBox)
        Me.Controls.Add(Me.SelectRadioButton)
        Me.Name = "VsCodeLibellePicker"
        Me.Size = New Size(494, 23)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    ''' <summary>
    ''' Default values of the properties, as they declare them, and the handlers of the child
    ''' controls.
    ''' </summary>
    Private Sub InitializeDefaults()
        ' The control paints itself, and double buffering draws each frame off screen before
        ' showing it.
        Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.DoubleBuffer, True)
        _colorManager = New VSColorManager()
        ' The current culture's number format is read once here, so a later culture change does
        ' not reach this instance.
        _numberFormat = CultureInfo.CurrentCulture.NumberFormat
        nfi = _numberFormat
        ' Text is centered vertically, stays on one line and ends with an ellipsis when it is too
        ' long.
        _stringFormat = New StringFormat With {.LineAlignment = StringAlignment.Center, .Trimming = StringTrimming.EllipsisCharacter, .FormatFlags = StringFormatFlags.NoWrap}
        _labelAlign = StringAlignment.Near
        _boxBackColor = SystemColors.Window
        _boxForeColor = SystemColors.WindowText
        _boxRoBackColor = Color.LemonChiffon
        _boxRoForeColor = Color.Black
        _lineColor = SystemColors.Window
        _dataType = eTextBoxDataType.String
        _zeroDisplay = eTextBoxZero.ZeroYesHide
        _minValue = 0
        ' By default the allowed range runs from 0 to Int32.MaxValue.
        _maxValue = Int32.MaxValue
        ' InitializeComponent gives colors only to LabelTextBox, so CodeTextBox gets its normal
        ' colors here.
        CodeTextBox.BackColor = _boxBackColor
        CodeTextBox.ForeColor = _boxForeColor
        AddHandler SelectRadioButton.CheckedChanged, AddressOf OnCheckBoxCheckedChanged
        ' All three children share the same handlers, so a press or release on any of them reaches
        ' HandleMouseDown and HandleMouseUp.
        For Each child As Control In New Control() {CodeTextBox, LabelTextBox, SelectRadioButton}
            AddHandler child.MouseDown, AddressOf HandleMouseDown
            AddHandler child.MouseUp, AddressOf HandleMouseUp
        Next
        AddHandler Me.EnabledChanged, AddressOf ResetAndRepaint
    End Sub

    ''' <summary>
    ''' Clears the caches, the color manager and the binding handlers, then calls the base
    ''' Dispose, so the control itself is disposed as well.
    ''' </summary>
    Public Overloads Sub Dispose()
        ' _codeOptions must be Nothing before MyBase.Dispose runs, so the re-entered
        ' Dispose(Boolean) goes on to dispose the components instead of redirecting back here.
        If _codeOptions IsNot Nothing Then
            _codeOptions.Clear()
            _codeOptions = Nothing
        End If
        If _cachedItems IsNot Nothing Then
            _cachedItems.Clear()
            _cachedItems = Nothing
        End If
        ' An exception from the color manager is swallowed, so the binding handlers and the base
        ' are still released.
        Try
            If _colorManager IsNot Nothing Then
                _colorManager.Dispose()
            End If
        Catch ex As Exception
        End Try
        If _dataBinding IsNot Nothing Then
            Try
                ' The handler pair removed depends on the value of _dataType when Dispose runs;
                ' for example, Decimal removes FormatDecimalValue and ParseBoundValue.
                Select Case _dataType
                    Case eTextBoxDataType.Integer
                        RemoveHandler _dataBinding.Format, AddressOf FormatIntegerValue
                        RemoveHandler _dataBinding.Parse, AddressOf ParseFormattedValue
                    Case eTextBoxDataType.Decimal
                        RemoveHandler _dataBinding.Format, AddressOf FormatDecimalValue
                        RemoveHandler _dataBinding.Parse, AddressOf ParseBoundValue
                    Case Else
                        RemoveHandler _dataBinding.Format, AddressOf FormatNullAsEmpty
                        RemoveHandler _dataBinding.Parse, AddressOf IgnoreConvert
                End Select
            Catch ex As Exception
            End Try
        End If
        ' The base Dispose calls the overridden Dispose(True), which now finds no caches and
        ' disposes _components and the base control.
        MyBase.Dispose()
    End Sub

#End Region

End Class
