/*
 * Serves read-only queries over the cube: debug text, value series for charts, and text measuring
 * and placement for drawing. The debug methods concatenate the serialized measures, axis levels
 * and headers. The ReportSum methods scan an axis backwards for the report-level total header and
 * hand it to GetValues_RowAxis or GetValues_ColumnAxis. GetValues_ColumnAxis chooses row headers
 * and reads one column's value for each from _ReportTable. The static helpers size and position
 * text with WPF FormattedText.
 */
using ReflexClient.Common;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.Linq;
using System.Windows;
using System.Windows.Media;

namespace ReflexClient.Controles.Cube
{
    public partial class vswCube
    {
        #region PUBLIC :

        public string GetDebugInfos()
        {
            string rInfos = "";

            rInfos += Environment.NewLine + new string('=', 50) + Environment.NewLine + Environment.NewLine + "MESURES :" + Environment.NewLine;

            foreach (vswCubeMeasure wMeasure in this._MeasureList)
            {
                rInfos += wMeasure.GetDebugInfos();
            }

            rInfos += Environment.NewLine + new string('=', 50) + Environment.NewLine + Environment.NewLine + "HEADERS X :" + Environment.NewLine + Environment.NewLine;
            // Used axis levels sit at the deepest slots of the three-slot Level array, so with
            // NbLevels 2 the loop serializes indices 1 and 2, and with 3 it serializes 0 to 2.
            for (int wIndex = (3 - this._AxisColumn.NbLevels); wIndex <= 2; wIndex++)
            {
                rInfos += this._AxisColumn.Level[wIndex].Serialize();
            }

            foreach (vswCubeHeader wHeader in this._AxisColumn.Headers)
            {
                rInfos += wHeader.GetDebugInfos();
            }

            rInfos += Environment.NewLine + new string('=', 50) + Environment.NewLine + Environment.NewLine + "HEADERS Y :" + Environment.NewLine + Environment.NewLine;
            for (int wIndex = (3 - this._AxisRow.NbLevels); wIndex <= 2; wIndex++)
            {
                rInfos += this._AxisRow.Level[wIndex].Serialize();
            }

            // Only the first 100 row headers are written, then "..." marks the cut; measures and
            // column headers are not capped.
            int wCount = 0;
            foreach (vswCubeHeader wHeader in this._AxisRow.Headers)
            {
                wCount++;
                if (wCount > 100)
                {
                    rInfos += "..." + Environment.NewLine;
                    break;
                }

                rInfos += wHeader.GetDebugInfos();
            }

            return rInfos;
        }

        public string GetDebugMeasureInfos()
        {
            string rInfos = "";

            rInfos += "Liste des mesures du cube : " + Environment.NewLine;

            foreach (vswCubeMeasure wMeasure in this._MeasureList)
            {
                // Each measure adds one line holding its code and its condensed text, separated by
                // a tab.
                rInfos += Environment.NewLine + wMeasure.Key.Code + " \t" + wMeasure.Key.CondensedText;
            }

            return rInfos;
        }

        public double[] GetValues_RowAxis_ReportSum(int p_ColumnLevelIndex, List<string> p_MeasureList)
        {
            double[] rValues = null;

            bool wFind = false;

            // Scanning from the last header backwards picks the last calculated total whose
            // upper-cased UpFieldName equals the row axis report field. If none is found, a
            // message is shown and an empty array is returned.
            for (int wIndex = this._AxisRow.Count - 1; wIndex >= 0; wIndex--)
            {
                vswCubeHeader wHeader = this._AxisRow[wIndex];

                if (wHeader.IsCalc
                    && wHeader.Calc.IsTotal
                    && wHeader.Calc.UpFieldName.ToUpper() == this._AxisRow.ReportFieldName)
                {
                    rValues = this.GetValues_RowAxis(p_ColumnLevelIndex, p_MeasureList, wHeader);
                    wFind = true;
                    break;
                }
            }

            if (!wFind)
            {
                MessageBox.Show("Rapport Total non trouvé");
                rValues = new double[0];
            }

            return rValues;
        }

        public double[] GetValues_ColumnAxis_ReportSum(int p_RowLevelIndex, List<string> p_MeasureList, bool p_IgnorerAutres)
        {
            double[] rValues = null;

            bool wFind = false;

            //  Calcul de la ligne de total :
            for (int wIndex = this._AxisColumn.Count - 1; wIndex >= 0; wIndex--)
            {
                vswCubeHeader wHeader = this._AxisColumn[wIndex];

                // This is the same backward search as for the row axis, run on the column axis;
                // p_IgnorerAutres is passed through unchanged.
                if (wHeader.IsCalc
                    && wHeader.Calc.IsTotal
                    && wHeader.Calc.UpFieldName.ToUpper() == this._AxisColumn.ReportFieldName)
                {
                    rValues = this.GetValues_ColumnAxis(p_RowLevelIndex, p_MeasureList, wHeader, p_IgnorerAutres);
                    wFind = true;
                    break;
                }
            }

            if (!wFind)
            {
                MessageBox.Show("Rapport Total non trouvé");
                rValues = new double[0];
            }

            return rValues;
        }

