/*
 * Turns dates into period codes and display labels for a cube's time dimensions, and turns those
 * codes back into labels. Extract_DatePart is the entry point: it matches the requested code
 * without regard to case, shifts the date by the fiscal month offset through Get_FiscalDate where
 * the code asks for it, and hands week and day codes to Extract_Week and Extract_Day. Each Extract
 * method returns the code and writes the label into its ref argument. Month and day names and the
 * short date pattern come from DateTimeInfo, and period words come from the settable label
 * properties, so both should be set before extracting.
 */
using System;
using ReflexClient.Common;
using System.Globalization;
using System.Windows;

namespace ReflexClient.Controles.Cube
{
    /// <summary>
    /// Cette classe permet de gérer les libellés des périodes sur le cube
    /// </summary>
    public partial class vswCubeDate
    {
        /// <summary>
        /// Fiscal offset in months. Get_FiscalDate subtracts it from a date and
        /// Get_AbbreviatedMonthName adds it back to a month number; the MonthLag setter keeps it
        /// between -11 and 11.
        /// </summary>
        private int _MonthLag = 0;
        private eCubeDayNumbering _DayNumbering = eCubeDayNumbering._numNone;
        private bool _DisplayDayAndMonth = false;
        /// <summary>
        /// Used only by Extract_Week to get week numbers.
        /// </summary>
        private GregorianCalendar _Calendar = new GregorianCalendar();
        private string _YearLongText;
        private string _QuarterShortText;
        private string _QuarterLongText;
        private string _MonthLongText;
        private string _WeekLongText;
        private string _WeekShortText;
        private string _DayLongText;
        private string _DateLongText;
        /// <summary>
        /// Starts as the current culture's format and supplies every month name, day name and short
        /// date pattern used here.
        /// </summary>
        private DateTimeFormatInfo _DateTimeInfo = CultureInfo.CurrentCulture.DateTimeFormat;
        private DateTime _BaseYearDate;

        public vswCubeDate()
        {
            // Libellés par défaut en français.
            _YearLongText = "Année";
            _QuarterShortText = "Trim.";
            _QuarterLongText = "Trimestre";
            _MonthLongText = "Mois";
            _WeekLongText = "Semaine";
            _WeekShortText = "Sem.";
            _DayLongText = "Jour";
            _DateLongText = "Date";
            _BaseYearDate = new DateTime(2012, 5, 16, 0, 0, 0, 0);
            _DayNumbering = eCubeDayNumbering._numEuro;
            _MonthLag = 0;
        }

        public string YearLongText
        {
            get { return _YearLongText; }
            set { _YearLongText = value; }
        }
        public string QuarterShortText
        {
            get { return _QuarterShortText; }
            set { _QuarterShortText = value; }
        }
        public string QuarterLongText
        {
            get { return _QuarterLongText; }
            set { _QuarterLongText = value; }
        }

        public string MonthLongText
        {
            get { return _MonthLongText; }
            set { _MonthLongText = value; }
        }

        public string WeekLongText
        {
            get { return _WeekLongText; }
            set { _WeekLongText = value; }
        }
        public string WeekShortText
        {
            get { return _WeekShortText; }
            set { _WeekShortText = value; }
        }
        public string DayLongText
        {
            get { return _DayLongText; }
            set { _DayLongText = value; }
        }
        public string DateLongText
        {
            get { return _DateLongText; }
            set { _DateLongText = value; }
        }
        public eCubeDayNumbering DayNumbering
        {
            get { return _DayNumbering; }
            set { _DayNumbering = value; }
        }
        public bool DisplayDayAndMonth
        {
            get { return _DisplayDayAndMonth; }
            set { _DisplayDayAndMonth = value; }
        }
        public int MonthLag
        {
            get { return _MonthLag; }
            set
            {
                // A value of 12 or more, or of -12 or less, is ignored silently and the previous
                // offset stays.
                if (value < 12 & value > -12)
                {
                    _MonthLag = value;
                }
            }
        }
        public DateTime BaseYearDate
        {
            get { return _BaseYearDate; }
            set { _BaseYearDate = value; }
        }

