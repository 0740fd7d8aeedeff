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
using ReflexClient.Fenetres;

namespace ReflexClient.Controles.Cube {
    public partial class vswCube {

        private void ac(ref vswCubeAxis axis, string prefix, vswCubeEngineController[] controllers, vswCubeCalc calc, vswCubeHeader source) {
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
            header.j(calc, 1);

            if (axis.Level[0].IsMeasure) {
                measure = k(firstKey.Code);
                header.m(measure, 0, calc.StyleMustBeDuplicated);

            } else if (axis.Level[2].IsMeasure) {
                measure = k(lastKey.Code);
                header.m(measure, 2, calc.StyleMustBeDuplicated);
            }

            header.Calc.OperandA.g = lastKey.Code;
            header.Calc.OperandB.g = lastKey.Code;
            header.SourceIndex = source.Index;
            if (axis.Dimension == eCubeDimension.Column && afj[2].IsMeasure) {
                values = new string[0];
                header.Group[0].Key.Text = firstKey.Text;
                header.Group[1].Key.BuildText(prefix, firstKey.Code, calc, calc.CalcName, values);
                header.Group[2].Key.Text = source.Group[2].Key.Text;
                if (controllers[1].Last_Index != -1 && System.Convert.ToString(controllers[1].Last_CodeValue) == header.Group[1].Key.Text) {
                    axis.e(header, controllers[0].Index, controllers[1].Last_Index);
                    return;
                }

                controllers[1].Last_Index = axis.e(header, controllers[0].Index, -1);
                controllers[1].Last_CodeValue = header.Group[1].Key.Text;
                return;
            }

            values = new string[1];
            values[0] = lastKey.GenericText;
            axis.b(header, controllers[0].Index, true);
            header.Group[0].Key.Text = firstKey.Text;
            header.Group[1].Key.BuildText(prefix, firstKey.Code, calc, calc.CalcName, values);
            header.Group[2].Key.Text = "";
            if (calc.UpFieldName.ToUpper() == axis.ReportFieldName) {

                header.Group[1].ToolTipText = header.Group[1].Key.GetLabel(0, false);
            } else {

                header.Group[1].ToolTipText = axis.Level[1].LongName + ": " + header[1].Key.GetLabel(0, false);
            }
        }

        private void ad(ref vswCubeAxis axis, string prefix, vswCubeEngineController[] controllers, vswCubeCalc calc)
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
            header.j(calc, 2);
            string operat = calc.Operat;
            if (operat != null && operat == "/")
            {
                header.Calc.Style.BackColor = (System.Windows.Media.Color)System.Windows.Media.ColorConverter.ConvertFromString("#F8E0E0");
            }
            axis.c(header, controllers[0].Index, controllers[1].Index);
            header.Group[0].Key.Text = firstKey.Text;
            header.Group[1].Key.Text = secondKey.Text;
            header.Group[2].Key.BuildText(prefix, secondKey.Code, calc, calc.CalcName, values);
            if (calc.UpFieldName.ToUpper() == axis.ReportFieldName)
            {
                header.Group[2].ToolTipText = header.Group[2].Key.GetLabel(0, false);
                return;
            }

            header.Group[2].ToolTipText = axis.Level[2].LongName + " : " + header.Group[2].Key.GetLabel(0, false);
        }

        private int ae(int level)
        {

            vswCubeCalc calc = null;
            vswCubeHeader header = null;
            int count = 0;
            for (int index = 0; index < this.afl.Count; index++)
            {
                calc = this.afl[index];
                if (calc.UpFieldName.ToUpper() == this.afi.ReportFieldName && calc.IsRanking) {
                    calc.Style.BackColor = (System.Windows.Media.Color)System.Windows.Media.ColorConverter.ConvertFromString("#FFF6F6F6");
                    header = new vswCubeHeader(this.afi);
                    header.j(calc, level);
                    if (level == 0)
                    {
                        header.Group[0].Key.Code = calc.CalcCode;
                        header.Group[0].Key.Text = calc.CalcName;
                        header.Group[1].Key.Code = "";
                        header.Group[2].Key.Code = "";
                        this.afi.a(header, true);
                    }
                    else if (level == 1)
                    {
                        header.Group[0].Key.Code = "";
                        header.Group[1].Key.Code = calc.CalcCode;
                        header.Group[1].Key.Text = calc.CalcName;
                        header.Group[2].Key.Code = "";
                        this.afi.b(header, -1, true);
                    }
                    else
                    {
                        header.Group[0].Key.Code = "";
                        header.Group[1].Key.Code = "";
                        header.Group[2].Key.Code = calc.CalcCode;
                        header.Group[2].Key.Text = calc.CalcName;
                        this.afi.c(header, -1, -1);
                    }
                    header.Group[level].ToolTipText = calc.CalcName;
                    count++;
                    break;
                }
            }
            return count;
        }

        private void ag() {
            DataRow row = null;
            decimal sortValue = 0;
            int index;
            if (this.afk[1].SortDataColumnKey.Length > 0) {
                for (index = this.afe.Rows.Count - 1; index >= 0; index--) {
                    row = this.afe.Rows[index];
                    if ((bool)row["FZ.TOTAUX"] && (string)row[2] == this.afk[1].z.Code) {
                        sortValue = System.Convert.ToDecimal(row[this.afk[1].SortDataColumnKey]);
                        continue;
                    }
                    row["FZ.DEFAUT_TRI"] = sortValue;
                }
                if (this.agy.Length > 0) {
                    this.agy += ", ";
                }
                this.agy += "FZ.DEFAUT_TRI";
                if (this.afk[1].DescendingSort) {
                    this.agy += " DESC";
                }
                this.agy = this.agy + ", " + this.afk[1].FieldName;
            } else {
                this.afk[1].e(ref this.agy);
            }
        }

        private void ah() {
            this.afk[2].e(ref this.agy);
        }

        private bool ai()
        {
            string datePart = "";
            for (int level = 0; level <= 2; level++)
            {
                if (this.afk[level].SortValue[0].Length > 0 || this.afk[level].SortValue[1].Length > 0 || this.afk[level].SortValue[2].Length > 0)
                {
                    for (int index = 0; index <= 2; index++)
                    {
                        this.afk[level].SortKey[index].Code = this.ahe.Extract_DatePart(this.ahe.BaseYearDate, this.afk[level].SortValue[index], ref datePart);
                    }
                    this.afk[level].SortDataColumnKey = string.Concat(new string[] { this.afk[level].SortKey[0].Code, ".", this.afk[level].SortKey[1].Code, ".", this.afk[level].SortKey[2].Code });
                }
            }
            return true;
        }

        private void aj() {
            vswCubeHeader header = null;
            this.afi.Init_SortArrows();
            for (int level = 3 - this.afh.NbLevels; level <= 2; level++) {
                if (this.afk[level].SortKey.Length != 0 || this.afk[level].SortValue[1].Length > 0 || this.afk[level].SortValue[2].Length > 0) {
                    header = this.afi.k(this.afk[level].GetSortKeyCode());
                    if (header != null && header.LastBox != null) {
                        header.LastBox.SortArrows.LevelSort[level] = (sbyte)(this.afk[level].DescendingSort ? -1 : 1);
                    }
                }
            }
        }
    }
}
