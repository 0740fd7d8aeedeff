/*
 * Builds the headers for calculated and ranking columns on the cube axes, and prepares row
 * sorting. The two rupture methods make one header for a calculation at a break. They read the
 * last code and text held by the engine controllers for the enclosing levels and add the header
 * under the controllers' indexes. AddRankingHeader places the first ranking calculation on the
 * column axis. SetSortKeyCodes fills each row level's SortDataColumnKey. AppendRowSort_Level1
 * reads that key to fill FZ.DEFAUT_TRI and grows _SortString. SetSortArrows marks on the column
 * headers which levels are sorted and in which direction.
 */
using ReflexCube;
using System;
using System.Linq;
using System.Data;
using System.Printing;
using System.Windows;
using System.Windows.Markup;
using System.Windows.Xps.Packaging;
using System.Windows.Controls;
using System.Windows.Input;
using ReflexClient.Common;
using ReflexClient;

namespace ReflexClient.Controles.Cube {
    public partial class vswCube {

        /// <summary>
        /// Adds a calculated header at the middle level. Level 0 takes the code and text last seen
        /// by controllers[0], level 1 takes the calculation, and level 2 reuses the key at level 2
        /// of source, so the new header duplicates the source column for the calculation.
        /// </summary>
        private void rupture_add_calc_duplicate(ref vswCubeAxis axis, string prefix, VSCubeEngineController[] controllers, vswCubeCalc calc, vswCubeHeader source) {
            vswCubeMeasure measure;
            vswCubeKey firstKey;
            vswCubeKey lastKey;
            string[] values;

            vswCubeHeader header = new vswCubeHeader(axis);
            firstKey = new vswCubeKey();
            firstKey.Code = controllers[0].Last_CodeValue_ToString();
            firstKey.Text = controllers[0].Last_TextValue_ToString();
            lastKey = source.Group[2].Key;
            header.Group[0].Key.Code = firstKey.Code;
            header.Group[1].Key.Code = calc.CalcCode;
            header.Group[2].Key.Code = lastKey.Code;
            header.Set_CalcProperties_DuplicatingColumns(calc, 1);

            // Measure styling comes from whichever outer level holds measures. It is checked at
            // level 0 first, so level 2 is used only when level 0 is not a measure.
            if (axis.Level[0].IsMeasure) {
                measure = FindMeasure(firstKey.Code);
                header.Set_MeasureProperties(measure, 0, calc.StyleMustBeDuplicated);

            } else if (axis.Level[2].IsMeasure) {
                measure = FindMeasure(lastKey.Code);
                header.Set_MeasureProperties(measure, 2, calc.StyleMustBeDuplicated);
            }

            header.Calc.OperandA.OperandCode2 = lastKey.Code;
            header.Calc.OperandB.OperandCode2 = lastKey.Code;
            header.SourceIndex = source.Index;
            // When the column axis has measures at level 2, the header is added as a measure.
            // Several calls in a row that build the same level-1 label share one parent:
            // controllers[1] remembers the last label and the index AddMeasure returned for it.
            if (axis.Dimension == eCubeDimension.Column && _ColLevels[2].IsMeasure) {
                values = new string[0];
                header.Group[0].Key.Text = firstKey.Text;
                header.Group[1].Key.BuildText(prefix, firstKey.Code, calc, calc.CalcName, values);
                header.Group[2].Key.Text = source.Group[2].Key.Text;
                if (controllers[1].Last_Index != -1 && System.Convert.ToString(controllers[1].Last_CodeValue) == header.Group[1].Key.Text) {
                    axis.AddMeasure(header, controllers[0].Index, controllers[1].Last_Index);
                    return;
                }

                // First time this label is seen: -1 lets AddMeasure create the parent, and the
                // returned index and the label are kept for the next calls.
                controllers[1].Last_Index = axis.AddMeasure(header, controllers[0].Index, -1);
                controllers[1].Last_CodeValue = header.Group[1].Key.Text;
                return;
            }

            // On the other paths the level-1 label is built from the generic text of the source's
            // level-2 key, and level 2 is left blank.
            values = new string[1];
            values[0] = lastKey.GenericText;
            axis.AddHeader(header, controllers[0].Index, true);
            header.Group[0].Key.Text = firstKey.Text;
            header.Group[1].Key.BuildText(prefix, firstKey.Code, calc, calc.CalcName, values);
            header.Group[2].Key.Text = "";
            // The tooltip gets the level's long name as a prefix only when the calculation is not
            // tied to this axis's report field.
            if (calc.UpFieldName.ToUpper() == axis.ReportFieldName) {

                header.Group[1].ToolTipText = header.Group[1].Key.GetLabel(0, false);
            } else {

                header.Group[1].ToolTipText = axis.Level[1].LongName + ": " + header[1].Key.GetLabel(0, false);
            }
        }