        /// <summary>
        /// Returns, in row-axis order, the value of p_Header's column for each visible row header
        /// that matches an entry from GetNumerateurs; calculated headers count only when
        /// IsVisibleInGraph is set. A header is read once for each dictionary entry it matches.
        /// Either level-index check failing shows a message and yields an empty array.
        /// </summary>
        public double[] GetValues_ColumnAxis(int p_RowLevelIndex, List<string> p_MeasureList, vswCubeHeader p_Header, bool p_IgnorerAutres)
        {
            ArrayList wValues = new ArrayList();

            if (p_RowLevelIndex > this._RowLevels.GetUpperBound(0))
            {
                MessageBox.Show("Error niveau mesure : " + p_RowLevelIndex.ToString());
                // Type.GetType("System.Double") resolves to double, so ArrayList.ToArray returns a
                // double[] that can be cast directly.
                return (double[])wValues.ToArray(System.Type.GetType("System.Double"));
            }

            int wIgnoredHeaderIndex;
            // When "others" are not ignored, the axis header at OtherRowIndex is taken whatever
            // its group code or calc status; -1 matches no header.
            if (p_IgnorerAutres)
            {
                wIgnoredHeaderIndex = -1;
            }
            else
            {
                wIgnoredHeaderIndex = this._AxisRow.OtherRowIndex;
            }

            if (p_RowLevelIndex < this._AxisRow.FirstLevelndex)
            {
                MessageBox.Show("Error niveau mesure : " + p_RowLevelIndex.ToString());
                return (double[])wValues.ToArray(System.Type.GetType("System.Double"));
            }

            Dictionary<string, string> wMeasureDico = this._AxisRow.GetNumerateurs(p_RowLevelIndex, p_MeasureList);

            bool wAddTotalCalc = false;
            // At level 2 of a multi-level row axis whose deepest level holds measures, only
            // level-calc headers marked IsReportTotal for the entry's measure are taken.
            if (p_RowLevelIndex == 2 && this._AxisRow.NbLevels > 1 && this._AxisRow.Level[2].IsMeasure)
            {
                wAddTotalCalc = true;
            }

            for (int wIndex = 0; wIndex < this._AxisRow.Count; wIndex++)
            {
                if (false == this._AxisRow[wIndex].Visible)
                {
                    continue;
                }
                if (this._AxisRow[wIndex].IsCalc)
                {
                    if (false == this._AxisRow[wIndex].Calc.IsVisibleInGraph)
                    {
                        continue;
                    }
                }

                foreach (KeyValuePair<string, string> wMeasure in wMeasureDico)
                {
                    bool wMeasureMatch = false;

                    if (wAddTotalCalc)
                    {
                        if (this._AxisRow[wIndex].IsLevelCalc
                            && this._AxisRow[wIndex].Calc.IsReportTotal
                            && this._AxisRow[wIndex].MeasureCubeName == wMeasure.Key)
                        {
                            wMeasureMatch = true;
                        }
                    }
                    else if (wMeasure.Value.Length == 0)
                    {
                        // An empty dictionary value means no group filter: plain (non level-calc)
                        // headers match, as does the OtherRowIndex header. When measures are on
                        // rows, the header's measure must also equal the dictionary key.
                        if (!this._AxisRow[wIndex].IsLevelCalc || wIndex == wIgnoredHeaderIndex)
                        {
                            if (this.MeasureDimension != eCubeDimension.eRows
                                || this._AxisRow[wIndex].MeasureCubeName == wMeasure.Key)
                            {
                                wMeasureMatch = true;
                            }
                        }
                    }
                    else if (this._AxisRow[wIndex].Group[(p_RowLevelIndex + 1)].Key.Code == wMeasure.Value
                        || wIndex == wIgnoredHeaderIndex)
                    {
                        // A non-empty value must equal the header's group one level below
                        // p_RowLevelIndex. Example: at level 0 with value "X", Group[1] must be
                        // "X".
                        if (this.MeasureDimension != eCubeDimension.eRows
                            || this._AxisRow[wIndex].MeasureCubeName == wMeasure.Key)
                        {
                            wMeasureMatch = true;
                        }
                    }

                    if (wMeasureMatch)
                    {
                        DataRowCollection wRows = this._ReportTable.Rows;
                        object[] wKeyTrouve = this._AxisRow.Headers[wIndex].GetDataRowKey();

                        DataRow wRow;
                        wRow = wRows.Find(wKeyTrouve);

                        // A missing row shows a message and stops the entry loop for this header
                        // only; later headers are still read.
                        if (null == wRow)
                        {
                            MessageBox.Show("Header " + this._AxisRow.Headers[wIndex].GetDataColumnKey() + " non trouvé. Vous ne verrez pas la ligne");
                            break;
                        }
                        else
                        {
                            wValues.Add(Convert.ToDouble(wRow[p_Header.GetDataColumnKey()]));
                        }
                    }
                }


            }

            return (double[])wValues.ToArray(System.Type.GetType("System.Double"));
        }

