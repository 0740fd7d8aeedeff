' Checks and applies what the user types into the date and time text boxes, and fills the context
' menu with selectable time slots. A slot menu click writes its time into TimeTextBox and goes
' through the same validation as typed input. That validation parses the date text, adds the
' minutes parsed from the time text, optionally checks the range, and only then commits through
' SetDate. A failed step shows a message box and calls UpdateTextBoxes without changing the stored
' date. The date 1/1/1900 acts as the empty value, shared by SetNullDate, IsNullDate and blank
' date text.
Partial Public Class VSDateTimeBox
    Inherits UserControl

    ''' <summary>
    ''' Adds one menu item per step from slot.FromTime to slot.ToTime, ToTime included. _creneau
    ''' must be positive, or slotTime never advances and the loop does not end.
    ''' </summary>
    Private Sub PopulateSlotMenu(ByVal slot As VSTimeSlot, ByVal currentMinutes As Integer, ByVal selectCurrent As Boolean)
        Dim interval, slotTime As TimeSpan
        Dim itemText As String
        Dim offset As Double
        Dim item As ToolStripMenuItem

        ' The step between slots is _creneau minutes, and the loop includes ToTime itself.
        interval = New TimeSpan(0, _creneau, 0)
        offset = 0
        ' Offsets from _baseHour are shown only when the other box holds the same calendar day as
        ' this one.
        If _otherBox IsNot Nothing Then
            _afficheEcart = (_otherBox.BoxDate.Date = BoxDate.Date)
        Else
            _afficheEcart = False
        End If
        slotTime = slot.FromTime
        Do While slotTime <= slot.ToTime
            itemText = slotTime.ToString(StringTable.cmj(35789))
            If _afficheEcart Then
                ' With _baseHour 480, slot 8:30 gives 30 and the plural minute text, while 9:30
                ' gives 90, which becomes 1.5 hours and so the singular hour text (under 2). Slots
                ' before _baseHour get no menu item.
                offset = slotTime.TotalMinutes - _baseHour
                Select Case offset
                    Case Is < 0
                        slotTime = slotTime.Add(interval)
                        Continue Do
                    Case Is < 2
                        itemText = itemText & StringTable.cmj(35782) & offset & StringTable.cmj(35778) & _txtMinuteSingulier & StringTable.cmj(35776)
                    Case Is < 60
                        itemText = itemText & StringTable.cmj(35782) & offset & StringTable.cmj(35778) & _txtMinutePluriel & StringTable.cmj(35776)
                    Case Else
                        offset = offset / 60
                        If offset < 2 Then
                            itemText = itemText & StringTable.cmj(35782) & offset & StringTable.cmj(35778) & _txtHeureSingulier & StringTable.cmj(35776)
                        Else
                            itemText = itemText & StringTable.cmj(35782) & offset & StringTable.cmj(35778) & _txtHeurePluriel & StringTable.cmj(35776)
                        End If
                End Select
            End If
            item = CType(Me.ContextMenu.Items.Add(itemText, Nothing, AddressOf SlotMenuItemClick), ToolStripMenuItem)
            ' The tag keeps the exact slot time so that a click can format it independently of the
            ' displayed text.
            item.Tag = New TimeSpan(slotTime.Ticks)
            ' _firstMenuItemBase ends as the last item at or before currentMinutes, and
            ' _repeatCount counts the items after it. This method never clears the base, so a
            ' value set earlier carries over.
            If currentMinutes >= slotTime.TotalMinutes Then
                _firstMenuItemBase = item
                _repeatCount = 0
            Else
                If _firstMenuItemBase IsNot Nothing Then
                    _repeatCount += 1
                End If
            End If
            If selectCurrent Then
                If currentMinutes = slotTime.TotalMinutes Then
                    _highlightedItem = item
                End If
            End If
            slotTime = slotTime.Add(interval)
        Loop
    End Sub
    Private Sub SlotMenuItemClick(ByVal sender As Object, ByVal e As EventArgs)
        With Me.TimeTextBox
            ' An item without a Tag falls back to its own text.
            .Text = If(CType(sender, ToolStripMenuItem).Tag Is Nothing, sender.ToString, CType(CType(sender, ToolStripMenuItem).Tag, TimeSpan).ToString(StringTable.cmj(35806)))
            ' Runs the full validation, including min/max, so a menu pick is committed exactly
            ' like typed input.
            f_Valider_Saisie()
            .Focus()
            .SelectionStart = .TextLength
            .SelectionLength = 0
            .ScrollToCaret()
        End With
    End Sub
    Protected Overridable Function f_Valider_Saisie(Optional ByVal p_Valider_MinMax As Boolean = True) As Boolean
        ' Passes Nothing as the ByRef target, which discards the parsed value and keeps only the
        ' success flag.
        Return TryValidateValue(p_Valider_MinMax, Nothing)
    End Function
    Private Function TryValidateValue(ByVal validateMinMax As Boolean, ByRef value As Object) As Boolean
        Dim isValid As Boolean
        Dim newDate, baseDate As DateTime
        Dim minutes As Integer = 0

        ' For Time data the date part comes from the stored value, and no min/max check is made.
        If _dataType = eDateTimeBoxDataType.Time Then
            If TryParseTimeInput(minutes) = False Then
                ShowError(2)
                UpdateTextBoxes()
                isValid = False
                Return isValid
            End If
            baseDate = _dateValue.Date
            newDate = baseDate.AddMinutes(minutes)
        ElseIf Me.DateTextBox.Text.Trim.Length > 0 Then
            Try
                ' Short forms are expanded and written back into DateTextBox before parsing, so
                ' the user sees the completed text.
                CompleteDateText()
                newDate = DateTime.Parse(Me.DateTextBox.Text, Me._dateFormatInfo, System.Globalization.DateTimeStyles.AllowWhiteSpaces)
            Catch ex As Exception
                Me.DateTextBox.Select(0, Me.DateTextBox.Text.Length)
                ShowError(0)
                UpdateTextBoxes()
                isValid = False
                Return isValid
            End Try
            ' For DateTime data the time box is added to the parsed date, so the range check below
            ' sees the full moment.
            If _dataType = eDateTimeBoxDataType.DateTime Then
                If TryParseTimeInput(minutes) = False Then
                    ShowError(2)
                    UpdateTextBoxes()
                    isValid = False
                    Return isValid
                End If
                newDate = newDate.AddMinutes(minutes)
            End If

            ' The range check against _minDate and _maxDate runs only when validateMinMax is
            ' True.
            If validateMinMax = False Then
            ElseIf newDate >= _minDate And newDate <= _maxDate Then
            Else
                Me.DateTextBox.Select(0, Me.DateTextBox.Text.Length)
                ShowError(1)
                UpdateTextBoxes()
                isValid = False
                Return isValid
            End If
        Else
            ' Blank date text means the empty date and skips the range check.
            newDate = #1/1/1900#
        End If
        ' SetDate runs only on success, so a rejected entry leaves the previous value in place.
        SetDate(newDate)
        value = newDate
        isValid = True
        Return isValid
    End Function

    ''' <summary>
    ''' Completes a date typed in short form before it is parsed: digits alone are split into day,
    ''' month and year (0512, 051224, 05122024), and a day and month alone get the current year.
    ''' </summary>
    Private Sub CompleteDateText()
        Dim text As String = Me.DateTextBox.Text.Trim
        Dim separator As String = Me._dateFormatInfo.DateSeparator
        ' Only 4, 6 or 8 digits are expanded, e.g. 051224 becomes 05, 12 and 24 joined by the
        ' separator. Other digit counts are left for the parser to reject.
        If text.Length > 0 AndAlso text.All(AddressOf Char.IsDigit) Then
            Select Case text.Length
                Case 4
                    text = text.Substring(0, 2) & separator & text.Substring(2, 2) & separator & Today.Year
                Case 6, 8
                    text = text.Substring(0, 2) & separator & text.Substring(2, 2) & separator & text.Substring(4)
            End Select
        ElseIf text.Split(separator.ToCharArray()).Length = 2 Then
            text = text & separator & Today.Year
        End If
        Me.DateTextBox.Text = text
    End Sub

    Private Function TryParseTimeInput(ByRef minutes As Integer) As Boolean
        Dim match As System.Text.RegularExpressions.Match
        Dim isValid As Boolean
        Dim timePart, minutePart As String

        ' The text is lowercased and one marker string is replaced before matching, so the two
        ' named groups are read from the normalized text.
        match = _inputPattern.Match(Me.TimeTextBox.Text.ToLower.Replace(StringTable.cmj(35798), StringTable.cmj(35796)))

        timePart = match.Groups(StringTable.cmj(35794)).Value.Trim
        minutePart = match.Groups(StringTable.cmj(35755)).Value.Trim

        minutes = 0
        isValid = False

        ' A blank time box is valid and means zero minutes.
        If Me.TimeTextBox.Text.Trim.Length = 0 Then
            minutes = 0
            isValid = True
        ElseIf timePart <> String.Empty Then
            ' Text already holding the marker is parsed as it stands.
            If InStr(timePart, StringTable.cmj(35796)) > 0 Then
                If TryParseHourMinute(minutes, timePart) AndAlso minutes = 0 Then
                    isValid = True
                End If
            Else
                ' Bare digits get the marker inserted. With 1 or 2 digits it is appended (hours
                ' only), with 3 it goes after the first digit (930 gives 9 and 30), and with 4
                ' after the second. Longer input is rejected.
                Select Case timePart.Length
                    Case 1, 2
                        timePart = timePart & StringTable.cmj(35796)
                    Case 3
                        timePart = timePart.Substring(0, 1) & StringTable.cmj(35796) & timePart.Substring(1)
                    Case 4
                        timePart = timePart.Substring(0, 2) & StringTable.cmj(35796) & timePart.Substring(2)
                    Case Else
                        timePart = String.Empty
                        minutes = 0
                End Select
                If timePart = String.Empty Then
                ElseIf TryParseHourMinute(minutes, timePart) AndAlso minutes = 0 Then
                    isValid = True
                End If
            End If
        ElseIf minutePart <> String.Empty Then
            If TryParseHourMinute(minutes, minutePart) Then
                If minutes = 0 Then
                    isValid = True
                End If
            End If
        End If

        ' In effect this returns True whenever TryParseHourMinute succeeded. A failed parse leaves
        ' minutes at 0 with isValid False, while success either sets isValid (zero minutes) or
        ' leaves minutes nonzero.
        If isValid = True OrElse minutes <> 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Converts hours and minutes to total minutes, e.g. 9:30 gives 570. An empty side counts as 0,
    ''' so :15 gives 15. Hours above 23 or minutes above 59 return False with minutes reset to 0.
    ''' </summary>
    Private Function TryParseHourMinute(ByRef minutes As Integer, ByVal text As String) As Boolean
        Dim parts() As String

        parts = text.Split(":"c)

        minutes = 0
        ' Int32.Parse throws on non-numeric text, and parts(1) needs a colon in the text. A
        ' failure here propagates to the caller.
        If parts(0).Length > 0 Then
            If Int32.Parse(parts(0).Trim) > 23 Then
                minutes = 0
                Return False
            End If
            minutes = Int32.Parse(parts(0)) * 60
        End If
        If parts(1).Length > 0 Then
            If Int32.Parse(parts(1).Trim) > 59 Then
                minutes = 0
                Return False
            End If
            minutes += Int32.Parse(parts(1))
        End If

        Return True
    End Function

    ''' <summary>
    ''' Code 1 is the range message, code 2 the time message, and any other code the bad-date
    ''' message with the current date text appended.
    ''' </summary>
    Private Sub ShowError(ByVal errorCode As Integer)
        Dim message, dateFormat As String

        Select Case errorCode
            Case 1
                ' Bounds are shown with the time only for DateTime data.
                If _dataType = eDateTimeBoxDataType.DateTime Then
                    dateFormat = _dateTimeFormat
                Else
                    dateFormat = _dateFormat
                End If

                If _minMaxMessage.Length > 0 Then
                    ' A custom range message has its two placeholder tokens replaced by the
                    ' formatted bounds.
                    message = _minMaxMessage.Replace(StringTable.cmj(35749), _minDate.ToString(dateFormat))
                    message = message.Replace(StringTable.cmj(35746), _maxDate.ToString(dateFormat))
                Else
                    message = StringTable.cmj(35775) & _minDate.ToString(dateFormat) & StringTable.cmj(35737) & _maxDate.ToString(dateFormat) & StringTable.cmj(35729)
                End If
            Case 2
                If _msgIncorrectTime.Length > 0 Then
                    message = _msgIncorrectTime
                Else
                    message = StringTable.cmj(35695)
                End If
            Case Else
                If _msgIncorrectValue.Length > 0 Then
                    message = _msgIncorrectValue & StringTable.cmj(35667) & DateTextBox.Text
                Else
                    message = StringTable.cmj(35631) & DateTextBox.Text
                End If
        End Select
        MsgBox(message, MsgBoxStyle.Exclamation, LabelText)
    End Sub
    ''' <summary>
    ''' Aligns the popup's top-left with the button on screen, then pulls it back where its right or
    ''' bottom edge would pass the working area. For example, a button left of 1800 with a 300-wide
    ''' form and a working area right of 1920 gives X = 1620.
    ''' </summary>
    Public Function f_Calculer_PopUp_Location(ByVal FormSize As Size, ByVal BtnBounds As Rectangle) As Point
        Dim workingArea As Rectangle
        Dim location As Point
        Dim buttonRect As Rectangle

        buttonRect = Me.RectangleToScreen(BtnBounds)
        workingArea = Screen.FromRectangle(buttonRect).WorkingArea
        location = New Point
        If buttonRect.Left + FormSize.Width > workingArea.Right Then
            location.X = workingArea.Right - FormSize.Width
        Else
            location.X = buttonRect.Left
        End If
        If buttonRect.Top + FormSize.Height > workingArea.Bottom Then
            location.Y = workingArea.Bottom - FormSize.Height
        Else
            location.Y = buttonRect.Top
        End If
        Return location
    End Function
    Public Sub BindData(ByVal DataSource As Object, ByVal DataMember As String)
        _binding = New Binding(StringTable.cmj(35644), DataSource, DataMember)
        Me.DataBindings.Add(_binding)
        ' Format is routed to OnParseValue and Parse to OnFormatValue.
        AddHandler _binding.Format, AddressOf OnParseValue
        AddHandler _binding.Parse, AddressOf OnFormatValue
    End Sub
    Public Function Get_LeftPopUp_Location(ByVal FormSize As Size) As Point
        Return f_Calculer_PopUp_Location(FormSize, _buttonBounds)
    End Function
    Public Sub SetNullDate()
        Me._dateValue = #1/1/1900#
        UpdateTextBoxes()
    End Sub
    Public Function IsNullDate() As Boolean
        ' Only the exact value 1/1/1900 at midnight counts as null, matching SetNullDate and blank
        ' date text in TryValidateValue.
        Return _dateValue = #1/1/1900#
    End Function
    Public Sub SetNewWidth(ByVal p_Width As Integer)
        ' Scale factors are refreshed first so _widthScale is current before the width is
        ' computed.
        UpdateScaleFactors()
        Me.Width = CInt(p_Width * _widthScale)
    End Sub
    Public Sub ClearPlages()
        _timeSlots.Clear()
    End Sub
    Public Sub AddPlage(ByVal p_Plage As VSTimeSlot)
        _timeSlots.Add(p_Plage)
    End Sub

    ''' <summary>
    ''' Add and remove retry through CompareExchange until no other thread has replaced
    ''' _enterHandler between the read and the swap, so concurrent subscriptions are not lost.
    ''' </summary>
    Public Custom Event LeftButtonClick As EventHandler
        AddHandler(ByVal value As EventHandler)
            Dim oldHandler As EventHandler
            Dim newHandler As EventHandler
            Do
                oldHandler = _enterHandler
                newHandler = DirectCast([Delegate].Combine(oldHandler, value), EventHandler)
            Loop While (Threading.Interlocked.CompareExchange(_enterHandler, newHandler, oldHandler) IsNot oldHandler)

        End AddHandler
        RemoveHandler(ByVal value As EventHandler)
            Dim oldHandler As EventHandler
            Dim newHandler As EventHandler
            Do
                oldHandler = _enterHandler
                ' Removing a handler that was never added leaves the list unchanged. Removing the
                ' last one sets the field to Nothing, so raising the event then does nothing.
                newHandler = DirectCast([Delegate].Remove(oldHandler, value), EventHandler)
            Loop While (Threading.Interlocked.CompareExchange(_enterHandler, newHandler, oldHandler) IsNot oldHandler)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
            If _enterHandler IsNot Nothing Then
                _enterHandler.Invoke(sender, e)
            End If
        End RaiseEvent
    End Event

End Class