        /// <summary>
        /// Adds a calculated header at the innermost level. Levels 0 and 1 take the last code and
        /// text of controllers[0] and controllers[1], and AddHeader_Measure receives both
        /// controllers' indexes.
        /// </summary>
        private void rupture_add_calc_level2(ref vswCubeAxis axis, string prefix, VSCubeEngineController[] controllers, vswCubeCalc calc)
        {
            vswCubeKey firstKey;
            vswCubeKey secondKey;
            string[] values;
            vswCubeHeader header = new vswCubeHeader(axis);
            firstKey = new vswCubeKey();
            secondKey = new vswCubeKey();
            values = new string[0];
            firstKey.Code = controllers[0].Last_CodeValue_ToString();
            firstKey.Text = controllers[0].Last_TextValue_ToString();
            secondKey.Code = controllers[1].Last_CodeValue_ToString();
            secondKey.Text = controllers[1].Last_TextValue_ToString();
            header.Group[0].Key.Code = firstKey.Code;
            header.Group[1].Key.Code = secondKey.Code;
            header.Group[2].Key.Code = calc.CalcCode;
            header.Set_CalcProperties_DuplicatingColumns(calc, 2);
            string operat = calc.Operat;
            // Headers for division calculations get their own fixed background color.
            if (operat != null && operat == "/")
            {
                header.Calc.Style.BackColor = (System.Windows.Media.Color)System.Windows.Media.ColorConverter.ConvertFromString("#F8E0E0");
            }
            axis.AddHeader_Measure(header, controllers[0].Index, controllers[1].Index);
            header.Group[0].Key.Text = firstKey.Text;
            header.Group[1].Key.Text = secondKey.Text;
            // An empty values array is passed, so the label is built only from the prefix, the
            // level-1 code and the calculation.
            header.Group[2].Key.BuildText(prefix, secondKey.Code, calc, calc.CalcName, values);
            if (calc.UpFieldName.ToUpper() == axis.ReportFieldName)
            {
                header.Group[2].ToolTipText = header.Group[2].Key.GetLabel(0, false);
                return;
            }

            header.Group[2].ToolTipText = axis.Level[2].LongName + " : " + header.Group[2].Key.GetLabel(0, false);
        }

        /// <summary>
        /// Looks for a ranking calculation attached to the column axis's report field and places
        /// its header at the requested level, with empty codes at the other two levels. The loop
        /// stops at the first match, so the result is 1 when a header was added and 0 when none
        /// matched.
        /// </summary>
        private int AddRankingHeader(int level)
        {

            vswCubeCalc calc = null;
            vswCubeHeader header = null;
            int count = 0;
            for (int index = 0; index < this._CalcList.Count; index++)
            {
                calc = this._CalcList[index];
                if (calc.UpFieldName.ToUpper() == this._AxisColumn.ReportFieldName && calc.IsRanking) {
                    calc.Style.BackColor = (System.Windows.Media.Color)System.Windows.Media.ColorConverter.ConvertFromString("#FFF6F6F6");
                    header = new vswCubeHeader(this._AxisColumn);
                    header.Set_CalcProperties_DuplicatingColumns(calc, level);
                    // Each level uses a different add call. Level 1 passes -1 as the parent index,
                    // and any other level beyond 1 is added as a measure with no parents.
                    if (level == 0)
                    {
                        header.Group[0].Key.Code = calc.CalcCode;
                        header.Group[0].Key.Text = calc.CalcName;
                        header.Group[1].Key.Code = "";
                        header.Group[2].Key.Code = "";
                        this._AxisColumn.AddHeader(header, true);
                    }
                    else if (level == 1)
                    {
                        header.Group[0].Key.Code = "";
                        header.Group[1].Key.Code = calc.CalcCode;
                        header.Group[1].Key.Text = calc.CalcName;
                        header.Group[2].Key.Code = "";
                        this._AxisColumn.AddHeader(header, -1, true);
                    }
                    else
                    {
                        header.Group[0].Key.Code = "";
                        header.Group[1].Key.Code = "";
                        header.Group[2].Key.Code = calc.CalcCode;
                        header.Group[2].Key.Text = calc.CalcName;
                        this._AxisColumn.AddHeader_Measure(header, -1, -1);
                    }
                    header.Group[level].ToolTipText = calc.CalcName;
                    count++;
                    break;
                }
            }
            return count;
        }

