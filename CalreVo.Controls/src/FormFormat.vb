''' <summary>
''' Edits a pair of values, a text shown for null and a format string, through a form whose controls
''' are partly built in code. Each constructor lets the designer build the form, then StartDefault
''' adds the digit-count label and spinner, fills the date list with samples of the current time,
''' and selects the type, date entry and digit count that the stored format implies. Changing the
''' type list, the spinner or the date list only updates which controls are visible and the example
''' label. The fields change only when the OK handler calls SetText, and callers read NullValue and
''' Format afterwards.
''' </summary>
Public Class FormFormat

    ''' <summary>
    ''' Text for a null value: copied into txtText when there is no format, and read back from
    ''' txtText by SetText.
    ''' </summary>
    Private _NullValue As String
    Public Property NullValue() As String
        Get
            Return _NullValue
        End Get
        Set(ByVal value As String)
            _NullValue = value
        End Set
    End Property

    ''' <summary>
    ''' Empty or Nothing selects the first type; one character is treated as a date format;
    ''' otherwise the first character picks the type and the second is the digit count, as
    ''' InitializeDateTimeFormat reads it.
    ''' </summary>
    Private _Format As String
    Public Property Format() As String
        Get
            Return _Format
        End Get
        Set(ByVal value As String)
            _Format = value
        End Set
    End Property

    Public Sub New()

        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' Must follow InitializeComponent, since StartDefault adds controls to pnlText and fills
        ' lbDateTimeFormat. Here both fields are Nothing, so the default branch selects type 0.
        StartDefault()
    End Sub

    Public Sub New(ByVal sNullValue As String, ByVal sFormat As String)

        ' Stored before InitializeComponent and StartDefault so that InitializeDateTimeFormat sees
        ' the incoming format.
        _NullValue = sNullValue
        _Format = sFormat

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        StartDefault()
    End Sub

    ''' <summary>
    ''' 画面の部品を作成して、現在の書式設定を元に初期化する。
    ''' </summary>
    Private Sub StartDefault()
        ' Order matters: InitializeDateTimeFormat searches lbDateTimeFormat and sets
        ' nudPostfixZero, so both must be filled or created first.
        CreatePostfixZero()
        CreateDateTimeFormat()
        InitializeDateTimeFormat()
    End Sub

    Private Sub CreatePostfixZero()
        lblPostfixZero = New System.Windows.Forms.Label()
        lblPostfixZero.AutoSize = True
        lblPostfixZero.Location = New System.Drawing.Point(3, 34)
        lblPostfixZero.Name = StringTable.cmj(32789)
        lblPostfixZero.Size = New System.Drawing.Size(71, 12)
        lblPostfixZero.Text = StringTable.cmj(32778)
        nudPostfixZero = New System.Windows.Forms.NumericUpDown()
        nudPostfixZero.Location = New System.Drawing.Point(80, 31)
        nudPostfixZero.Name = StringTable.cmj(33263)
        nudPostfixZero.Size = New System.Drawing.Size(159, 21)
        ' Set before the handler is attached, so the initial value raises no example update; the
        ' spinner keeps the NumericUpDown default range of 0 to 100.
        nudPostfixZero.Value = 2
        AddHandler nudPostfixZero.ValueChanged, AddressOf OnPostfixZeroValueChanged
        pnlText.Controls.Add(lblPostfixZero)
        pnlText.Controls.Add(nudPostfixZero)
    End Sub

    Private Sub CreateDateTimeFormat()
        ' Each entry is the current time formatted one way; DateString turns positions 0 to 8 back
        ' into a format string, so the order here must match its cases.
        lbDateTimeFormat.Items.Add(System.DateTime.Now.ToString("d"))
        lbDateTimeFormat.Items.Add(System.DateTime.Now.ToString(StringTable.cmj(32780)))
        lbDateTimeFormat.Items.Add(System.DateTime.Now.ToString(StringTable.cmj(32824)))
        lbDateTimeFormat.Items.Add(System.DateTime.Now.ToString(StringTable.cmj(32782)))
        lbDateTimeFormat.Items.Add(System.DateTime.Now.ToString(StringTable.cmj(32826)))
        lbDateTimeFormat.Items.Add(System.DateTime.Now.ToString(StringTable.cmj(32820)))
        lbDateTimeFormat.Items.Add(System.DateTime.Now.ToString(StringTable.cmj(32818)))
        lbDateTimeFormat.Items.Add(System.DateTime.Now.ToString(StringTable.cmj(32822)))
        lbDateTimeFormat.Items.Add(System.DateTime.Now.ToString(StringTable.cmj(32816)))
    End Sub

    ''' <summary>
    ''' DateTimeの設定を初期化する。
    ''' </summary>
    Private Sub InitializeDateTimeFormat()

        If _Format Is Nothing _
            OrElse _Format = String.Empty Then
            'デフォルト
            txtText.Text = _NullValue
            lbType.SelectedIndex = 0
            Return
        End If

        ' A single-character format is found by formatting now with it and searching for an equal
        ' sample; "d" gives entry 0. With no match IndexOf gives -1, leaving the date list
        ' unselected.
        If _Format.Trim.Length = 1 Then
            Me.lbType.SelectedIndex = 3
            Dim dtNow As Date = Date.Now
            Dim sample As String = dtNow.ToString(_Format)
            Dim index As Integer = Me.lbDateTimeFormat.Items.IndexOf(sample)
            Me.lbDateTimeFormat.SelectedIndex = index
            Return
        End If

        ' Only the first two characters are read: "d3" selects type 1 and sets the spinner to 3,
        ' while "d12" would set it to 1.
        Dim dt1 As String = _Format.Substring(0, 1)
        Dim dt2 As String = _Format.Substring(1, 1)

        ' Any other first character leaves the type list as it was.
        Select Case dt1
            Case "d"
                Me.lbType.SelectedIndex = 1
            Case "m"
                Me.lbType.SelectedIndex = 2
            Case "t"
                Me.lbType.SelectedIndex = 4
        End Select

        ' Throws if the second character is not a digit; a digit always fits the spinner's range,
        ' and a changed value raises OnPostfixZeroValueChanged.
        Me.nudPostfixZero.Value = Integer.Parse(dt2)
    End Sub

    ''' <summary>
    ''' Turns a type-list entry into a call to one Is* setter, which shows the matching controls;
    ''' text matching no case changes nothing.
    ''' </summary>
    Private Sub SetCheck(ByVal sType As String)
        Select Case sType
            Case "真偽値"
                IsString = True
            Case "文字列"
                IsInteger = True
            Case "整数"
                IsDecimal = True
            Case "10進数"
                IsDT = True
            Case "日付"
                IsNumber = True
        End Select
    End Sub

    ''' <summary>
    ''' Every case copies txtText into _NullValue; the format becomes Nothing, a table prefix
    ''' followed by the spinner value (3 appends "3"), or the format for the selected date entry.
    ''' Unmatched text keeps both fields.
    ''' </summary>
    Private Sub SetText(ByVal sFormatType As String)
        Select Case sFormatType
            Case "真偽値"
                _NullValue = txtText.Text
                _Format = Nothing
            Case "文字列"
                _NullValue = txtText.Text
                _Format = StringTable.cmj(34782) & nudPostfixZero.Value.ToString
            Case "整数"
                _NullValue = txtText.Text
                _Format = StringTable.cmj(34780) & nudPostfixZero.Value.ToString
            Case "10進数"
                _NullValue = txtText.Text
                ' No date selection gives index -1, which DateString maps to "d".
                _Format = DateString(lbDateTimeFormat.SelectedIndex)
            Case "日付"
                _NullValue = txtText.Text
                _Format = StringTable.cmj(34778) & nudPostfixZero.Value.ToString
        End Select
    End Sub

    ''' <summary>
    ''' Maps a date-list position to a format; any number outside 0 to 8 returns "d".
    ''' </summary>
    Private Function DateString(ByVal number As Integer) As String
        Dim returnValue As String = "d"

        Select Case number
            Case 0
                returnValue = "d"
            Case 1
                returnValue = StringTable.cmj(34774)
            Case 2
                returnValue = StringTable.cmj(34772)
            Case 3
                returnValue = StringTable.cmj(34770)
            Case 4
                returnValue = StringTable.cmj(34768)
            Case 5
                returnValue = StringTable.cmj(34734)
            Case 6
                returnValue = StringTable.cmj(34732)
            Case 7
                returnValue = StringTable.cmj(34730)
            Case 8
                returnValue = StringTable.cmj(34728)
        End Select
        Return returnValue
    End Function

    Private WriteOnly Property IsString() As Boolean
        Set(ByVal value As Boolean)
            lblType.Text = StringTable.cmj(34726)
            lblExample.Text = "NULL文字列"
            ' IsDT resets the spinner visibility, so the next two lines are what hide the spinner
            ' when value is True.
            IsDT = Not value
            lblPostfixZero.Visible = Not value
            nudPostfixZero.Visible = Not value
        End Set
    End Property

    Private WriteOnly Property IsInteger() As Boolean
        Set(ByVal value As Boolean)
            lblPostfixZero.Visible = value
            nudPostfixZero.Visible = value
            IsDT = Not value
            ' Written after IsDT, which overwrites lblType and lblExample; the example is a table
            ' number formatted with the current digit count.
            lblType.Text = StringTable.cmj(34677)
            lblExample.Text = Decimal.Parse(StringTable.cmj(32975)).ToString(StringTable.cmj(32967) & nudPostfixZero.Value.ToString)
        End Set
    End Property

    ''' <summary>
    ''' Leaves lblType and lblExample as IsDT set them.
    ''' </summary>
    Private WriteOnly Property IsDecimal() As Boolean
        Set(ByVal value As Boolean)
            ' Same controls as IsInteger: the decimal places count is shown with the sample.
            IsDT = Not value
            lblPostfixZero.Visible = value
            nudPostfixZero.Visible = value
        End Set
    End Property

    Private WriteOnly Property IsNumber() As Boolean
        Set(ByVal value As Boolean)
            lblPostfixZero.Visible = value
            nudPostfixZero.Visible = value
            IsDT = Not value
            lblType.Text = StringTable.cmj(32906)
            lblExample.Text = Decimal.Parse(StringTable.cmj(32949)).ToString(StringTable.cmj(32908) & nudPostfixZero.Value.ToString)
        End Set
    End Property

    Private WriteOnly Property IsDT() As Boolean
        Set(ByVal value As Boolean)
            ' Shows the date controls when value is True and the digit-count controls otherwise;
            ' the other Is* setters call this first and then adjust.
            lblDateTimeFormat.Visible = value
            lbDateTimeFormat.Visible = value
            lblPostfixZero.Visible = Not value
            nudPostfixZero.Visible = Not value
            lblType.Text = StringTable.cmj(32845)
            ' The example shows the text of the selected type entry.
            Dim selection As Object = lbType.SelectedItem
            lblExample.Text = selection.ToString
        End Set
    End Property

    ''' <summary>
    ''' Refreshes the example for the new digit count by formatting a table number with a table
    ''' prefix plus the count; types without a case keep their example.
    ''' </summary>
    Private Sub OnPostfixZeroValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim selection As Object = lbType.SelectedItem
        ' Nothing while the type list has no selection.
        If selection IsNot Nothing Then
            Select Case selection.ToString
                Case "真偽値"
                    IsString = True
                Case "文字列"
                    lblExample.Text = Decimal.Parse(StringTable.cmj(33197)).ToString(StringTable.cmj(33189) & nudPostfixZero.Value.ToString)
                Case "整数"
                    lblExample.Text = Decimal.Parse(StringTable.cmj(33187)).ToString(StringTable.cmj(33210) & nudPostfixZero.Value.ToString)
                Case "日付"
                    lblExample.Text = Decimal.Parse(StringTable.cmj(33187)).ToString(StringTable.cmj(33208) & nudPostfixZero.Value.ToString)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Routes the selected type through SetCheck; a cleared selection does nothing.
    ''' </summary>
    Private Sub OnLbTypeSelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim index As Object = lbType.SelectedItem
        If Not index Is Nothing Then
            SetCheck(index.ToString)
        End If
    End Sub

    Private Sub lbDateTimeFormat_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The example becomes the sample text of the picked date entry.
        lblExample.Text = lbDateTimeFormat.SelectedItem.ToString
    End Sub

    ''' <summary>
    ''' Commits the controls to NullValue and Format; until this runs, the fields keep their earlier
    ''' values.
    ''' </summary>
    Private Sub OnOkButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim selection As Object = lbType.SelectedItem
        SetText(selection.ToString)
    End Sub
End Class
