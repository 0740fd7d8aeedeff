Imports System.Globalization

''' <summary>
''' Date helpers: literals for SQL Server, DataTable filters and settings files, truncations,
''' differences and period starts. A Module, so that files importing CalreVo.Kernel call its
''' members unqualified.
''' </summary>
Public Module DateTimeTools

    ''' <summary>ISO 8601 text (yyyy-MM-ddTHH:mm:ss), read back by CDate/Date.Parse.</summary>
    Public Function DateTimeToISO(ByVal p_Date As DateTime) As String
        Return p_Date.ToString("yyyy-MM-dd\THH:mm:ss", CultureInfo.InvariantCulture)
    End Function

    ''' <summary>A quoted SQL Server date literal ('yyyyMMdd'), readable whatever the server language.</summary>
    Public Function DateToSQLServer(ByVal p_Date As DateTime) As String
        Return "'" & p_Date.ToString("yyyyMMdd", CultureInfo.InvariantCulture) & "'"
    End Function

    ''' <summary>A date literal of a DataTable/DataView filter: #MM/dd/yyyy#.</summary>
    Public Function DateToLitteral(ByVal p_Date As DateTime) As String
        Return "#" & p_Date.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture) & "#"
    End Function

    Public Function DateToLocalString(ByVal p_Date As DateTime) As String
        Return p_Date.ToString("d", CultureInfo.CurrentCulture)
    End Function

    Public Function DateTimeInSeconds(ByVal p_Date As DateTime) As DateTime
        Return New DateTime(p_Date.Ticks - p_Date.Ticks Mod TimeSpan.TicksPerSecond, p_Date.Kind)
    End Function

    Private Function DateTimeInMinutes(ByVal p_Date As DateTime) As DateTime
        Return New DateTime(p_Date.Ticks - p_Date.Ticks Mod TimeSpan.TicksPerMinute, p_Date.Kind)
    End Function

    Public Function NowInSeconds() As DateTime
        Return DateTimeInSeconds(DateTime.Now)
    End Function

    Public Function NowInMinutes() As DateTime
        Return DateTimeInMinutes(DateTime.Now)
    End Function

    Public Function NowInMinutes_UTC() As DateTime
        Return DateTimeInMinutes(DateTime.UtcNow)
    End Function

    ''' <summary>Short date and time, to the minute, in the current culture.</summary>
    Public Function DateTimeInMinutesToLocalString(ByVal p_Date As DateTime) As String
        Return DateTimeInMinutes(p_Date).ToString("g", CultureInfo.CurrentCulture)
    End Function

    Public Function NowInMinutesToLocalString() As String
        Return DateTimeInMinutesToLocalString(DateTime.Now)
    End Function

    ''' <summary>Now as yyyyMMdd_HHmmss, for file names.</summary>
    Public Function NowToFileNameString() As String
        Return DateTime.Now.ToString("yyyyMMdd_HHmmss", CultureInfo.InvariantCulture)
    End Function

    Public Function UTC_To_Local(ByVal p_Date As DateTime) As DateTime
        Return DateTime.SpecifyKind(p_Date, DateTimeKind.Utc).ToLocalTime()
    End Function

    ''' <summary>Calendar days from p_Debut to p_Fin (negative when p_Fin is earlier).</summary>
    Public Function DateDiffInDays(ByVal p_Debut As DateTime, ByVal p_Fin As DateTime) As Integer
        Return CInt((p_Fin.Date - p_Debut.Date).TotalDays)
    End Function

    Public Function DateDiffInHours(ByVal p_Debut As DateTime, ByVal p_Fin As DateTime) As Integer
        Return CInt(Math.Truncate((p_Fin - p_Debut).TotalHours))
    End Function

    Public Function DateDiffInMinutes(ByVal p_Debut As DateTime, ByVal p_Fin As DateTime) As Integer
        Return CInt(Math.Truncate((p_Fin - p_Debut).TotalMinutes))
    End Function

    ''' <summary>Midnight of the latest p_PremierJour on or before p_Date (Monday by default).</summary>
    Public Function GetFirstDayOfWeek(ByVal p_Date As DateTime, Optional ByVal p_PremierJour As DayOfWeek = DayOfWeek.Monday) As DateTime
        Dim l_Ecart As Integer = (CInt(p_Date.DayOfWeek) - CInt(p_PremierJour) + 7) Mod 7
        Return p_Date.Date.AddDays(-l_Ecart)
    End Function

    Public Function GetFirstDayOfMonth(ByVal p_Date As DateTime) As DateTime
        Return New DateTime(p_Date.Year, p_Date.Month, 1)
    End Function

    Public Function GetQuarter(ByVal p_Date As DateTime) As Integer
        Return (p_Date.Month - 1) \ 3 + 1
    End Function

    Public Function GetFirstDayOfQuarter(ByVal p_Date As DateTime) As DateTime
        Return New DateTime(p_Date.Year, (GetQuarter(p_Date) - 1) * 3 + 1, 1)
    End Function

    Public Function GetFirstDayOfYear(ByVal p_Date As DateTime) As DateTime
        Return New DateTime(p_Date.Year, 1, 1)
    End Function

    ''' <summary>Midnight of the day before p_Date: the last day of the period that p_Date starts.</summary>
    Public Function GetDayBeforeAtMidnight(ByVal p_Date As DateTime) As DateTime
        Return p_Date.Date.AddDays(-1)
    End Function

    ''' <summary>
    ''' Week number. With p_ISO8601, a Monday-first, four-day rule gives the ISO week (the
    ''' calendar's own rule numbers some late-December days 53 instead of 1).
    ''' </summary>
    Public Function GetWeekOfYear(ByVal p_Date As DateTime,
                                  Optional ByVal p_Regle As CalendarWeekRule = CalendarWeekRule.FirstFourDayWeek,
                                  Optional ByVal p_PremierJour As DayOfWeek = DayOfWeek.Monday,
                                  Optional ByVal p_ISO8601 As Boolean = True) As Integer
        Dim l_Date As DateTime = p_Date
        If p_ISO8601 AndAlso p_Regle = CalendarWeekRule.FirstFourDayWeek AndAlso p_PremierJour = DayOfWeek.Monday Then
            Dim l_Jour As DayOfWeek = CultureInfo.InvariantCulture.Calendar.GetDayOfWeek(l_Date)
            If l_Jour >= DayOfWeek.Monday AndAlso l_Jour <= DayOfWeek.Wednesday Then l_Date = l_Date.AddDays(3)
        End If
        Return CultureInfo.InvariantCulture.Calendar.GetWeekOfYear(l_Date, p_Regle, p_PremierJour)
    End Function

End Module
