/*
 * Fills the report table's derived columns: a rank per row, and per cell a score image index and a
 * highlight intensity drawn from the bounds the highlight code stores on each column header. Axis
 * column j is table column j + 12, and table column 0 holds a boolean flag per row.
 * ComputeHighlight and ComputeCumulatedHighlight prepare the bounds that FillScoreColumn reads,
 * and GetProgressionPercent feeds the tendency scores.
 */
using System;
using System.Data;
using ReflexClient.Common;


namespace ReflexClient.Controles.Cube
{

    public partial class vswCube
    {
        // Membre methods
        private void FillRankingColumn()
        {
            string previousValue = "";
            // The rank goes in the data column at RankingColumnIndex, past the 12 leading columns;
            // -1 means no ranking column, and the method returns before writing.
            int rankColumn = this._AxisColumn.RankingColumnIndex + 12;
            int levelColumn = 0;
            if (this._AxisColumn.RankingColumnIndex == -1)
            {
                return;
            }
            int rank = 0;
            // With several levels, the rank counts changes of the value in levelColumn among
            // unflagged rows. A flagged row gets the current count only when its next column
            // equals that level's PerformanceKey code, and an empty string otherwise. levelColumn
            // is 3 - NbLevels, so 2 levels use column 1 and 3 use column 0. With 2 levels,
            // unflagged rows A, A, B take the rank to 1, 1, 2, and a flagged row after the second
            // A gets 1 if its column 2 matches.
            if (this._AxisRow.NbLevels > 1)
            {
                levelColumn = 3 - this._AxisRow.NbLevels;
                for (int i = 0; i < this._ReportTable.Rows.Count; i++)
                {
                    if ((bool)this._ReportTable.Rows[i][0])
                    {
                        if (Convert.ToString(this._ReportTable.Rows[i][levelColumn + 1]) == this._RowLevels[levelColumn].PerformanceKey.Code)
                        {
                            this._ReportTable.Rows[i][rankColumn] = rank;
                        }
                        else
                        {
                            this._ReportTable.Rows[i][rankColumn] = "";
                        }
                    }
                    else
                    {
                        if (Convert.ToString(this._ReportTable.Rows[i][levelColumn]) != previousValue)
                        {
                            rank++;
                        }
                        previousValue = Convert.ToString(this._ReportTable.Rows[i][levelColumn]);
                    }
                }
                return;
            }
            // Single level: unflagged rows are numbered in table order and flagged rows get an
            // empty string, so flags F, F, T, F give 1, 2, empty, 3.
            for (int j = 0; j < this._ReportTable.Rows.Count; j++)
            {
                if ((bool)this._ReportTable.Rows[j][0])
                {
                    this._ReportTable.Rows[j][rankColumn] = "";
                }
                else
                {
                    rank++;
                    this._ReportTable.Rows[j][rankColumn] = rank;
                }
            }
        }

        /// <summary>
        /// Percent change from previous to current, with the sign flipped when previous is negative
        /// so that a rise is positive: 100 to 150 gives 50, and -100 to -50 gives (0.5 - 1) * 100 =
        /// -50, flipped to 50. A zero on either side gives a fixed value instead of dividing: 0 to
        /// 0 is 0, 0 to a positive is 100, 0 to a negative is -100, a negative to 0 is 100, and a
        /// positive to 0 is -100.
        /// </summary>
        private decimal GetProgressionPercent(decimal previous, decimal current)
        {
            decimal result = default(decimal);
            if (previous == decimal.Zero)
            {
                if (current == decimal.Zero)
                {
                    result = default(decimal);
                }
                else if (current < decimal.Zero)
                {
                    result = new decimal(-100);
                }
                else
                {
                    result = new decimal(100);
                }
            }
            else
            {
                if (current == decimal.Zero)
                {
                    if (previous < decimal.Zero)
                    {
                        result = new decimal(100);
                    }
                    else
                    {
                        result = new decimal(-100);
                    }
                }
                else
                {
                    result = (current / previous - decimal.One) * new decimal(100);
                    if (previous < decimal.Zero)
                    {
                        result *= decimal.MinusOne;
                    }
                }
            }
            return result;
        }

