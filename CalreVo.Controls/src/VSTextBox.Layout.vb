' Lays out and paints a composite text box: a label at the left, an optional primary button just
' left of InnerBox, and up to two buttons (secondary, tertiary) to its right, with widths scaled
' by _scaleFactor and button heights by _scaleHeight. LayoutButtons stores the right-hand
' rectangles, LayoutTextBox reads their widths to size InnerBox, and LayoutPrimaryButton reads
' InnerBox.Left, so layout runs in that order before PaintContent and PaintButtons draw from the
' stored rectangles. The rest converts text: ParseText strips units, parses through TextToDouble
' or TextToLong and stores the canonical text through BoxText. f_Afficher_Valeur shows the stored
' text in InnerBox, and for integers it uses a format that ApplyDataType builds on first need.
Option Explicit On
Option Strict On

Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports System.Globalization
Imports System.Windows.Forms

Partial Public Class VSTextBox
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' The label rectangle runs from x 0 up to InnerBox.Left, over the full control height, and
    ''' leaves room for the primary button when there is one.
    ''' </summary>
    Private Sub PaintContent(g As Graphics)
        Dim labelBounds As Rectangle
        Dim textBrush As SolidBrush
        Dim linePen As Pen
        Dim r As Point
        Dim x As Point
        With labelBounds
            ' The brush is created on every paint and disposed at the end of this block.
            If Enabled Then
                textBrush = New SolidBrush(ForeColor)
            Else
                textBrush = New SolidBrush(SystemColors.GrayText)
            End If
            .X = 0
            ' In multiline mode the label starts 2 pixels down and is top-aligned, which matches
            ' the Y of 2 that the buttons get in that mode; single-line labels are centred
            ' vertically instead.
            If (InnerBox.Multiline = True) Then
                .Y = 2
            Else
                .Y = 0
            End If
            If (_hasPrimaryButton = True) Then
                ' The primary button and its 3-pixel gap are taken off the label width: with
                ' InnerBox.Left 80 and a button 20 wide, the label gets 57.
                .Width = InnerBox.Left - _leftButtonBounds.Width - 3
            Else
                .Width = InnerBox.Left
            End If
            .Height = Height
            _stringFormat.Alignment = _labelAlignment
            If (InnerBox.Multiline = True) Then
                _stringFormat.LineAlignment = StringAlignment.Near
            Else
                _stringFormat.LineAlignment = StringAlignment.Center
            End If
            g.DrawString(_labelText, _labelFont, textBrush, labelBounds, _stringFormat)
            ' The underline lies on the bottom pixel row (Height - 1) and spans only the label
            ' width, not the box.
            If (_labelUnderLine = True) Then
                r = New Point(0, Height - 1)
                x = New Point(.Width, Height - 1)
                linePen = New Pen(_lineColor)
                g.DrawLine(linePen, r, x)
                linePen.Dispose()
            End If
            textBrush.Dispose()
        End With
    End Sub

    ''' <summary>
    ''' The reserved width reads _secondaryButtonBounds and _tertiaryButtonBounds, so LayoutButtons must run
    ''' first. Otherwise the box is sized against the previous button widths.
    ''' </summary>
    Private Sub LayoutTextBox()
        Dim reservedWidth As Integer
        Dim scaledLeft As Integer
        Dim scaledWidth As Integer
        Dim scaledSpacing As Integer
        ' The box position and width are design values multiplied by _scaleFactor: a _boxLeft of
        ' 80 at a factor of 1.25 gives 100.
        scaledLeft = CInt(_boxLeft * _scaleFactor)
        scaledWidth = CInt(_boxWidth * _scaleFactor)
        scaledSpacing = CInt(_buttonSpacing * _scaleFactor)
        If (_hasTertiaryButton = True) Then
            ' With a tertiary button, the secondary slot is reserved even while the secondary
            ' button is hidden if _keepSecondaryButtonSpace is set, so the tertiary button keeps
            ' its column; the reserve is both widths, the 3-pixel gap and the scaled spacing.
            If (_hasSecondaryButton = True OrElse _keepSecondaryButtonSpace = True) Then
                reservedWidth = _secondaryButtonBounds.Width + 3 + _tertiaryButtonBounds.Width + scaledSpacing
            Else
                reservedWidth = _tertiaryButtonBounds.Width + 3
            End If
        Else
            If (_hasSecondaryButton = True) Then
                reservedWidth = _secondaryButtonBounds.Width + 3
            Else
                reservedWidth = 0
            End If
        End If
        With InnerBox
            .Font = Font
            .Top = 0
            ' A _boxLeft of -1 or below anchors the box to the right: its right edge meets the
            ' reserved button area, so Width 300, scaled width 200 and reserve 27 give Left 73.
            If (_boxLeft <= -1) Then
                .Left = Width - scaledWidth - reservedWidth
                .Width = scaledWidth
            Else
                .Left = scaledLeft
                ' The width is capped so the buttons to the right still fit. With Left 80,
                ' Width 200 and a reserved width of 27, the box gets at most 93.
                .Width = Math.Min(scaledWidth, Width - scaledLeft - reservedWidth)
            End If
        End With
    End Sub

    ''' <summary>
    ''' The primary button is placed 3 pixels left of InnerBox.Left, so InnerBox must already be
    ''' positioned when this runs.
    ''' </summary>
    Private Sub LayoutPrimaryButton()
        With _leftButtonBounds
            If (_hasPrimaryButton = True) Then
                Dim buttonSize As Size
                ' Without an image the button is a square of Height - 2; with one it takes the
                ' image size.
                If (_primaryButtonImage Is Nothing = True) Then
                    buttonSize = New Size(Height - 2, Height - 2)
                Else
                    buttonSize = _primaryButtonImage.Size
                End If
                ' Width and height are scaled by different factors, so the square may stop being
                ' square after scaling.
                buttonSize = New Size(CInt(buttonSize.Width * _scaleFactor), CInt(buttonSize.Height * _scaleHeight))
                .X = InnerBox.Left - buttonSize.Width - 3
                If (InnerBox.Multiline = True) Then
                    .Y = 2
                Else
                    ' Single-line buttons are centred and then moved 1 pixel up: a height of 24
                    ' with a button of 22 gives Y 0.
                    .Y = (Height - buttonSize.Height) \ 2 - 1
                End If
                .Width = buttonSize.Width
                .Height = buttonSize.Height
            Else
                ' With no primary button the bounds become empty, so PaintContent and hit areas
                ' see a zero-size rectangle.
                _leftButtonBounds = New Rectangle(0, 0, 0, 0)
            End If
        End With
    End Sub


    ''' <summary>
    ''' Sets the right-hand button rectangles for three cases (tertiary with the secondary slot,
    ''' tertiary alone, secondary alone), and each case returns early; only when neither button
    ''' exists are both rectangles cleared.
    ''' </summary>
    Private Sub LayoutButtons()
        With _secondaryButtonBounds
            Dim buttonSize As Size
            Dim tertiarySize As Size
            Dim x As Integer
            Dim y As Integer
            Dim scaledBoxWidth As Integer
            Dim bm As Integer
            If (_hasTertiaryButton = True) Then
                ' When only _keepSecondaryButtonSpace holds, the secondary bounds are still
                ' computed so the space is reserved, but PaintButtons draws the secondary button
                ' only when _hasSecondaryButton is set.
                If (_hasSecondaryButton = True OrElse _keepSecondaryButtonSpace = True) Then
                    If (_secondaryButtonImage Is Nothing = True) Then
                        buttonSize = New Size(Height - 2, Height - 2)
                    Else
                        buttonSize = _secondaryButtonImage.Size
                    End If
                    If (_tertiaryButtonImage Is Nothing = True) Then
                        tertiarySize = New Size(Height - 2, Height - 2)
                    Else
                        tertiarySize = _tertiaryButtonImage.Size
                    End If
                    buttonSize = New Size(CInt(buttonSize.Width * _scaleFactor), CInt(buttonSize.Height * _scaleHeight))
                    tertiarySize = New Size(CInt(tertiarySize.Width * _scaleFactor), CInt(tertiarySize.Height * _scaleHeight))
                    bm = CInt(_buttonSpacing * _scaleFactor)
                    ' For a box at a fixed left, the buttons follow the capped box width that
                    ' LayoutTextBox computes: with x 80, Width 300, two 22-wide buttons and
                    ' spacing 4, y is 51, the box width is min(200, 169) = 169, the secondary X is
                    ' 252 and the tertiary X is 278, which ends at 300.
                    If (_boxLeft > -1) Then
                        x = CInt(_boxLeft * _scaleFactor)
                        y = buttonSize.Width + 3 + tertiarySize.Width + bm
                        scaledBoxWidth = CInt(Math.Min(_boxWidth * _scaleFactor, Width - x - y))
                        ' Update the lefts
                        .X = x + scaledBoxWidth + 3
                        _tertiaryButtonBounds.X = .X + buttonSize.Width + bm
                    Else
                        ' For a right-anchored box, the tertiary button sits 1 pixel in from the
                        ' right edge, and the secondary button is further left by the tertiary
                        ' width plus the spacing.
                        .X = Width - buttonSize.Width - tertiarySize.Width - 1 - bm
                        _tertiaryButtonBounds.X = Width - tertiarySize.Width - 1
                    End If
                    If (InnerBox.Multiline = True) Then
                        .Y = 2
                        _tertiaryButtonBounds.Y = 2
                    Else
                        .Y = (Height - buttonSize.Height) \ 2 - 1
                        _tertiaryButtonBounds.Y = (Height - tertiarySize.Height) \ 2 - 1
                    End If
                    .Width = buttonSize.Width
                    .Height = buttonSize.Height
                    _tertiaryButtonBounds.Width = tertiarySize.Width
                    _tertiaryButtonBounds.Height = tertiarySize.Height
                    Return
                Else
                    ' The tertiary button alone takes the slot next to the box;
                    ' _secondaryButtonBounds is not touched here, and LayoutTextBox does not read
                    ' it in this case.
                    If (_tertiaryButtonImage Is Nothing = True) Then
                        buttonSize = New Size(Height - 2, Height - 2)
                    Else
                        buttonSize = _tertiaryButtonImage.Size
                    End If
                    buttonSize = New Size(CInt(buttonSize.Width * _scaleFactor), CInt(buttonSize.Height * _scaleHeight))
                    If (_boxLeft > -1) Then
                        x = CInt(_boxLeft * _scaleFactor)
                        y = buttonSize.Width + 3
                        ' Here bm holds the capped box width, not the button spacing.
                        bm = CInt(Math.Min(_boxWidth * _scaleFactor, Width - x - y))
                        _tertiaryButtonBounds.X = x + bm + 3
                    Else
                        _tertiaryButtonBounds.X = Width - buttonSize.Width - 1
                    End If
                    If (InnerBox.Multiline = True) Then
                        _tertiaryButtonBounds.Y = 2
                    Else
                        _tertiaryButtonBounds.Y = (Height - buttonSize.Height) \ 2 - 1
                    End If
                    _tertiaryButtonBounds.Width = buttonSize.Width
                    _tertiaryButtonBounds.Height = buttonSize.Height
                    Return
                End If
            End If
            ' A secondary button alone follows the same rules as the lone tertiary button, applied
            ' to _secondaryButtonBounds.
            If (_hasSecondaryButton = True) Then
                If (_secondaryButtonImage Is Nothing = True) Then
                    buttonSize = New Size(Height - 2, Height - 2)
                Else
                    buttonSize = _secondaryButtonImage.Size
                End If
                buttonSize = New Size(CInt(buttonSize.Width * _scaleFactor), CInt(buttonSize.Height * _scaleHeight))
                If (_boxLeft > -1) Then
                    x = CInt(_boxLeft * _scaleFactor)
                    y = buttonSize.Width + 3
                    bm = CInt(Math.Min(_boxWidth * _scaleFactor, Width - x - y))
                    .X = x + bm + 3
                Else
                    .X = Width - buttonSize.Width - 1
                End If
                If (InnerBox.Multiline = True) Then
                    .Y = 2
                Else
                    .Y = (Height - buttonSize.Height) \ 2 - 1
                End If
                .Width = buttonSize.Width
                .Height = buttonSize.Height
                Return
            End If
            ' No button at all
            _secondaryButtonBounds = New Rectangle(0, 0, 0, 0)
            _tertiaryButtonBounds = New Rectangle(0, 0, 0, 0)
        End With
    End Sub

    ''' <summary>
    ''' Each button is drawn only when its flag is set. With an image, a pushed highlight goes
    ''' underneath first, then the image is drawn, or the disabled rendering is used when the button
    ''' or the whole control is disabled. Without an image, only a 1-pixel black frame is drawn.
    ''' </summary>
    Private Sub PaintButtons(g As Graphics)
        Dim framePen As Pen
        If (_hasPrimaryButton = True) Then
            If (_primaryButtonImage Is Nothing = False) Then
                If (_primaryButtonPressed = True) Then
                    _colorManager.DrawButtonHighlight(g, _leftButtonBounds, False, VSColorManager.HighlightMode.Pushed)
                End If
                If (_primaryButtonEnabled = True AndAlso Enabled = True) Then
                    ' The source rectangle is the whole image, drawn into the scaled bounds, so
                    ' any scale factor other than 1 stretches the image.
                    g.DrawImage(_primaryButtonImage, _leftButtonBounds, New Rectangle(0, 0, _primaryButtonImage.Width, _primaryButtonImage.Height), GraphicsUnit.Pixel)
                Else
                    _colorManager.DrawImageDisabled(g, _primaryButtonImage, _leftButtonBounds, BackColor)
                End If
            Else
                framePen = New Pen(Color.Black, 1)
                g.DrawRectangle(framePen, _leftButtonBounds)
                framePen.Dispose()
            End If
        End If
        If (_hasSecondaryButton = True) Then
            If (_secondaryButtonImage Is Nothing = False) Then
                If (_secondaryButtonPressed = True) Then
                    _colorManager.DrawButtonHighlight(g, _secondaryButtonBounds, False, VSColorManager.HighlightMode.Pushed)
                End If
                If (_secondaryButtonEnabled = True AndAlso Enabled = True) Then
                    g.DrawImage(_secondaryButtonImage, _secondaryButtonBounds, New Rectangle(0, 0, _secondaryButtonImage.Width, _secondaryButtonImage.Height), GraphicsUnit.Pixel)
                Else
                    _colorManager.DrawImageDisabled(g, _secondaryButtonImage, _secondaryButtonBounds, BackColor)
                End If
            Else ' No default button image
                framePen = New Pen(Color.Black, 1)
                g.DrawRectangle(framePen, _secondaryButtonBounds)
                framePen.Dispose()
            End If
        End If
        If (_hasTertiaryButton = True) Then
            If (_tertiaryButtonImage Is Nothing = False) Then
                If (_tertiaryButtonPressed = True) Then
                    _colorManager.DrawButtonHighlight(g, _tertiaryButtonBounds, False, VSColorManager.HighlightMode.Pushed)
                End If
                If (_tertiaryButtonEnabled = True AndAlso Enabled = True) Then
                    g.DrawImage(_tertiaryButtonImage, _tertiaryButtonBounds)
                    g.DrawImage(_tertiaryButtonImage, _tertiaryButtonBounds, New Rectangle(0, 0, _tertiaryButtonImage.Width, _tertiaryButtonImage.Height), GraphicsUnit.Pixel)
                Else
                    _colorManager.DrawImageDisabled(g, _tertiaryButtonImage, _tertiaryButtonBounds, BackColor)
                End If
            Else
                framePen = New Pen(Color.Black, 1)
                g.DrawRectangle(framePen, _tertiaryButtonBounds)
                framePen.Dispose()
            End If
        End If
    End Sub

    ''' <summary>
    ''' For Integer and Decimal this builds _displayFormat from string-table pieces, with the left
    ''' unit placed before the number pattern and the right unit after it; the validation regex
    ''' exists only for MinTimeSpan, and the other types get an empty format.
    ''' </summary>
    Private Sub ApplyDataType()
        With Me
            Select Case _dataType
                Case eTextBoxDataType.Integer
                    _validationRegex = Nothing
                    If (_thousandsVisible = True) Then
                        _displayFormat = New String(CType(StringTable.cmj(45704), Char()))
                    Else
                        _displayFormat = New String(CType(StringTable.cmj(45700), Char()))
                    End If
                    If (_leftUnit.Length > 0) Then
                        _displayFormat = StringTable.cmj(45698) & _leftUnit & StringTable.cmj(45696) & _displayFormat
                    End If
                    If (_rightUnit.Length > 0) Then
                        _displayFormat &= StringTable.cmj(45725) & _rightUnit & StringTable.cmj(45698)
                    End If
                    _displayFormat &= StringTable.cmj(45722)
                Case eTextBoxDataType.Decimal
                    _validationRegex = Nothing
                    If (_thousandsVisible = True) Then
                        ' PadRight grows the base piece to _decimalPlaces plus 4 characters with
                        ' thousands separators, or plus 2 without them, so the padded length
                        ' follows _decimalPlaces; if the piece is already that long, nothing is
                        ' added.
                        _displayFormat = New String(CType(StringTable.cmj(45720), Char())).PadRight(_decimalPlaces + 4, "0"c)
                    Else
                        _displayFormat = New String(CType(StringTable.cmj(45715), Char())).PadRight(_decimalPlaces + 2, "0"c)
                    End If
                    If (_leftUnit.Length > 0) Then
                        _displayFormat = StringTable.cmj(45698) & _leftUnit & StringTable.cmj(45696) & _displayFormat
                    End If
                    If (_rightUnit.Length > 0) Then
                        _displayFormat &= StringTable.cmj(45725) & _rightUnit & StringTable.cmj(45698)
                    End If
                    _displayFormat &= StringTable.cmj(45722)
                Case eTextBoxDataType.MinTimeSpan
                    _validationRegex = New Regex(StringTable.cmj(45712), RegexOptions.IgnoreCase)
                    _displayFormat = ""
                Case Else
                    _validationRegex = Nothing
                    _displayFormat = ""
            End Select
            ' This flag lets ShowIntegerValue build the format on first display when nothing has
            ' called this method yet.
            _formatInitialized = True
        End With
    End Sub
    Private Function LongToText(number As Long) As String
        Return number.ToString(StringTable.cmj(45656))
    End Function

    Private Function DoubleToText(number As Double) As String
        ' The number is formatted with a fixed pattern, and then one string-table substring is
        ' replaced with another.
        Return number.ToString(StringTable.cmj(45654)).Replace(StringTable.cmj(45609), StringTable.cmj(45607))
    End Function

    Private Function TextToLong(numberText As String) As Long
        ' The text is rounded at _decimalPlaces first, then Convert.ToInt64 rounds half to
        ' even: 2.5 gives 2 and 3.5 gives 4. A value beyond the Long range gives 0, as
        ' rejected text does in TextToDouble.
        Try
            Return Convert.ToInt64(TextToDouble(numberText))
        Catch ex As OverflowException
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Empty or Nothing text, and any text Double.Parse rejects, gives 0.
    ''' </summary>
    Private Function TextToDouble(numberText As String) As Double
        Dim number As Double
        If (numberText Is Nothing = True OrElse numberText.Length = 0) Then
            number = 0.0
        Else
            ' A string-table separator is replaced by _numberFormat's decimal separator before
            ' parsing, while Double.Parse itself uses the current culture.
            numberText = numberText.Replace(StringTable.cmj(45605), _numberFormat.NumberDecimalSeparator)
            Try
                ' Only a leading sign, a decimal point and thousands separators are allowed, so
                ' leading spaces or an exponent such as 1e3 make the parse fail and the result is
                ' 0.
                number = Double.Parse(numberText, NumberStyles.AllowLeadingSign _
                    Or NumberStyles.AllowDecimalPoint _
                        Or NumberStyles.AllowThousands)
                ' Round before sending back
                number = Math.Round(number, _decimalPlaces)
            Catch
                number = 0.0
            End Try
        End If
        Return number
    End Function
    ''' <summary>
    ''' Numeric types have their units stripped before parsing, while every other type is stored
    ''' exactly as entered.
    ''' </summary>
    Private Sub ParseText(enteredText As String)
        Select Case _dataType
            Case eTextBoxDataType.Integer
                SetIntegerText(StripUnits(enteredText))
            Case eTextBoxDataType.Decimal
                SetDecimalText(StripUnits(enteredText))
            Case Else
                SetPlainText(enteredText)
        End Select
    End Sub

    Private Sub SetIntegerText(enteredText As String)
        With Me
            Dim number As Long
            Dim formattedText As String
            ' Under ZeroYesHide, empty input stays empty; every other setting turns empty input
            ' into the formatted 0, because TextToLong returns 0 for it.
            Select Case _zeroBehavior
                Case eTextBoxZero.ZeroYesHide
                    If (enteredText.Length = 0) Then
                        formattedText = ""
                    Else
                        number = TextToLong(enteredText)
                        formattedText = LongToText(number)
                    End If
                Case Else
                    number = TextToLong(enteredText)
                    formattedText = LongToText(number)
            End Select
            ' Update the text if different
            If (_BoxText <> formattedText) Then
                BoxText = formattedText
            End If
        End With
    End Sub

    Private Sub SetDecimalText(enteredText As String)
        With Me
            Dim number As Double
            Dim formattedText As String
            Select Case _zeroBehavior
                Case eTextBoxZero.ZeroYesHide
                    ' The decimal path follows SetIntegerText, except that the value is rounded to
                    ' _decimalPlaces and formatted by DoubleToText.
                    If (enteredText.Length = 0) Then
                        formattedText = ""
                    Else
                        number = TextToDouble(enteredText)
                        formattedText = DoubleToText(number)
                    End If
                Case Else
                    number = TextToDouble(enteredText)
                    formattedText = DoubleToText(number)
            End Select
            ' Update the text if different
            If (_BoxText <> formattedText) Then
                BoxText = formattedText
            End If
        End With
    End Sub
    Private Sub SetPlainText(enteredText As String)
        If (_BoxText <> enteredText) Then
            BoxText = enteredText
        End If
    End Sub
    ''' <summary>
    ''' Every occurrence of each unit is removed, not just the ones at the ends, and the text is
    ''' trimmed afterwards, because TextToDouble rejects leading white space.
    ''' </summary>
    Private Function StripUnits(enteredText As String) As String

        If (LeftUnit.Length > 0) Then
            enteredText = enteredText.Replace(LeftUnit, "")
        End If
        If (RightUnit.Length > 0) Then
            enteredText = enteredText.Replace(RightUnit, "")
        End If
        ' Trim the spaces at left and right
        enteredText = enteredText.Trim()
        Return enteredText
    End Function
    Protected Overridable Sub f_Afficher_Valeur()
        ' A missing stored value clears InnerBox before any format lookup.
        If (_BoxText Is Nothing = True OrElse IsDBNull(_BoxText) = True) Then
            InnerBox.Text = ""
            Return
        End If
        ' Each data type has its own display routine; types without a specific case go to
        ' ApplyTextLimit.
        Select Case _dataType
            Case eTextBoxDataType.Integer
                ShowIntegerValue()
            Case eTextBoxDataType.Decimal
                FormatDecimalText()
            Case eTextBoxDataType.MinTimeSpan
                FormatTimeText()
            Case Else
                ApplyTextLimit()
        End Select

    End Sub
    Private Sub ShowIntegerValue()
        With Me
            Select Case _zeroBehavior
                ' An empty stored value under ZeroYesHide shows as empty without being parsed.
                Case eTextBoxZero.ZeroYesHide
                    If (_BoxText.Length = 0) Then
                        InnerBox.Text = ""
                        Return
                    End If
                Case Else
            End Select
            ' The stored text is parsed again on every display, so the rounding from TextToLong
            ' applies here too.
            Dim number As Long = TextToLong(_BoxText)
            If (_formatInitialized = False) Then
                ApplyDataType()
            End If
            If (number <> 0) Then
                InnerBox.Text = number.ToString(_displayFormat)
            Else
                ' A value of zero is also hidden under ZeroYesHide, so a typed 0 shows as an empty
                ' box.
                If (_zeroBehavior = eTextBoxZero.ZeroYesHide) Then
                    InnerBox.Text = ""
                Else
                    InnerBox.Text = number.ToString(_displayFormat)
                End If
            End If
        End With
    End Sub

End Class
