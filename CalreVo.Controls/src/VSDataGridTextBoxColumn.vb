' A DataGrid text column that draws its own cells rather than showing raw text. Before a cell is
' painted or printed it raises CellFormat with a VSFormatCellEventArgs, so handlers can change the
' brushes, font, replacement text, centring, border or image index. DrawCellContent then renders
' the value according to ColumnType. Numbers, minute spans and dates go through a display format
' that cuFmt builds on first use and caches until a formatting setter clears m_FormatReady.
' Boolean cells are drawn as one of three images, and Paint raises LocationChanged whenever the
' column's painted X position changes.
Option Strict Off
Option Explicit On 
Imports System
Imports System.Windows.Forms
Imports System.ComponentModel

Public Class VSDataGridTextBoxColumn
    Inherits DataGridTextBoxColumn


    ''' <summary>
    ''' Raised once per cell by both Paint and PrintCell, before anything is drawn. The grid and
    ''' printing code read back the argument's brushes, font, NewText, Centered, ValueVisible,
    ''' border, ImageIndex and RowState after the handlers have run.
    ''' </summary>
    Public Event CellFormat As VSFormatCellEventHandler
    ''' <summary>
    ''' Raised from Paint when the painted left edge differs from the last one recorded in m_Left.
    ''' Both index arguments carry the same column index, and the new X position is passed with
    ''' them.
    ''' </summary>
    Public Event LocationChanged As VSGridColumnMovedEventHandler

    ''' <summary>
    ''' Table index passed to every VSFormatCellEventArgs. It stays 0 unless the two-argument
    ''' constructor is used.
    ''' </summary>
    Private m_Table As Integer = 0

    ''' <summary>
    ''' Runs the single-argument constructor first through MyClass.New, so all defaults are set
    ''' before the table index is stored.
    ''' </summary>
    Public Sub New(Table As Integer, Column As Integer)
        MyClass.New(Column)
        m_Table = Table
    End Sub

    ''' <summary>
    ''' Sets the defaults every formatting method relies on: read-only, String type, two decimals,
    ''' zeros hidden, and Date.MinValue treated as an empty date.
    ''' </summary>
    Public Sub New(p_ColumnIndex As Integer)
        ' Read-only by default, so Edit never opens the text box until a caller clears ReadOnly.
        MyBase.ReadOnly = True
        m_ColumnIndex = p_ColumnIndex
        m_ColumnType = eTextBoxColumnType.String
        m_ImageList = Nothing
        ' A single StringFormat is shared by every cell this column draws. Changing it through
        ' TextAlignment or LineAlignment affects all cells, and DrawCellContent changes it only
        ' temporarily.
        _StringFormat = New System.Drawing.StringFormat

        With _StringFormat
            .Alignment = StringAlignment.Near
            .LineAlignment = StringAlignment.Center
            .Trimming = StringTrimming.EllipsisCharacter
            .FormatFlags = StringFormatFlags.NoWrap
        End With

        ' With ZeroYesHide, the numeric formatters return an empty string for zero values, and the
        ' brush helpers return the gray m_ZeroBrush for them.
        m_ZeroValue = eTextBoxZero.ZeroYesHide
        m_DecimalDigits = 2
        m_Left = 0
        ' A date equal to m_MinDate is drawn blank. The default of Date.MinValue therefore blanks
        ' unset dates.
        m_MinDate = Date.MinValue
        m_ZeroBrush = New SolidBrush(Color.Gray)
    End Sub

    ''' <summary>
    ''' Releases the gray zero brush, then calls the base class. Any exception from the brush's
    ''' Dispose is swallowed so that base disposal still runs.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            Try
                m_ZeroBrush.Dispose()
            Catch
            End Try
        End If
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' Public overload that runs base disposal first and then releases the zero brush, again
    ''' swallowing any exception.
    ''' </summary>
    Public Overloads Sub Dispose()
        MyBase.Dispose()

        Try
            m_ZeroBrush.Dispose()
        Catch
        End Try
    End Sub

    Private m_ColumnIndex As Integer
    Private m_ImageList As System.Windows.Forms.ImageList
    ''' <summary>
    ''' Declared with an upper bound of 2, so it holds three images. Index 0 is false, 1 is true,
    ''' and 2 is true on the current row.
    ''' </summary>
    Private m_BoolImages(2) As System.Drawing.Image
    ''' <summary>
    ''' Set once the images exist, either by cuFillImage or by SetBoolImages. Until then, the first
    ''' Boolean cell drawn loads them from resources.
    ''' </summary>
    Private m_BoolImagesLoaded As Boolean = False
    Private m_ColumnType As eTextBoxColumnType
    Private m_DataColumnType As System.Type = Nothing
    ''' <summary>
    ''' Protected so that derived columns draw with the same alignment, trimming and no-wrap
    ''' settings.
    ''' </summary>
    Protected _StringFormat As System.Drawing.StringFormat
    Private m_LeftUnit As String = ""
    Private m_RightUnit As String = ""
    Private m_ExportRightUnit As String = ""
    Private m_DisplayFormat As String = ""
    Private m_ExportFormat As String = ""
    Private m_ExportVisible As Boolean = True
    ''' <summary>
    ''' Cache flag for m_DisplayFormat. The ColumnType, DecimalDigits, ThousandsVisible, LeftUnit
    ''' and RightUnit setters clear it. The base Format property and the DataColumnType setter do
    ''' not clear it.
    ''' </summary>
    Private m_FormatReady As Boolean = False
    Private m_ZeroValue As eTextBoxZero
    Private m_ThousandsVisible As Boolean = False
    Protected _DBNullVisible As Boolean = False
    Protected _ValueVisible As Boolean = True
    Private m_FilterVisible As Boolean = True
    Private m_SumVisible As Boolean = False
    Private m_SumLeftText As String = ""
    Private m_SumRightText As String = ""
    Private m_DecimalDigits As Integer
    Private m_Autosize As Boolean = False
    Private m_AutoSizeToContent As Boolean = False
    Private m_AutoSizeToHeaderText As Boolean = False
    ''' <summary>
    ''' MaxWidth and MinWidth start at the widest possible range. Their setters refuse any value
    ''' that would cross the other bound.
    ''' </summary>
    Private m_MaxWidth As Integer = Integer.MaxValue
    Private m_MinWidth As Integer = 0
    ''' <summary>
    ''' X position of the cell most recently painted. Paint compares it with each new bounds.X to
    ''' decide whether to raise LocationChanged.
    ''' </summary>
    Private m_Left As Integer
    Private m_MinDate As Date
    Private m_ZeroBrush As SolidBrush
    Private m_DefaultOperator As eFilterTextBoxOperator = eFilterTextBoxOperator.StartsWith
    Private m_SpaceSeparator As Boolean = False

    Public Property ImageList() As System.Windows.Forms.ImageList
        Get
            Return m_ImageList
        End Get
        Set(ByVal Value As System.Windows.Forms.ImageList)
            m_ImageList = Value
        End Set
    End Property

    Public Property ColumnType() As eTextBoxColumnType
        Get
            Return m_ColumnType
        End Get
        Set(ByVal Value As eTextBoxColumnType)
            m_ColumnType = Value
            m_FormatReady = False
        End Set
    End Property

    Friend Property ColumnPosition() As Integer
        Get
            Return m_ColumnIndex
        End Get
        Set(ByVal Value As Integer)
            m_ColumnIndex = Value
        End Set
    End Property

    Public Property DataColumnType() As Type
        Get
            Return m_DataColumnType
        End Get
        Set(ByVal Value As Type)
            m_DataColumnType = Value

            ' Maps a data type to a ColumnType by comparing Type references resolved from names.
            ' The first matching branch wins, and any type that matches none becomes String.
            ' Unlike the ColumnType setter, this does not clear m_FormatReady.
            If Value Is System.Type.GetType(StringTable.cmj(41648)) Then
                m_ColumnType = eTextBoxColumnType.Boolean
            ElseIf Value Is System.Type.GetType(StringTable.cmj(41601)) OrElse Value Is System.Type.GetType(StringTable.cmj(41621)) OrElse Value Is System.Type.GetType(StringTable.cmj(41576)) OrElse Value Is System.Type.GetType(StringTable.cmj(41595)) Then
                m_ColumnType = eTextBoxColumnType.Integer
            ElseIf Value Is System.Type.GetType(StringTable.cmj(41550)) OrElse Value Is System.Type.GetType(StringTable.cmj(41567)) Then
                m_ColumnType = eTextBoxColumnType.Decimal
            ElseIf Value Is System.Type.GetType(StringTable.cmj(41553)) Then
                m_ColumnType = eTextBoxColumnType.Date
            Else
                m_ColumnType = eTextBoxColumnType.String
            End If
        End Set
    End Property

    Public ReadOnly Property VSDataGrid() As VSDataGrid
        Get
            ' The column must already belong to a table style whose grid is a VSDataGrid.
            ' Otherwise the member access or the CType cast throws.
            Return CType(DataGridTableStyle.DataGrid, VSDataGrid)
        End Get
    End Property

    Public Property DecimalDigits() As Integer
        Get
            Return m_DecimalDigits
        End Get
        Set(ByVal Value As Integer)
            ' Only 0 to 10 decimals are accepted. Any other value falls back to 0, so both 12 and
            ' -1 give 0 decimals.
            If (Value >= 0) And (Value <= 10) Then
                m_DecimalDigits = Value
            Else
                m_DecimalDigits = 0
            End If
            m_FormatReady = False
        End Set
    End Property

    Public Property ZeroValue() As eTextBoxZero
        Get
            Return m_ZeroValue
        End Get
        Set(ByVal Value As eTextBoxZero)
            m_ZeroValue = Value
        End Set
    End Property

    Public Property ThousandsVisible() As Boolean
        Get
            Return m_ThousandsVisible
        End Get
        Set(ByVal Value As Boolean)
            m_ThousandsVisible = Value
            m_FormatReady = False
        End Set
    End Property

    Public Property DBNullVisible() As Boolean
        Get
            Return _DBNullVisible
        End Get
        Set(ByVal Value As Boolean)
            _DBNullVisible = Value
        End Set
    End Property

    Public Property FilterVisible() As Boolean
        Get
            Return m_FilterVisible
        End Get
        Set(ByVal Value As Boolean)
            m_FilterVisible = Value
        End Set
    End Property

    Public Property SumVisible() As Boolean
        Get
            Return m_SumVisible
        End Get
        Set(ByVal Value As Boolean)
            m_SumVisible = Value
        End Set
    End Property

    Public Property SumLeftText() As String
        Get
            Return m_SumLeftText
        End Get
        Set(ByVal Value As String)
            m_SumLeftText = Value
        End Set
    End Property

    Public Property SumRightText() As String
        Get
            Return m_SumRightText
        End Get
        Set(ByVal Value As String)
            m_SumRightText = Value
        End Set
    End Property

    Public Property LeftUnit() As String
        Get
            Return m_LeftUnit
        End Get
        Set(ByVal Value As String)
            m_LeftUnit = Value
            m_FormatReady = False
        End Set
    End Property

    Public Property RightUnit() As String
        Get
            Return m_RightUnit
        End Get
        Set(ByVal Value As String)
            m_RightUnit = Value
            m_FormatReady = False
        End Set
    End Property

    Public Property ExportRightUnit() As String
        Get
            Return m_ExportRightUnit
        End Get
        Set(ByVal Value As String)
            m_ExportRightUnit = Value
        End Set
    End Property

    Public Property TextAlignment() As StringAlignment
        Get
            Return _StringFormat.Alignment
        End Get
        Set(ByVal Value As StringAlignment)
            _StringFormat.Alignment = Value
        End Set
    End Property

    Public Property LineAlignment() As StringAlignment
        Get
            Return _StringFormat.LineAlignment
        End Get
        Set(ByVal Value As StringAlignment)
            _StringFormat.LineAlignment = Value
        End Set
    End Property

    Public Property Autosize() As Boolean
        Get
            Return m_Autosize
        End Get
        Set(ByVal Value As Boolean)
            m_Autosize = Value
        End Set
    End Property

    Public Property AutoSizeToContent() As Boolean
        Get
            Return m_AutoSizeToContent
        End Get
        Set(ByVal Value As Boolean)
            m_AutoSizeToContent = Value
        End Set
    End Property

    Public Property AutoSizeToHeaderText() As Boolean
        Get
            Return m_AutoSizeToHeaderText
        End Get
        Set(ByVal Value As Boolean)
            m_AutoSizeToHeaderText = Value
        End Set
    End Property

    Public Property MaxWidth() As Integer
        Get
            Return m_MaxWidth
        End Get
        Set(ByVal Value As Integer)
            ' The new maximum is ignored if it is below MinWidth. For example, with MinWidth 50,
            ' setting MaxWidth to 30 leaves MaxWidth unchanged.
            If (Value >= m_MinWidth) Then
                m_MaxWidth = Value
            End If
        End Set
    End Property

    Public Property MinWidth() As Integer
        Get
            Return m_MinWidth
        End Get
        Set(ByVal Value As Integer)
            ' The new minimum is ignored if it exceeds MaxWidth, which keeps MinWidth <= MaxWidth
            ' at all times.
            If Value <= m_MaxWidth Then
                m_MinWidth = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Read-only because only Paint updates it, from the bounds of the cell it is drawing.
    ''' </summary>
    Public ReadOnly Property Left() As Integer
        Get
            Return m_Left
        End Get
    End Property

    Public Property MinDate() As Date
        Get
            Return m_MinDate
        End Get
        Set(ByVal Value As Date)
            m_MinDate = Value
        End Set
    End Property

    Public Property ValueVisible() As Boolean
        Get
            Return _ValueVisible
        End Get
        Set(ByVal Value As Boolean)
            _ValueVisible = Value
        End Set
    End Property

    Public Property ExportFormat() As String
        Get
            Return m_ExportFormat
        End Get
        Set(ByVal Value As String)
            m_ExportFormat = Value
        End Set
    End Property

    Public Property ExportVisible() As Boolean
        Get
            Return m_ExportVisible
        End Get
        Set(ByVal Value As Boolean)
            m_ExportVisible = Value
        End Set
    End Property

    Public Property DefaultOperator() As eFilterTextBoxOperator
        Get
            Return m_DefaultOperator
        End Get
        Set(ByVal Value As eFilterTextBoxOperator)
            m_DefaultOperator = Value
        End Set
    End Property

    <Category("Filtre")> _
    <DefaultValue(False)> _
    <Description("Indique que le séparateur est un espace (fonctionnement particulier).")> _
    Public Property SpaceSeparator() As Boolean
        Get
            Return m_SpaceSeparator
        End Get
        Set(ByVal Value As Boolean)
            m_SpaceSeparator = Value
        End Set
    End Property

    ''' <summary>
    ''' Loads the three Boolean images as bitmaps converted from resource icons. Any icon that
    ''' cannot be found leaves its slot as Nothing, and DrawCellContent then skips that image.
    ''' </summary>
    Private Sub cuFillImage()
        Dim l_Icon As Icon
        Dim l_ResManager As New System.Resources.ResourceManager(StringTable.cmj(41505), MyClass.GetType.Assembly)

        ' With solid grid lines, the false slot is left empty, so false cells show only the
        ' background. Other line styles load a separate set of three icons that includes a false
        ' image.
        If (DataGridTableStyle.GridLineStyle = DataGridLineStyle.Solid) Then
            m_BoolImages(0) = Nothing

            l_Icon = CType(l_ResManager.GetObject(StringTable.cmj(41477)), System.Drawing.Icon)

            If (l_Icon Is Nothing = False) Then
                m_BoolImages(1) = l_Icon.ToBitmap
            Else
                m_BoolImages(1) = Nothing
            End If

            l_Icon = CType(l_ResManager.GetObject(StringTable.cmj(41495)), System.Drawing.Icon)

            If (l_Icon Is Nothing = False) Then
                m_BoolImages(2) = l_Icon.ToBitmap
            Else
                m_BoolImages(2) = Nothing
            End If
        Else
            l_Icon = CType(l_ResManager.GetObject(StringTable.cmj(41954)), System.Drawing.Icon)

            If (l_Icon Is Nothing = False) Then
                m_BoolImages(0) = l_Icon.ToBitmap
            Else
                m_BoolImages(0) = Nothing
            End If

            l_Icon = CType(l_ResManager.GetObject(StringTable.cmj(41978)), System.Drawing.Icon)

            If (l_Icon Is Nothing = False) Then
                m_BoolImages(1) = l_Icon.ToBitmap
            Else
                m_BoolImages(1) = Nothing
            End If

            l_Icon = CType(l_ResManager.GetObject(StringTable.cmj(41972)), System.Drawing.Icon)

            If (l_Icon Is Nothing = False) Then
                m_BoolImages(2) = l_Icon.ToBitmap
            Else
                m_BoolImages(2) = Nothing
            End If
        End If

        m_BoolImagesLoaded = True
    End Sub

    ''' <summary>
    ''' Builds m_DisplayFormat for the current ColumnType. It sets m_FormatReady first so the
    ''' callers do not rebuild it again until a setter clears the flag.
    ''' </summary>
    Private Sub cuFmt()
        m_FormatReady = True

        ' A non-empty base Format overrides everything, including the units, thousands and decimal
        ' settings. It is used exactly as given.
        If (Format.Length > 0) Then
            m_DisplayFormat = Format
            Exit Sub
        End If

        Select Case m_ColumnType

            Case eTextBoxColumnType.Integer
                ' Under Option Strict Off the Boolean comparison is matched against 0, which is
                ' False. So Case 0 runs when ThousandsVisible is True, and Case Else runs when it
                ' is False.
                Select Case (m_ThousandsVisible = False)
                    Case 0
                        m_DisplayFormat = New String(StringTable.cmj(41927).ToCharArray())
                    Case Else
                        m_DisplayFormat = New String(StringTable.cmj(41923).ToCharArray())
                End Select

                ' The left unit is wrapped in fixed text and placed before the numeric pattern.
                ' The right unit is appended after it in the same way.
                If (Me.m_LeftUnit.Length > 0) Then
                    m_DisplayFormat = StringTable.cmj(41921) & m_LeftUnit & StringTable.cmj(41951) & m_DisplayFormat
                End If

                If (Me.m_RightUnit.Length > 0) Then
                    m_DisplayFormat = m_DisplayFormat & StringTable.cmj(41948) & m_RightUnit & StringTable.cmj(41921)
                End If

            Case eTextBoxColumnType.Decimal, eTextBoxColumnType.Pourcent

                Select Case (m_ThousandsVisible = False)
                    Case 0
                        ' PadRight appends "0" characters until the string reaches the target
                        ' length. That target is DecimalDigits + 4 with thousands shown or
                        ' DecimalDigits + 2 without, so DecimalDigits 2 gives a length of 6 or 4.
                        ' Nothing is added if the base string is already that long.
                        m_DisplayFormat = New String(StringTable.cmj(41945).ToCharArray()).PadRight(m_DecimalDigits + 4, "0"c)
                    Case Else
                        m_DisplayFormat = New String(StringTable.cmj(41940).ToCharArray()).PadRight(m_DecimalDigits + 2, "0"c)
                End Select

                If (Me.m_LeftUnit.Length > 0) Then
                    m_DisplayFormat = StringTable.cmj(41921) & m_LeftUnit & StringTable.cmj(41951) & m_DisplayFormat
                End If

                If (Me.m_RightUnit.Length > 0) Then
                    m_DisplayFormat = m_DisplayFormat & StringTable.cmj(41948) & m_RightUnit & StringTable.cmj(41921)
                End If

            Case eTextBoxColumnType.Date
                ' Date and DateTime each use their own fixed pattern, with no units. Every other
                ' type gets an empty format, so MinTimeSpan falls back to its hours-and-minutes
                ' rendering.
                m_DisplayFormat = StringTable.cmj(41937)
            Case eTextBoxColumnType.DateTime
                m_DisplayFormat = StringTable.cmj(41903)
            Case Else
                m_DisplayFormat = ""
        End Select
    End Sub

    ''' <summary>
    ''' Formats an integer cell from its string form. Non-numeric text gives an empty string, zero
    ''' gives an empty string under ZeroYesHide, and any other number is formatted with
    ''' m_DisplayFormat.
    ''' </summary>
    Private Function cuInteger(ByVal p_Value As String) As String
        If m_FormatReady = False Then cuFmt()

        Try
            Select Case (IsNumeric(p_Value) = False)
                Case 0
                    ' CInt rounds half to even, so "2.5" becomes 2 and "0.4" becomes 0, which is
                    ' then hidden as zero. A value outside the Integer range throws, and the Catch
                    ' turns that into fixed error text.
                    Dim l_Value As Integer = CInt(p_Value)
                    Select Case l_Value
                        Case 0
                            Select Case m_ZeroValue
                                Case eTextBoxZero.ZeroYesHide
                                    Return ""
                            End Select
                    End Select

                    cuInteger = l_Value.ToString(m_DisplayFormat)
                Case Else
                    Return ""
            End Select
        Catch
            cuInteger = StringTable.cmj(41901)
        End Try
    End Function

    ''' <summary>
    ''' Works the same way as cuInteger but converts with CDec, so fractional values keep their
    ''' digits up to the format's decimals. A conversion failure yields its own fixed error text.
    ''' </summary>
    Private Function cuDecimal(ByVal p_Value As String) As String
        If m_FormatReady = False Then cuFmt()

        Try
            Select Case (IsNumeric(p_Value) = False)
                Case 0
                    Dim l_Value As Decimal = CDec(p_Value)
                    Select Case (l_Value <> 0)
                        Case 0
                            Select Case m_ZeroValue
                                Case eTextBoxZero.ZeroYesHide
                                    Return ""
                            End Select
                    End Select

                    cuDecimal = l_Value.ToString(m_DisplayFormat)
                Case Else
                    Return ""
            End Select
        Catch
            cuDecimal = StringTable.cmj(41890)
        End Try
    End Function

    ''' <summary>
    ''' Both branches return the same results: a blank for non-dates and for values equal to
    ''' m_MinDate, and the value formatted with m_DisplayFormat otherwise. The only difference is
    ''' that the else branch builds the format first. CDate runs only after IsDate has accepted the
    ''' text.
    ''' </summary>
    Private Function cuDateTime(ByVal p_Value As String) As String
        If (m_FormatReady = True) Then
            Select Case (IsDate(p_Value) = False)
                Case 0
                    Dim l_Value As Date = CDate(p_Value)

                    Select Case (l_Value <> m_MinDate)
                        Case 0
                            Return ""
                        Case Else
                            Return l_Value.ToString(m_DisplayFormat)
                    End Select
                Case Else
                    Return ""
            End Select
        Else
            cuFmt()

            Select Case (IsDate(p_Value) = False)
                Case 0
                    Dim l_Value As Date = CDate(p_Value)

                    Select Case (l_Value = m_MinDate)
                        Case 0
                            Return l_Value.ToString(m_DisplayFormat)
                        Case Else
                            Return ""
                    End Select
                Case Else
                    Return ""
            End Select
        End If
    End Function

    ''' <summary>
    ''' Treats the value as a number of minutes and shows it as hours and minutes. The sign is
    ''' handled separately, and zero is hidden under ZeroYesHide exactly as for decimals.
    ''' </summary>
    Private Function cuMinTimeSpan(ByVal p_Value As String) As String
        If m_FormatReady = False Then cuFmt()

        Try
            Select Case (IsNumeric(p_Value) = False)
                Case 0
                    Dim l_Value As Decimal = CDec(p_Value)
                    Select Case (l_Value <> 0)
                        Case 0
                            Select Case m_ZeroValue
                                Case eTextBoxZero.ZeroYesHide
                                    Return ""
                            End Select
                    End Select
                    ' The absolute value is used so that TimeSpan formatting never sees a negative
                    ' span. The sign is restored afterwards as a prefix.
                    Dim l_TimeSpan As TimeSpan = TimeSpan.FromMinutes(Math.Abs(l_Value))

                    ' A non-empty display format can only come from the base Format property,
                    ' because cuFmt leaves MinTimeSpan with an empty format. That format is used
                    ' as a composite format with the TimeSpan as argument 0.
                    If (m_DisplayFormat.Trim.Length > 0) Then
                        cuMinTimeSpan = String.Format(m_DisplayFormat, l_TimeSpan)
                    Else
                        ' Hours are not wrapped at 24, and minutes are padded to two digits. For
                        ' example, 135 gives "2", the separator, then "15", and 1500 gives "25",
                        ' the separator, then "00". Seconds are dropped, so 90.5 shows 1 hour and
                        ' 30 minutes.
                        cuMinTimeSpan = Math.Floor(l_TimeSpan.TotalHours).ToString & StringTable.cmj(41911) & l_TimeSpan.Minutes.ToString.PadLeft(2, "0"c)
                    End If

                    ' For -90, the text built from 1 hour and 30 minutes gets the fixed prefix
                    ' placed in front of it.
                    If (l_Value < 0) Then cuMinTimeSpan = StringTable.cmj(41909) & cuMinTimeSpan
                Case Else
                    Return ""
            End Select
        Catch
            cuMinTimeSpan = StringTable.cmj(41907)
        End Try
    End Function

    ''' <summary>
    ''' Picks the text brush for integer cells. m_ZeroBrush is used only under ZeroYesHide for
    ''' numeric text that rounds to zero. Everything else uses the event's ForeBrush, including any
    ''' brush a CellFormat handler set.
    ''' </summary>
    Private Function cuIntegerBrush(ByVal e As VSFormatCellEventArgs, ByVal p_Value As String) As Brush
        Select Case m_ZeroValue
            Case eTextBoxZero.ZeroYesHide
                Select Case (IsNumeric(p_Value) = False)
                    Case 0
                        ' Math.Round also rounds half to even, so this zero test agrees with the
                        ' CInt conversion used in cuInteger. For example, "0.5" counts as zero in
                        ' both places.
                        Select Case (Math.Round(CDbl(p_Value)) <> 0)
                            Case 0
                                Return m_ZeroBrush
                            Case Else
                                Return e.ForeBrush
                        End Select
                    Case Else
                        Return e.ForeBrush
                End Select
            Case Else
                Return e.ForeBrush
        End Select
    End Function

    ''' <summary>
    ''' Decimal version of the brush choice. Only an exact zero counts, so 0.001 keeps the normal
    ''' ForeBrush.
    ''' </summary>
    Private Function cuDecimalBrush(ByVal e As VSFormatCellEventArgs, ByVal p_Value As String) As Brush
        Select Case m_ZeroValue
            Case eTextBoxZero.ZeroYesHide
                Select Case (IsNumeric(p_Value) = False)
                    Case 0
                        Select Case (CDec(p_Value) <> 0)
                            Case 0
                                Return m_ZeroBrush
                            Case Else
                                Return e.ForeBrush
                        End Select
                    Case Else
                        Return e.ForeBrush
                End Select
            Case Else
                Return e.ForeBrush
        End Select
    End Function

    Private Function cuMinTimeSpanBrush(ByVal e As VSFormatCellEventArgs, ByVal p_Value As String) As Brush
        Return cuDecimalBrush(e, p_Value)
    End Function

    ''' <summary>
    ''' Fills the background first, so a hidden or empty value still clears the cell. It then draws
    ''' replacement text, a DBNull marker, formatted text or a Boolean image, plus an optional inner
    ''' border.
    ''' </summary>
    Friend Overridable Sub DrawCellContent(g As Graphics, e As VSFormatCellEventArgs, cellBounds As Rectangle, cellValue As Object)
        g.FillRectangle(e.BackBrush, cellBounds)

        ' Either the column-wide setting or the per-cell setting from a CellFormat handler can
        ' suppress the value. In that case only the background is painted.
        If (ValueVisible = False) Then Exit Sub
        If (e.ValueVisible = False) Then Exit Sub

        ' The DBNull marker is drawn only when DBNullVisible is True. Otherwise DBNull falls
        ' through, and its empty ToString renders as blank text or as a non-numeric blank.
        Select Case (_DBNullVisible = False)
            Case 0
                Select Case (IsDBNull(cellValue) = False)
                    Case 0
                        g.DrawString(StringTable.cmj(41864), e.TextFont, e.ForeBrush, cellBounds, _StringFormat)
                        Exit Sub
                End Select
        End Select

        Dim l_TextAlignment As StringAlignment

        ' When a handler asks for centring, the shared alignment is saved and forced to Center. It
        ' must be restored at the end of this method, so adding an early exit after this point
        ' would leave every later cell centred.
        Select Case (e.Centered = False)
            Case 0
                l_TextAlignment = _StringFormat.Alignment
                _StringFormat.Alignment = StringAlignment.Center
        End Select

        ' Non-empty NewText from a handler replaces the cell value entirely, and the column type's
        ' formatting is skipped.
        Select Case (e.NewText = String.Empty)
            Case 0
                g.DrawString(e.NewText, e.TextFont, e.ForeBrush, cellBounds, _StringFormat)
            Case Else

                Select Case m_ColumnType
                    Case eTextBoxColumnType.String
                        g.DrawString(cellValue.ToString, e.TextFont, e.ForeBrush, cellBounds, _StringFormat)
                    Case eTextBoxColumnType.Text
                        g.DrawString(RtfText.FirstLine(cellValue.ToString), e.TextFont, e.ForeBrush, cellBounds, _StringFormat)
                    Case eTextBoxColumnType.Integer
                        g.DrawString(cuInteger(cellValue.ToString), e.TextFont, cuIntegerBrush(e, cellValue.ToString), cellBounds, _StringFormat)
                    Case eTextBoxColumnType.Decimal, eTextBoxColumnType.Pourcent
                        g.DrawString(cuDecimal(cellValue.ToString), e.TextFont, cuDecimalBrush(e, cellValue.ToString), cellBounds, _StringFormat)
                    Case eTextBoxColumnType.MinTimeSpan
                        g.DrawString(cuMinTimeSpan(cellValue.ToString), e.TextFont, cuMinTimeSpanBrush(e, cellValue.ToString), cellBounds, _StringFormat)
                    Case eTextBoxColumnType.Date, eTextBoxColumnType.DateTime
                        g.DrawString(cuDateTime(cellValue.ToString), e.TextFont, e.ForeBrush, cellBounds, _StringFormat)
                    Case eTextBoxColumnType.Boolean
                        Select Case (m_BoolImagesLoaded = True)
                            Case 0
                                cuFillImage()
                        End Select

                        ' The 16x16 image is centred horizontally and aligned to the top of the
                        ' cell. For a cell at X 10 with width 100, the image starts at X 52.
                        Dim l_ImageBounds As New Rectangle(cellBounds.X + (cellBounds.Width - 16) \ 2, cellBounds.Y, 16, 16)

                        Dim l_Value As Integer
                        ' Two fixed strings, compared in lowercase, map to 0 and 1. Any other
                        ' value is converted with Val and made non-negative, so -1 also selects
                        ' slot 1.
                        If TypeOf cellValue Is String Then
                            Select Case cellValue.ToString.ToLower
                                Case StringTable.cmj(41887)
                                    l_Value = 0
                                Case StringTable.cmj(41881)
                                    l_Value = 1
                                Case Else
                                    l_Value = Math.Abs(Val(cellValue))
                            End Select
                        Else
                            l_Value = Math.Abs(Val(cellValue))
                        End If

                        ' A true value on the current row switches to slot 2, so the selected row
                        ' can show a different true image.
                        If (l_Value = 1 And e.RowState = eDataGridRowState.Current) Then
                            l_Value = 2
                        End If

                        ' Empty slots draw nothing, which is how the false state looks with solid
                        ' grid lines.
                        If m_BoolImages(l_Value) IsNot Nothing Then
                            g.DrawImage(m_BoolImages(l_Value), l_ImageBounds)
                        End If
                End Select
        End Select

        ' The border is inset by one pixel on every side, so it stays inside the cell bounds.
        If e.ShowBorder AndAlso e.BorderPen IsNot Nothing Then
            g.DrawRectangle(e.BorderPen, cellBounds.X + 1, cellBounds.Y + 1, cellBounds.Width - 2, cellBounds.Height - 2)
        End If

        ' Restores the alignment saved at the start of the Centered branch. The same test is used
        ' so the restore happens only when the save did.
        Select Case (e.Centered = False)
            Case 0
                _StringFormat.Alignment = l_TextAlignment
        End Select
    End Sub

    ''' <summary>
    ''' Draws the header text centred in black using a local StringFormat, so the shared cell format
    ''' is left alone. The caller's rectangle height is overwritten with the column's FontHeight.
    ''' </summary>
    Public Sub PrintHeader(g As Graphics, ByRef p_HeaderBounds As System.Drawing.Rectangle, p_HeaderFont As Font)
        Dim l_StringFormat As New System.Drawing.StringFormat

        With l_StringFormat
            .Alignment = StringAlignment.Center
            .LineAlignment = StringAlignment.Center
            .Trimming = StringTrimming.EllipsisCharacter
            .FormatFlags = StringFormatFlags.NoWrap
        End With

        p_HeaderBounds.Height = FontHeight
        Dim l_Text As Object = HeaderText

        Using l_Brush As New SolidBrush(Color.Black)
            g.DrawString(l_Text.ToString, p_HeaderFont, l_Brush, p_HeaderBounds, l_StringFormat)
        End Using
    End Sub

    ''' <summary>
    ''' Prints one cell in black on white. It raises CellFormat like Paint does, and it sets the
    ''' caller's rectangle height to the height of the font the handlers chose.
    ''' </summary>
    Public Overloads Sub PrintCell(g As Graphics, ByRef p_CellBounds As Rectangle, p_CellValue As Object, p_RowNum As Integer)
        Dim l_BackBrush As New SolidBrush(Color.White)
        Dim l_ForeBrush As SolidBrush
        Dim l_Image As System.Drawing.Image
        Dim l_ImageBounds As Rectangle

        l_ForeBrush = New SolidBrush(Color.Black)
        ' The local brushes are passed into the event arguments, and they are disposed once
        ' drawing is finished.
        Dim l_CellFormatEventArgs As New VSFormatCellEventArgs(VSDataGrid, m_Table, m_ColumnIndex, p_RowNum, DataGridTableStyle.DataGrid.Font, l_BackBrush, l_ForeBrush)
        RaiseEvent CellFormat(Me, l_CellFormatEventArgs)
        p_CellBounds.Height = CInt(l_CellFormatEventArgs.TextFont.GetHeight(g))

        ' A non-DBNull ImageIndex that is outside the image list draws nothing at all here. Unlike
        ' Paint, there is no background fill in that case.
        If (m_ImageList Is Nothing) OrElse IsDBNull(l_CellFormatEventArgs.ImageIndex) Then
            DrawCellContent(g, l_CellFormatEventArgs, p_CellBounds, p_CellValue)
        ElseIf (l_CellFormatEventArgs.ImageIndex > -1) AndAlso (l_CellFormatEventArgs.ImageIndex < m_ImageList.Images.Count) Then
            l_Image = m_ImageList.Images(l_CellFormatEventArgs.ImageIndex)
            l_ImageBounds = New Rectangle(p_CellBounds.X, p_CellBounds.Y, l_Image.Size.Width, p_CellBounds.Height)
            g.DrawImage(l_Image, l_ImageBounds)
        End If

        l_BackBrush.Dispose()
        l_ForeBrush.Dispose()

        ' Only a font that a handler substituted for the grid font is disposed. The grid's own
        ' font is left alone.
        If l_CellFormatEventArgs.TextFont Is DataGridTableStyle.DataGrid.Font Then
        Else
            l_CellFormatEventArgs.TextFont.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Editing is allowed only when the base ReadOnly is False. The read-only argument passed in is
    ''' then replaced with False.
    ''' </summary>
    Protected Overrides Sub Edit(Source As System.Windows.Forms.CurrencyManager, Rownum As Integer, Bounds As System.Drawing.Rectangle, [ReadOnly] As Boolean, InstantText As String, CellIsVisible As Boolean)
        If MyBase.ReadOnly = False Then
            MyBase.Edit(Source, Rownum, Bounds, False, InstantText, CellIsVisible)
        End If
    End Sub

    ''' <summary>
    ''' Does nothing here. Derived columns can override it.
    ''' </summary>
    Friend Overridable Sub OnReset()
    End Sub

    ''' <summary>
    ''' Exposes the protected GetPreferredSize so callers outside the class can measure text for
    ''' this column.
    ''' </summary>
    Public Function GetPrefSize(g As Graphics, p_string As String) As Size
        Return GetPreferredSize(g, p_string)
    End Function

    ''' <summary>
    ''' Replaces all three Boolean images, with any Nothing argument clearing its slot. Marking the
    ''' images as loaded stops cuFillImage from later overwriting them with the resource icons.
    ''' </summary>
    Public Sub SetBoolImages(ByVal p_ImageFalse As System.Drawing.Image, ByVal p_ImageTrue As System.Drawing.Image, ByVal p_ImageTrueSelected As System.Drawing.Image)
        Select Case (p_ImageFalse Is Nothing = False)
            Case 0
                m_BoolImages(0) = Nothing
            Case Else
                m_BoolImages(0) = p_ImageFalse
        End Select

        Select Case (p_ImageTrue Is Nothing = False)
            Case 0
                m_BoolImages(1) = Nothing
            Case Else
                m_BoolImages(1) = p_ImageTrue
        End Select

        Select Case (p_ImageTrueSelected Is Nothing = False)
            Case 0
                m_BoolImages(2) = Nothing
            Case Else
                m_BoolImages(2) = p_ImageTrueSelected
        End Select

        m_BoolImagesLoaded = True
    End Sub

    ''' <summary>
    ''' Grid painting entry point. It raises CellFormat, records the column's X position, and then
    ''' draws either the formatted value or the handler-selected image from ImageList.
    ''' </summary>
    Protected Overrides Sub Paint(g As Graphics, bounds As Rectangle, source As CurrencyManager, rowNum As Integer, backbrush As Brush, forebrush As Brush, alignToRight As Boolean)
        Dim l_CellFormatEventArgs As New VSFormatCellEventArgs(VSDataGrid, m_Table, m_ColumnIndex, rowNum, DataGridTableStyle.DataGrid.Font, backbrush, forebrush)

        RaiseEvent CellFormat(Me, l_CellFormatEventArgs)

        ' Any horizontal shift of the painted cell, whether from scrolling or moving the column,
        ' is reported once. The new position is stored first, so repeated paints at the same X
        ' stay silent.
        If (m_Left <> bounds.X) Then
            m_Left = bounds.X
            RaiseEvent LocationChanged(Me, New VSGridColumnMovedEventArgs(m_ColumnIndex, m_ColumnIndex, bounds.X))
        Else
            m_Left = bounds.X
        End If

        If (m_ImageList Is Nothing) OrElse IsDBNull(l_CellFormatEventArgs.ImageIndex) Then
            DrawCellContent(g, l_CellFormatEventArgs, bounds, GetColumnValueAtRow(source, rowNum))
        ElseIf (l_CellFormatEventArgs.ImageIndex > -1) AndAlso (l_CellFormatEventArgs.ImageIndex < m_ImageList.Images.Count) Then
            Dim l_Image As System.Drawing.Image = m_ImageList.Images(l_CellFormatEventArgs.ImageIndex)
            ' The image takes a strip as wide as the image itself at the left of the cell. The
            ' rest of the cell is then filled with the background, and no value text is drawn in
            ' this path.
            Dim l_PrintBounds As New Rectangle(bounds.X, bounds.Y, l_Image.Size.Width, bounds.Height)
            g.FillRectangle(l_CellFormatEventArgs.BackBrush, l_PrintBounds)
            g.DrawImage(l_Image, l_PrintBounds)
            bounds.X += l_PrintBounds.Width
            bounds.Width -= l_PrintBounds.Width
            g.FillRectangle(l_CellFormatEventArgs.BackBrush, bounds)
        Else
            g.FillRectangle(l_CellFormatEventArgs.BackBrush, bounds)
        End If

        ' Same font ownership rule as PrintCell. A handler-created font lives only for this single
        ' paint call.
        If l_CellFormatEventArgs.TextFont Is DataGridTableStyle.DataGrid.Font Then
        Else
            l_CellFormatEventArgs.TextFont.Dispose()
        End If
    End Sub
End Class
