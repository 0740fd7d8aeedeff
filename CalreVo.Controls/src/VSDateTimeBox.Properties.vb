' Exposes the designer-facing settings of a date and time entry control and sets up its starting
' state. The Box colour setters store a value and push it to the two inner text boxes only when it
' matches the current read-only state. The ReadOnly setter swaps the boxes between the normal and
' read-only colour pairs, so the stored fields feed both paths. Calendar colours and flags are
' only stored here and trigger no redraw. A linked reference box runs SyncWithReference on each of
' its Validated events, which can move this box's date forward and records a base minute count.
Option Strict On
Option Explicit On
Option Infer On

Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Reflection
Imports System.Globalization
Imports System.Resources

Partial Public Class VSDateTimeBox
    Inherits System.Windows.Forms.UserControl

#Region "Variables privées"
    ' Classes supplémentaires
    ' Informations sur le format

    ' GDI/GDI+

    ' Calendrier

    'boutons
    'Heure

    'jour de la semaine

    'date max et min
    'plage horaire et creneau horaire

#End Region

#Region "Propriétés"

    ''' <summary>
    ''' The colour is stored even while the boxes are read-only, so that leaving read-only mode
    ''' brings it back; it reaches the text boxes at once only in editable mode.
    ''' </summary>
    <Category("Couleurs"), DefaultValue(GetType(Color), "Window"), Description("Indique la couleur d'arrière-plan de la boite de saisie.")> _
    Public Property BoxBackColor() As Color
        Get
            Return _boxBackColorValue
        End Get
        Set(ByVal value As Color)
            _boxBackColorValue = value
            ' ReadOnly on the date box stands for both boxes, because the ReadOnly setter always
            ' changes them together.
            If Not DateTextBox.ReadOnly Then
                DateTextBox.BackColor = value
                TimeTextBox.BackColor = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Follows the BoxBackColor pattern: applied now only when editable, otherwise kept for when
    ''' ReadOnly is turned off.
    ''' </summary>
    <Category("Couleurs"), DefaultValue(GetType(Color), "WindowText"), Description("Indique la couleur du texte de la valeur dans la boite de saisie.")> _
    Public Property BoxForeColor() As Color
        Get
            ' This property is backed by _boxForeColor, which the ReadOnly setter uses as the normal
            ' text colour.
            Return _boxForeColor
        End Get
        Set(ByVal value As Color)
            _boxForeColor = value
            If Not DateTextBox.ReadOnly Then
                DateTextBox.ForeColor = value
                TimeTextBox.ForeColor = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Mirrors BoxBackColor for the read-only state. The DefaultValue text is the same RGB triple
    ''' that InitializeDefaults sets, so the designer treats the starting colour as the default and
    ''' does not serialize it.
    ''' </summary>
    <Category("Couleurs"), DefaultValue(GetType(Color), "248, 248, 248"), Description("Indique la couleur d'arrière-plan de la boite de saisie lorsque le controle est en lecture seule.")> _
    Public Property BoxRoBackColor() As Color
        Get
            ' This property is backed by _boxRoBackColor, which the ReadOnly setter uses as the
            ' read-only background.
            Return _boxRoBackColor
        End Get
        Set(ByVal value As Color)
            _boxRoBackColor = value
            If DateTextBox.ReadOnly Then
                DateTextBox.BackColor = value
                TimeTextBox.BackColor = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Applied immediately only while read-only; otherwise the ReadOnly setter picks it up when
    ''' read-only is turned on.
    ''' </summary>
    <Category("Couleurs"), DefaultValue(GetType(Color), "Black"), Description("Indique la couleur du texte de la valeur dans la boite de saisie lorsque le controle est en lecture seule.")> _
    Public Property BoxRoForeColor() As Color
        Get
            Return _boxRoForeColorValue
        End Get
        Set(ByVal value As Color)
            _boxRoForeColorValue = value
            If DateTextBox.ReadOnly Then
                DateTextBox.ForeColor = value
                TimeTextBox.ForeColor = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The setter only stores the value and does not invalidate, so a new colour shows only on a
    ''' later repaint.
    ''' </summary>
    <Category("Couleurs"), DefaultValue(GetType(Color), "Window"), Description("Indique la couleur de la ligne sous le libellé.")> _
    Public Property LineColor() As Color
        Get
            Return _lineColor
        End Get
        Set(ByVal value As Color)
            _lineColor = value
        End Set
    End Property

    ''' <summary>
    ''' The calendar colour setters only store their value and cause no repaint; the colours take
    ''' effect only when other code reads these fields.
    ''' </summary>
    <Category("Couleurs"), DefaultValue(GetType(Color), "LemonChiffon"), Description("indique la couleur d'arrière-plan du calendrier.")> _
    Public Property CalBackColor() As Color
        Get
            Return _calBackColorValue
        End Get
        Set(ByVal value As Color)
            _calBackColorValue = value
        End Set
    End Property

    <Category("Couleurs"), DefaultValue(GetType(Color), "Black"), Description("Indique la couleur du texte dans le calendrier.")> _
    Public Property CalForeColor() As Color
        Get
            Return _calForeColorValue
        End Get
        Set(ByVal value As Color)
            _calForeColorValue = value
        End Set
    End Property

    <Category("Couleurs"), DefaultValue(GetType(Color), "Gold"), Description("Indique la couleur d'arrière-plan du titre du calendrier.")> _
    Public Property CalTitleBackColor() As Color
        Get
            Return _calTitleBackValue
        End Get
        Set(ByVal value As Color)
            _calTitleBackValue = value
        End Set
    End Property

    <Category("Couleurs"), DefaultValue(GetType(Color), "Black"), Description("Indique la couleur du texte du titre dans le calendrier.")> _
    Public Property CalTitleForeColor() As Color
        Get
            Return _calTitleForeValue
        End Get
        Set(ByVal value As Color)
            _calTitleForeValue = value
        End Set
    End Property

    <Category("Couleurs"), DefaultValue(GetType(Color), "Palegoldenrod"), Description("Indique la couleur des jours en dehors du mois affiché dans le calendrier.")> _
    Public Property CalTrailingForeColor() As Color
        Get
            Return _calTrailingForeValue
        End Get
        Set(ByVal value As Color)
            _calTrailingForeValue = value
        End Set
    End Property

    ''' <summary>
    ''' Stored without invalidating, like LineColor.
    ''' </summary>
    <Category("Couleurs"), DefaultValue(GetType(Color), "RoyalBlue"), Description("Indique la couleur du texte affiché à gauche de la zone de saisie.")> _
    Public Property LeftTextForeColor() As Color
        Get
            Return _leftTextForeColor
        End Get
        Set(ByVal value As Color)
            _leftTextForeColor = value
        End Set
    End Property

    ''' <summary>
    ''' The getter reads only the date box, so the reported value is DateTextBox.ReadOnly even if
    ''' TimeTextBox was changed on its own.
    ''' </summary>
    <Category("Box"), DefaultValue(False), Description("indique si la valeur est en lecture seule.")> _
    Public Property [ReadOnly]() As Boolean
        Get
            Return DateTextBox.ReadOnly
        End Get
        Set(ByVal value As Boolean)
            DateTextBox.ReadOnly = value
            TimeTextBox.ReadOnly = value
            ' Clearing the Selectable style while read-only keeps the control from being picked as
            ' a focus target; turning read-only off restores it.
            SetStyle(ControlStyles.Selectable, Not value)
            ' Both branches write all four colours, so the boxes show the pair for the new state
            ' no matter which colour setters ran before.
            If value Then
                DateTextBox.BackColor = _boxRoBackColor
                DateTextBox.ForeColor = _boxRoForeColorValue
                TimeTextBox.BackColor = _boxRoBackColor
                TimeTextBox.ForeColor = _boxRoForeColorValue
            Else
                DateTextBox.BackColor = _boxBackColorValue
                DateTextBox.ForeColor = _boxForeColor
                TimeTextBox.BackColor = _boxBackColorValue
                TimeTextBox.ForeColor = _boxForeColor
            End If
            ' Invalidate marks the control for repainting and Refresh forces that repaint at once,
            ' so the new look appears immediately.
            Invalidate()
            Refresh()
        End Set
    End Property

    <Category("Box"), DefaultValue(False), Description("Indique si le nom du jour est affiché.")> _
    Public Property DayNameVisible() As Boolean
        Get
            Return _dayNameShown
        End Get
        Set(ByVal value As Boolean)
            ' These display toggles invalidate so the painted layout is redrawn with or without
            ' the element.
            _dayNameShown = value
            Invalidate()
        End Set
    End Property

    <Category("Box"), DefaultValue(False), Description("Indique si le bouton de picker des heures est visible.")> _
    Public Property TimeBtnVisible() As Boolean
        Get
            Return _timeBtnVisible
        End Get
        Set(ByVal value As Boolean)
            _timeBtnVisible = value
            Invalidate()
        End Set
    End Property

    <Category("Calendrier"), DefaultValue(False), Description("Indique si les boutons de raccourci seront affichés à coté du calendrier.")> _
    Public Property CalButtonsVisible() As Boolean
        Get
            Return _calButtonsVisible
        End Get
        Set(ByVal value As Boolean)
            _calButtonsVisible = value
            Invalidate()
        End Set
    End Property

    <Category("Calendrier"), DefaultValue(False), Description("Indique si les numéros de semaine seront affichés.")> _
    Public Property CalShowWeekNumbers() As Boolean
        Get
            Return _calShowWeekNumbersValue
        End Get
        Set(ByVal value As Boolean)
            ' Unlike the other calendar flags, this setter does not invalidate.
            _calShowWeekNumbersValue = value
        End Set
    End Property

    ''' <summary>
    ''' Reports whether the calendar is open; hidden from the designer and never serialized.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property CalendarOpened() As Boolean
        Get
            Return _calendarOpen
        End Get
    End Property

    ''' <summary>
    ''' The text properties are Shared, so a value set through any instance applies to every
    ''' VSDateTimeBox in the process.
    ''' </summary>
    <Browsable(False), Localizable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shared Property Txt_Heure_Singulier() As String
        Get
            Return _txtHeureSingulier
        End Get
        Set(ByVal value As String)
            _txtHeureSingulier = value
        End Set
    End Property

    <Browsable(False), Localizable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shared Property Txt_Heure_Pluriel() As String
        Get
            Return _txtHeurePluriel
        End Get
        Set(ByVal value As String)
            _txtHeurePluriel = value
        End Set
    End Property

    <Browsable(False), Localizable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shared Property Txt_Minute_Singulier() As String
        Get
            Return _txtMinuteSingulier
        End Get
        Set(ByVal value As String)
            _txtMinuteSingulier = value
        End Set
    End Property

    <Browsable(False), Localizable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shared Property Txt_Minute_Pluriel() As String
        Get
            Return _txtMinutePluriel
        End Get
        Set(ByVal value As String)
            _txtMinutePluriel = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shared Property Msg_IncorrectTime() As String
        Get
            Return _msgIncorrectTime
        End Get
        Set(ByVal value As String)
            _msgIncorrectTime = value
        End Set
    End Property

    <Browsable(False), Localizable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shared Property Msg_IncorrectValue() As String
        Get
            Return _msgIncorrectValue
        End Get
        Set(ByVal value As String)
            _msgIncorrectValue = value
        End Set
    End Property

    <Browsable(False), Localizable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shared Property Msg_MinMax() As String
        Get
            Return _minMaxMessage
        End Get
        Set(ByVal value As String)
            _minMaxMessage = value
        End Set
    End Property

    ''' <summary>
    ''' The getter hands out the list itself, so callers that add to or remove from it change the
    ''' control's time slots directly.
    ''' </summary>
    <Browsable(False), Localizable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Plages() As List(Of VSTimeSlot)
        Get
            Return _timeSlots
        End Get
        Set(ByVal value As List(Of VSTimeSlot))
            _timeSlots = value
        End Set
    End Property

    ''' <summary>
    ''' Minutes between entries of the time list, and also the offset SyncWithReference adds to the
    ''' reference date; with 30, a 09:00 reference moves this box to 09:30.
    ''' </summary>
    <Category("Box"), DefaultValue(30), Description("Le creneau horaire dans la liste de sélection d'une heure.")> _
    Public Property Creneau() As Short
        Get
            Return _creneau
        End Get
        Set(ByVal value As Short)
            _creneau = value
        End Set
    End Property

    <Category("Box"), DefaultValue(False), Description("Sélection automatique des textes sur la prise de focus")> _
    Public Property SelectOnFocus() As Boolean
        Get
            Return _selectOnFocus
        End Get
        Set(ByVal value As Boolean)
            _selectOnFocus = value
        End Set
    End Property

    ''' <summary>
    ''' Turned on or off by Controle_Reference whenever a reference box is linked or cleared.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Affiche_Ecart() As Boolean
        Get
            Return _afficheEcart
        End Get
        Set(ByVal value As Boolean)
            _afficheEcart = value
        End Set
    End Property

    ''' <summary>
    ''' Minutes since midnight of the reference box's time, written by SyncWithReference; 14:45
    ''' gives 14 * 60 + 45 = 885.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Heure_Base() As Integer
        Get
            Return _baseHour
        End Get
        Set(ByVal value As Integer)
            _baseHour = value
        End Set
    End Property

    ''' <summary>
    ''' Linking a box subscribes SyncWithReference to its Validated event and first unhooks the
    ''' previous box, so at most one reference drives this box at a time. Assigning Nothing unhooks
    ''' the old box and turns Affiche_Ecart off.
    ''' </summary>
    Public Property Controle_Reference() As VSDateTimeBox
        Get
            Return _otherBox
        End Get
        Set(ByVal value As VSDateTimeBox)
            If value IsNot Nothing Then
                ' Without this check, assigning the same box again would add a second
                ' subscription, and SyncWithReference would run twice for each validation.
                If _otherBox IsNot value Then
                    If _otherBox IsNot Nothing Then
                        RemoveHandler _otherBox.Validated, AddressOf SyncWithReference
                    End If
                    ' The handler is added only when the box differs from the current one.
                    AddHandler value.Validated, AddressOf SyncWithReference
                End If
                ' Linking any box, whether new or the same, turns the gap display flag on.
                _afficheEcart = True
            Else
                If _otherBox IsNot Nothing Then
                    RemoveHandler _otherBox.Validated, AddressOf SyncWithReference
                End If
                _afficheEcart = False
            End If
            ' Assigned last, because the handler removal above needs the previous box still held
            ' in the field.
            _otherBox = value
        End Set
    End Property

