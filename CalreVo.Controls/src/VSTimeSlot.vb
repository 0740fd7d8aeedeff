' Holds a start and end time of day, defaulting to 00:00 through 23:59; the constructors replace
' an out-of-range time with 23:59 instead of throwing, while the property setters store any value
' unchecked.
Option Strict On
Option Explicit On

Public Class VSTimeSlot
    Private m_FromTime As System.TimeSpan
    Private m_ToTime As System.TimeSpan

    Public Sub New()
        m_FromTime = New TimeSpan(0, 0, 0)
        m_ToTime = New TimeSpan(23, 59, 0)
    End Sub

    Public Sub New(ByVal p_FromTime As System.TimeSpan, ByVal p_ToTime As System.TimeSpan)
        ' The test accepts any span under one full day, including negative spans, which pass
        ' through unchanged; for example, 24:00 becomes 23:59.
        If p_FromTime.TotalHours < 24 Then
            m_FromTime = p_FromTime
        Else
            m_FromTime = ToInvalidTimeSpan()
        End If
        If p_ToTime.TotalHours < 24 Then
            m_ToTime = p_ToTime
        Else
            m_ToTime = ToInvalidTimeSpan()
        End If
    End Sub

    Public Sub New(ByVal p_FromHour As Short, ByVal p_FromMinutes As Short, ByVal p_ToHour As Short, ByVal p_ToMinutes As Short)
        ' Each endpoint is checked on its own, so inputs (25, 0, 9, 30) give 23:59 to 09:30.
        If p_FromHour >= 0 AndAlso p_FromHour < 24 AndAlso p_FromMinutes >= 0 AndAlso p_FromMinutes < 60 Then
            m_FromTime = New TimeSpan(p_FromHour, p_FromMinutes, 0)
        Else
            m_FromTime = ToInvalidTimeSpan()
        End If
        If p_ToHour >= 0 AndAlso p_ToHour < 24 AndAlso p_ToMinutes >= 0 AndAlso p_ToMinutes < 60 Then
            m_ToTime = New TimeSpan(p_ToHour, p_ToMinutes, 0)
        Else
            m_ToTime = ToInvalidTimeSpan()
        End If
    End Sub

    Public Property FromTime() As System.TimeSpan
        Get
            Return m_FromTime
        End Get
        Set(ByVal Value As System.TimeSpan)
            m_FromTime = Value
        End Set
    End Property

    Public Property ToTime() As System.TimeSpan
        Get
            Return m_ToTime
        End Get
        Set(ByVal Value As System.TimeSpan)
            m_ToTime = Value
        End Set
    End Property

    ''' <summary>
    ''' This is the same value as the default end time, so a replaced time cannot be told apart from
    ''' a real 23:59.
    ''' </summary>
    Private Function ToInvalidTimeSpan() As System.TimeSpan
        Return New TimeSpan(23, 59, 0)
    End Function

End Class