        public DateTimeFormatInfo DateTimeInfo
        {
            get { return _DateTimeInfo; }
            set { _DateTimeInfo = value; }
        }

        // Cette méthode extrait la valeur de la date demandée par le Code
        public string Extract_DatePart(DateTime p_Date, string p_WantedCode, ref string p_Lib)
        {
            int iNumValue = 0;
            // Donc par defaut la valeur retournée est la même que la demandée
            DateTime DateFiscale = default(DateTime);
            // The label is cleared first, so any code that matches no branch comes back with an
            // empty label.
            p_Lib = "";

            if (p_WantedCode.Length == 0)
            {
                return "";
            }

            // Année fiscale de la date
            if (p_WantedCode.ToUpper() == "_CODE_DEBUT_")
            {
                DateFiscale = this.Get_FiscalDate(p_Date);
                return DateFiscale.Year.ToString();
            }
            // Ensuite regardons s'il s'agit de calculer l'année en cours -2 ou autre valeur négative (_CODE_DEBUT_2)
            if (string.CompareOrdinal(p_WantedCode.ToUpper(), "_CODE_DEBUT_") >= 0 && string.CompareOrdinal(p_WantedCode.ToUpper(), "_CODE_FIN_") <= 0)
            {
                DateFiscale = this.Get_FiscalDate(p_Date);
                return (DateFiscale.Year - int.Parse(p_WantedCode.ToUpper().Replace("_CODE_DEBUT_", ""))).ToString();
            }
            if (p_WantedCode.ToUpper() == "CODE_YQ")
            {
                DateFiscale = Get_FiscalDate(p_Date);
                // The quarter is (fiscal month - 1) / 3 + 1; the first-day-of-week and first-week
                // arguments play no part in a quarter. With MonthLag 3, a February date falls in
                // November of the fiscal year and gives 4.
                iNumValue = Microsoft.VisualBasic.DateAndTime.DatePart(Microsoft.VisualBasic.DateInterval.Quarter, DateFiscale, Microsoft.VisualBasic.FirstDayOfWeek.Sunday, Microsoft.VisualBasic.FirstWeekOfYear.Jan1);
                // p_Lib = Lib Quarter (1 Char) + Date Value
                p_Lib = _QuarterLongText.Substring(0, 1) + "°" + iNumValue.ToString();
                return "Q" + iNumValue.ToString();
            }
            if (p_WantedCode.ToUpper() == "CODE_Q")
            {
                DateFiscale = Get_FiscalDate(p_Date);
                iNumValue = Microsoft.VisualBasic.DateAndTime.DatePart(Microsoft.VisualBasic.DateInterval.Quarter, DateFiscale, Microsoft.VisualBasic.FirstDayOfWeek.Sunday, Microsoft.VisualBasic.FirstWeekOfYear.Jan1);
                // p_Lib = Lib Quarter + Date Value
                p_Lib = _QuarterShortText + "°" + iNumValue.ToString();
                return "Q" + iNumValue.ToString();
            }
            if (p_WantedCode.ToUpper() == "QUARTER")
            {
                DateFiscale = Get_FiscalDate(p_Date);
                iNumValue = Microsoft.VisualBasic.DateAndTime.DatePart(Microsoft.VisualBasic.DateInterval.Quarter, DateFiscale, Microsoft.VisualBasic.FirstDayOfWeek.Sunday, Microsoft.VisualBasic.FirstWeekOfYear.Jan1);
                // p_Lib = Lib Quarter (Long) + Date Value
                p_Lib = _QuarterLongText + "°" + iNumValue.ToString();
                return "Q" + iNumValue.ToString();
            }


            // The three YYQ variants return the same code, such as "2023-Q4", and differ only in
            // how much of the quarter word goes into the label.
            if (p_WantedCode.ToUpper() == "CODE_YYQ")
            {
                DateFiscale = Get_FiscalDate(p_Date);
                iNumValue = Microsoft.VisualBasic.DateAndTime.DatePart(Microsoft.VisualBasic.DateInterval.Quarter, DateFiscale, Microsoft.VisualBasic.FirstDayOfWeek.Sunday, Microsoft.VisualBasic.FirstWeekOfYear.Jan1);
                // p_Lib = Year + Lib Quarter (1 Char) + Date Value
                p_Lib = DateFiscale.Year.ToString() + "-" + _QuarterLongText.Substring(0, 1) + "°" + iNumValue.ToString();
                return DateFiscale.Year.ToString() + "-Q" + iNumValue.ToString();
            }
            if (p_WantedCode.ToUpper() == "CODE_YYQ_ABR")
            {
                DateFiscale = Get_FiscalDate(p_Date);
                iNumValue = Microsoft.VisualBasic.DateAndTime.DatePart(Microsoft.VisualBasic.DateInterval.Quarter, DateFiscale, Microsoft.VisualBasic.FirstDayOfWeek.Sunday, Microsoft.VisualBasic.FirstWeekOfYear.Jan1);
                // p_Lib = Year + Lib Quarter (Short) + Date Value
                p_Lib = DateFiscale.Year.ToString() + "-" + _QuarterShortText + "°" + iNumValue.ToString();
                return DateFiscale.Year.ToString() + "-Q" + iNumValue.ToString();
            }
            if (p_WantedCode.ToUpper() == "CODE_YYQ_LIB")
            {
                DateFiscale = Get_FiscalDate(p_Date);
                iNumValue = Microsoft.VisualBasic.DateAndTime.DatePart(Microsoft.VisualBasic.DateInterval.Quarter, DateFiscale, Microsoft.VisualBasic.FirstDayOfWeek.Sunday, Microsoft.VisualBasic.FirstWeekOfYear.Jan1);
                // p_Lib = Year + Lib Quarter (Long) + Date Value
                p_Lib = DateFiscale.Year.ToString() + "-" + _QuarterLongText + "°" + iNumValue.ToString();
                return DateFiscale.Year.ToString() + "-Q" + iNumValue.ToString();
            }
            if (p_WantedCode.ToUpper() == "CODE_YYMM")
            {
                DateFiscale = Get_FiscalDate(p_Date);
                iNumValue = DateFiscale.Month;
                // p_Lib = Format du mois
                p_Lib = iNumValue.ToString().PadLeft(2, '0');
                // The code holds the fiscal month only, with no year: fiscal month 7 gives "Y07"
                // and the label "07".
                return "Y" + iNumValue.ToString().PadLeft(2, '0');
            }
            if (p_WantedCode.ToUpper() == "CODE_YYMM_ABR")
            {
                // Mois Calendaire
                iNumValue = p_Date.Month;
                p_Lib = _DateTimeInfo.GetAbbreviatedMonthName(iNumValue);
                // Mois Fiscal
                DateFiscale = Get_FiscalDate(p_Date);
                iNumValue = DateFiscale.Month;
                return "Y" + iNumValue.ToString().PadLeft(2, '0');
            }
            if (p_WantedCode.ToUpper() == "CODE_YYMM_LIB")
            {
                // Mois Calendaire
                iNumValue = p_Date.Month;
                p_Lib = _DateTimeInfo.GetMonthName(iNumValue);
                // Mois Fiscal
                DateFiscale = Get_FiscalDate(p_Date);
                iNumValue = DateFiscale.Month;
                return "Y" + iNumValue.ToString().PadLeft(2, '0');
            }
            // With MonthLag 0, 5 Jul 2024 gives the label "2024-07" and the code "2024-MM07".
            if (p_WantedCode.ToUpper() == "CODE_YYYYMM")
            {
                DateFiscale = Get_FiscalDate(p_Date);
                iNumValue = DateFiscale.Month;
                p_Lib = DateFiscale.Year.ToString() + "-" + iNumValue.ToString().PadLeft(2, '0');
                return DateFiscale.Year.ToString() + "-MM" + iNumValue.ToString().PadLeft(2, '0');
            }
            if (p_WantedCode.ToUpper() == "CODE_YYYYMM_ABR")
            {
                // The month name is the calendar one, but the year put in front of it is the
                // fiscal year.
                iNumValue = p_Date.Month;
                p_Lib = _DateTimeInfo.GetAbbreviatedMonthName(iNumValue);
                DateFiscale = Get_FiscalDate(p_Date);
                p_Lib = DateFiscale.Year.ToString() + "-" + p_Lib;
                iNumValue = DateFiscale.Month;
                return DateFiscale.Year.ToString() + "-MM" + iNumValue.ToString().PadLeft(2, '0');
            }
            if (p_WantedCode.ToUpper() == "CODE_YYYYMM_LIB")
            {
                iNumValue = p_Date.Month;
                p_Lib = _DateTimeInfo.GetMonthName(iNumValue);
                DateFiscale = Get_FiscalDate(p_Date);
                p_Lib = DateFiscale.Year.ToString() + "-" + p_Lib;
                iNumValue = DateFiscale.Month;
                return DateFiscale.Year.ToString() + "-MM" + iNumValue.ToString().PadLeft(2, '0');
            }
            if (p_WantedCode.ToUpper() == "CODE_YYYYWW")
            {
                // Week and day codes skip the fiscal shift; both methods work on the calendar date
                // as given.
                return Extract_Week(p_Date, p_WantedCode, ref p_Lib);
            }
            if (p_WantedCode.ToUpper() == "CODE_YYYYWWD")
            {
                return Extract_Day(p_Date, p_WantedCode, ref p_Lib);
            }
            if (p_WantedCode.ToUpper() == "CODE_DATE")
            {
                // Le lib reçoit une Date
                p_Lib = p_Date.ToString(_DateTimeInfo.ShortDatePattern);
                // Le code retourné reçoit la Date au format "yyMMdd"
                return "DATE" + p_Date.ToString("yyMMdd");
            }
            // An unknown code comes back unchanged, with an empty label.
            return p_WantedCode;
        }