        /// <summary>
        /// Writes each shown row's "iScore" as its cells' imageIndex:intensity pairs joined by ':',
        /// with -1 meaning none. With two columns, image 3 and intensity 57 on the first and
        /// nothing on the second give "3:57:-1:-1". Rows are found with Rows.Find on the axis row
        /// key, so the table needs that primary key, and unmatched rows keep their old value. Rows
        /// showing neither score nor highlight are skipped the same way.
        /// </summary>
        private void FillScoreColumn()
        {
            string[] scores = null;
            bool scoreVisible = false;
            bool highlightVisible = false;
            bool cellHighlightVisible = false;
            float negativeMax = 0f;
            float negativeMin = 0f;
            float positiveMin = 0f;
            float positiveMax = 0f;
            float percent = 0f;
            int column = 0;
            int imageIndex = 0;
            int intensity = 0;
            DataRow dataRow = null;
            string measureName = null;

            scores = new string[this._ReportTable.Columns.Count - 12];
            for (int i = 0; i < this._AxisRow.Count; i++)
            {
                scoreVisible = false;
                // _2_DIME mode follows each row's own ScoreVisible, _1_DIME shows scores on every
                // row, and any other mode shows none.
                if (this._ScoreDimension == eCubeDimension._2_DIME)
                {
                    scoreVisible = this._AxisRow[i].ScoreVisible;
                }
                else if (this._ScoreDimension == eCubeDimension._1_DIME)
                {
                    scoreVisible = true;
                }

                if (this._AxisRow[i].IsCalc)
                {
                    highlightVisible = this._AxisRow[i].Calc.HighlightVisible;
                }
                else
                {
                    highlightVisible = this._Highlight;
                }

                if (!(scoreVisible | highlightVisible))
                {
                    continue;
                }

                dataRow = this._ReportTable.Rows.Find(this._AxisRow[i].GetDataRowKey());
                if (dataRow == null)
                {
                    continue;
                }

                for (int j = 0; j < this._AxisColumn.Count; j++)
                {
                    column = j + 12;
                    cellHighlightVisible = false;
                    imageIndex = -1;
                    intensity = -1;

                    // In _1_DIME mode the image depends on the row's score and the column's
                    // visibility; otherwise it depends on the column's score.
                    if (scoreVisible)
                    {
                        if (this._ScoreDimension == eCubeDimension._1_DIME)
                        {
                            imageIndex = this.GetRowScoreImageIndex(this._AxisRow[i], dataRow, j);
                        }
                        else
                        {
                            imageIndex = this.GetColumnScoreImageIndex(this._AxisColumn[j], dataRow);
                        }
                    }

                    if (highlightVisible)
                    {
                        if (this._AxisColumn[j].IsCalc)
                        {
                            cellHighlightVisible = this._AxisColumn[j].Calc.HighlightVisible;
                        }
                        else
                        {
                            cellHighlightVisible = true;
                        }

                        if (cellHighlightVisible)
                        {
                            // In _1_DIME measure mode bounds are read under the row's measure
                            // name, otherwise under the empty key; the cast needs a float stored
                            // there.
                            if (this._MeasureDimension == eCubeDimension._1_DIME)
                            {
                                measureName = this._AxisRow[i].MeasureCubeName;
                                negativeMax = (float)this._AxisColumn[j].Highlight_NegativeMax[measureName];
                                negativeMin = (float)this._AxisColumn[j].Highlight_NegativeMin[measureName];
                                positiveMin = (float)this._AxisColumn[j].Highlight_PositiveMin[measureName];
                                positiveMax = (float)this._AxisColumn[j].Highlight_PositiveMax[measureName];
                            }
                            else
                            {
                                negativeMax = (float)this._AxisColumn[j].Highlight_NegativeMax[""];
                                negativeMin = (float)this._AxisColumn[j].Highlight_NegativeMin[""];
                                positiveMin = (float)this._AxisColumn[j].Highlight_PositiveMin[""];
                                positiveMax = (float)this._AxisColumn[j].Highlight_PositiveMax[""];
                            }

                            // SolvingForce scales the cell against the positive maximum only,
                            // giving 0 when there is none: 6 against a maximum of 8 gives 75.
                            if (this._HighlightType == eCubeHighlightType.SolvingForce)
                            {
                                if (positiveMax > 0f)
                                {
                                    percent = Convert.ToSingle(dataRow[column]) / positiveMax * 100f;
                                }
                                else
                                {
                                    percent = 0f;
                                }
                            }
                            else if (this._HighlightType == eCubeHighlightType.Const)
                            {
                                // Const scales a negative cell between the negative bounds: with
                                // NegativeMin -2 and NegativeMax -10, -6 gives (-6 + 2) / (-10 +
                                // 2) * 100 = 50. Zero and positive cells use the positive bounds,
                                // so 0 under 3 and 8 gives -60 and then intensity 0.
                                if (Convert.ToSingle(dataRow[column]) < 0f)
                                {
                                    // Equal bounds mean one value on that side, or none when both
                                    // are 0. Only a bound of -1 or below shows, and only on the
                                    // cell equal to it, at 100; the positive side below mirrors
                                    // this with 1.
                                    if (negativeMin == negativeMax)
                                    {
                                        if (negativeMin > -1f)
                                        {
                                            percent = 0f;
                                        }
                                        else if (Convert.ToSingle(dataRow[column]) == negativeMax)
                                        {
                                            percent = 100f;
                                        }
                                        else
                                        {
                                            percent = 0f;
                                        }
                                    }
                                    else
                                    {
                                        percent = (Convert.ToSingle(dataRow[column]) - negativeMin) / (negativeMax - negativeMin) * 100f;
                                    }
                                }
                                else if (positiveMin == positiveMax)
                                {
                                    if (positiveMax < 1f)
                                    {
                                        percent = 0f;
                                    }
                                    else if (Convert.ToSingle(dataRow[column]) == positiveMax)
                                    {
                                        percent = 100f;
                                    }
                                    else
                                    {
                                        percent = 0f;
                                    }
                                }
                                else
                                {
                                    percent = (Convert.ToSingle(dataRow[column]) - positiveMin) / (positiveMax - positiveMin) * 100f;
                                }
                            }
                            else
                            {
                                percent = 0f;
                            }

                            // Intensity is 0 at or below 0, at least 2 for any positive percent,
                            // capped at 100 and floored in between: 57.8 gives 57 and 0.5 gives 2.
                            if (percent <= 0f)
                            {
                                intensity = 0;
                            }
                            else if (percent < 2f)
                            {
                                intensity = 2;
                            }
                            else if (percent > 100f)
                            {
                                intensity = 100;
                            }
                            else
                            {
                                intensity = Convert.ToInt32(Math.Floor((double)percent));
                            }
                        }
                    }

                    scores[j] = imageIndex.ToString() + ":" + intensity.ToString();
                }
                // Both the pair format and the join use ':', so cell j's image and intensity are
                // fields 2j and 2j + 1 of the result.
                dataRow["iScore"] = string.Join(":", scores);
            }
        }

