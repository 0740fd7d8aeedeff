' Turns date keywords embedded in SQL text into concrete values and builds the time-axis fragments
' of a cube query. Detecter_et_Remplacer_MotCle parses a keyword with the regex built in the
' constructor and picks a branch by the keyword's first group. It then computes an anchor date
' from Date_Reference, a year offset and an optional reference offset, and writes it back into the
' SQL as a date literal, a calendar number or a ratio. The first-day and last-day helpers share
' one convention: the reference offset is passed ByRef and reset to 0 once applied, so later steps
' do not apply it again. Exercice_Mois shifts year boundaries to a fiscal year, both in those
' helpers and in the WHERE clause built from Criteres.
Imports ReflexClient.Common
Imports CalreVo.Kernel
Imports CalreVo.Data
Imports System.Text.RegularExpressions
Imports System.Globalization

Partial Public Class claDataCubeDateFactory

#Region " Membres "

    ''' <summary>
    ''' Period unit read from the keyword; none means the period text was not recognised, and the
    ''' period-dependent helpers then use their own default or leave the date unchanged.
    ''' </summary>
    Private Enum enuPeriod
        none
        day
        week
        month
        Quarter
        year
    End Enum

    ''' <summary>
    ''' Filter criteria read by both SQL builders; the whole object can be replaced through
    ''' Criteres.
    ''' </summary>
    Private f_CStrCriteresDate As claStrCriteresDate
    Private f_NomSQL_AxeTemporel As String
    Private f_TextNull_AxeTemporel As String
    ''' <summary>
    ''' Fiscal-year offset in months, kept within -11..11 by the property setter; 0 means calendar
    ''' years.
    ''' </summary>
    Private f_Exercice_Mois As Integer
    ''' <summary>
    ''' Base date of every keyword computation, set to Today when the instance is created;
    ''' GetValueLastDate compares against Today to tell whether it still holds that default.
    ''' </summary>
    Private f_Date_reference As Date = Today
    Private f_DataProvider As claDataObjectProvider
    ''' <summary>
    ''' Built once in the constructor and reused for each keyword.
    ''' </summary>
    Private f_regex As Regex

#End Region

#Region " Constructeur "

    Public Sub New(ByVal p_Base As claDataBase)
        f_Exercice_Mois = 0
        f_NomSQL_AxeTemporel = ""
        f_TextNull_AxeTemporel = ""
        f_CStrCriteresDate = New claStrCriteresDate
        ' Captures, in order, a parenthesized part starting with @, the text inside T( ), the
        ' period word, a signed year offset and an optional unsigned reference offset. For
        ' "(@X)T(F,month,-1,2)" the groups are "(@X)", "F", "month", "-1" and "2". IgnoreCase lets
        ' the period word match after the input is upper-cased.
        f_regex = New Regex(
            "(?<aggr>\(@.*\))[T]\((?<champ>.*)[,](?<periode>day|week|month|quarter|year)[,](?<dec>[-]?\d+)[,]?(?<ref>\d+)?\)", RegexOptions.IgnoreCase
        )
        ' The provider built on the base's connection turns dates into SQL literals for GetSQLDate
        ' and for the WHERE builder.
        f_DataProvider = New CalreVo.Data.claDataObjectProvider(p_Base.Cnx)
    End Sub

#End Region

#Region " Proprietes "

    Public Property Exercice_Mois As Integer
        Get
            Return f_Exercice_Mois
        End Get
        Set(value As Integer)
            ' Values outside -11..11 are ignored without error, leaving the previous offset in
            ' place.
            If value > -12 And value < 12 Then
                f_Exercice_Mois = value
            End If
        End Set
    End Property

    Public Property Date_Reference As Date
        Get
            Return f_Date_reference
        End Get
        Set(value As Date)
            f_Date_reference = value
        End Set
    End Property

    Public Property Criteres As claStrCriteresDate
        Get
            Return f_CStrCriteresDate
        End Get
        Set(value As claStrCriteresDate)
            f_CStrCriteresDate = value
        End Set
    End Property

    Public Property NomSQL_AxeTemporel As String
        Get
            Return f_NomSQL_AxeTemporel
        End Get
        Set(value As String)
            f_NomSQL_AxeTemporel = value
        End Set
    End Property
    Public Property TextNull_AxeTemporel As String
        Get
            Return f_TextNull_AxeTemporel
        End Get
        Set(value As String)
            f_TextNull_AxeTemporel = value
        End Set
    End Property

#End Region

#Region " Methodes publiques "

    ''' <summary>
    ''' Replaces p_MotCleSource in r_ChaineSQL with its computed value; r_ChaineSQL is left
    ''' unchanged when the keyword does not parse or no branch yields text.
    ''' </summary>
    Public Sub Detecter_et_Remplacer_MotCle(ByRef r_ChaineSQL As String, ByVal p_MotCleSource As String)

        Dim _dateDeb, _dateFin As Date
        Dim _VToSQL As String = ""
        Dim _valoChamp As String = ""
        Dim _valoDecay As Integer = 0
        Dim _valoRef As Integer = 0
        Dim _period As enuPeriod = enuPeriod.none

        ' Also trims and upper-cases p_MotCleSource in place, so ReplaceKeyword later searches the
        ' SQL for that normalised form.
        GetReponseMatch(p_MotCleSource, _valoChamp, _valoDecay, _valoRef, _period)

        ' Each branch computes an anchor date and formats it with GetSQLDate, which passes the
        ' offset still in _valoRef to ShiftDate. The first-day and last-day helpers take _valoRef
        ' ByRef and set it to 0 once they apply it, so calling them before GetSQLDate keeps one
        ' offset from being applied twice.
        Select Case _valoChamp
            Case ""
                ' Current date moved back by the year offset, keeping the time of day when the
                ' reference is still today.
                _dateDeb = GetValueLastDate(_valoDecay)
                _VToSQL = GetSQLDate(_dateDeb, _valoRef, _period, enuPeriod.year)

            Case ""
                _dateDeb = FirstDayOfSelectPeriod(enuPeriod.day, _valoDecay)
                _VToSQL = GetSQLDate(_dateDeb, _valoRef, _period, enuPeriod.day)

            Case ""
                _dateDeb = LastDayOfSelectPeriod(enuPeriod.day, _valoDecay, _valoRef, _period)
                _VToSQL = GetSQLDate(_dateDeb, _valoRef, _period, enuPeriod.day)

            Case ""
                _dateDeb = FirstDayOfWeekRef(_valoDecay, _valoRef, _period)
                _VToSQL = GetSQLDate(_dateDeb, _valoRef, _period, enuPeriod.week)

            Case ""
                _dateDeb = LastDayOfWeekRef(_valoDecay, _valoRef, _period)
                _VToSQL = GetSQLDate(_dateDeb, _valoRef, _period, enuPeriod.week)

            Case ""
                _dateDeb = FirstDayOfSelectPeriod(enuPeriod.month, _valoDecay)
                _VToSQL = GetSQLDate(_dateDeb, _valoRef, _period, enuPeriod.month)

            Case ""
                _dateDeb = LastDayOfSelectPeriod(enuPeriod.month, _valoDecay, _valoRef, _period)
                _VToSQL = GetSQLDate(_dateDeb, _valoRef, _period, enuPeriod.month)

            Case ""
                _dateDeb = FirstDayOfSelectPeriod(enuPeriod.Quarter, _valoDecay)
                _VToSQL = GetSQLDate(_dateDeb, _valoRef, _period, enuPeriod.Quarter)

            Case ""
                _dateDeb = LastDayOfSelectPeriod(enuPeriod.Quarter, _valoDecay, _valoRef, _period)
                _VToSQL = GetSQLDate(_dateDeb, _valoRef, _period, enuPeriod.Quarter)

            Case ""
                _dateDeb = FirstDayOfSelectPeriod(enuPeriod.year, _valoDecay)
                _VToSQL = GetSQLDate(_dateDeb, _valoRef, _period, enuPeriod.year)

            Case ""
                ' Passing 1 steps back one month before snapping, so a reference in month 1 yields
                ' the first day of the previous year.
                _dateDeb = FirstDayOfSelectPeriod(enuPeriod.year, _valoDecay, 1)
                _VToSQL = GetSQLDate(_dateDeb, _valoRef, _period, enuPeriod.year)

            Case ""
                _dateDeb = LastDayOfSelectPeriod(enuPeriod.year, _valoDecay, _valoRef, _period)
                _VToSQL = GetSQLDate(_dateDeb, _valoRef, _period, enuPeriod.year)

            Case ""
                ' Start of the fiscal year when Exercice_Mois is set, otherwise of the calendar
                ' year.
                _dateDeb = FirstDayOfExercice(_valoDecay)
                _VToSQL = GetSQLDate(_dateDeb, _valoRef, _period, enuPeriod.year)

            Case ""
                _dateDeb = FirstDayOfExercice(_valoDecay, 1)
                _VToSQL = GetSQLDate(_dateDeb, _valoRef, _period, enuPeriod.year)

            Case ""
                _dateDeb = LastDayOfExercice(_valoDecay, _valoRef, _period)
                _VToSQL = GetSQLDate(_dateDeb, _valoRef, _period, enuPeriod.year)

            Case "", ""
                ' These branches yield a bare number (week of year, month, quarter or year) of the
                ' shifted reference instead of a date literal.
                _dateDeb = ShiftDate(f_Date_reference, _valoRef, _period, enuPeriod.week)
                _VToSQL = DateTimeTools.GetWeekOfYear(_dateDeb).ToString

            Case "", ""
                _dateDeb = ShiftDate(f_Date_reference, _valoRef, _period, enuPeriod.month)
                _VToSQL = _dateDeb.Month.ToString

            Case "", ""
                _dateDeb = ShiftDate(f_Date_reference, _valoRef, _period, enuPeriod.Quarter)
                _VToSQL = DateTimeTools.GetQuarter(_dateDeb).ToString

            Case "", ""
                _dateDeb = ShiftDate(f_Date_reference, _valoRef, _period, enuPeriod.year)
                _VToSQL = _dateDeb.Year.ToString

            Case ""
                ' The ratio branches compare the year-shifted current date with the start of the
                ' calendar or fiscal year, in months or in days.
                _dateDeb = GetValueLastDate(_valoDecay)
                _dateFin = FirstDayOfSelectPeriod(enuPeriod.year, _valoDecay)
                _VToSQL = GetPeriodRatio(_dateDeb, _dateFin, enuPeriod.month)

            Case ""
                _dateDeb = GetValueLastDate(_valoDecay)
                _dateFin = FirstDayOfExercice(_valoDecay)
                _VToSQL = GetPeriodRatio(_dateDeb, _dateFin, enuPeriod.month)

            Case ""
                _dateDeb = GetValueLastDate(_valoDecay)
                _dateFin = FirstDayOfSelectPeriod(enuPeriod.year, _valoDecay)
                _VToSQL = GetPeriodRatio(_dateDeb, _dateFin, enuPeriod.day)

            Case ""
                _dateDeb = GetValueLastDate(_valoDecay)
                _dateFin = FirstDayOfExercice(_valoDecay)
                _VToSQL = GetPeriodRatio(_dateDeb, _dateFin, enuPeriod.day)

        End Select

        ' An empty value leaves the SQL untouched, so an unmatched keyword stays in the text.
        If _VToSQL.Length > 0 Then
            ReplaceKeyword(r_ChaineSQL, p_MotCleSource, _VToSQL)
        End If

    End Sub

#End Region

#Region " Methodes privees "

    ''' <summary>
    ''' Adds _valDate units of _period, a week being 7 days and a quarter 3 months; zero or none
    ''' returns the date unchanged. AddMonths and AddYears clamp the day to the target month's
    ''' length, so day 31 plus one month lands on the last day of a 30-day month.
    ''' </summary>
    Private Function ModifyDate(_dateChange As Date, _valDate As Integer, _period As enuPeriod) As Date
        If _valDate = 0 Then
            ModifyDate = _dateChange
        Else
            Select Case _period
                Case enuPeriod.day
                    ModifyDate = _dateChange.AddDays(_valDate)

                Case enuPeriod.week
                    ModifyDate = _dateChange.AddDays(_valDate * 7)

                Case enuPeriod.month
                    ModifyDate = _dateChange.AddMonths(_valDate)

                Case enuPeriod.Quarter
                    ModifyDate = _dateChange.AddMonths(_valDate * 3)

                Case enuPeriod.year
                    ModifyDate = _dateChange.AddYears(_valDate)

                Case Else
                    ModifyDate = _dateChange

            End Select
        End If

    End Function

    ''' <summary>
    ''' Snaps a date to the start of its period: day drops the time through .Date, the other periods
    ''' defer to the matching DateTimeTools helper, and none returns the date as is.
    ''' </summary>
    Private Function FirstDayOfPeriod(_dateChange As Date, _period As enuPeriod) As Date

        Select Case _period

            Case enuPeriod.day
                Return _dateChange.Date

            Case enuPeriod.week
                Return DateTimeTools.GetFirstDayOfWeek(_dateChange)

            Case enuPeriod.month
                Return DateTimeTools.GetFirstDayOfMonth(_dateChange)

            Case enuPeriod.Quarter
                Return DateTimeTools.GetFirstDayOfQuarter(_dateChange)

            Case enuPeriod.year
                Return DateTimeTools.GetFirstDayOfYear(_dateChange)

            Case Else
                Return _dateChange

        End Select

    End Function

    ''' <summary>
    ''' Finds the end of the period holding _dateChange by stepping one period ahead, snapping to
    ''' its start and passing it to DateTimeTools.GetDayBeforeAtMidnight. For month, quarter or
    ''' year, a nonzero _res first shifts that boundary by _res units and is reset to 0 for the
    ''' caller. Example: a date in month 5, month period and _res 2 goes to month 6, its first day,
    ''' then the first day of month 8, then the day before.
    ''' </summary>
    Private Function LastDayOfPeriod(_dateChange As Date, _periodRef As enuPeriod, ByRef _res As Integer, _periodToAdd As enuPeriod) As Date

        Dim _returnDate As Date = ModifyDate(_dateChange, 1, _periodRef)
        _returnDate = FirstDayOfPeriod(_returnDate, _periodRef)

        Select Case _periodToAdd
            Case enuPeriod.month, enuPeriod.Quarter, enuPeriod.year
                If _res <> 0 Then
                    _returnDate = ModifyDate(_returnDate, _res, _periodToAdd)
                    _res = 0
                End If
        End Select

        Return DateTimeTools.GetDayBeforeAtMidnight(_returnDate)

    End Function

    ''' <summary>
    ''' Moves Date_Reference back _valoDecay years. When the keyword period is year and a reference
    ''' offset is present, that offset is added in the same step and consumed, so decay 1 and ref 3
    ''' give the reference plus 2 years; for any other period the offset is left for later steps.
    ''' </summary>
    Private Function GetStartDate(ByVal _valoDecay As Integer, ByRef _valopideRef As Integer, _periodeValDecay As enuPeriod) As Date

        Dim _dateStart As Date

        If _valoDecay = 0 Then
            If _periodeValDecay = enuPeriod.year AndAlso _valopideRef <> 0 Then
                _dateStart = ModifyDate(f_Date_reference, _valopideRef, enuPeriod.year)
                _valopideRef = 0
            Else
                _dateStart = f_Date_reference
            End If
        Else
            If _periodeValDecay = enuPeriod.year AndAlso _valopideRef <> 0 Then
                _dateStart = ModifyDate(f_Date_reference, _valopideRef - _valoDecay, enuPeriod.year)
                _valopideRef = 0
            Else
                _dateStart = ModifyDate(f_Date_reference, -_valoDecay, enuPeriod.year)
            End If
        End If

        Return _dateStart
    End Function

    Private Function FirstDayOfWeekRef(ByVal _valoDecay As Integer, ByRef _valoRef As Integer, ByVal _period As enuPeriod) As Date
        ' The offset may already be consumed here when the keyword period is year.
        Dim _dateStart As Date = GetStartDate(_valoDecay, _valoRef, _period)
        Return FirstDayOfPeriod(_dateStart, enuPeriod.week)
    End Function

    Private Function LastDayOfWeekRef(ByVal _valoDecay As Integer, ByRef _valoRef As Integer, ByVal _period As enuPeriod) As Date
        Dim _dateStart As Date = GetStartDate(_valoDecay, _valoRef, _period)
        ' An offset left by GetStartDate is applied by LastDayOfPeriod only for month, quarter or
        ' year periods.
        Return LastDayOfPeriod(_dateStart, enuPeriod.week, _valoRef, _period)
    End Function

    Private Function LastDayOfYearRef(ByVal _valoDecay As Integer, ByRef _valoRef As Integer, ByVal _period As enuPeriod) As Date
        ' Used by LastDayOfSelectPeriod for year periods with a nonzero decay, so a year offset
        ' combines with the decay in GetStartDate.
        Dim _dateStart As Date = GetStartDate(_valoDecay, _valoRef, _period)
        Return LastDayOfPeriod(_dateStart, enuPeriod.year, _valoRef, _period)
    End Function

    Private Function GetValueLastDate(_valoDec As Integer) As Date

        ' Today is midnight, so only a reference equal to today's date with no time uses Now and
        ' keeps the current time; any other reference is used as set. Both are then moved back
        ' _valoDec years.
        Select Case DateTime.Compare(f_Date_reference, Today)
            Case 0
                Return ModifyDate(Now, -_valoDec, enuPeriod.year)
            Case Else
                Return ModifyDate(f_Date_reference, -_valoDec, enuPeriod.year)
        End Select

    End Function

    Private Function FirstDayOfSelectPeriod(ByVal _period As enuPeriod, ByVal _valoDecayRef As Integer) As Date
        Return FirstDayOfSelectPeriod(_period, _valoDecayRef, 0)
    End Function

    ''' <summary>
    ''' Moves the reference back _valoDecay years and then _numD months before snapping to the
    ''' period start; a _numD of 0 or less skips the month step.
    ''' </summary>
    Private Function FirstDayOfSelectPeriod(ByVal _valoPeriod As enuPeriod, ByVal _valoDecay As Integer, ByVal _numD As Integer) As Date

        Dim _returnDate As Date
        If _valoDecay = 0 Then
            _returnDate = f_Date_reference
        Else
            _returnDate = f_Date_reference.AddYears(-_valoDecay)
        End If

        If _numD > 0 Then
            _returnDate = _returnDate.AddMonths(-_numD)
        End If

        Return FirstDayOfPeriod(_returnDate, _valoPeriod)

    End Function

    Private Function LastDayOfSelectPeriod(ByVal _period As enuPeriod, ByVal _valoDecay As Integer, ByRef _valoRef As Integer, ByVal _periodRef As enuPeriod) As Date

        ' With no keyword period the offset is applied in the same unit as the requested period.
        If _periodRef = enuPeriod.none Then
            _periodRef = _period
        End If

        ' Decay 0 uses the reference directly; other periods with a decay are first moved back
        ' that many years.
        If _valoDecay = 0 Then
            Return LastDayOfPeriod(f_Date_reference, _period, _valoRef, _periodRef)
        End If

        If _period = enuPeriod.year Then
            Return LastDayOfYearRef(_valoDecay, _valoRef, _periodRef)
        End If

        Dim _dateStart As Date = ModifyDate(f_Date_reference, -_valoDecay, enuPeriod.year)
        Return LastDayOfPeriod(_dateStart, _period, _valoRef, _periodRef)

    End Function

    Private Function FirstDayOfExercice(ByVal _valoDecay As Integer) As Date
        Return FirstDayOfExercice(_valoDecay, 0)
    End Function

    ''' <summary>
    ''' Without a fiscal offset this is the calendar-year start. Otherwise the date goes back
    ''' Exercice_Mois months, snaps to 1 January and comes forward again, so the year starts in
    ''' month Exercice_Mois+1, or 13+Exercice_Mois when negative. With offset 3, month 5 gives day 1
    ''' of month 4 that year and month 2 gives day 1 of month 4 the year before; with -3, month 11
    ''' gives day 1 of month 10.
    ''' </summary>
    Private Function FirstDayOfExercice(ByVal _valoDecay As Integer, ByVal _numD As Integer) As Date

        If f_Exercice_Mois = 0 Then
            Return FirstDayOfSelectPeriod(enuPeriod.year, _valoDecay, _numD)
        End If

        Dim _returnDate As Date
        If _valoDecay = 0 Then
            _returnDate = f_Date_reference
        Else
            _returnDate = ModifyDate(f_Date_reference, -_valoDecay, enuPeriod.year)
        End If

        If _numD > 0 Then
            _returnDate = _returnDate.AddMonths(-_numD)
        End If
        _returnDate = ModifyDate(_returnDate, -f_Exercice_Mois, enuPeriod.month)
        _returnDate = FirstDayOfPeriod(_returnDate, enuPeriod.year)

        Return ModifyDate(_returnDate, f_Exercice_Mois, enuPeriod.month)

    End Function

    ''' <summary>
    ''' Returns the day before the next fiscal start: one year ahead minus the decay, back
    ''' Exercice_Mois months, snapped to 1 January, then forward again. With offset 3, decay 0 and a
    ''' reference in month 5, this runs month 5 next year, month 2, 1 January, day 1 of month 4,
    ''' then the day before.
    ''' </summary>
    Private Function LastDayOfExercice(ByVal _valoDecay As Integer, ByRef _valoRef As Integer, ByVal _periodRef As enuPeriod) As Date

        If f_Exercice_Mois = 0 Then
            Return LastDayOfSelectPeriod(enuPeriod.year, _valoDecay, _valoRef, _periodRef)
        End If

        If _periodRef = enuPeriod.none Then
            _periodRef = enuPeriod.year
        End If

        Dim _returnDate As Date = ModifyDate(f_Date_reference, 1 - _valoDecay, enuPeriod.year)
        _returnDate = ModifyDate(_returnDate, -f_Exercice_Mois, enuPeriod.month)
        _returnDate = FirstDayOfPeriod(_returnDate, enuPeriod.year)

        ' A month offset is added together with Exercice_Mois; a quarter or year offset is added
        ' in its own unit afterwards; either is then consumed.
        If _periodRef = enuPeriod.month AndAlso _valoRef <> 0 Then
            _returnDate = ModifyDate(_returnDate, f_Exercice_Mois + _valoRef, enuPeriod.month)
            _valoRef = 0
        ElseIf (_periodRef = enuPeriod.Quarter OrElse _periodRef = enuPeriod.year) AndAlso _valoRef <> 0 Then
            _returnDate = ModifyDate(_returnDate, f_Exercice_Mois, enuPeriod.month)
            _returnDate = ModifyDate(_returnDate, _valoRef, _periodRef)
            _valoRef = 0
        Else
            _returnDate = ModifyDate(_returnDate, f_Exercice_Mois, enuPeriod.month)
        End If

        Return DateTimeTools.GetDayBeforeAtMidnight(_returnDate)

    End Function

    ''' <summary>
    ''' ShiftDate receives whatever offset the date helpers left, then the provider formats the
    ''' result as a SQL date-time literal.
    ''' </summary>
    Private Function GetSQLDate(ByVal _dateRef As Date, ByVal _valoRef As Integer, ByVal _period As enuPeriod, ByVal _periodTarget As enuPeriod) As String
        Dim _returnDate As Date = ShiftDate(_dateRef, _valoRef, _period, _periodTarget)
        Return f_DataProvider.SQLvalue_DateTime(_returnDate)
    End Function

    ''' <summary>
    ''' Returns _nombre/_total as text. For days, the days from _dateB to _dateA over the length of
    ''' the year starting at _dateB (365 or 366), TimeSpan.Days dropping partial days. For months,
    ''' the month difference wrapped into 0..11 over 12: month 2 against month 10 gives
    ''' (2-10+12)/12, about 0.3333.
    ''' </summary>
    Private Function GetPeriodRatio(ByVal _dateA As Date, ByVal _dateB As Date, ByVal _period As enuPeriod) As String

        Dim _nombre As Integer = 0
        Dim _total As Integer = 0
        Dim _ratio As Single
        Dim _ecart As TimeSpan

        Select Case _period
            Case enuPeriod.day
                _ecart = _dateA - _dateB
                _nombre = _ecart.Days
                _ecart = _dateB.AddYears(1) - _dateB
                _total = _ecart.Days

            Case enuPeriod.month
                _nombre = _dateA.Month - _dateB.Month
                If _nombre < 0 Then
                    _nombre += 12
                End If
                _total = 12

            Case Else
                _ratio = 1
                _total = 1
        End Select

        _ratio = CSng(_nombre / _total)

        ' Invariant culture keeps a dot as decimal separator whatever the user's locale.
        Return _ratio.ToString("", CultureInfo.InvariantCulture)

    End Function

    Private Sub ReplaceKeyword(ByRef r_ChaineSQL As String, ByVal p_MotCleSource As String, ByVal p_Valeur As String)
        If r_ChaineSQL.Contains(p_MotCleSource) Then
            ' String.Replace is ordinal and case-sensitive and replaces every occurrence.
            r_ChaineSQL = r_ChaineSQL.Replace(p_MotCleSource, p_Valeur)
        End If
    End Sub

    ''' <summary>
    ''' Expects lowercase text; GetReponseMatch lowercases the group before calling.
    ''' </summary>
    Private Function getPeriodRef(ByVal valopiod As String) As enuPeriod
        Select Case valopiod
            Case "day"
                getPeriodRef = enuPeriod.day
            Case "week"
                getPeriodRef = enuPeriod.week
            Case "month"
                getPeriodRef = enuPeriod.month
            Case "quarter"
                getPeriodRef = enuPeriod.Quarter
            Case "year"
                getPeriodRef = enuPeriod.year
            Case Else
                getPeriodRef = enuPeriod.none
        End Select
    End Function

    ''' <summary>
    ''' All outputs are reset first, so a failed match gives the caller an empty group, zero offsets
    ''' and none.
    ''' </summary>
    Private Sub GetReponseMatch(ByRef p_MotCleSource As String, ByRef VtoString As String, ByRef valoDecay As Integer, ByRef _valoRef As Integer, ByRef _period As enuPeriod)
        Dim _ReponseMatch As Match = Nothing
        VtoString = ""

        valoDecay = 0
        _valoRef = 0
        _period = enuPeriod.none
        p_MotCleSource = p_MotCleSource.Trim.ToUpper
        _ReponseMatch = f_regex.Match(p_MotCleSource)

        If Not _ReponseMatch.Success OrElse _ReponseMatch.Groups.Count < 6 Then
            Return
        End If

        ' Group 1 is the aggr group, since .NET numbers named groups in order after group 0.
        VtoString = _ReponseMatch.Groups(1).ToString

        ' dec is signed; a positive value moves dates back that many years, a negative one
        ' forward.
        If Not (Integer.TryParse(_ReponseMatch.Groups("dec").ToString, valoDecay)) Then
            valoDecay = 0
        End If

        _ReponseMatch.Groups(3).ToString()

        ' ref is optional; when it is absent the group is empty, the parse fails and the offset
        ' stays 0.
        If Not Integer.TryParse(_ReponseMatch.Groups("ref").ToString, _valoRef) Then
            _valoRef = 0
        End If

        _period = getPeriodRef(_ReponseMatch.Groups("periode").ToString.ToLower)
    End Sub

    ''' <summary>
    ''' Trims and parses as an invariant-culture integer with an optional sign; any other text
    ''' becomes the literal NULL, so filter text is never copied into the SQL as is.
    ''' </summary>
    Private Function ValeurNumeriqueSQL(ByVal p_Valeur As String) As String
        Dim _nombre As Integer
        If Integer.TryParse(p_Valeur.Trim, NumberStyles.Integer, CultureInfo.InvariantCulture, _nombre) Then
            Return _nombre.ToString(CultureInfo.InvariantCulture)
        End If
        Return "NULL"
    End Function