        // Extract Code and Libelle dimention Week (ex: W12)
        public string Extract_Week(DateTime p_Date, string p_code, ref string p_Lib)
        {
            // Weeks start on Monday, and week 1 is the first week holding at least four days of
            // the new year; days before it count in the last week of the previous year.
            int iNumValue = _Calendar.GetWeekOfYear(p_Date, CalendarWeekRule.FirstFourDayWeek, DayOfWeek.Monday);

            // The label is always set, using the first letter of the short week word ("S-05" with
            // the defaults), even when the code below comes back empty.
            p_Lib = _WeekShortText.Substring(0, 1) + "-" + iNumValue.ToString().PadLeft(2, '0');
            // Early January days that belong to the previous year's week 53 get an empty code. 1
            // Jan 2021, a Friday, is one such day.
            if (iNumValue == 53 && p_Date.Month == 1)
            {
                return "";
            }
            return "W" + iNumValue.ToString().PadLeft(2, '0');
        }

        // Extract Code and Libelle dimention Day
        public string Extract_Day(DateTime p_Date, string p_code, ref string p_Lib)
        {

            int iNumValue = 0;
            switch (_DayNumbering)
            {
                case eCubeDayNumbering._numNone:
                    {
                        // Day of year padded to three digits: 1 Feb gives "032" and the code
                        // "DY032".
                        iNumValue = p_Date.DayOfYear;
                        p_Lib = iNumValue.ToString().PadLeft(3, '0');

                        if (_DisplayDayAndMonth)
                        {
                            // The first five characters of the short date string are appended, so
                            // what they hold depends on the culture's date pattern.
                            p_Lib = p_Lib + " " + p_Date.ToShortDateString().Substring(0, 5);
                        }
                        return "DY" + iNumValue.ToString().PadLeft(3, '0');
                    }
                case eCubeDayNumbering._NumWeek:
                    {
                        // DayOfWeek numbers Sunday as 0, so Sunday is sent to 7 below and Monday
                        // through Saturday keep 1 to 6.
                        iNumValue = (int)p_Date.DayOfWeek;
                        p_Lib = _DateTimeInfo.GetDayName((DayOfWeek)iNumValue);
                        if (_DisplayDayAndMonth)
                        {
                            p_Lib = p_Lib + " " + p_Date.ToShortDateString().Substring(0, 5);
                        }
                        if (iNumValue == 0)
                        {
                            return "DW7";
                        }
                        else
                        {
                            return "DW" + iNumValue.ToString();
                        }
                    }
                case eCubeDayNumbering._numMonth:
                    {
                        iNumValue = p_Date.Day;
                        if (_DisplayDayAndMonth)
                        {
                            p_Lib = p_Date.ToShortDateString().Substring(0, 5);
                        }
                        else
                        {
                            p_Lib = iNumValue.ToString().PadLeft(2, '0');
                        }
                        // Month in two digits, then day in three: 5 July gives "DD07005".
                        return "DD" + p_Date.Month.ToString().PadLeft(2, '0') + iNumValue.ToString().PadLeft(3, '0');
                    }
                // Any numbering other than the three above gets a day-of-month code such as
                // "DT005"; only this branch reaches the final return.
                default:
                    {
                        iNumValue = p_Date.Day;
                        if (_DisplayDayAndMonth)
                        {
                            p_Lib = p_Date.ToShortDateString().Substring(0, 5);
                        }
                        else
                        {
                            p_Lib = iNumValue.ToString().PadLeft(2, '0');
                        }
                        break;
                    }
            }
            return "DT" + iNumValue.ToString().PadLeft(3, '0');
        }