        /// <summary>
        /// Image for a cell when scores follow the column. Base looks up the cell value. Tendancy
        /// looks up the progression from the cell in the column named by ScoreProgressionIndex to
        /// this one in the same row, falling back to BaseImageIndex when no such column is set.
        /// Other score types give -1, and Convert.ToDecimal needs numeric, non-null cells.
        /// </summary>
        private int GetColumnScoreImageIndex(vswCubeHeader header, DataRow row)
        {
            decimal previous = default(decimal);
            decimal current = default(decimal);
            int imageIndex = -1;
            int column = 0;
            if (header.Score.ScoreType == eCubeScoreType.Tendancy)
            {
                if (header.ScoreProgressionIndex <= -1)
                {
                    imageIndex = header.Score.BaseImageIndex;
                }
                else
                {
                    column = header.Index + 12;
                    previous = Convert.ToDecimal(row[12 + this.ColumnAxis[header.Index].ScoreProgressionIndex]);
                    current = Convert.ToDecimal(row[column]);
                    imageIndex = header.Score.GetImageIndex(this.GetProgressionPercent(previous, current));
                }
            }
            else if (header.Score.ScoreType == eCubeScoreType.Base)
            {
                column = header.Index + 12;
                imageIndex = header.Score.GetImageIndex(Convert.ToDecimal(row[column]));
            }
            return imageIndex;
        }

