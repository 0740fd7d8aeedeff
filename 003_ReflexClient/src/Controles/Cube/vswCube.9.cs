using System;
using System.Data;
using ReflexClient.Common;


namespace ReflexClient.Controles.Cube
{

    public partial class vswCube
    {
        // Membre methods
        private void bc()
        {
            string previousValue = "";
            int rankColumn = this.afi.RankingColumnIndex + 12;
            int levelColumn = 0;
            if (this.afi.RankingColumnIndex == -1)
            {
                return;
            }
            int rank = 0;
            if (this.afh.NbLevels > 1)
            {
                levelColumn = 3 - this.afh.NbLevels;
                for (int i = 0; i < this.aff.Rows.Count; i++)
                {
                    if ((bool)this.aff.Rows[i][0])
                    {
                        if (Convert.ToString(this.aff.Rows[i][levelColumn + 1]) == this.afk[levelColumn].z.Code)
                        {
                            this.aff.Rows[i][rankColumn] = rank;
                        }
                        else
                        {
                            this.aff.Rows[i][rankColumn] = "";
                        }
                    }
                    else
                    {
                        if (Convert.ToString(this.aff.Rows[i][levelColumn]) != previousValue)
                        {
                            rank++;
                        }
                        previousValue = Convert.ToString(this.aff.Rows[i][levelColumn]);
                    }
                }
                return;
            }
            for (int j = 0; j < this.aff.Rows.Count; j++)
            {
                if ((bool)this.aff.Rows[j][0])
                {
                    this.aff.Rows[j][rankColumn] = "";
                }
                else
                {
                    rank++;
                    this.aff.Rows[j][rankColumn] = rank;
                }
            }
        }

        private decimal bf(decimal previous, decimal current)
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

        private void bg()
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

            scores = new string[this.aff.Columns.Count - 12];
            for (int i = 0; i < this.afh.Count; i++)
            {
                scoreVisible = false;
                if (this.agb == eCubeDimension._2_DIME)
                {
                    scoreVisible = this.afh[i].ScoreVisible;
                }
                else if (this.agb == eCubeDimension._1_DIME)
                {
                    scoreVisible = true;
                }

                if (this.afh[i].IsCalc)
                {
                    highlightVisible = this.afh[i].Calc.HighlightVisible;
                }
                else
                {
                    highlightVisible = this.agd;
                }

                if (!(scoreVisible | highlightVisible))
                {
                    continue;
                }

                dataRow = this.aff.Rows.Find(this.afh[i].GetDataRowKey());
                if (dataRow == null)
                {
                    continue;
                }

                for (int j = 0; j < this.afi.Count; j++)
                {
                    column = j + 12;
                    cellHighlightVisible = false;
                    imageIndex = -1;
                    intensity = -1;

                    if (scoreVisible)
                    {
                        if (this.agb == eCubeDimension._1_DIME)
                        {
                            imageIndex = this.bi(this.afh[i], dataRow, j);
                        }
                        else
                        {
                            imageIndex = this.bh(this.afi[j], dataRow);
                        }
                    }

                    if (highlightVisible)
                    {
                        if (this.afi[j].IsCalc)
                        {
                            cellHighlightVisible = this.afi[j].Calc.HighlightVisible;
                        }
                        else
                        {
                            cellHighlightVisible = true;
                        }

                        if (cellHighlightVisible)
                        {
                            if (this.ahb == eCubeDimension._1_DIME)
                            {
                                measureName = this.afh[i].MeasureCubeName;
                                negativeMax = (float)this.afi[j].Highlight_NegativeMax[measureName];
                                negativeMin = (float)this.afi[j].Highlight_NegativeMin[measureName];
                                positiveMin = (float)this.afi[j].Highlight_PositiveMin[measureName];
                                positiveMax = (float)this.afi[j].Highlight_PositiveMax[measureName];
                            }
                            else
                            {
                                negativeMax = (float)this.afi[j].Highlight_NegativeMax[""];
                                negativeMin = (float)this.afi[j].Highlight_NegativeMin[""];
                                positiveMin = (float)this.afi[j].Highlight_PositiveMin[""];
                                positiveMax = (float)this.afi[j].Highlight_PositiveMax[""];
                            }

                            if (this.age == eCubeHighlightType.SolvingForce)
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
                            else if (this.age == eCubeHighlightType.Const)
                            {
                                if (Convert.ToSingle(dataRow[column]) < 0f)
                                {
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
                dataRow["iScore"] = string.Join(":", scores);
            }
        }

        private int bh(vswCubeHeader header, DataRow row)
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
                    imageIndex = header.Score.GetImageIndex(this.bf(previous, current));
                }
            }
            else if (header.Score.ScoreType == eCubeScoreType.Base)
            {
                column = header.Index + 12;
                imageIndex = header.Score.GetImageIndex(Convert.ToDecimal(row[column]));
            }
            return imageIndex;
        }

        private int bi(vswCubeHeader header, DataRow row, int columnIndex)
        {
            decimal previous = default(decimal);
            decimal current = default(decimal);
            int imageIndex = -1;
            int column = 0;
            if (!this.afi[columnIndex].ScoreVisible)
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
                previous = Convert.ToDecimal(this.aff.Rows[this.afh[header.Index].ScoreProgressionIndex][column]);
                current = Convert.ToDecimal(row[column]);
                imageIndex = header.Score.GetImageIndex(this.bf(previous, current));
            }
            else if (header.Score.ScoreType == eCubeScoreType.Base)
            {
                column = columnIndex + 12;
                imageIndex = header.Score.GetImageIndex(Convert.ToDecimal(row[column]));
            }
            return imageIndex;
        }

        private bool bj()
        {
            string tt1 = this.bl();
            for (int i = 0; i < this.afi.Count; i++)
            {
                if (this.afi[i].IsCalc)
                {
                    if (this.afi[i].Calc.HighlightVisible)
                    {
                        this.bm(this.afi[i], tt1);
                    }
                }
                else
                {
                    this.bm(this.afi[i], tt1);
                }
            }

            this.afi.x();
            if (this.afi.Count <= 1)
            {
                return true;
            }

            if (this.ahb == eCubeDimension._2_DIME)
            {
                for (int j = 0; j < this.afi.Count; j++)
                {
                    if (!this.afi[j].IsCalc && !this.afi[j].Highlight_IsEqualized)
                    {
                        this.bs(this.afi[j].MeasureCubeName);
                    }
                    if (this.afi[j].IsCalc && this.afi[j].Calc.HighlightVisible && !this.afi[j].Highlight_IsEqualized)
                    {
                        this.bt(this.afi[j].MeasureCubeName, this.afi[j].Calc.HighlightGroup);
                    }
                }
                return true;
            }

            this.bq();
            for (int k = 0; k < this.afi.Count; k++)
            {
                if (this.afi[k].IsCalc && this.afi[k].Calc.HighlightVisible && !this.afi[k].Highlight_IsEqualized)
                {
                    this.br(this.afi[k].Calc.HighlightGroup);
                }
            }
            return true;
        }

        private bool bk()
        {
            string tt1 = this.bl();
            for (int i = 0; i < this.afi.Count; i++)
            {
                if (this.afi[i].IsCalc && this.afi[i].Calc.OperandCumExists && this.afi[i].Calc.HighlightVisible)
                {
                    this.afi[i].v();
                    this.bm(this.afi[i], tt1);
                }
            }
            return true;
        }
    }
}
