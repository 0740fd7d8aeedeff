' Lays out the date and time text boxes and the two button rectangles inside the control, paints
' the caption and an optional day-name line to the left of those boxes, keeps the boxes' text in
' step with the stored date, and opens either the calendar dialog or the time context menu.
' LayoutButtons fills _buttonBounds and _timeButtonBounds, and LayoutTextBoxes reads their widths,
' so the buttons need laying out first for the box positions to be current. Both paint methods
' measure from the text boxes' Left, so layout comes before painting. SetDate and UpdateTextBoxes
' end in Invalidate, which triggers a repaint with the new text.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Windows.Forms
Imports System.Globalization

Partial Public Class VSDateTimeBox
    Inherits UserControl

    ''' <summary>
    ''' A _boxLeft of -1 or less right-aligns the boxes against the control's edge, leaving room for
    ''' the buttons; any other value places the first box at that scaled offset.
    ''' </summary>
    Private Sub LayoutTextBoxes()
        ' Horizontal sizes are scaled by _widthScale; a _boxWidth of 80 with 1.25 gives 100. CInt
        ' rounds to nearest, with .5 going to even.
        Dim scaledLeft As Integer = CInt(Me._boxLeft * Me._widthScale)
        Dim scaledDateWidth As Integer = CInt(Me._boxWidth * Me._widthScale)
        Dim scaledTimeWidth As Integer = CInt(Me._timeBoxWidth * Me._widthScale)

        Select Case Me._dataType
            Case eDateTimeBoxDataType.Date
                With Me.DateTextBox
                    .Visible = True
                    .Top = 0
                    .Width = scaledDateWidth
                    If Me._boxLeft > -1 Then
                        .Left = scaledLeft
                    Else
                        ' With Width 200, a scaled date width of 100 and a button width of 20,
                        ' Left is 200 - 100 - 20 - 3 = 77.
                        .Left = Me.Width - scaledDateWidth - Me._buttonBounds.Width - 3
                    End If
                    .Font = Me.Font
                End With
                Me.TimeTextBox.Visible = False
            Case eDateTimeBoxDataType.DateTime
                With Me.DateTextBox
                    .Visible = True
                    .Top = 0
                    .Width = scaledDateWidth
                    If Me._boxLeft > -1 Then
                        .Left = scaledLeft
                    Else
                        If Me._timeBtnVisible = True Then
                            ' A visible time button sits at the far right, so the
                            ' date box moves left by its width and 3 more pixels.
                            .Left = Me.Width - scaledDateWidth - Me._buttonBounds.Width - scaledTimeWidth - Me._timeButtonBounds.Width - 9
                        Else
                            ' With Width 300, a date width of 100, a button width of 20 and a time
                            ' width of 60, Left is 300 - 100 - 20 - 60 - 6 = 114.
                            .Left = Me.Width - scaledDateWidth - Me._buttonBounds.Width - scaledTimeWidth - 6
                        End If
                    End If
                    .Font = Me.Font
                End With
                With Me.TimeTextBox
                    .Visible = True
                    .Top = 0
                    .Width = scaledTimeWidth
                    If Me._boxLeft > -1 Then
                        ' The time box follows the date box and its button with a 6-pixel gap;
                        ' scaledLeft 10, date width 100 and button width 20 give 136.
                        .Left = scaledLeft + scaledDateWidth + Me._buttonBounds.Width + 6
                    Else
                        If Me._timeBtnVisible = True Then
                            ' TimeTextBox.Width was set to scaledTimeWidth just above, so that assignment
                            ' must come first.
                            .Left = Me.Width - Me.TimeTextBox.Width - Me._timeButtonBounds.Width - 3
                        Else
                            ' With no time button, the time box is flush with the control's right
                            ' edge.
                            .Left = Me.Width - Me.TimeTextBox.Width
                        End If
                    End If
                    .Font = Me.Font
                End With
            Case eDateTimeBoxDataType.Time
                Me.DateTextBox.Visible = False
                With Me.TimeTextBox
                    .Visible = True
                    .Top = 0
                    .Width = scaledTimeWidth
                    If Me._boxLeft > -1 Then
                        .Left = scaledLeft
                    Else
                        If Me._timeBtnVisible = True Then
                            .Left = Me.Width - Me.TimeTextBox.Width - Me._timeButtonBounds.Width - 3
                        Else
                            .Left = Me.Width - Me.TimeTextBox.Width
                        End If
                    End If
                    .Font = Me.Font
                End With
        End Select
    End Sub

    ''' <summary>
    ''' The caption fills the strip from x = 0 up to the first visible text box, which is the time
    ''' box in Time mode and the date box otherwise.
    ''' </summary>
    Private Sub PaintCaption(ByVal g As Graphics)
        Dim captionRect As Rectangle

        With captionRect
            ' Disabled controls draw the caption in the system grey text colour instead of
            ' ForeColor.
            Dim captionBrush As New SolidBrush(If(Me.Enabled = True, Me.ForeColor, SystemColors.GrayText))

            .X = 0
            .Y = 0
            .Width = If(Me._dataType = eDateTimeBoxDataType.Time, Me.TimeTextBox.Left, Me.DateTextBox.Left)
            .Height = Me.Height

            ' _stringFormat is shared with PaintDisplayText, and each method sets both alignments
            ' itself before drawing, so either can run first.
            Me._stringFormat.Alignment = Me._captionAlignment
            Me._stringFormat.LineAlignment = StringAlignment.Center

            ' The caption is drawn whatever _labelUnderLine is; that flag only adds the underline
            ' below.
            g.DrawString(Me._caption, Me._labelFont, captionBrush, captionRect, Me._stringFormat)

            If Me._labelUnderLine = True Then
                Dim lineStart As Point = New Point(0, Me.Height - 1)
                Dim lineEnd As Point = New Point(.Width, Me.Height - 1)
                Using linePen As New Pen(Me._lineColor)
                    g.DrawLine(linePen, lineStart, lineEnd)
                End Using
            End If

            captionBrush.Dispose()
        End With
    End Sub

    ''' <summary>
    ''' Draws nothing when _displayText is empty, which UpdateTextBoxes ensures for an empty date
    ''' and when day names are hidden.
    ''' </summary>
    Private Sub PaintDisplayText(ByVal g As Graphics)
        Dim textRect As Rectangle

        If Me._displayText.Length <> 0 Then
            With textRect
                Dim textSize As SizeF = g.MeasureString(Me._displayText, Me.Font)

                ' The measured width is rounded up, so 83.2 becomes 84; with the box Left at 120,
                ' the rectangle starts at X = 36 and its right edge touches the box.
                .Width = Convert.ToInt32(Math.Ceiling(textSize.Width))
                .X = If(Me._dataType = eDateTimeBoxDataType.Time, Me.TimeTextBox.Left, Me.DateTextBox.Left) - .Width
                .Y = 2
                .Height = Me.Height - 2

                ' Far alignment right-justifies the text against the box, and Near keeps it at the
                ' top of the rectangle, starting 2 pixels down.
                Me._stringFormat.Alignment = StringAlignment.Far
                Me._stringFormat.LineAlignment = StringAlignment.Near

                Using textBrush As New SolidBrush(Me._leftTextForeColor)
                    g.DrawString(Me._displayText, Me.Font, textBrush, textRect, Me._stringFormat)
                End Using
            End With
        End If
    End Sub

    ''' <summary>
    ''' Only Y, Width and Height of the button rectangles are set here; X is left as it was.
    ''' </summary>
    Private Sub LayoutButtons()
        ' Without an image the button is a square 2 pixels shorter than the control, before
        ' scaling.
        Dim buttonSize As Size = _
               If(Me._buttonImage Is Nothing, _
                  New System.Drawing.Size(Me.Height - 2, Me.Height - 2), _
                  Me._buttonImage.Size)

        buttonSize.Width = CInt(buttonSize.Width * Me._widthScale)
        buttonSize.Height = CInt(buttonSize.Height * Me._heightScale)

        ' Centres the button vertically, 1 pixel higher: Height 24 with an unscaled 22-pixel
        ' button gives (24 - 22) \ 2 - 1 = 0.
        Me._buttonBounds.Y = (Me.Height - buttonSize.Height) \ 2 - 1
        Me._buttonBounds.Width = buttonSize.Width
        Me._buttonBounds.Height = buttonSize.Height

        Dim dateImageSize As Size = _
               If(Me._timeButtonImage Is Nothing, _
                  New System.Drawing.Size(Me.Height - 2, Me.Height - 2), _
                  Me._timeButtonImage.Size)

        dateImageSize.Width = CInt(dateImageSize.Width * Me._widthScale)
        dateImageSize.Height = CInt(dateImageSize.Height * Me._heightScale)

        Me._timeButtonBounds.Y = (Me.Height - dateImageSize.Height) \ 2 - 1
        Me._timeButtonBounds.Width = dateImageSize.Width
        Me._timeButtonBounds.Height = dateImageSize.Height
    End Sub

    ''' <summary>
    ''' DateChanged is raised only when the value really differs, but the text boxes are refreshed
    ''' in both cases so that edited text is reset to the stored value.
    ''' </summary>
    Private Sub SetDate(ByVal newDate As DateTime)
        If Me._dateValue <> newDate Then
            Me._dateValue = newDate
            Me.UpdateTextBoxes()
            ' Copying the handler to a local first means the null check and the call see the same
            ' delegate.
            Dim handler As EventHandler = Me.DateChangedEvent
            If handler IsNot Nothing Then
                handler.Invoke(Me, New EventArgs)
            End If
        Else
            Me.UpdateTextBoxes()
        End If
    End Sub

    Private Function FormatDate(ByVal value As DateTime) As String
        ' In a custom format "/" is the culture's date separator, so the output is not always
        ' slash-separated.
        Return value.ToString("dd/MM/yyyy")
    End Function

    Private Sub UpdateTextBoxes()
        ' Only the date part is compared with the fixed tick value; if it matches, the date box
        ' and day name are cleared, but Time mode still shows the time.
        If Me._dateValue.Date = New DateTime(599266080000000000) Then
            Me._displayText = ""
            Me.DateTextBox.Text = ""
            If Me._dataType = eDateTimeBoxDataType.Time Then
                Me.TimeTextBox.Text = Me._dateValue.ToString(Me._timeFormat)
            Else
                Me.TimeTextBox.Text = ""
            End If
        Else
            ' IIf evaluates both arguments, so the long day-name string is formatted even when
            ' _dayNameShown is False.
            Me._displayText = CStr(IIf(Me._dayNameShown, Me._dateValue.ToString("dddd dd MMMM yyyy"), ""))
            Me.DateTextBox.Text = Me._dateValue.ToString(Me._dateFormat)
            Me.TimeTextBox.Text = Me._dateValue.ToString(Me._timeFormat)
        End If

        Me.Invalidate()
    End Sub

    Private Sub ShowCalendar()
        ' The calendar is created once and kept, and its DateSelected handler is attached only at
        ' creation, so later calls never add a duplicate handler.
        If Me._calendar Is Nothing Then
            Me._calendar = New VSPickerCalendar

            AddHandler Me._calendar.DateSelected, AddressOf OnDateRangeChanged
        End If

        With Me._calendar
            Dim buttonScreenRect As Rectangle

            .MinDate = Me._minDate
            .MaxDate = Me._maxDate

            .BackColor = Me._calBackColorValue
            .ForeColor = Me._calForeColorValue
            .TitleBackColor = Me._calTitleBackValue
            .TitleForeColor = Me._calTitleForeValue
            .TrailingForeColor = Me._calTrailingForeValue
            .ButtonsVisible = Me._calButtonsVisible
            .ShowWeekNumbers = Me._calShowWeekNumbersValue

            ' The dialog opens with its top-left corner at the date button's screen position.
            buttonScreenRect = Me.RectangleToScreen(Me._buttonBounds)
            .Location = buttonScreenRect.Location

            ' Text that will not parse with _dateFormatInfo falls back to today rather than
            ' failing.
            If Me.DateTextBox.Text.Length <> 0 Then
                Try
                    .CurrentDate = DateTime.Parse(Me.DateTextBox.Text, Me._dateFormatInfo, DateTimeStyles.AllowWhiteSpaces)
                Catch ex As Exception
                    .CurrentDate = Today
                End Try
            Else
                .CurrentDate = Today
            End If

            Me._calendarOpen = True

            If .ShowDialog() = DialogResult.OK Then
                Dim pickedDate As DateTime = Me._calendar.CurrentDate

                If Me._dataType <> eDateTimeBoxDataType.Date Then
                    ' A picked date at midnight takes its time from the time box when that parses:
                    ' 570 minutes turns 00:00 into 09:30.
                    If pickedDate.TimeOfDay = TimeSpan.Zero Then
                        Dim minutes As Integer

                        If Me.TryParseTimeInput(minutes) Then pickedDate = pickedDate.AddMinutes(minutes)
                    End If
                End If

                Me.SetDate(pickedDate)

                If Me._dataType <> eDateTimeBoxDataType.Date Then
                    Me.TimeTextBox.Focus()
                Else
                    Try
                        ' In Date mode, focus moves to the next control on the form; a failure
                        ' here, such as having no parent form, puts focus back in the date box.
                        Me.ParentForm.SelectNextControl(Me, True, True, True, True)
                        Me.ParentForm.ActiveControl.Focus()
                    Catch ex As Exception
                        Me.DateTextBox.Focus()
                    End Try

                End If
            Else
                ' On cancel the date box gets focus back with nothing selected.
                Me.DateTextBox.Focus()
                Me.DateTextBox.SelectionLength = 0
            End If
        End With
    End Sub

    Private Sub ShowPopup()
        ' In Time mode the menu opens only when the stored value is not the fixed empty value.
        If Me._dataType <> eDateTimeBoxDataType.Time OrElse Me._dateValue <> New Date(599266080000000000) Then

            With Me.TimeTextBox
                .Focus()
                ' The caret goes to the end of the time text before the menu opens.
                .SelectionStart = .TextLength
                .SelectionLength = 0
                .ScrollToCaret()
            End With

            Me.ContextMenu.Visible = True
            ' The menu opens at the time button's X, 11 pixels above its Y.
            Me.ContextMenu.Show(Me, Me._timeButtonBounds.X, Me._timeButtonBounds.Y - 11)
            Me.ContextMenu.Focus()
        End If
    End Sub

End Class
