/*
 * Holds the definition of one calculated column or row of a cube view: its code and display name,
 * operator and expression, two operands, the level and parent field it sits under, and its display
 * flags and style. An instance starts with the defaults set in the constructor and is filled
 * through the properties. Clone runs Copy on a fresh instance, so the operands and style are
 * cloned rather than shared with the source. A few read-only members derive facts from the stored
 * fields: whether the calc is a report-level total, whether it ranks, and its name split into two
 * parts.
 */
using System;

namespace ReflexClient.Controles.Cube
{
    public class vswCubeCalc : ICloneable
    {
        // Codes and operator of the running totals the cube view model adds: any code at a level
        // (the cube's neutral code), the running sum the grids compute, and the codes of the report
        // running total and of a level's running total (followed by the measure's cube name).
        public const string _UNDEFINED = vswCube.ct_NeutralCode;
        public const string _ADD = ReflexClient.Common.claDataColumnExpression.SumRelative;
        public const string _CONSTANTCALC = "REPORT-CUM";
        public const string _CONSTANTBYFIELDPREFIXE = "LEVEL-CUM-";

        private string p_CalcCode;
        private string p_CalcName;
        private string p_UpFieldName;
        private string p_WantedCode0;
        private string p_WantedCode1;
        private string p_AttributeName0;
        private string p_AttributeName1;
        private string p_MeasureCubeName;
        private string p_Operat;
        private string p_Expression;
        private int p_Level;
        /// <summary>
        /// Both operands are created with the instance, so OperandA and OperandB are non-null on a
        /// new object and Copy and GetDebugInfos can read them without checks.
        /// </summary>
        private vswCubeOperand p_OperandA = new vswCubeOperand();
        private vswCubeOperand p_OperandB = new vswCubeOperand();
        private vswCubeStyle p_Style;
        private bool p_ScoreVisible;
        private bool p_HighlightVisible;
        private string p_HighlightGroup = "";
        private bool p_IsPriorityFormat;
        private bool p_Visible;
        private int p_CellWidth;
        private bool p_IsTotal;
        private bool p_MustBeDuplicated;
        private bool p_StyleMustBeDuplicated;
        private bool p_OperandCumExists;
        private bool p_IsVisibleInGraph;

        public vswCubeCalc()
        {
            p_CalcCode = "";
            p_CalcName = "";
            p_UpFieldName = "";
            p_WantedCode0 = "";
            p_WantedCode1 = "";
            p_AttributeName0 = "";
            p_AttributeName1 = "";
            p_MeasureCubeName = "";
            p_Operat = "";
            p_Expression = "";
            p_Level = 0;
            p_Style = new vswCubeStyle();
            p_ScoreVisible = false;
            p_HighlightVisible = false;
            p_HighlightGroup = "";
            p_IsPriorityFormat = false;
            // Defaults: visible in the grid and in graphs, with a cell width of -1 that stays
            // until a caller sets one.
            p_Visible = true;
            p_CellWidth = -1;
            p_IsTotal = false;
            p_MustBeDuplicated = false;
            p_StyleMustBeDuplicated = false;
            p_OperandCumExists = false;
            p_IsVisibleInGraph = true;
        }

        public bool Visible{ get{ return p_Visible; } set { p_Visible = value; } }

        public string CalcCode{ get { return p_CalcCode; } set { p_CalcCode = value; } }

        public string CalcName {get {return p_CalcName;} set {p_CalcName = value;}}

        /// <summary>
        /// The setter trims, so a name of only spaces is stored as "" and later counts as empty in
        /// IsReportTotal; a null value throws because Trim is called on it.
        /// </summary>
        public string UpFieldName{get{return p_UpFieldName;} set{p_UpFieldName = value.Trim();}}
                
        /// <summary>
        /// Trimmed like UpFieldName, with the same effect for values padded with spaces and for
        /// null.
        /// </summary>
        public string WantedCode0{get{return p_WantedCode0;} set{p_WantedCode0 = value.Trim();}}
        public string WantedCode1{get{return p_WantedCode1;} set{p_WantedCode1 = value.Trim();}}

        /// <summary>
        /// Only code in the same assembly can read or set the attribute names; they are trimmed
        /// like the wanted codes.
        /// </summary>
        internal string AttributeName0{get{return p_AttributeName0;} set{p_AttributeName0 = value.Trim();}}
        internal string AttributeName1{get{return p_AttributeName1;} set{p_AttributeName1 = value.Trim();}}

        public string Operat{get {return p_Operat; } set { p_Operat = value; } }

        public string Expression{get {return p_Expression; } set { p_Expression = value; } }

        public int Level{get{return p_Level;} set{p_Level = value;}}

