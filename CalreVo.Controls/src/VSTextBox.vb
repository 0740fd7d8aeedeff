' Builds a user control that hosts an inner TextBox and holds the settings for a label, units,
' number validation and up to three side buttons. The constructor first creates the inner box and
' then applies default styles, colors, data-type limits and the current culture's number format.
' UpdateAutoScale derives horizontal and vertical scale factors from the parent form, LoadImages
' fetches images from the assembly's resources for the buttons that are turned on, and
' ClampToScreen picks a screen position for a pop-up. Dispose releases the string format and the
' button images this control holds.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Resources
Imports System.Text.RegularExpressions

Partial Public Class VSTextBox
    Inherits UserControl

#Region "Private Member"

    Private _components As IContainer
    ''' <summary>
    ''' The box the user types into. InitializeStyles sets its colors, so it must already exist when
    ''' that method runs.
    ''' </summary>
    Friend WithEvents InnerBox As TextBox

    Private _colorManager As VSColorManager

    ''' <summary>
    ''' Taken from CultureInfo.CurrentCulture once, when the control is constructed.
    ''' </summary>
    Private _numberFormat As NumberFormatInfo        ' Current culture's number format info
    Private _boxLeft As Integer = -1
    Private _boxWidth As Integer = 100
    Private _displayFormat As String = ""
    Private _validationRegex As Regex
    Private _dataEntryValidated As Boolean = True

    Protected _BoxText As String = ""

    Private _labelText As String = ""
    Private _labelAlignment As StringAlignment        ' Text Alignment
    Private _stringFormat As StringFormat            ' Display String Format
    Private _labelUnderLine As Boolean = True
    Private _labelFont As Font
    Private _backgroundColor As Color
    Private _boxForeColor As Color
    Private _boxRoBackColor As Color
    Private _boxRoForeColor As Color
    Private _lineColor As Color
    Private _leftUnit As String = ""
    Private _rightUnit As String = ""
    ''' <summary>
    ''' Becomes True once LoadImages has run, even when some images could not be found.
    ''' </summary>
    Private _imagesLoaded As Boolean = False
    Private _primaryButtonImage As Image = Nothing
    Private _secondaryButtonImage As Image = Nothing
    Private _hasPrimaryButton As Boolean = False
    Private _hasSecondaryButton As Boolean = False
    Private _primaryButtonEnabled As Boolean = True
    Private _secondaryButtonEnabled As Boolean = True
    Private _leftButtonBounds As Rectangle
    Private _secondaryButtonBounds As Rectangle
    Private _primaryButtonPressed As Boolean = False
    Private _secondaryButtonPressed As Boolean = False
    Private _dataType As eTextBoxDataType            ' Data type for validation
    Private _decimalPlaces As Integer
    Private _formatInitialized As Boolean = False
    Private _minValue As Integer
    Private _maxValue As Integer
    Private _zeroBehavior As eTextBoxZero            ' Zero attribute
    Private _thousandsVisible As Boolean = False
    Private _toolTip As ToolTip                      ' Tool tip object
    Private _decimalPointPressed As Boolean = False
    Private _autoscaling As Boolean = True
    Private _readOnly As Boolean = False
    ''' <summary>
    ''' Shared, so a value set on one instance applies to every instance of the control.
    ''' </summary>
    Private Shared _msgIncorrectValue As String = ""
    Private Shared _msgMinMax As String = ""
    Private Shared _contextMenuItemText As String = ""
    Private _dataBinding As Binding
    Private _tertiaryButtonBounds As Rectangle
    Private _tertiaryButtonImage As Image
    Private _hasTertiaryButton As Boolean = False
    Private _tertiaryButtonEnabled As Boolean = True
    Private _tertiaryButtonPressed As Boolean = False
    Private _buttonSpacing As Integer = 6
    ''' <summary>
    ''' When True and only the tertiary button is on, LoadImages still loads the secondary button's
    ''' image.
    ''' </summary>
    Private _keepSecondaryButtonSpace As Boolean = True
    Private _selectOnFocus As Boolean = False
    ''' <summary>
    ''' Horizontal and vertical scale factors written by UpdateAutoScale. A value of 1.0 means no
    ''' scaling.
    ''' </summary>
    Private _scaleFactor As Single = 1.0F
    Private _scaleHeight As Single = 1.0F
    Private _contextMenu As ContextMenuStrip         ' Short cut menu
    Private _toolTipText As String = String.Empty
    Private Const _maxTextLength As Integer = 2500
    Private _keyPressHandler As KeyPressEventHandler
    Private _keyDownHandler As KeyEventHandler
    Private _keyUpHandler As KeyEventHandler
    Private _validatingHandler As CancelEventHandler
    Private _customCancelHandler As VSCancelEventHandler
    Private _validatedHandler As EventHandler

#End Region ' Private Member

#Region "Public Constructor"

    ''' <summary>
    ''' InitializeComponent must run first, because InitializeStyles writes InnerBox.BackColor and
    ''' ForeColor and would fail on a box that does not exist yet.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call
        InitializeStyles()
    End Sub

