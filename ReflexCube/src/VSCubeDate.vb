Imports System.Globalization
Imports ReflexClient.Common

Partial Public Class VSCubeDate
    Private Mo_Calendar As New GregorianCalendar

    Sub New()
        DateTimeInfo = CultureInfo.CurrentCulture.DateTimeFormat
        Ms_YearLongText = "Y"
        Ms_QuarterShortText = "Q"
        Ms_QuarterLongText = "Quarter"
        Ms_MonthLongText = "Month"
        Ms_WeekLongText = "Week"
        Ms_WeekShortText = "W"
        Ms_DayLongText = "Day"
        Ms_DateLongText = "Date"
        BaseYearDate = #5/16/2012#
        DayNumbering = eCubeDayNumbering.Num
        Mi_MonthLag = 0
    End Sub
    ' Propriétés de ce cube
    Private Mi_MonthLag As Integer
    Public Property DayNumbering As eCubeDayNumbering
    Private Mb_DisplayDayAndMonth As Boolean
    Private Ms_YearLongText As String
    Private Ms_QuarterShortText As String
    Private Ms_QuarterLongText As String
    Private Ms_MonthLongText As String
    Private Ms_WeekLongText As String
    Private Ms_WeekShortText As String
    Private Ms_DayLongText As String
    Private Ms_DateLongText As String
    Public Property YearLongText() As String
        Get
            Return Ms_YearLongText
        End Get
        Set(ByVal value As String)
            Ms_YearLongText = value
        End Set
    End Property
    Public Property QuarterShortText() As String
        Get
            Return Ms_QuarterShortText
        End Get
        Set(ByVal value As String)
            Ms_QuarterShortText = value
        End Set
    End Property
    Public Property QuarterLongText() As String
        Get
            Return Ms_QuarterLongText
        End Get
        Set(ByVal value As String)
            Ms_QuarterLongText = value
        End Set
    End Property
    Public Property MonthLongText() As String
        Get
            Return Ms_MonthLongText
        End Get
        Set(ByVal value As String)
            Ms_MonthLongText = value
        End Set
    End Property
    Public Property WeekLongText() As String
        Get
            Return Ms_WeekLongText
        End Get
        Set(ByVal value As String)
            Ms_WeekLongText = value
        End Set
    End Property
    Public Property WeekShortText() As String
        Get
            Return Ms_WeekShortText
        End Get
        Set(ByVal value As String)
            Ms_WeekShortText = value
        End Set
    End Property
    Public Property DayLongText() As String
        Get
            Return Ms_DayLongText
        End Get
        Set(ByVal value As String)
            Ms_DayLongText = value
        End Set
    End Property
    Public Property DateLongText() As String
        Get
            Return Ms_DateLongText
        End Get
        Set(ByVal value As String)
            Ms_DateLongText = value
        End Set
    End Property
    Public Property DisplayDayAndMonth() As Boolean
        Get
            Return Mb_DisplayDayAndMonth
        End Get
        Set(ByVal value As Boolean)
            Mb_DisplayDayAndMonth = value
        End Set
    End Property


    ''' <summary>
    ''' exercice fiscal variable 1? - compris dans -11;+11
    ''' </summary>
    Public Property MonthLag() As Integer
        Get
            Return Mi_MonthLag
        End Get
        Set(ByVal value As Integer)
            If value > -12 And value < 12 Then Mi_MonthLag = value
        End Set
    End Property

    Private Md_BaseYearDate As DateTime
    Public Property BaseYearDate As DateTime
        Get
            Return Md_BaseYearDate
        End Get
        Set(value As DateTime)
            Md_BaseYearDate = value
        End Set
    End Property

    Private Mo_DateTimeInfo As DateTimeFormatInfo
    Public Property DateTimeInfo As DateTimeFormatInfo
        Get
            Return Mo_DateTimeInfo
        End Get
        Set(value As DateTimeFormatInfo)
            Mo_DateTimeInfo = value
        End Set
    End Property

    ''' <summary>
    ''' intialisation des propriétés et des variables
    ''' </summary>
    Public Sub Clear()
        DayNumbering = eCubeDayNumbering.Num

        'Les variables internes à la gestion de ce cube
        Mb_DisplayDayAndMonth = False
        Mi_MonthLag = 0
    End Sub


    ''' <summary>
    ''' extraction de la valeur renvoyée pour une date et un code donnés
    ''' </summary>
    Public Function Extract_DatePart(p_Date As DateTime, p_WantedCode As String, ByRef p_Lib As String) As String

        p_Lib = ""

        If p_WantedCode.Length = 0 Then Return ""

        Dim li_Quarter As Integer
        Dim ld_Date As DateTime

        Select Case p_WantedCode.ToUpper
            Case "YYEAR" 'le code YEAR ne serait pas interprété correctement par Reflex car supérieur à 10 caractères
                'rechercher l'année fiscale de la date
                ld_Date = Get_FiscalDate(p_Date)
                Extract_DatePart = ld_Date.Year.ToString

            Case "YYYY" To "Y99"
                'rechercher l'année fiscale de la date
                ld_Date = Get_FiscalDate(p_Date)
                Return CStr(ld_Date.Year - CInt(p_WantedCode.TrimStart(CChar("Y"))))

            Case "QUARTER"
                'rechercher le numéro de trimestre en tenant compte de l'année fiscale
                ld_Date = Get_FiscalDate(p_Date)
                '   renommer les champs avec MsAccess : [numéro de trimestre]
                li_Quarter = DatePart(DateInterval.Quarter, ld_Date, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
                p_Lib = Ms_QuarterLongText.Substring(0, 1) + " " + CStr(li_Quarter)
                Extract_DatePart = "Quarter" + CStr(li_Quarter)

            Case "Qtr"
                'rechercher le numéro de trimestre en tenant compte de l'année fiscale
                ld_Date = Get_FiscalDate(p_Date)
                '   renommer les champs avec MsAccess : [numéro de trimestre]
                li_Quarter = DatePart(DateInterval.Quarter, ld_Date, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
                p_Lib = Ms_QuarterShortText + " " + CStr(li_Quarter)
                Extract_DatePart = "Quarter" + CStr(li_Quarter)

            Case "QQ"
                'rechercher le numéro de trimestre en tenant compte de l'année fiscale
                ld_Date = Get_FiscalDate(p_Date)
                '   renommer les champs avec MsAccess : [numéro de trimestre]
                li_Quarter = DatePart(DateInterval.Quarter, ld_Date, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
                p_Lib = Ms_QuarterLongText + " " + CStr(li_Quarter)
                Extract_DatePart = "Quarter" + CStr(li_Quarter)

            Case "YYQuarter"
                'rechercher le numéro de trimestre en tenant compte de l'année fiscale
                ld_Date = Get_FiscalDate(p_Date)
                '   renommer les champs avec MsAccess : [numéro de trimestre]
                li_Quarter = DatePart(DateInterval.Quarter, ld_Date, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
                p_Lib = ld_Date.Year.ToString + " " + Ms_QuarterLongText.Substring(0, 1) + " " + CStr(li_Quarter)
                Extract_DatePart = ld_Date.Year.ToString + "Quarter" + CStr(li_Quarter)

            Case "YYQtr"
                'rechercher le numéro de trimestre en tenant compte de l'année fiscale
                ld_Date = Get_FiscalDate(p_Date)
                '   renommer les champs avec MsAccess : [numéro de trimestre]
                li_Quarter = DatePart(DateInterval.Quarter, ld_Date, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
                p_Lib = ld_Date.Year.ToString + " " + Ms_QuarterShortText + " " + CStr(li_Quarter)
                Extract_DatePart = ld_Date.Year.ToString + "Quarter" + CStr(li_Quarter)

            Case "YYQQ"
                'rechercher le numéro de trimestre en tenant compte de l'année fiscale
                ld_Date = Get_FiscalDate(p_Date)
                '   renommer les champs avec MsAccess : [numéro de trimestre]
                li_Quarter = DatePart(DateInterval.Quarter, ld_Date, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
                p_Lib = ld_Date.Year.ToString + " " + Ms_QuarterLongText + " " + CStr(li_Quarter)
                Extract_DatePart = ld_Date.Year.ToString + "Quarter" + CStr(li_Quarter)

            Case "Month"
                'rechercher le numéro du mois - pas en tenant compte de l'année fiscale (car sinon, dernier mois se trouverait en première position)
                '   renommer les champs avec MsAccess : [numéro du mois]
                ld_Date = Get_FiscalDate(p_Date)
                Dim li_Month As Integer
                li_Month = ld_Date.Month
                p_Lib = li_Month.ToString.PadLeft(2, "0")
                Extract_DatePart = "Month" + li_Month.ToString.PadLeft(2, "0")

            Case "Mon"
                'rechercher le numéro du mois - pas en tenant compte de l'année fiscale (car sinon, dernier mois se trouverait en première position)
                '   renommer les champs avec MsAccess : [numéro du mois]
                Dim li_Month As Integer = p_Date.Month
                p_Lib = DateTimeInfo.GetAbbreviatedMonthName(li_Month)
                ld_Date = Get_FiscalDate(p_Date)
                li_Month = ld_Date.Month
                Extract_DatePart = "Month" + li_Month.ToString.PadLeft(2, "0")

            Case "MM"
                'rechercher le numéro du mois - pas en tenant compte de l'année fiscale (car sinon, dernier mois se trouverait en première position)
                '   renommer les champs avec MsAccess : [numéro du mois]
                Dim li_Month As Integer = p_Date.Month
                p_Lib = DateTimeInfo.GetMonthName(li_Month)
                ld_Date = Get_FiscalDate(p_Date)
                li_Month = ld_Date.Month
                Extract_DatePart = "Month" + li_Month.ToString.PadLeft(2, "0")

            Case "YYMonth"
                'rechercher le numéro du mois - pas en tenant compte de l'année fiscale (car sinon, dernier mois se trouverait en première position)
                '   renommer les champs avec MsAccess : [numéro du mois]
                ld_Date = Get_FiscalDate(p_Date)
                Dim li_Month As Integer = ld_Date.Month
                p_Lib = ld_Date.Year.ToString + " " + li_Month.ToString.PadLeft(2, "0")
                Extract_DatePart = ld_Date.Year.ToString + "Month" + li_Month.ToString.PadLeft(2, "0")

            Case "YYMon"
                'rechercher le numéro du mois - pas en tenant compte de l'année fiscale (car sinon, dernier mois se trouverait en première position)
                '   renommer les champs avec MsAccess : [numéro du mois]
                Dim li_Month As Integer = p_Date.Month
                p_Lib = DateTimeInfo.GetAbbreviatedMonthName(li_Month)
                ld_Date = Get_FiscalDate(p_Date)
                p_Lib = ld_Date.Year.ToString + " " + p_Lib
                li_Month = ld_Date.Month
                Extract_DatePart = ld_Date.Year.ToString + "Month" + li_Month.ToString.PadLeft(2, "0")

            Case "YYMM"
                'rechercher le numéro du mois - pas en tenant compte de l'année fiscale (car sinon, dernier mois se trouverait en première position)
                '   renommer les champs avec MsAccess : [numéro du mois]
                Dim li_Month As Integer = p_Date.Month
                p_Lib = DateTimeInfo.GetMonthName(li_Month)
                ld_Date = Get_FiscalDate(p_Date)
                p_Lib = ld_Date.Year.ToString + " " + p_Lib
                li_Month = ld_Date.Month
                Extract_DatePart = ld_Date.Year.ToString + "Month" + li_Month.ToString.PadLeft(2, "0")

            Case "WW"
                'rechercher le numéro de la semaine
                Extract_DatePart = Extract_Week(p_Date, p_WantedCode, p_Lib)

            Case "DD"
                'rechercher le jour
                Extract_DatePart = Extract_Day(p_Date, p_WantedCode, p_Lib)

            Case "DateDate"
                p_Lib = p_Date.ToString(DateTimeInfo.ShortDatePattern)
                Extract_DatePart = "DateDate" + p_Date.ToString("yyyyMMdd")

            Case Else
                'pour tous les autres codes
                Return p_WantedCode
        End Select

    End Function


    ''' <summary>
    ''' extraction d'une valeur pour "le jour"
    ''' </summary>
    Public Function Extract_Day(p_Date As Date, p_code As String, ByRef p_Lib As String) As String

        Dim li_Num As Integer
        '  renommer les champs avec MsAccess : [numéro du jour]
        'Renommer les champs avec Oracle : NUM_JOUR
        Select Case DayNumbering

            Case eCubeDayNumbering.auto
                'numéro du jour de l'année
                li_Num = p_Date.DayOfYear

            Case eCubeDayNumbering.Uk
                'numéro du jour de la semaine - Dimanche = 0 ; Lundi = 1...
                li_Num = CInt(p_Date.DayOfWeek)
                '   renommer les champs avec MsAccess : [numéro du jour]
                'Renommer les champs avec Oracle : NUM_JOUR
                p_Lib = DateTimeInfo.GetDayName(CType(li_Num, DayOfWeek))

                If Mb_DisplayDayAndMonth Then p_Lib = p_Lib + " " + p_Date.ToShortDateString.Substring(0, 5)

                If li_Num = 0 Then
                    Return "Sunday0"
                Else
                    Return "Sunday" + li_Num.ToString
                End If

            Case eCubeDayNumbering.UkDay
                'numéro du jour - le même que Num
                li_Num = p_Date.Day
                If Mb_DisplayDayAndMonth Then
                    p_Lib = p_Date.ToShortDateString.Substring(0, 5)
                Else
                    p_Lib = li_Num.ToString.PadLeft(2, "0")
                End If
                Return "Day" + p_Date.Month.ToString.PadLeft(2, "0") + li_Num.ToString.PadLeft(3, "0")

            Case Else
                'pour "Num", "LastNum" et "FyNum"
                '  renommer les champs avec MsAccess : [numéro du jour]
                'Renommer les champs avec Oracle : NUM_JOUR
                li_Num = p_Date.Day
                If Mb_DisplayDayAndMonth Then ' fix 652
                    p_Lib = p_Date.ToShortDateString.Substring(0, 5)
                Else
                    p_Lib = li_Num.ToString.PadLeft(2, "0")
                End If
                'Renommer les champs avec Oracle : NUM_JOUR
                Return p_code + li_Num.ToString.PadLeft(3, "0")

        End Select

        p_Lib = li_Num.ToString.PadLeft(3, "0")
        If Mb_DisplayDayAndMonth Then p_Lib = p_Lib + " " + p_Date.ToShortDateString.Substring(0, 5)

        Extract_Day = DayNumbering.ToString + li_Num.ToString.PadLeft(3, "0")

    End Function


    ''' <summary>
    ''' extraction d'une valeur pour "la semaine" : numéro de la semaine de l'année selon la culture
    ''' </summary>
    Public Function Extract_Week(p_Date As Date, p_code As String, ByRef p_Lib As String) As String
        Dim li_Week As Integer = Mo_Calendar.GetWeekOfYear(p_Date, DateTimeInfo.CalendarWeekRule, DateTimeInfo.FirstDayOfWeek)
        p_Lib = Ms_WeekShortText + " " + li_Week.ToString.PadLeft(2, "0")
        Return "Week" + li_Week.ToString.PadLeft(2, "0")
    End Function


    Public Function Get_FiscalDate(p_Date As Date) As Date

        Select Case Mi_MonthLag
            Case 0
                Return p_Date
            Case Else
                Return p_Date.AddMonths(-Mi_MonthLag)
        End Select

    End Function


    Public Function Code_to_Libelle(p_code As String) As String

        If p_code.StartsWith("YYEAR") Then
            Return Ms_QuarterLongText.Substring(0, 1) + " " + p_code.Substring(1)
        ElseIf p_code.StartsWith("Month") Then
            Return Get_AbbreviatedMonthName(CInt(p_code.Substring(1)))
        ElseIf p_code.StartsWith("QQ") Then
            If p_code = "QQuarter0" Then
                Return Ms_WeekShortText.Substring(0, 1) + " N/A"
            Else
                Return Ms_WeekShortText.Substring(0, 1) + " " + p_code.Substring(1)
            End If
        ElseIf p_code.StartsWith("DD") Then
            Select Case DayNumbering
                Case eCubeDayNumbering.auto
                    Return p_code.Substring(3)
                Case eCubeDayNumbering.Uk
                    If p_code = "Sunday0" Then Return DateTimeInfo.GetDayName(DayOfWeek.Sunday)
                    Return DateTimeInfo.GetDayName(CType(CInt(p_code.Substring(5)), DayOfWeek))
                Case Else
                    Return p_code.Substring(4)
            End Select
        Else
            If p_code.StartsWith("DateDate") Then
                Dim ld_Date As New DateTime(CInt(p_code.Substring(1, 4)), CInt(p_code.Substring(5, 2)), CInt(p_code.Substring(7, 2)))
                Return ld_Date.ToString(DateTimeInfo.ShortDatePattern)
            End If
            If p_code.Contains("YYYYMonth") Then
                Return Get_AbbreviatedMonthName(CInt(p_code.Substring(6))) + " " + p_code.Substring(0, 4)
            Else
                Return p_code
            End If
        End If

    End Function


    ''' <summary>
    ''' retourne le noms des champs en DatePart(s)
    ''' </summary>
    Public Function FieldName_to_Libelle_Generique(p_FieldName As String) As String

        'récupération coordonnées
        Dim ls_Args() As String = FieldName_to_DateCodes(p_FieldName)
        If ls_Args.GetUpperBound(0) = -1 Then Return ""

        If ls_Args(0).StartsWith("YYEAR") Then
            Return Ms_YearLongText
        ElseIf ls_Args(0).StartsWith("QQ") Then
            Return Ms_QuarterLongText
        ElseIf ls_Args(0).StartsWith("Month") Then
            Return Ms_MonthLongText
        ElseIf ls_Args(0).StartsWith("WW") Then
            Return Ms_WeekLongText
        ElseIf ls_Args(0).StartsWith("DD") Then
            Return Ms_DayLongText
        ElseIf ls_Args(0).StartsWith("Date") Then
            Return Ms_DateLongText
        End If

        Return ""

    End Function


    ''' <summary>
    ''' retourne les codes associés à un libellé de NOM de champ donné de cube == [MyDate(CODES)MaValeur]
    ''' </summary>
    ''' <param name="p_FieldName">NOM de champ "généré" par ce cube</param>
    Public Function FieldName_to_DateCodes(p_FieldName As String) As String()

        p_FieldName = p_FieldName.ToUpper.Replace("FY", "")

        If p_FieldName.StartsWith("CALENDRIER") Then
            p_FieldName = p_FieldName.Substring(9)
        ElseIf p_FieldName.StartsWith("DATE") Then
            p_FieldName = p_FieldName.Substring(5)
        Else
            Return New String() {}
        End If

        Return p_FieldName.Split("-")

    End Function


    ''' <summary>
    ''' retourne l'abréviation du mois en fonction du paramétrage (calendrier/fiscal auto ou variable)
    ''' </summary>
    Public Function Get_AbbreviatedMonthName(p_Month As Integer) As String

        Select Case Mi_MonthLag
            Case 0
                'rien à faire - retourner p_Month
            Case Else
                'if mi_MonthLag is negative, increase month index ; else - decrease month index
                p_Month = p_Month + Mi_MonthLag
                'ajuster ce mois décalé pour que l'index reste dans les limites
                Select Case p_Month
                    Case Is < 1
                        p_Month = p_Month + 12
                    Case Is > 12
                        p_Month = p_Month - 12
                End Select
        End Select

        Return DateTimeInfo.GetAbbreviatedMonthName(p_Month)

    End Function


    ''' <summary>
    ''' libellés d'affichage pour ce cube - fonction de la valeur renvoyée par Field_DateTypableAs
    ''' </summary>
    ''' <remarks>la conversion génère un libellé général, et fonction de l'action précise (création ou utilisation de champ(s) calculé(s) ou de filtres numériques</remarks>
    Public Function Get_DisplayFieldName_DatePart(p_code As String) As String

        'Abréviations en majuscule
        Select Case p_code.ToUpper
            Case "SEMESTER", "SEMESTRE", "QUADRIMESTER", "QUADRIMESTRE", "TRIMESTER", "TRIMESTRE"
                Return "Quarter"
            Case "MON", "YYMON", "YMON", "MM", "YYMM", "YMM"
                Return "Month"
            Case "WEEK"
                Return "Week"
            Case "DATE"
                Return "Date"
            Case "DDAY"
                Return "Day"
            Case Else
                Return ""
        End Select

    End Function

End Class