        public vswCubeOperand OperandA
        {
            get{return p_OperandA;}
            set{p_OperandA = value;}
        }
        public vswCubeOperand OperandB {get{return p_OperandB;} set{p_OperandB = value;}}
        public vswCubeStyle Style{ get { return p_Style; } set { p_Style = value; } }
        public bool ScoreVisible{ get { return p_ScoreVisible; } set { p_ScoreVisible = value; } }
        public bool HighlightVisible{ get { return p_HighlightVisible; } set { p_HighlightVisible = value; } }
        public string HighlightGroup{ get { return p_HighlightGroup; } set { p_HighlightGroup = value; } }
        public string MeasureCubeName{ get { return p_MeasureCubeName; } set { p_MeasureCubeName = value; } }
        public bool IsPriorityFormat{ get { return p_IsPriorityFormat; } set { p_IsPriorityFormat = value; } }
        public int CellWidth { get { return p_CellWidth; } set { p_CellWidth = value; } }
        public bool IsTotal { get { return p_IsTotal; } set { p_IsTotal = value; } }
        /// <summary>
        /// True only when IsTotal is set and UpFieldName is empty, that is a total under no parent
        /// field; IsTotal true with UpFieldName "Region" gives false.
        /// </summary>
        public bool IsReportTotal {get{ if (p_IsTotal) if (p_UpFieldName == "") return true; return false; } }
        /// <summary>
        /// Exact, case-sensitive comparison: an Operat of "rank" or " RANK" gives false.
        /// </summary>
        public bool IsRanking{ get { return (p_Operat == "RANK"); } }
        public bool MustBeDuplicated { get { return p_MustBeDuplicated; } set { p_MustBeDuplicated = value; } }
        public bool StyleMustBeDuplicated{ get { return p_StyleMustBeDuplicated; } set { p_StyleMustBeDuplicated = value; } }
        public bool OperandCumExists{ get { return p_OperandCumExists; } set { p_OperandCumExists = value; } }
        public bool IsVisibleInGraph { get { return p_IsVisibleInGraph; } set { p_IsVisibleInGraph = value; } }

        public string GetDebugInfos()
        {
            // Each line starts with a tab and ends with a carriage return only, with no line feed.
            string result = "\t<Calc>" + p_CalcCode + " " + p_CalcName + "\r";
            result += "\tUpFieldName=" + p_UpFieldName + ", Level=" + p_Level + ", Operat=" + p_Operat + ", Expression=" + p_Expression + "\r";
            // Each operand's wanted codes are listed on one line, joined by semicolons.
            result += "\tOperandA=" + string.Join(";", p_OperandA.WantedCode) + ", OperandB=" + string.Join(";", p_OperandB.WantedCode) + "\r";
            result += "\tMeasureCubeName=" + p_MeasureCubeName + ", Visible=" + p_Visible + ", IsTotal=" + p_IsTotal + "\r";
            return result;
        }

        /// <summary>
        /// Overwrites every field of this instance from the source, read through its properties.
        /// Strings and values are assigned directly, but both operands and the style are replaced
        /// by clones, so later edits to the source's operands or style do not reach this instance.
        /// </summary>
        public virtual void Copy(vswCubeCalc p_Source)
        {
            p_CalcCode = p_Source.CalcCode;
            p_CalcName = p_Source.CalcName;
            p_UpFieldName = p_Source.UpFieldName;
            p_WantedCode0 = p_Source.WantedCode0;
            p_WantedCode1 = p_Source.WantedCode1;
            p_AttributeName0 = p_Source.AttributeName0;
            p_AttributeName1 = p_Source.AttributeName1;
            p_MeasureCubeName = p_Source.MeasureCubeName;
            p_Operat = p_Source.Operat;
            p_Expression = p_Source.Expression;
            p_Level = p_Source.Level;
            p_OperandA = (vswCubeOperand)p_Source.OperandA.Clone();
            p_OperandB = (vswCubeOperand)p_Source.OperandB.Clone();
            p_Style = (vswCubeStyle)p_Source.Style.Clone();
            p_ScoreVisible = p_Source.ScoreVisible;
            p_HighlightVisible = p_Source.HighlightVisible;
            p_HighlightGroup = p_Source.HighlightGroup;
            p_IsPriorityFormat = p_Source.IsPriorityFormat;
            p_Visible = p_Source.Visible;
            p_OperandCumExists = p_Source.OperandCumExists;
            p_IsVisibleInGraph = p_Source.IsVisibleInGraph;
            p_CellWidth = p_Source.CellWidth;
            p_IsTotal = p_Source.IsTotal;
            p_MustBeDuplicated = p_Source.MustBeDuplicated;
            p_StyleMustBeDuplicated = p_Source.StyleMustBeDuplicated;
        }

        /// <summary>
        /// Always creates a base vswCubeCalc, so a derived type must override Clone to keep its own
        /// type; because Copy is virtual, such an override can copy its extra fields as well.
        /// </summary>
        public virtual object Clone()
        {
            vswCubeCalc newVswCubeCalc = new vswCubeCalc();
            newVswCubeCalc.Copy(this);
            return newVswCubeCalc;
        }

        /// <summary>
        /// Splits CalcName at the first " - " only and returns exactly two strings; a name without
        /// the separator gives the whole name and "".
        /// </summary>
        public string[] Get_CalcName_2Segments()
        {
            // Both slots start empty, so an empty CalcName, which Split turns into one empty part,
            // returns two empty strings.
            string[] i = new string[] { "", "" };
            // StringSplitOptions.None keeps empty parts, so a name that starts with " - " gives an
            // empty first segment.
            var p = p_CalcName.Split(new string[] { " - " }, StringSplitOptions.None);
            i[0] = p[0];
            if (p.Length > 1)
            {
                i[1] = p[1];
            }
            // Later parts are joined back with the separator: "Sales - 2020 - Q1" splits into
            // "Sales", "2020" and "Q1", and the second slot grows from "2020" to "2020 - Q1".
            if (p.Length > 2)
            {
                for (int j = 2; j <= p.Length - 1; j++)
                {
                    i[1] = i[1] + " - " + p[j];
                }
            }
            return i;
        }
    }
}