#End Region

    Private Sub InitializeComponent()
        _components = New System.ComponentModel.Container()
        Me.InnerBox = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        Me.InnerBox.Location = New System.Drawing.Point(0, 0)
        Me.InnerBox.Name = "InnerBox"
        Me.InnerBox.Size = New System.Drawing.Size(100, 20)
        Me.InnerBox.TabIndex = 0
        Me.Controls.Add(Me.InnerBox)
        Me.Name = "VSTextBox"
        Me.Size = New System.Drawing.Size(200, 20)
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' The string format and the images are disposed only when disposing is True. Each reference is
    ''' then set to Nothing, so a repeated call skips them. The base Dispose runs last.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso _components IsNot Nothing Then
            _components.Dispose()
        End If
        If disposing Then
            If _stringFormat IsNot Nothing Then _stringFormat.Dispose()
            If _primaryButtonImage IsNot Nothing Then _primaryButtonImage.Dispose()
            If _secondaryButtonImage IsNot Nothing Then _secondaryButtonImage.Dispose()
            If _tertiaryButtonImage IsNot Nothing Then _tertiaryButtonImage.Dispose()
            _stringFormat = Nothing
            _primaryButtonImage = Nothing
            _secondaryButtonImage = Nothing
            _tertiaryButtonImage = Nothing
        End If
        MyBase.Dispose(disposing)
    End Sub

#Region "Methods Define"

    Private Sub InitializeStyles()
        ' The control paints itself, with background erasing done inside WM_PAINT and drawing
        ' double-buffered, which reduces flicker.
        Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.DoubleBuffer, True)

        _stringFormat = New StringFormat()
        _labelAlignment = StringAlignment.Near
        ' The label font starts as the control's font at construction time.
        _labelFont = Me.Font
        With _stringFormat
            .Alignment = StringAlignment.Near
            .LineAlignment = StringAlignment.Center
            ' Label text that does not fit stays on one line and is cut with an ellipsis.
            .Trimming = StringTrimming.EllipsisCharacter
            .FormatFlags = StringFormatFlags.NoWrap
        End With

        _leftButtonBounds = New Rectangle(0, 0, 0, 0)
        _secondaryButtonBounds = New Rectangle(0, 0, 0, 0)
        _tertiaryButtonBounds = New Rectangle(0, 0, 0, 0)

        _backgroundColor = SystemColors.Window
        _boxForeColor = SystemColors.WindowText
        _boxRoBackColor = Color.FromArgb(248, 248, 248)
        _boxRoForeColor = Color.Black
        _lineColor = SystemColors.Window
        InnerBox.BackColor = _backgroundColor
        InnerBox.ForeColor = _boxForeColor

        ' By default the text is a plain string, with 2 decimal places and a range from 0 to
        ' Integer.MaxValue for numeric use.
        _dataType = eTextBoxDataType.String
        _zeroBehavior = eTextBoxZero.ZeroYesHide
        _decimalPlaces = 2
        _minValue = 0
        _maxValue = Integer.MaxValue

        ' New color manager
        _colorManager = New VSColorManager()
        ' Get current number format info
        _numberFormat = CultureInfo.CurrentCulture.NumberFormat
        _readOnly = False
    End Sub

    ''' <summary>
    ''' Returns the screen point for the pop-up's top-left corner. It starts at the control's
    ''' client area and shifts left or up so the pop-up stays inside the working area of its screen.
    ''' Example: working width 1920, pop-up 300 wide, control left at 1700 gives 2000 &gt; 1920,
    ''' so X = 1620.
    ''' </summary>
    Private Function ClampToScreen(ByVal popupSize As Size, ByVal area As Rectangle) As Point
        ' The pop-up is anchored to the secondary button's bounds in screen coordinates, on the
        ' screen that contains them. While those bounds are still empty, this is the control's
        ' top-left client corner.
        Dim screenBounds As Rectangle = Me.RectangleToScreen(_secondaryButtonBounds)
        Dim workArea As Rectangle = Screen.FromRectangle(screenBounds).WorkingArea
        Dim result As New Point()

        ' This compares against the working area's Right and Bottom, so it also holds when the
        ' working area does not start at 0,0.
        If screenBounds.Left + popupSize.Width <= workArea.Right Then
            result.X = screenBounds.Left
        Else
            result.X = workArea.Right - popupSize.Width
        End If

        ' When the pop-up would run past the bottom, it is lifted so its bottom edge meets the
        ' working area's bottom.
        If screenBounds.Top + popupSize.Height > workArea.Bottom Then
            result.Y = workArea.Bottom - popupSize.Height
        Else
            result.Y = screenBounds.Top
        End If
        Return result
    End Function

    Private Sub UpdateAutoScale()
        If Not _autoscaling Then
            _scaleFactor = 1.0F
            _scaleHeight = 1.0F
            Return
        End If

        ' Without a parent form, or with empty autoscale dimensions, there is nothing to scale
        ' against, so both factors stay at 1.0.
        If Me.ParentForm Is Nothing OrElse Me.ParentForm.CurrentAutoScaleDimensions.IsEmpty Then
            _scaleFactor = 1.0F
            _scaleHeight = 1.0F
            Return
        End If

        ' In Font mode the dimensions are divided by a 6 by 13 base. Example: dimensions of 7 by
        ' 15 give a width factor of 7/6 ≈ 1.167 and a height factor of 15/13 ≈ 1.154.
        If Me.ParentForm.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font Then
            _scaleFactor = Me.ParentForm.CurrentAutoScaleDimensions.Width / 6.0F
            _scaleHeight = Me.ParentForm.CurrentAutoScaleDimensions.Height / 13.0F
        ElseIf Me.ParentForm.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi Then
            ' In Dpi mode the base is 96. Example: 144 by 144 gives 1.5 for both factors.
            _scaleFactor = Me.ParentForm.CurrentAutoScaleDimensions.Width / 96.0F
            _scaleHeight = Me.ParentForm.CurrentAutoScaleDimensions.Height / 96.0F
        Else
            ' Any other AutoScaleMode, such as None or Inherit, leaves the control unscaled.
            _scaleFactor = 1.0F
            _scaleHeight = 1.0F
        End If
    End Sub

    ''' <summary>
    ''' Loads an image only when its button is turned on and no image is held yet, so repeated calls
    ''' do not reload. One ResourceManager is created on first need and reused for the later images.
    ''' When a button is off, its image reference is cleared.
    ''' </summary>
    Private Sub LoadImages()
        Dim icon As Icon = Nothing
        Dim resources As ResourceManager = Nothing

        If _hasPrimaryButton Then
            If _primaryButtonImage Is Nothing Then
                resources = New ResourceManager(StringTable.cmj(45771), Me.GetType().Assembly)
                ' The primary and tertiary images are stored as icons and converted to bitmaps. A
                ' missing resource comes back as Nothing and leaves the image empty. A resource of
                ' another type makes CType throw.
                icon = CType(resources.GetObject(StringTable.cmj(45743)), Icon)
                If icon IsNot Nothing Then
                    _primaryButtonImage = icon.ToBitmap()
                Else
                    _primaryButtonImage = Nothing
                End If
            End If
        Else
            _primaryButtonImage = Nothing
        End If

        ' The secondary button's image is needed both for that button and for the tertiary
        ' button when the secondary button's space is kept.
        If _hasSecondaryButton OrElse (_hasTertiaryButton AndAlso _keepSecondaryButtonSpace) Then
            If _secondaryButtonImage Is Nothing Then
                ' Reuses the manager if the primary image already created it.
                If resources Is Nothing Then
                    resources = New ResourceManager(StringTable.cmj(45771), Me.GetType().Assembly)
                End If
                ' Unlike the other two, the secondary image is cast straight to Image with no icon
                ' conversion.
                _secondaryButtonImage = CType(resources.GetObject(StringTable.cmj(45728)), Image)
            End If
        Else
            _secondaryButtonImage = Nothing
        End If

        If _hasTertiaryButton Then
            If _tertiaryButtonImage Is Nothing Then
                If resources Is Nothing Then
                    resources = New ResourceManager(StringTable.cmj(45771), Me.GetType().Assembly)
                End If
                icon = CType(resources.GetObject(StringTable.cmj(45753)), Icon)
                If icon IsNot Nothing Then
                    _tertiaryButtonImage = icon.ToBitmap()
                Else
                    _tertiaryButtonImage = Nothing
                End If
            End If
        Else
            _tertiaryButtonImage = Nothing
        End If

        ' Marks the load as done whether or not each image was found.
        _imagesLoaded = True
    End Sub

#End Region ' Methods Define

End Class