        // Renvoi la date fiscale
        public DateTime Get_FiscalDate(DateTime p_Date)
        {
            // A zero offset returns the date as it came in. Otherwise AddMonths moves it back by
            // the offset, clamping the day to the end of a shorter month, so 31 May with offset 3
            // gives 28 or 29 Feb.
            if (_MonthLag == 0)
            {
                return p_Date;
            }
            else
            {
                return p_Date.AddMonths(-_MonthLag);
            }
        }


        // Renvoi le libelle du champ en fonction du code retourné par les fonctions Extract
        public string Code_to_Libelle(string p_code)
        {
            // The prefixes are tried in order, and an earlier match wins. "Q3" gives "T° 3" with
            // the default quarter word.
            if (p_code.StartsWith("Q"))
            {
                // renvoie Quarter + Value
                return _QuarterLongText.Substring(0, 1) + "° " + p_code.Substring(1);
            }
            else if (p_code.StartsWith("DM"))
            {
                // Renvoi le mois correspondnant au numéro
                return Get_AbbreviatedMonthName(int.Parse(p_code.Substring(1)));
            }
            else if (p_code.StartsWith("W"))
            {
                // Renvoi Week ou bien Week + Value
                if (p_code == "W")
                {
                    // A bare "W" gives just the letter and degree sign, while "W12" gives "S° 12"
                    // with the defaults.
                    return _WeekShortText.Substring(0, 1) + "°";
                }
                else
                {
                    return _WeekShortText.Substring(0, 1) + "° " + p_code.Substring(1);
                }
            }
            else if (p_code.StartsWith("DW"))
            {
                // Renvoi le Jour de la semaine ou bien si N = 0 le Dimanche
                if (_DayNumbering == eCubeDayNumbering._numNone)
                {
                    // What comes back for a "DW" code depends on the current DayNumbering, not on
                    // the code alone.
                    return p_code.Substring(3);
                }
                else if (_DayNumbering == eCubeDayNumbering._NumWeek)
                {
                    if (p_code == "DW0")
                    {
                        return _DateTimeInfo.GetDayName(DayOfWeek.Sunday);
                    }
                    else
                    {
                        return _DateTimeInfo.GetDayName((DayOfWeek)int.Parse(p_code.Substring(5)));
                    }
                }
                else
                {
                    return p_code.Substring(4);
                }
            }
            else if (p_code.StartsWith("DD"))
            {
                // Format Date en cours
                return new DateTime(Convert.ToInt32(p_code.Substring(1, 4)), Convert.ToInt32(p_code.Substring(5, 2)), Convert.ToInt32(p_code.Substring(7, 2))).ToString(_DateTimeInfo.ShortDatePattern);
            }
            else if (p_code.Contains("-M"))
            {
                // Renvoi le mois correspondnant au numéro
                return Get_AbbreviatedMonthName(int.Parse(p_code.Substring(6))) + " " + p_code.Substring(0, 4);
            }
            else
            {
                // A code with no known prefix, such as a "DATE" code, is returned unchanged.
                return p_code;
            }
        }