#End Region

#Region "Evènements généraux"

    ''' <summary>
    ''' Runs after the reference box validates. If the reference date is strictly later than this
    ''' one, this date becomes the reference plus Creneau minutes: a 10:00 reference with this box
    ''' at 09:00 and Creneau 30 gives 10:30. An equal or earlier reference leaves this date
    ''' unchanged.
    ''' </summary>
    Private Sub SyncWithReference(ByVal sender As Object, ByVal e As EventArgs)

        If Date.Compare(Controle_Reference.BoxDate, Me.BoxDate) > 0 Then

            Me.BoxDate = Controle_Reference.BoxDate.AddMinutes(Creneau)

        End If

        ' Invalidate(True) also repaints child controls. Heure_Base is updated even when the date
        ' did not move.
        Invalidate(True)
        Heure_Base = (Controle_Reference.BoxTime.Hour * 60) + Controle_Reference.BoxTime.Minute

    End Sub

#End Region

#Region "Constructeur"

    ''' <summary>
    ''' Gives the fields the values the property setters rely on, such as the colour pairs the
    ''' ReadOnly setter swaps. ApplyBoxDataType is called before UpdateTextBoxes so the format
    ''' strings and input pattern exist before the boxes are updated.
    ''' </summary>
    Private Sub InitializeDefaults()

        ' User painting, with all painting done in WM_PAINT and double buffering, avoids the
        ' flicker of a separate background erase.
        SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or _
                    ControlStyles.DoubleBuffer, True)

        ' GDI / GDI+
        _stringFormat = New StringFormat()
        _captionAlignment = StringAlignment.Near
        ' The label font starts as the control's own Font.
        _labelFont = Font
        ' Near alignment, vertical centring, no wrapping and ellipsis trimming keep painted text
        ' on one line, cut with an ellipsis when it is too wide.
        With _stringFormat
            .Alignment = StringAlignment.Near
            .LineAlignment = StringAlignment.Center
            .Trimming = StringTrimming.EllipsisCharacter
            .FormatFlags = StringFormatFlags.NoWrap
        End With

        ' Limites
        _buttonBounds = New Rectangle(0, 0, 0, 0)
        _timeButtonBounds = New Rectangle(0, 0, 0, 0)

        ' Initialisation des couleurs
        _boxBackColorValue = SystemColors.Window
        _boxForeColor = SystemColors.WindowText
        ' Matches the DefaultValue of BoxRoBackColor so the designer sees the starting value as
        ' unchanged.
        _boxRoBackColor = Color.FromArgb(248, 248, 248)
        _boxRoForeColorValue = Color.Black
        _lineColor = SystemColors.Window
        ' Pushed straight to the boxes because the control starts editable, matching the
        ' non-read-only branch of the ReadOnly setter.
        DateTextBox.BackColor = _boxBackColorValue
        TimeTextBox.BackColor = _boxBackColorValue
        DateTextBox.ForeColor = _boxForeColor
        TimeTextBox.ForeColor = _boxForeColor
        TimeTextBox.Visible = False
        _calBackColorValue = Color.LemonChiffon
        _calForeColorValue = Color.Black
        _calTitleBackValue = Color.Gold
        _calTitleForeValue = Color.Black
        _calTrailingForeValue = Color.PaleGoldenrod
        _calShowWeekNumbersValue = False
        _leftTextForeColor = Color.RoyalBlue

        ' Classes annexes
        _colorManager = New VSColorManager()
        ' Informations sur le format
        _dateFormatInfo = CultureInfo.CurrentCulture.DateTimeFormat

        _dataType = eDateTimeBoxDataType.Date

        ' The allowed range runs from 1 January 1900 to 31 December 2999, and the starting value
        ' sits on the lower bound.
        _minDate = New Date(1900, 1, 1)
        _maxDate = New Date(2999, 12, 31)

        _dateValue = #1/1/1900#

        ' _otherBox is cleared through the field rather than through Controle_Reference, so no
        ' handler removal is attempted during setup.
        Me.Affiche_Ecart = False
        Me.Heure_Base = 0

        ' Init des variables
        _otherBox = Nothing
        ' Set through the property, matching its DefaultValue of 30.
        Creneau = 30
        ' These four are Shared, so they only get these texts when no value has been set yet.
        Txt_Minute_Singulier = If(Txt_Minute_Singulier, "Minute")
        Txt_Minute_Pluriel = If(Txt_Minute_Pluriel, "Minutes")
        Txt_Heure_Singulier = If(Txt_Heure_Singulier, "Heure")
        Txt_Heure_Pluriel = If(Txt_Heure_Pluriel, "Heures")

        ApplyBoxDataType()
        UpdateTextBoxes()

    End Sub

    ''' <summary>
    ''' Sets the display formats and the time input pattern of the data type.
    ''' </summary>
    Private Sub ApplyBoxDataType()
        ' The formats are a fixed day/month/year pattern and a 24-hour pattern, applied the same
        ' way for every data type and independent of _dateFormatInfo.
        _dateFormat = "dd/MM/yyyy"
        _timeFormat = "HH:mm"
        ' Gives "dd/MM/yyyy HH:mm".
        _dateTimeFormat = _dateFormat & " " & _timeFormat
        ' Hours and minutes, written 9:30, 930 or 9, or minutes alone after the separator.
        _inputPattern = New System.Text.RegularExpressions.Regex("^\s*(?<heures>\d{1,4}(:\d{0,2})?)?\s*(?<minutes>:\d{1,2})?\s*$")
    End Sub

    ''' <summary>
    ''' Releases the components container, the colour manager, the binding handlers and the calendar
    ''' before the base class disposes.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If _components IsNot Nothing Then
                _components.Dispose()
            End If
            ' Errors from disposing the colour manager are swallowed so the remaining cleanup and
            ' the base Dispose still run.
            Try
                _colorManager.Dispose()
            Catch
            End Try
            If Me._binding IsNot Nothing Then
                ' Errors while detaching the binding handlers are ignored for the same reason.
                Try
                    RemoveHandler Me._binding.Format, AddressOf OnParseValue
                    RemoveHandler Me._binding.Parse, AddressOf OnFormatValue

                Catch
                End Try

            End If
            ' The calendar's DateSelected handler is detached before the calendar itself is
            ' disposed.
            If Me._calendar IsNot Nothing Then
                RemoveHandler Me._calendar.DateSelected, AddressOf OnDateRangeChanged
                Me._calendar.Dispose()

            End If
        End If
        ' Runs whether or not disposing is True, so the base class always gets to release its own
        ' resources.
        MyBase.Dispose(disposing)
    End Sub

#End Region

#Region "Overrides"

    ''' <summary>
    ''' Works out how far the parent form is scaled from its base sizes: Font scaling compares
    ''' against a 6 by 13 font cell and Dpi scaling against 96 DPI. Any other mode, a missing form
    ''' or empty dimensions leave both factors at 1.
    ''' </summary>
    Private Sub UpdateScaleFactors()
        ' Redimensionnement en fonction de AutoScaleMode
        If ParentForm IsNot Nothing Then
            If ParentForm.CurrentAutoScaleDimensions.IsEmpty = True Then
                ' Dimensions non définies
                _widthScale = 1
                _heightScale = 1
            Else
                If ParentForm.AutoScaleMode = AutoScaleMode.Font Then
                    ' For example, Font mode with dimensions 7 by 15 gives 7 / 6 ≈ 1.17 and 15 /
                    ' 13 ≈ 1.15.
                    _widthScale = ParentForm.CurrentAutoScaleDimensions.Width / 6
                    _heightScale = ParentForm.CurrentAutoScaleDimensions.Height / 13
                Else
                    If ParentForm.AutoScaleMode = AutoScaleMode.Dpi Then

                        ' For example, Dpi mode at 144 by 144 gives 1.5 for both factors.
                        _widthScale = ParentForm.CurrentAutoScaleDimensions.Width / 96
                        _heightScale = ParentForm.CurrentAutoScaleDimensions.Height / 96
                    Else

                        _widthScale = 1
                        _heightScale = 1
                    End If
                End If
            End If
        Else

            _widthScale = 1
            _heightScale = 1
        End If
    End Sub

#End Region

#Region "Gestion des images"

    ''' <summary>
    ''' Chooses the date drop-down image and the time button image from the data type, creating the
    ''' resource manager at most once for both lookups.
    ''' </summary>
    Private Sub LoadImages()

        Dim resources As ResourceManager = Nothing

        ' A Time-only box gets no date button image.
        If (_dataType = eDateTimeBoxDataType.Time) Then
            _buttonImage = Nothing
        Else
            resources = New ResourceManager("MelroRiocs.btbdn.ico", Me.[GetType]().Assembly)
            _buttonImage = DirectCast(resources.[GetObject](Global.StringTable.cmj(35492)), Image)
        End If

        ' Every data type other than the enum's zero value gets a time button image; the manager
        ' is created here only when the first branch did not create it.
        If (_dataType <> 0) Then
            If (resources Is Nothing) Then
                resources = New ResourceManager("MelroRiocs.btbdn.ico", Me.[GetType]().Assembly)
            End If
            _timeButtonImage = DirectCast(resources.[GetObject]("GroupBy.gif"), Image)
        Else
            _timeButtonImage = Nothing
        End If

        ' Set after both image fields are assigned, including when one or both are Nothing.
        _imagesLoaded = True
    End Sub

#End Region

End Class
