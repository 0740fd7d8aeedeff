' Wraps a VSMonthCalendar so it can be shown either as a non-modal drop-down inside a
' ToolStripDropDown (ShowDialog) or inside a borderless modal Form (ShowModal). Colors, date
' bounds and week-number settings live in fields and are copied into the calendar only when the
' first show call creates it, so later changes to them do not reach an existing calendar. The
' calendar's selection, click and double-click events run handlers that store the chosen date in
' m_currentdate and use m_modal to decide which container to close. In modal mode these handlers
' close the form and return before raising DateSelected; in drop-down mode they raise it. Dispose
' unhooks and releases the host, calendar, form and drop-down.
Imports System.Globalization

Public Class VSPickerCalendar
    Implements IDisposable

#Region "members & event declarations"

    ''' <summary>
    ''' Created by ShowModal on its first call and reused afterwards, so FrmModClosing and FrmEsc
    ''' are hooked only once.
    ''' </summary>
    Private frmDropCalendar As Form
    ''' <summary>
    ''' One calendar is shared by both show modes and is built by whichever show method runs first.
    ''' </summary>
    Private mcaltemp As VSMonthCalendar
    ''' <summary>
    ''' The initial instance is disposed and replaced on every ShowDialog call, so this field is not
    ''' Nothing before Dispose.
    ''' </summary>
    Private toolDropCalendar As New ToolStripDropDown
    ''' <summary>
    ''' Host taken from the calendar's getCalendarHost; each new drop-down receives this same host.
    ''' </summary>
    Private mcalhost As ToolStripControlHost
    ''' <summary>
    ''' Eight dates filled by DTpicker and indexed by the Tag of the matching quick button.
    ''' </summary>
    Private m_quickdates() As DateTime

    ''' <summary>
    ''' Date selected when a show method opens the calendar; the selection handlers overwrite it,
    ''' and DateSelected reports it.
    ''' </summary>
    Private m_currentdate As DateTime
    Private m_mindate As DateTime
    Private m_maxdate As DateTime

    Private m_backcolor As Color
    Private m_forecolor As Color
    Private m_titlebackcolor As Color
    Private m_titleforecolor As Color
    Private m_trailingforecolor As Color
    Private m_buttonsvisible As Boolean
    Private m_shweekheader As Boolean

    Private m_location As Point
    Private m_size As Size

    ''' <summary>
    ''' False after ShowDialog and True after ShowModal; the event handlers read it to choose
    ''' between closing the form and closing the drop-down.
    ''' </summary>
    Private m_modal As Boolean
    ''' <summary>
    ''' Reset by both show methods and set only by Escape in FrmEsc, so that FrmModClosing reports
    ''' Cancel instead of OK.
    ''' </summary>
    Private cancelClose As Boolean
    ''' <summary>
    ''' When True, single selections only record the date, and DblDateClicked alone closes the
    ''' container and reports the date.
    ''' </summary>
    Private m_selbyclick As Boolean

    Public Event DateSelected As DateSelectedEventHandler
    Public Delegate Sub DateSelectedEventHandler(ByVal sender As Object, ByVal e As DateRangeEventArgs)

#End Region

    ''' <summary>
    ''' The default range, 1/1/1900 to 12/31/2999, matches the hard limits that the date property
    ''' setters clamp to. m_size keeps its default of 0 by 0 here.
    ''' </summary>
    Public Sub New()
        Me.m_shweekheader = 0
        Me.m_buttonsvisible = 0
        Me.m_backcolor = SystemColors.Info
        Me.m_forecolor = Color.Black
        Me.m_maxdate = #12/31/2999#
        Me.m_modal = False
        Me.m_titlebackcolor = Color.Gold
        Me.m_mindate = #1/1/1900#
        Me.m_currentdate = Today
        Me.m_titleforecolor = Color.Black
        Me.m_trailingforecolor = Color.PaleGoldenrod
        ' An upper bound of 7 gives eight elements, indices 0 to 7, one for each quick button.
        Me.m_quickdates = New DateTime(7) {}
        Me.m_location = New Point(0, 0)
    End Sub

    ''' <summary>
    ''' Unhooks each handler before disposing its object. Objects not yet created are skipped.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If Me.mcalhost IsNot Nothing Then
            RemoveHandler Me.mcalhost.LostFocus, AddressOf Me.DroppedOut
            RemoveHandler Me.mcalhost.GotFocus, AddressOf Me.GotFocus
            Me.mcalhost.Dispose()
        End If
        If Me.mcaltemp IsNot Nothing Then
            RemoveHandler Me.mcaltemp.DateSelected, AddressOf Me.SelectedDate
            RemoveHandler Me.mcaltemp.ActiveDateChanged, AddressOf Me.ActiveDateChanged
            RemoveHandler Me.mcaltemp.DateClicked, AddressOf Me.DayClicked
            RemoveHandler Me.mcaltemp.GotFocus, AddressOf Me.GotFocus
            RemoveHandler Me.mcaltemp.LostFocus, AddressOf Me.GotFocus
            Me.mcaltemp.Dispose()
        End If
        If Me.frmDropCalendar IsNot Nothing Then
            RemoveHandler Me.frmDropCalendar.FormClosing, AddressOf Me.FrmModClosing
            RemoveHandler Me.frmDropCalendar.KeyDown, AddressOf Me.FrmEsc
            Me.frmDropCalendar.Dispose()
        End If
        If Me.toolDropCalendar IsNot Nothing Then
            RemoveHandler Me.toolDropCalendar.Closing, AddressOf Me.DropClosing
            Me.toolDropCalendar.Dispose()
        End If
    End Sub

#Region "bounded properties"

    Public Property CurrentDate() As DateTime
        Set(ByVal Value As DateTime)
            ' Clamps to the fixed limits, not to MinDate or MaxDate: 3/5/1850 is stored as
            ' 1/1/1900. .Date drops the time, so 3/5/2020 14:30 is stored as midnight.
            If DateTime.Compare(Value, #1/1/1900#) < 0 Then Value = #1/1/1900#
            If DateTime.Compare(Value, #12/31/2999#) > 0 Then Value = #12/31/2999#
            Me.m_currentdate = Value.Date
        End Set
        Get
            Return Me.m_currentdate
        End Get
    End Property

    Public Property MinDate() As DateTime
        Set(ByVal Value As DateTime)
            ' MinDate is clamped only from below and MaxDate only from above; neither setter keeps
            ' MinDate at or below MaxDate.
            If DateTime.Compare(Value, #1/1/1900#) < 0 Then Value = #1/1/1900#
            Me.m_mindate = Value.Date
        End Set
        Get
            Return Me.m_mindate
        End Get
    End Property

    Public Property MaxDate() As DateTime
        Set(ByVal Value As DateTime)
            If DateTime.Compare(Value, #12/31/2999#) > 0 Then Value = #12/31/2999#
            Me.m_maxdate = Value.Date
        End Set
        Get
            Return Me.m_maxdate
        End Get
    End Property

    Public Property BackColor() As Color
        Set(ByVal Value As Color)
            Me.m_backcolor = Value
        End Set
        Get
            Return Me.m_backcolor
        End Get
    End Property

    Public Property ForeColor() As Color
        Set(ByVal Value As Color)
            Me.m_forecolor = Value
        End Set
        Get
            Return Me.m_forecolor
        End Get
    End Property

    Public Property TitleBackColor() As Color
        Set(ByVal Value As Color)
            Me.m_titlebackcolor = Value
        End Set
        Get
            Return Me.m_titlebackcolor
        End Get
    End Property

    Public Property TitleForeColor() As Color
        Set(ByVal Value As Color)
            Me.m_titleforecolor = Value
        End Set
        Get
            Return Me.m_titleforecolor
        End Get
    End Property

    Public Property TrailingForeColor() As Color
        Set(ByVal Value As Color)
            Me.m_trailingforecolor = Value
        End Set
        Get
            Return Me.m_trailingforecolor
        End Get
    End Property

    Public Property ButtonsVisible() As Boolean
        Set(ByVal Value As Boolean)
            Me.m_buttonsvisible = Value
        End Set
        Get
            Return Me.m_buttonsvisible
        End Get
    End Property

    Public Property ShowWeekNumbers() As Boolean
        Set(ByVal Value As Boolean)
            Me.m_shweekheader = Value
        End Set
        Get
            Return Me.m_shweekheader
        End Get
    End Property

    ''' <summary>
    ''' Used by both modes, as the drop-down's requested position and as the modal form's Location.
    ''' </summary>
    Public Property Location() As Point
        Set(ByVal Value As Point)
            Me.m_location = Value
        End Set
        Get
            Return Me.m_location
        End Get
    End Property

    Public ReadOnly Property Size() As Size
        Get
            Return Me.m_size
        End Get
    End Property

    Public Property SelectionByDblClick() As Boolean
        Set(ByVal Value As Boolean)
            Me.m_selbyclick = Value
        End Set
        Get
            Return Me.m_selbyclick
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Opens the drop-down and returns DialogResult.None at once; the chosen date arrives later
    ''' through DateSelected.
    ''' </summary>
    Public Function ShowDialog() As DialogResult
        Me.m_modal = False
        Me.cancelClose = False
        ' Builds two months side by side with single-day selection. The culture is a clone, so the
        ' calendar holds its own copy rather than the thread's current culture object.
        If (Me.mcaltemp Is Nothing) Then
            Me.mcaltemp = New VSMonthCalendar
            With Me.mcaltemp
                .CalendarDimensions = New Size(2, 1)
                .Name = "Calendar component"
                .MaxSelectionCount = 1
                .ShowWeekHeader = Me.m_shweekheader
                .MinDate = Me.m_mindate
                .MaxDate = Me.m_maxdate
                .BackColor = Me.m_backcolor
                .ForeColor = Me.m_forecolor
                .Culture = CType(CultureInfo.CurrentCulture.Clone(), CultureInfo)
                .CultureCalendar = .Culture.DateTimeFormat.Calendar
                .SelectionMode = CType(0, MonthCalendarSelectionMode)
            End With
            AddHandler Me.mcaltemp.DateSelected, AddressOf Me.SelectedDate
            AddHandler Me.mcaltemp.DateClicked, AddressOf Me.DayClicked
            AddHandler Me.mcaltemp.DateChanged, AddressOf Me.CalDateChanged
            AddHandler Me.mcaltemp.GotFocus, AddressOf Me.GotFocus
            AddHandler Me.mcaltemp.LostFocus, AddressOf Me.GotFocus
            AddHandler Me.mcaltemp.DblClicked, AddressOf Me.DblDateClicked
            ' The host's LostFocus closes the drop-down through DroppedOut.
            Me.mcalhost = Me.mcaltemp.getCalendarHost()
            AddHandler Me.mcalhost.LostFocus, AddressOf Me.DroppedOut
            AddHandler Me.mcalhost.GotFocus, AddressOf Me.GotFocus
        End If
        ' Runs when today lies outside the allowed range, e.g. MinDate 1/1/2030 with an earlier
        ' today, and bolds the current moment. It runs on every show call.
        If ((DateTime.Compare(Me.m_mindate, Today) > 0) OrElse (DateTime.Compare(Me.m_maxdate, Today) < 0)) Then
            Me.mcaltemp.BoldedDates.Add(Now)
        End If
        ' Set on every call, so reopening shows the last date stored in m_currentdate.
        Me.mcaltemp.SelectionStart = Me.m_currentdate
        ' The host is removed before the old drop-down is disposed, because disposing a ToolStrip
        ' also disposes its items and would take the shared host and calendar with it.
        If Me.toolDropCalendar IsNot Nothing Then
            RemoveHandler Me.toolDropCalendar.Closing, AddressOf Me.DropClosing
            Me.toolDropCalendar.Items.Remove(Me.mcalhost)
            Me.toolDropCalendar.Dispose()
        End If
        Me.toolDropCalendar = New ToolStripDropDown
        Me.toolDropCalendar.Padding = New Padding(0, 0, 0, -2)
        Me.toolDropCalendar.Items.Add(Me.mcalhost)
        Me.mcalhost.Visible = True
        AddHandler Me.toolDropCalendar.Closing, AddressOf Me.DropClosing
        Me.mcaltemp.Location = Me.m_location
        ' The drop-down opens at mcaltemp.Location as it stands after KeepOnScreen returns.
        ControlPlacement.KeepOnScreen(Me.mcaltemp)
        Me.toolDropCalendar.Show(Me.mcaltemp.Location)
        Return DialogResult.None
    End Function

    ''' <summary>
    ''' Blocks until the form closes and returns the DialogResult that FrmModClosing sets: OK
    ''' normally, Cancel after Escape.
    ''' </summary>
    Public Function ShowModal() As DialogResult
        If (Me.frmDropCalendar Is Nothing) Then
            Me.frmDropCalendar = New Form
            With Me.frmDropCalendar
                .KeyPreview = True
                AddHandler .FormClosing, AddressOf Me.FrmModClosing
                AddHandler .KeyDown, AddressOf Me.FrmEsc
            End With
        End If
        ' Set before the calendar is built, so the handlers already see modal mode if an event
        ' fires during setup.
        Me.m_modal = True
        Me.cancelClose = False
        If (Me.mcaltemp Is Nothing) Then
            Me.mcaltemp = New VSMonthCalendar
            With Me.mcaltemp
                .CalendarDimensions = New Size(2, 1)
                .Name = "Calendar component"
                .MaxSelectionCount = 1
                .ShowWeekHeader = Me.m_shweekheader
                .MinDate = Me.m_mindate
                .MaxDate = Me.m_maxdate
                .BackColor = Me.m_backcolor
                .ForeColor = Me.m_forecolor
                .Culture = CType(CultureInfo.CurrentCulture.Clone(), CultureInfo)
                .CultureCalendar = .Culture.DateTimeFormat.Calendar
                .SelectionMode = CType(0, MonthCalendarSelectionMode)
            End With
            AddHandler Me.mcaltemp.DateSelected, AddressOf Me.SelectedDate
            AddHandler Me.mcaltemp.DateClicked, AddressOf Me.DayClicked
            AddHandler Me.mcaltemp.DateChanged, AddressOf Me.CalDateChanged
            AddHandler Me.mcaltemp.GotFocus, AddressOf Me.GotFocus
            AddHandler Me.mcaltemp.LostFocus, AddressOf Me.GotFocus
            ' DblClicked is hooked by whichever show method first creates the calendar.
            AddHandler Me.mcaltemp.DblClicked, AddressOf Me.DblDateClicked
            Me.mcalhost = Me.mcaltemp.getCalendarHost()
            AddHandler Me.mcalhost.LostFocus, AddressOf Me.DroppedOut
            AddHandler Me.mcalhost.GotFocus, AddressOf Me.GotFocus
        End If
        If ((DateTime.Compare(Me.m_mindate, Today) > 0) OrElse (DateTime.Compare(Me.m_maxdate, Today) < 0)) Then
            Me.mcaltemp.BoldedDates.Add(Now)
        End If
        Me.mcaltemp.SelectionStart = Me.m_currentdate
        ' Manual start position makes the form honour Location. Adding the calendar to the form's
        ' controls reparents it away from any earlier parent.
        With Me.frmDropCalendar
            .Location = Me.Location
            .StartPosition = FormStartPosition.Manual
            .Controls.Add(Me.mcaltemp)
            ' The form is sized to the calendar and has no border, so only the calendar shows.
            .Width = Me.mcaltemp.Width
            .Height = Me.mcaltemp.Height
            .FormBorderStyle = FormBorderStyle.None
        End With
        ' Form.ActiveForm is Nothing when no form of the application is active; the dialog is then
        ' shown without an owner.
        Return Me.frmDropCalendar.ShowDialog(Form.ActiveForm)
    End Function

