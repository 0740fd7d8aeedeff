using ReflexClient.Common;

namespace ReflexClient.Controles.Cube
{
    public partial class vswCubeDate
    {
        /// <summary>Back to plain day numbering, no day-and-month display and no fiscal lag (vswCube.Clear).</summary>
        public void Clear()
        {
            _DayNumbering = eCubeDayNumbering.Num;
            _DisplayDayAndMonth = false;
            _MonthLag = 0;
        }

        /// <summary>
        /// The name of the display column of a date level for its first date code: Quarter, Month,
        /// Week, Day or Date; empty for the year codes.
        /// </summary>
        public string Get_DisplayFieldName_DatePart(string p_Code)
        {
            string v_Code = p_Code.ToUpper();
            if (v_Code.StartsWith("CODE_YYYYWWD")) return "Day";
            if (v_Code.StartsWith("CODE_YYYYWW")) return "Week";
            if (v_Code.StartsWith("CODE_DATE")) return "Date";
            if (v_Code == "QUARTER" || v_Code.StartsWith("CODE_YQ") || v_Code.StartsWith("CODE_Q") || v_Code.StartsWith("CODE_YYQ")) return "Quarter";
            if (v_Code.StartsWith("CODE_YYMM") || v_Code.StartsWith("CODE_YYYYMM")) return "Month";
            return "";
        }
    }
}