        /// <summary>
        /// Image for a cell when scores follow the row; -1 when the column hides scores. Tendancy
        /// compares the cell with the same column of the table row whose position is the axis row's
        /// ScoreProgressionIndex, so axis and table row positions must line up. With no progression
        /// row it gives -1 rather than a base image.
        /// </summary>
        private int GetRowScoreImageIndex(vswCubeHeader header, DataRow row, int columnIndex)
        {
            decimal previous = default(decimal);
            decimal current = default(decimal);
            int imageIndex = -1;
            int column = 0;
            if (!this._AxisColumn[columnIndex].ScoreVisible)
            {
                return imageIndex;
            }
            if (header.Score.ScoreType == eCubeScoreType.Tendancy)
            {
                if (header.ScoreProgressionIndex <= -1)
                {
                    return imageIndex;
                }
                column = columnIndex + 12;
                previous = Convert.ToDecimal(this._ReportTable.Rows[this._AxisRow[header.Index].ScoreProgressionIndex][column]);
                current = Convert.ToDecimal(row[column]);
                imageIndex = header.Score.GetImageIndex(this.GetProgressionPercent(previous, current));
            }
            else if (header.Score.ScoreType == eCubeScoreType.Base)
            {
                column = columnIndex + 12;
                imageIndex = header.Score.GetImageIndex(Convert.ToDecimal(row[column]));
            }
            return imageIndex;
        }

        /// <summary>
        /// Fills bounds for every non-calc column and every calc column with a visible highlight,
        /// all with one shared row filter, then equalizes; with at most one column nothing is
        /// shared. In _2_DIME measure mode columns are equalized per measure and per measure and
        /// group. Otherwise plain columns share one set and each visible calc group gets its own.
        /// Highlight_IsEqualized keeps a measure or group from being merged again from a later
        /// column, and the method always returns true.
        /// </summary>
        private bool ComputeHighlight()
        {
            string highlightRowsQuery = this.GetHighlightRowsQuery();
            for (int i = 0; i < this._AxisColumn.Count; i++)
            {
                if (this._AxisColumn[i].IsCalc)
                {
                    if (this._AxisColumn[i].Calc.HighlightVisible)
                    {
                        this.SetHeaderHighlightValues(this._AxisColumn[i], highlightRowsQuery);
                    }
                }
                else
                {
                    this.SetHeaderHighlightValues(this._AxisColumn[i], highlightRowsQuery);
                }
            }

            this._AxisColumn.Clear_Highlight();
            if (this._AxisColumn.Count <= 1)
            {
                return true;
            }

            if (this._MeasureDimension == eCubeDimension._2_DIME)
            {
                for (int j = 0; j < this._AxisColumn.Count; j++)
                {
                    if (!this._AxisColumn[j].IsCalc && !this._AxisColumn[j].Highlight_IsEqualized)
                    {
                        this.EqualizeMeasureHighlight(this._AxisColumn[j].MeasureCubeName);
                    }
                    if (this._AxisColumn[j].IsCalc && this._AxisColumn[j].Calc.HighlightVisible && !this._AxisColumn[j].Highlight_IsEqualized)
                    {
                        this.EqualizeMeasureGroupHighlight(this._AxisColumn[j].MeasureCubeName, this._AxisColumn[j].Calc.HighlightGroup);
                    }
                }
                return true;
            }

            this.EqualizeRowsHighlight();
            for (int k = 0; k < this._AxisColumn.Count; k++)
            {
                if (this._AxisColumn[k].IsCalc && this._AxisColumn[k].Calc.HighlightVisible && !this._AxisColumn[k].Highlight_IsEqualized)
                {
                    this.EqualizeGroupHighlight(this._AxisColumn[k].Calc.HighlightGroup);
                }
            }
            return true;
        }

        /// <summary>
        /// Refreshes bounds only for calc columns with a visible highlight and a cumulated operand,
        /// calling f_AppendHighlightToCache on each before adding its bounds; no equalizing
        /// follows, and it always returns true.
        /// </summary>
        private bool ComputeCumulatedHighlight()
        {
            string highlightRowsQuery = this.GetHighlightRowsQuery();
            for (int i = 0; i < this._AxisColumn.Count; i++)
            {
                if (this._AxisColumn[i].IsCalc && this._AxisColumn[i].Calc.OperandCumExists && this._AxisColumn[i].Calc.HighlightVisible)
                {
                    this._AxisColumn[i].f_AppendHighlightToCache();
                    this.SetHeaderHighlightValues(this._AxisColumn[i], highlightRowsQuery);
                }
            }
            return true;
        }
    }
}