#End Region

    ''' <summary>
    ''' When TextNull_AxeTemporel is blank the raw column name is used, otherwise it is combined
    ''' with that text. The year-only flag is checked before the month-only flag and wins when both
    ''' are set; with neither, the axis follows a leading comma for appending to a select list.
    ''' </summary>
    Public Function Construire_SQL_Select_Axe_Temporel() As String
        Dim _strAxeT As String
        Dim _strOut As String

        If String.IsNullOrWhiteSpace(f_TextNull_AxeTemporel) Then
            _strAxeT = f_NomSQL_AxeTemporel
        Else
            _strAxeT = "" & f_NomSQL_AxeTemporel & "" & f_TextNull_AxeTemporel & ""
        End If

        If Criteres.ChargerUniquement_Annee_AxeTemporel Then
            _strOut = String.Format("", _strAxeT)
        ElseIf Criteres.ChargerUniquement_Mois_AxeTemporel Then
            _strOut = String.Format("", _strAxeT)
        Else
            _strOut = " , " & _strAxeT
        End If

        Return _strOut
    End Function

    Public Function Construire_SQL_Where_Axe_Temporel() As String

        ' ------------------------------------------------------------------------------------------
        '
        ' Cette fonction permet de construire le bloc de condition SQL soit WHERE Xxxx
        '
        ' ------------------------------------------------------------------------------------------
        Dim _strOut As String = ""
        ' Every condition below starts with AND, so the result is empty when no criterion is set
        ' and is meant to follow an existing condition.
        Dim _strAxeT As String = ""
        Dim _strAnneeACeJour As String = ""

        ' Prepare le champ AXE TMPOREL
        If f_Exercice_Mois = Nothing Then
            ' Nothing compares as 0 for an Integer, so this is the calendar-year case with the raw
            ' column.
            _strAxeT = f_NomSQL_AxeTemporel
        Else
            ' With a fiscal offset, the year, quarter and month bounds compare an Exercice
            ' expression built from the negated offset and the column.
            _strAxeT = "Exercice(" & (-f_Exercice_Mois).ToString & "Null," _
                & f_NomSQL_AxeTemporel & ")"
        End If

        ' CONSTRUCTION DE LA CHAINE SQL PERIODE

        ' ----------------------------------------------------------
        ' Traitement de la restriction par bornes d'ANNEES
        ' ----------------------------------------------------------
        If Criteres.Filtre_AnneeDeb.Length > 0 Then
            ' Goes through ValeurNumeriqueSQL, so non-numeric text gives a comparison with NULL.
            _strOut &= " AND " & _strAxeT & " >= " & ValeurNumeriqueSQL(f_CStrCriteresDate.Filtre_AnneeDeb)
        End If

        If Criteres.Filtre_AnneeFin.Length > 0 Then
            _strOut &= " AND " & _strAxeT & " <= " & ValeurNumeriqueSQL(f_CStrCriteresDate.Filtre_AnneeFin)
        End If

        If Criteres.Filtre_TrimestreDeb.Length > 0 Then
            ' Quarters become month bounds: start quarter q gives month (q-1)*3+1 and end quarter
            ' q gives q*3, so quarters 2 to 2 keep months 4 to 6. CDbl throws on non-numeric text
            ' here.
            _strOut &= " AND " & _strAxeT & " >= " & (CDbl(f_CStrCriteresDate.Filtre_TrimestreDeb) - 1) * 3 + 1
        End If

        If Criteres.Filtre_TrimestreFin.Length > 0 Then
            _strOut &= " AND " & _strAxeT & " <= " & CDbl(f_CStrCriteresDate.Filtre_TrimestreFin) * 3
        End If

        If Criteres.Filtre_MoisDeb.Length > 0 Then
            _strOut &= " AND " & _strAxeT & " >= " & ValeurNumeriqueSQL(f_CStrCriteresDate.Filtre_MoisDeb)
        End If

        If Criteres.Filtre_MoisFin.Length > 0 Then
            _strOut &= " AND " & _strAxeT & " <= " & ValeurNumeriqueSQL(f_CStrCriteresDate.Filtre_MoisFin)
        End If

        If Criteres.Filtre_JourMoisDeb.Length > 0 Then
            ' Day-of-month and day-of-year bounds compare the raw column, not the fiscal
            ' expression.
            _strOut &= " AND " & f_NomSQL_AxeTemporel & " >= " & ValeurNumeriqueSQL(f_CStrCriteresDate.Filtre_JourMoisDeb)
        End If

        If Criteres.Filtre_JourMoisFin.Length > 0 Then
            _strOut &= " AND " & f_NomSQL_AxeTemporel & " <= " & ValeurNumeriqueSQL(f_CStrCriteresDate.Filtre_JourMoisFin)
        End If

        If Criteres.Filtre_JourAnDeb.Length > 0 Then
            _strOut &= " AND " & f_NomSQL_AxeTemporel & " >= " & ValeurNumeriqueSQL(f_CStrCriteresDate.Filtre_JourAnDeb)
        End If

        If Criteres.Filtre_JourAnFin.Length > 0 Then
            _strOut &= " AND " & f_NomSQL_AxeTemporel & " <= " & ValeurNumeriqueSQL(f_CStrCriteresDate.Filtre_JourAnFin)
        End If

        If Criteres.AnneeACeJour_Actif Then
            ' Year-to-date condition keeping rows whose month is before the month of
            ' Date_AnneeACeJour, or in that month up to its day; with day 10 of month 3 it keeps
            ' months 1 and 2 and days 1 to 10 of month 3.
            _strAnneeACeJour = "(" & "Exercice(" & f_NomSQL_AxeTemporel & ", Null) < " & Month(
                f_CStrCriteresDate.Date_AnneeACeJour
                ) & " " & " OR ( Exercice(" & f_NomSQL_AxeTemporel & ", Null) = " _
                & Month(f_CStrCriteresDate.Date_AnneeACeJour) & " AND Day(" & f_NomSQL_AxeTemporel & ") <= " &
                Day(f_CStrCriteresDate.Date_AnneeACeJour) & ")" & ")"

            Select Case f_Exercice_Mois
                Case 0
                    _strOut &= " AND " & _strAnneeACeJour

                Case Else
                    ' Bornage de l'exercice
                    Select Case f_Exercice_Mois
                        ' For a negative offset the threshold is 12+offset; with -3 and
                        ' Date_AnneeACeJour in month 11, above 9, the two tests are joined by AND,
                        ' otherwise by OR.
                        Case Is < 0

                            ' L'exercice est inferieur a Janvier
                            If Month(Criteres.Date_AnneeACeJour) > 12 + f_Exercice_Mois Then

                                _strOut &= " AND ( (Exercice(" & f_NomSQL_AxeTemporel & ", Null) < " & (12 + f_Exercice_Mois) _
                                    & " AND " & _strAnneeACeJour & ") )"

                            Else

                                _strOut &= " AND ( (Exercice(" & f_NomSQL_AxeTemporel & ", Null) < " & (12 + f_Exercice_Mois) _
                                    & " OR " & _strAnneeACeJour & ") )"

                            End If

                        ' For a positive offset the threshold is the offset itself, with the same
                        ' AND or OR choice.
                        Case Else

                            ' L'exercice est superieur a Janvier
                            If Month(Criteres.Date_AnneeACeJour) > f_Exercice_Mois Then

                                _strOut &= " AND ( (Exercice(" & f_NomSQL_AxeTemporel & ", Null) < " & f_Exercice_Mois _
                                    & " AND " & _strAnneeACeJour & ") )"

                            Else

                                _strOut &= " AND ( (Exercice(" & f_NomSQL_AxeTemporel & ", Null) < " & f_Exercice_Mois _
                                    & " OR " & _strAnneeACeJour & ") )"

                            End If
                    End Select

            End Select
        End If

        'Recuperation de la date debut du bornage
        If DateTime.Compare(Criteres.Filtre_DateDeb, DateTime.MinValue) > 0 Then
            ' DateTime.MinValue means no start bound.
            _strOut &= " AND " & f_NomSQL_AxeTemporel & " >= " & f_DataProvider.SQLvalue_Date(Criteres.Filtre_DateDeb)
        End If

        'Recuperation de la date fin du bornage
        If DateTime.Compare(Criteres.Filtre_DateFin, DateTime.MaxValue) < 0 Then
            ' DateTime.MaxValue means no end bound, which also keeps AddDays(1) from overflowing;
            ' comparing with < the following day covers the whole end day.
            _strOut &= " AND " & f_NomSQL_AxeTemporel & " < " & f_DataProvider.SQLvalue_Date(
                Criteres.Filtre_DateFin.AddDays(1)
                )
        End If

        Return _strOut

    End Function

End Class