        /// <summary>
        /// The first measure whose CubeName matches wins; an unknown name gives an empty string.
        /// </summary>
        public string GetCondensedMeasureName(string p_MeasureCubeName)
        {
            string rCondensed = "";
            foreach(vswCubeMeasure wMeasure in this._MeasureList)
            {
                if (wMeasure.CubeName == p_MeasureCubeName)
                {
                    rCondensed = wMeasure.CondensedMeasureName;
                    break;
                }
            }

            return rCondensed;
        }

        public int GetVisibleMeasureCount()
        {
            int rCount = 0;

            foreach(vswCubeMeasure wMeasure in this._MeasureList)
            {
                if (wMeasure.Visible)
                {
                    rCount++;
                }
            }

            return rCount;
        }

        #region STATIC :

        public static string CondenseText(string p_Texte)
        {
            // Environment.NewLine sequences are replaced by spaces so the text fits on one line.
            return p_Texte.Replace(" ", " ").Replace(Environment.NewLine, " ").Replace(Environment.NewLine, " ");
        }

        public static string GetDisplayTextFromRow(DataRow p_row, vswCubeAxisLevel p_Level)
        {
            string rText = string.Empty;

            // Returns the display field's value with trailing spaces removed. It returns an empty
            // string when that field is DBNull or the field name is empty.
            for (int wIndex = 0; wIndex < p_Level.DisplayFieldName.Length; wIndex++)
            {
                if (!Convert.IsDBNull(p_row[p_Level.DisplayFieldName]))
                {
                    rText = Convert.ToString(p_row[p_Level.DisplayFieldName]).TrimEnd();
                    break;
                }
            }

            return rText;
        }
        public static int GetTextHeight(int p_nb_lines, Typeface p_Typeface, double p_FontSize)
        {
            // Builds p_nb_lines lines of "test" and measures them, so the height includes the
            // font's line spacing; 0 or a negative count still measures one line. Example: 3 lines
            // measures "test", "test", "test" joined by newlines, and the height is truncated to
            // an int.
            int wCounter = 2;
            string wText = "test";

            while (wCounter <= p_nb_lines)
            {
                wText += System.Environment.NewLine + "test";

                wCounter++;
            }

            FormattedText wFormattedText = new FormattedText(
                wText,
                CultureInfo.CurrentCulture,
                FlowDirection.LeftToRight,
                p_Typeface,
                p_FontSize,
                Brushes.Black);

            return (int)wFormattedText.Height;
        }

        public static int GetTextWidth(string p_text, Typeface p_Typeface, double p_FontSize)
        {
            FormattedText wFormattedText = new FormattedText(
                p_text,
                CultureInfo.CurrentCulture,
                FlowDirection.LeftToRight,
                p_Typeface,
                p_FontSize,
                Brushes.Black);

             // The width is truncated toward zero, so 42.7 becomes 42.
             return (int)wFormattedText.Width;
         }

        public static FormattedText GetFormattedText(string p_text, Typeface p_Typeface, double p_FontSize, Brush p_Brush)
        {
            FormattedText rText = new FormattedText(
                                p_text,
                                CultureInfo.CurrentCulture,
                                FlowDirection.LeftToRight,
                                p_Typeface,
                                p_FontSize,
                                p_Brush);

            // CharacterEllipsis only takes effect once the caller sets MaxTextWidth on the
            // returned text.
            rText.Trimming = TextTrimming.CharacterEllipsis;

            return rText;
        }

        public static Point GetTextPosition(System.Windows.Rect p_Rect, double p_Text_Width, double p_Text_Height, AlignmentX p_AlignmentX, AlignmentY p_AlignmentY)
        {
            // Positions are offsets from the rectangle's top-left corner, not from its X and Y.
            // Left and Top (the defaults) use a 2-unit margin, Right and Bottom subtract it, and
            // Center uses none. Text larger than the rectangle is clamped to 0; for example, text
            // 60 wide centered in a width of 50 gives -5, which becomes 0.
            double wMargin = 2;
            double wXPosition;
            switch (p_AlignmentX)
            {
                case AlignmentX.Center:
                    wXPosition = (p_Rect.Width - p_Text_Width) / 2;
                    break;
                case AlignmentX.Right:
                    wXPosition = p_Rect.Width - p_Text_Width - wMargin;
                    break;
                default:
                    wXPosition = wMargin;
                    break;
            }
            wXPosition = Math.Max(0, wXPosition);

            double wYPosition;
            switch (p_AlignmentY)
            {
                case AlignmentY.Center:
                    wYPosition = (p_Rect.Height - p_Text_Height) / 2;
                    break;
                case AlignmentY.Bottom:
                    wYPosition = p_Rect.Height - p_Text_Height - wMargin;
                    break;
                default:
                    wYPosition = wMargin;
                    break;
            }
            wYPosition = Math.Max(0, wYPosition);

            return new Point(wXPosition, wYPosition);
        }

        #endregion

        #endregion
    }
}