        /// <summary>
        /// When level 1 has a sort data column, the rows are sorted by that column's value on each
        /// group's total row. Otherwise the level's own sort string is appended.
        /// </summary>
        private void AppendRowSort_Level1() {
            DataRow row = null;
            decimal sortValue = 0;
            int index;
            if (this._RowLevels[1].SortDataColumnKey.Length > 0) {
                // The walk goes from the last row up. Each total row for the level's performance
                // key updates sortValue, and every row above it takes that value until the next
                // such total. Example: rows A1, A2, TotA (50), B1, TotB (20) give B1 a value of 20
                // and A1 and A2 a value of 50. Rows below the last matching total keep 0.
                for (index = this._CubeRawTable.Rows.Count - 1; index >= 0; index--) {
                    row = this._CubeRawTable.Rows[index];
                    if ((bool)row["FZ.TOTAUX"] && (string)row[2] == this._RowLevels[1].PerformanceKey.Code) {
                        sortValue = System.Convert.ToDecimal(row[this._RowLevels[1].SortDataColumnKey]);
                        continue;
                    }
                    row["FZ.DEFAUT_TRI"] = sortValue;
                }
                if (this._SortString.Length > 0) {
                    this._SortString += ", ";
                }
                this._SortString += "FZ.DEFAUT_TRI";
                // The sort string then grows as, for example, "X, FZ.DEFAUT_TRI DESC, field", so
                // the level's field breaks ties within a group.
                if (this._RowLevels[1].DescendingSort) {
                    this._SortString += " DESC";
                }
                this._SortString = this._SortString + ", " + this._RowLevels[1].FieldName;
            } else {
                this._RowLevels[1].AppendSortString(ref this._SortString);
            }
        }

        private void AppendRowSort_Level2() {
            this._RowLevels[2].AppendSortString(ref this._SortString);
        }

        /// <summary>
        /// For each row level with any sort value set, converts all three values through
        /// Extract_DatePart against the base year date. It then joins the three codes with dots,
        /// for example "a.b.c", to form the sort data column name. It always returns true.
        /// </summary>
        private bool SetSortKeyCodes()
        {
            string datePart = "";
            for (int level = 0; level <= 2; level++)
            {
                // Levels with all three sort values empty keep their existing SortDataColumnKey.
                if (this._RowLevels[level].SortValue[0].Length > 0 || this._RowLevels[level].SortValue[1].Length > 0 || this._RowLevels[level].SortValue[2].Length > 0)
                {
                    for (int index = 0; index <= 2; index++)
                    {
                        this._RowLevels[level].SortKey[index].Code = this._CubeDate.Extract_DatePart(this._CubeDate.BaseYearDate, this._RowLevels[level].SortValue[index], ref datePart);
                    }
                    this._RowLevels[level].SortDataColumnKey = string.Concat(new string[] { this._RowLevels[level].SortKey[0].Code, ".", this._RowLevels[level].SortKey[1].Code, ".", this._RowLevels[level].SortKey[2].Code });
                }
            }
            return true;
        }

        /// <summary>
        /// Clears all sort arrows, then puts one back on the column header matching each sorted row
        /// level's sort key: -1 for descending and 1 for ascending.
        /// </summary>
        private void SetSortArrows() {
            vswCubeHeader header = null;
            this._AxisColumn.Init_SortArrows();
            // Row levels in use are the innermost ones. With NbLevels = 2 the loop covers levels 1
            // and 2.
            for (int level = 3 - this._AxisRow.NbLevels; level <= 2; level++) {
                if (this._RowLevels[level].SortKey.Length != 0 || this._RowLevels[level].SortValue[1].Length > 0 || this._RowLevels[level].SortValue[2].Length > 0) {
                    header = this._AxisColumn.GetHeaderFromCdePg(this._RowLevels[level].GetSortKeyCode());
                    // If no header matches the key, or the header has no last box, no arrow is
                    // shown for that level.
                    if (header != null && header.LastBox != null) {
                        header.LastBox.SortArrows.LevelSort[level] = (sbyte)(this._RowLevels[level].DescendingSort ? -1 : 1);
                    }
                }
            }
        }
    }
}
