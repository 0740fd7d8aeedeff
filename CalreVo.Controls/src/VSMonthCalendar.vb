Imports System.Collections.ObjectModel
Imports System.Globalization

''' <summary>How many days a click on the calendar selects.</summary>
Public Enum MonthCalendarSelectionMode
    Day
End Enum

Public Class DateEventArgs
    Inherits EventArgs

    Public Sub New(ByVal p_Date As DateTime)
        Me.Date = p_Date
    End Sub

    Public ReadOnly Property [Date] As DateTime
End Class

''' <summary>
''' Carries only the date inherited from DateEventArgs; ActiveDateChanged fills it with the start of
''' the new selection range.
''' </summary>
Public Class ActiveDateChangedEventArgs
    Inherits DateEventArgs

    Public Sub New(ByVal p_Date As DateTime)
        MyBase.New(p_Date)
    End Sub
End Class

''' <summary>
''' The month calendar of VSPickerCalendar: it reports a click and a double click on a day, and
''' can be hosted in a drop-down (getCalendarHost).
''' </summary>
Public Class VSMonthCalendar
    Inherits MonthCalendar

    Public Event DateClicked(ByVal sender As Object, ByVal e As DateEventArgs)
    Public Event DblClicked(ByVal sender As Object, ByVal e As EventArgs)
    Public Event ActiveDateChanged(ByVal sender As Object, ByVal e As ActiveDateChangedEventArgs)

    ''' <summary>Set to veto the next closing of the drop-down that hosts the calendar.</summary>
    Public cancelClosing As Boolean

    ''' <summary>
    ''' Every add, remove or clear on this collection raises CollectionChanged, which copies the
    ''' whole list into the base control's BoldedDates array.
    ''' </summary>
    Private WithEvents _boldedDates As New ObservableCollection(Of DateTime)

    Public Property Culture As CultureInfo = CultureInfo.CurrentCulture
    ''' <summary>
    ''' Taken from the current culture once, when the control is created; setting Culture later does
    ''' not change it.
    ''' </summary>
    Public Property CultureCalendar As Calendar = CultureInfo.CurrentCulture.Calendar
    Public Property SelectionMode As MonthCalendarSelectionMode = MonthCalendarSelectionMode.Day

    ''' <summary>
    ''' Holds no state of its own and only reads and writes the base ShowWeekNumbers.
    ''' </summary>
    Public Property ShowWeekHeader As Boolean
        Get
            Return ShowWeekNumbers
        End Get
        Set(ByVal value As Boolean)
            ShowWeekNumbers = value
        End Set
    End Property

    ''' <summary>
    ''' Shadows the base array property, so callers edit this collection in place; code typed as
    ''' MonthCalendar still reaches the base array.
    ''' </summary>
    Public Shadows ReadOnly Property BoldedDates As Collection(Of DateTime)
        Get
            Return _boldedDates
        End Get
    End Property

    Private Sub OnBoldedDatesChanged(ByVal sender As Object, ByVal e As Specialized.NotifyCollectionChangedEventArgs) Handles _boldedDates.CollectionChanged
        ' Each change rebuilds the full array, so adding three dates one at a time copies it three
        ' times; duplicates pass through unchanged.
        MyBase.BoldedDates = _boldedDates.ToArray()
    End Sub

    Public Function getCalendarHost() As ToolStripControlHost
        ' Each call creates a new host around this same calendar instance.
        Return New ToolStripControlHost(Me)
    End Function

    Protected Overrides Sub OnDateChanged(ByVal drevent As DateRangeEventArgs)
        MyBase.OnDateChanged(drevent)
        RaiseEvent ActiveDateChanged(Me, New ActiveDateChangedEventArgs(drevent.Start))
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        ' The day is found at the release point, so pressing on one day and releasing on another
        ' reports the second.
        Dim hit As HitTestInfo = HitTest(e.Location)
        If e.Button = MouseButtons.Left AndAlso hit.HitArea = HitArea.Date Then
            RaiseEvent DateClicked(Me, New DateEventArgs(hit.Time))
        End If
    End Sub

    Protected Overrides Sub OnMouseDoubleClick(ByVal e As MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        ' Unlike OnMouseUp, there is no button check, so a double click with any button over a day
        ' raises DblClicked.
        If HitTest(e.Location).HitArea = HitArea.Date Then
            RaiseEvent DblClicked(Me, EventArgs.Empty)
        End If
    End Sub

End Class