        // renvoi la base de Valeur en fonction d'un FieldName 

        public string FieldName_to_Libelle_Generique(string p_FieldName)
        {
            // Only the first part of the split field name decides the label, and the loop returns
            // on its first pass whenever that part matches.
            string[] DateCodes = FieldName_to_DateCodes(p_FieldName);

            foreach (string s in DateCodes)
            {
                if (DateCodes[0].StartsWith("_CODE_DEBUT_"))
                {
                    return _YearLongText;
                }
                else if (DateCodes[0].StartsWith("Q"))
                {
                    // renvoie le lib trimestre long
                    return _QuarterLongText;
                }
                else if (DateCodes[0].StartsWith("W"))
                {
                    // Renvoi le lib semaine
                    return _WeekLongText;
                }
                else if (DateCodes[0].StartsWith("DW"))
                {
                    // Renvoi le lib mois
                    return _MonthLongText;
                }
                else if (DateCodes[0].StartsWith("DD"))
                {
                    // renvoi le lib jour
                    return _DayLongText;
                }
                else if (DateCodes[0].StartsWith("DATE"))
                {
                    // renvoi le lib Date
                    return _DateLongText;
                }
            }
            // Reached when the first part matches none of the known prefixes, including when it is
            // empty.
            return "";

        }
        //Renvoi le Year,Quarter,Month ou Week sous forme de tableau
        public string[] FieldName_to_DateCodes(string p_FieldName)
        {
            // The field name is upper-cased and every "DIMENSION" is removed before the prefix
            // checks below.
            string FieldName = p_FieldName.ToUpper().Replace("DIMENSION", "");
            p_FieldName = FieldName;

            // verifications
            if (p_FieldName.StartsWith("DIMENSION '[Calculs sur les indicateurs].[Calculs sur les données].[_CODE_DATE_D"))
            {
                // The matched prefix is cut off by a fixed character count, so the counts must
                // change if the prefixes do.
                p_FieldName = p_FieldName.Substring(9);
            }
            else if (p_FieldName.StartsWith("DIMENSION '[Calculs sur les données].[Calculs sur les données].[_CODE_DATE_D"))
            {
                p_FieldName = p_FieldName.Substring(5);
            }
            else
            {
                // When neither prefix matches, the split of the empty string returns a one-element
                // array holding an empty string, not an empty array.
                p_FieldName = "";
            }
            return p_FieldName.Split('-');

        }
        // renvoi le nom abrege du mois par rapport a son Code
        public string Get_AbbreviatedMonthName(int p_Month)
        {
            // This undoes Get_FiscalDate for a month number: with MonthLag 3, fiscal month 12
            // becomes 15, wraps to 3, and the name of calendar month 3 is returned.
            if (_MonthLag != 0)
            {
                // correction
                p_Month = p_Month + _MonthLag;
                // One wrap is enough because the offset stays between -11 and 11, so for months 1
                // to 12 the sum lies between -10 and 23.
                if (p_Month < 1)
                {
                    p_Month = p_Month + 12;
                }
                else if (p_Month > 12)
                {
                    p_Month = p_Month - 12;
                }
            }
            return _DateTimeInfo.GetAbbreviatedMonthName(p_Month);
        }
    }
}