#Region "implementing auxilliary methods"

    ''' <summary>
    ''' Builds eight quick-choice buttons, 120 by 19, stacked at x = left with a 3 px gap after
    ''' the fourth. Their tops are 0, 19, 38, 57, 79, 98, 117, 136. Tag holds the index into m_quickdates.
    ''' </summary>
    Private Sub DTpicker(ByVal left As Integer)
        ' Requires frmDropCalendar to exist, since the buttons are added to it at the end; only
        ' ShowModal creates it.
        Dim tomorrow As DateTime
        Dim quickButtons(7) As Button

        Dim top As Integer = 0
        For x As Integer = 0 To 7
            quickButtons(x) = New Button
            With quickButtons(x)
                .Tag = x
                .BackColor = Me.TitleBackColor
                .TextAlign = ContentAlignment.MiddleCenter
                .Left = left
                .Top = top
                .Width = 120
                .Height = 19
            End With
            top = top + 19
            If x = 3 Then
                top = top + 3
            End If
            AddHandler quickButtons(x).Click, AddressOf CalendarButtonClicked
        Next
        ' m_quickdates(0..3) are successive business days after today, each one searched from the day
        ' after the previous. m_quickdates(4..7) are today plus 7, 14 and 21 days and plus one month,
        ' each moved off a non-business day.
        tomorrow = Today.AddDays(1)
        ' Each of the first four dates starts its search one day after the previous result.
        ' Example: on a Thursday, tomorrow is Friday, followed by Monday (moved from Saturday),
        ' Tuesday and Wednesday.
        Me.m_quickdates(0) = Me.Computedays(tomorrow)
        Me.m_quickdates(1) = Me.Computedays(Me.m_quickdates(0).AddDays(1))
        Me.m_quickdates(2) = Me.Computedays(Me.m_quickdates(1).AddDays(1))
        Me.m_quickdates(3) = Me.Computedays(Me.m_quickdates(2).AddDays(1))
        Me.m_quickdates(4) = Me.Computedays(Today.AddDays(7))
        Me.m_quickdates(5) = Me.Computedays(Today.AddDays(14))
        Me.m_quickdates(6) = Me.Computedays(Today.AddDays(21))
        Me.m_quickdates(7) = Me.Computedays(Today.AddMonths(1))
        ' Button 0 reads "None" when tomorrow needed no adjustment. Example: from Wednesday,
        ' Thursday is unchanged and shows "None"; from Friday, Saturday moves to Monday, and
        ' Monday's date is shown.
        If DateTime.Compare(Me.m_quickdates(0), tomorrow) = 0 Then
            quickButtons(0).Text = "None"
        Else
            quickButtons(0).Text = Me.m_quickdates(0).ToString("dddd,  MMM dd, yyyy")
        End If
        Dim i As Integer
        For i = 1 To 3
            quickButtons(i).Text = Me.m_quickdates(i).ToString("dddd,  MMM dd, yyyy")
        Next
        quickButtons(4).Text = "Until eternity"
        quickButtons(5).Text = "End of semester"
        quickButtons(6).Text = "End of month"
        quickButtons(7).Text = "End of year"
        Me.frmDropCalendar.Controls.AddRange(quickButtons)
    End Sub

    ''' <summary>
    ''' Applies exactly one adjustment and does not recheck the result: Saturday +2 and Sunday +1
    ''' land on Monday, and 25 December or 1 January moves one day forward. Example: Monday 25
    ''' December becomes Tuesday 26 December.
    ''' </summary>
    Private Function Computedays(ByVal [when] As DateTime) As DateTime
        Dim mdate As DateTime
        Dim weekDay = [when].DayOfWeek
        If (weekDay = DayOfWeek.Saturday) Then
            mdate = [when].AddDays(2)
        Else
            weekDay = [when].DayOfWeek
            If (weekDay = DayOfWeek.Sunday) Then
                mdate = [when].AddDays(1)
            Else
                If ([when].Day = 25 And [when].Month = 12) Then
                    mdate = [when].AddDays(1)
                Else
                    If ([when].Day = 1 And [when].Month = 1) Then
                        mdate = [when].AddDays(1)
                    Else
                        mdate = [when]
                    End If
                End If
            End If
        End If
        Return mdate
    End Function

#End Region

#Region "methods to handle events"

    ''' <summary>
    ''' Setting DialogResult on a modal form closes it; here the result is Abort.
    ''' </summary>
    Private Sub KDownEscape(ByVal sender As Object, ByVal e As KeyEventArgs)
        If (e.KeyCode = Keys.Escape) Then Me.frmDropCalendar.DialogResult = DialogResult.Abort
    End Sub

    ''' <summary>
    ''' Setting DialogResult to OK closes the modal form.
    ''' </summary>
    Private Sub FrmDateSelected(ByVal sender As Object, ByVal e As DateRangeEventArgs)
        Me.frmDropCalendar.DialogResult = DialogResult.OK
    End Sub

    ''' <summary>
    ''' Collapses the selection to its first day, provided that day is not after the calendar's
    ''' MaxDate.
    ''' </summary>
    Private Sub LocSel(ByVal sender As Object, ByVal e As DateRangeEventArgs)
        If (DateTime.Compare(e.Start, CType(sender, MonthCalendar).MaxDate) <= 0) Then
            CType(sender, MonthCalendar).SelectionEnd = e.Start
        End If
    End Sub

    Private Sub CalendarButtonClicked(ByVal sender As Object, ByVal e As EventArgs)
        ' Tag is the button index 0..7, converted back to an integer to pick the matching m_quickdates
        ' date.
        Me.mcaltemp.SelectionStart = Me.m_quickdates(CInt(Val(CType(sender, Button).Tag)))
        ' Setting DialogResult closes the modal form. DateSelected then reports m_currentdate.
        Me.frmDropCalendar.DialogResult = DialogResult.OK
        RaiseEvent DateSelected(Me, New DateRangeEventArgs(Me.m_currentdate, Me.m_currentdate))
    End Sub

    ''' <summary>
    ''' Runs on every close path, including Escape and the Close calls in the handlers, so the
    ''' result set here is the one ShowModal returns.
    ''' </summary>
    Private Sub FrmModClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs)
        If Not Me.cancelClose Then
            Me.frmDropCalendar.DialogResult = DialogResult.OK
        Else
            Me.frmDropCalendar.DialogResult = DialogResult.Cancel
        End If
    End Sub

    ''' <summary>
    ''' KeyPreview on the form lets Escape reach this handler even while the calendar has focus.
    ''' </summary>
    Private Sub FrmEsc(ByVal sender As Object, ByVal e As KeyEventArgs)
        Select Case e.KeyCode
            Case Keys.Escape
                Me.cancelClose = True
                Me.frmDropCalendar.Close()
        End Select
    End Sub

    ''' <summary>
    ''' Closes with reason AppFocusChange; DropClosing can still cancel this close through the
    ''' calendar's cancelClosing flag.
    ''' </summary>
    Private Sub DroppedOut(ByVal sender As Object, ByVal e As EventArgs)
        Me.toolDropCalendar.Close(ToolStripDropDownCloseReason.AppFocusChange)
    End Sub

    Private Sub GotFocus(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    ''' <summary>
    ''' Always records the start of the range. The drop-down is closed even in modal mode, where the
    ''' form is then closed and nothing is raised.
    ''' </summary>
    Private Sub SelectedDate(ByVal sender As Object, ByVal e As DateRangeEventArgs)
        Me.m_currentdate = e.Start
        If Not Me.m_selbyclick Then
            Me.toolDropCalendar.Close(ToolStripDropDownCloseReason.ItemClicked)
            If Me.m_modal Then
                Me.frmDropCalendar.Close()
                Return
            End If
            RaiseEvent DateSelected(Me, New DateRangeEventArgs(Me.m_currentdate, Me.m_currentdate))
        End If
    End Sub

    Private Sub ActiveDateChanged(ByVal sender As Object, ByVal e As ActiveDateChangedEventArgs)
        ' The date carried by the event becomes the current date before the mode checks run.
        Me.m_currentdate = CType(e, DateEventArgs).Date
        If Not Me.m_selbyclick Then
            If Me.m_modal Then
                Me.frmDropCalendar.Close()
                Return
            End If
            RaiseEvent DateSelected(Me, New DateRangeEventArgs(Me.m_currentdate, Me.m_currentdate))
        End If
    End Sub

    ''' <summary>
    ''' Ignores m_selbyclick and always completes, reporting m_currentdate as last stored by the
    ''' other handlers.
    ''' </summary>
    Private Sub DblDateClicked(ByVal sender As Object, ByVal e As EventArgs)
        If Me.m_modal Then
            Me.frmDropCalendar.Close()
            Return
        End If
        Me.toolDropCalendar.Close(ToolStripDropDownCloseReason.ItemClicked)
        RaiseEvent DateSelected(Me, New DateRangeEventArgs(Me.m_currentdate, Me.m_currentdate))
    End Sub

    ''' <summary>
    ''' Does not update m_currentdate itself; it reports the value stored earlier by SelectedDate or
    ''' ActiveDateChanged, and it raises the event before closing the drop-down.
    ''' </summary>
    Private Sub DayClicked(ByVal sender As Object, ByVal e As DateEventArgs)
        If Not Me.m_selbyclick Then
            If Me.m_modal Then
                Me.frmDropCalendar.Close()
                Return
            End If
            RaiseEvent DateSelected(Me, New DateRangeEventArgs(Me.m_currentdate, Me.m_currentdate))
            Me.toolDropCalendar.Close(ToolStripDropDownCloseReason.ItemClicked)
        End If
    End Sub

    Private Sub CalDateChanged(ByVal sender As Object, ByVal e As DateRangeEventArgs)
    End Sub

    ''' <summary>
    ''' The calendar's cancelClosing acts as a one-shot veto: it cancels this close and clears
    ''' itself, so the next close proceeds.
    ''' </summary>
    Private Sub DropClosing(ByVal sender As Object, ByVal e As ToolStripDropDownClosingEventArgs)
        If Me.mcaltemp.cancelClosing Then
            Me.mcaltemp.cancelClosing = False
            e.Cancel = True
        End If
    End Sub

#End Region

End Class
