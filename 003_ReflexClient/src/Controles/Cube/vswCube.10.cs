using System;
using System.Collections;
using ReflexClient.Common;


namespace ReflexClient.Controles.Cube
{
    public partial class vswCube
    {
        /// <summary>
        /// THIS METHOD BUILDS CALCS' SIMPLEQUERY OR LINES IN RELATION WITH FIRST INDEX IN HEADERS  /// 
        /// </summary>
        #region "METHODS"
        private string GetHighlightRowsQuery()
        {
            string[] keys_headers = null;
            string query_lines = "";
            string logic_sign = "";
            int hdr_level = 0, lastrow = 0;

            if (afh.ReportSumFirstIndex > -1)
            {
                lastrow = afh.ReportSumFirstIndex - 1;
                keys_headers = afh[afh.ReportSumFirstIndex].GetDataRowKey();
                hdr_level = afh[afh.ReportSumFirstIndex].Calc.Level;
                query_lines += "[" + aff.Columns[hdr_level].ColumnName + "] = " + ca(keys_headers[hdr_level]);
            }
            else
            {
                lastrow = afh.Count - 1;
            }

            for (int i = 0; i <= lastrow; i++)
            {
                if (afh[i].IsCalc && !afh[i].Calc.HighlightVisible)
                {
                    keys_headers = afh[i].GetDataRowKey();
                    hdr_level = afh[i].Calc.Level;

                    logic_sign = "[" + aff.Columns[hdr_level].ColumnName + "] = " + ca(keys_headers[hdr_level]);
                    if (!query_lines.Contains(logic_sign))
                    {
                        if (query_lines.Length > 0)
                        {
                            query_lines += " OR ";
                        }
                        query_lines += logic_sign;
                    }
                }
            }
            return query_lines;
        }

        /// <summary>
        /// THIS METHOD MODIFY CELLS' HIGHLIGHT_COLOR IN RELATION WITH 2DCUBE 'HighlightValues' COLLECTION     
        /// </summary>
        private bool SetHeaderHighlightValues(vswCubeHeader cbh_Header, string highlight_group)
        {
            float[] values = new float[4];

            if (ahb == eCubeDimension.Dim1)
            {
                for (int i = 0; i < afm.Count; i++)
                {
                    if (!afm[i].IsCalc)
                    {
                        values = bo(cbh_Header, highlight_group, i);
                        //[0] NegativeMax, [1] NegativeMin, [2] PositiveMin, [3] PositiveMax
                        cbh_Header.Highlight_NegativeMax.Add(afm[i].CubeName, values[0]);
                        cbh_Header.Highlight_NegativeMin.Add(afm[i].CubeName, values[1]);
                        cbh_Header.Highlight_PositiveMin.Add(afm[i].CubeName, values[2]);
                        cbh_Header.Highlight_PositiveMax.Add(afm[i].CubeName, values[3]);
                    }
                }
            }
            else
            {
                string dim3_operator = "";
                if (cbh_Header.IsCalc)
                {
                    dim3_operator = cbh_Header.Calc.Operat;
                    if (dim3_operator == "/" || dim3_operator == "%")
                    {
                        values = bp(cbh_Header);
                    }
                    else
                    {
                        values = bn(cbh_Header, highlight_group);
                    }
                }
                else
                {
                    values = bn(cbh_Header, highlight_group);
                }

                cbh_Header.Highlight_NegativeMax.Add(Cubes.Measures.DIM3.CubeName, values[0]);
                cbh_Header.Highlight_NegativeMin.Add(Cubes.Measures.DIM3.CubeName, values[1]);
                cbh_Header.Highlight_PositiveMin.Add(Cubes.Measures.DIM3.CubeName, values[2]);
                cbh_Header.Highlight_PositiveMax.Add(Cubes.Measures.DIM3.CubeName, values[3]);
            }

            return true;
        }

        private void EqualizeRowsHighlight()
        {
            /// Storing 1st cell value
            Hashtable ht_NegMax = new Hashtable(), ht_NegMin = new Hashtable(), ht_PosMin = new Hashtable(), ht_PosMax = new Hashtable();
            int j;
            bool itsFirst = true;

            for (j = 0; j < afi.Count; j++)
            {
                if (afi[j].IsCalc == false)
                {
                    if (itsFirst == true)
                    {
                        ht_NegMax = (Hashtable)afi[j].Highlight_NegativeMax.Clone();
                        ht_NegMin = (Hashtable)afi[j].Highlight_NegativeMin.Clone();
                        ht_PosMin = (Hashtable)afi[j].Highlight_PositiveMin.Clone();
                        ht_PosMax = (Hashtable)afi[j].Highlight_PositiveMax.Clone();
                        itsFirst = false;
                    }
                    else
                    {
                        MergeRowHighlightTables(ref ht_NegMax, ref ht_NegMin, ref ht_PosMin, ref ht_PosMax, j);
                    }
                }
            }

            /// Establishing Max and Min in each row's cell     
            for (j = 0; j < afi.Count; j++)
            {
                if (afi[j].IsCalc == false)
                {
                    afi[j].Highlight_NegativeMax = (Hashtable)ht_NegMax.Clone();
                    afi[j].Highlight_NegativeMin = (Hashtable)ht_NegMin.Clone();
                    afi[j].Highlight_PositiveMin = (Hashtable)ht_PosMin.Clone();
                    afi[j].Highlight_PositiveMax = (Hashtable)ht_PosMax.Clone();
                    afi[j].Highlight_IsEqualized = true;
                }
            }
        }

        private void EqualizeMeasureHighlight(string name)
        {
            /// Storing 1st cell value
            string highlight_value = "1Row";
            float neg_max = 0, neg_min = 0, pos_min = 0, pos_max = 0;
            bool itsFirst = true;
            int i;

            for (i = 0; i < afi.Count; i++)
            {
                if ((afi[i].IsCalc == false) && (afi[i].MeasureCubeName == name))
                {
                    if (itsFirst == true)
                    {
                        neg_max = (float)afi[i].Highlight_NegativeMax[highlight_value];
                        neg_min = (float)afi[i].Highlight_NegativeMin[highlight_value];
                        pos_min = (float)afi[i].Highlight_PositiveMin[highlight_value];
                        pos_max = (float)afi[i].Highlight_PositiveMax[highlight_value];
                        itsFirst = false;
                    }
                    else
                    {
                        MergeRowHighlightValues(ref neg_max, ref neg_min, ref pos_min, ref pos_max, i);
                    }
                }
            }

            /// Establishing Max and Min in each row's cell     
            for (i = 0; i < afi.Count; i++)
            {
                if (afi[i].IsCalc == false)
                {
                    if (afi[i].MeasureCubeName == name)
                    {
                        afi[i].Highlight_NegativeMax[highlight_value] = neg_max;
                        afi[i].Highlight_NegativeMin[highlight_value] = neg_min;
                        afi[i].Highlight_PositiveMin[highlight_value] = pos_min;
                        afi[i].Highlight_PositiveMax[highlight_value] = pos_max;
                        afi[i].Highlight_IsEqualized = true;
                    }
                }
            }
        }

        private void EqualizeMeasureGroupHighlight(string name, string highlight_group)
        {
            /// Storing 1st cell value
            string highlight_value = "1Row";
            float neg_max = 0, neg_min = 0, pos_min = 0, pos_max = 0;
            bool itsFirst = true;
            int i;

            for (i = 0; i < afi.Count; i++)
            {
                if ((afi[i].IsCalc == true) && (afi[i].MeasureCubeName == name) && (afi[i].Calc.HighlightGroup == highlight_group))
                {
                    if (itsFirst == true)
                    {
                        neg_max = (float)afi[i].Highlight_NegativeMax[highlight_value];
                        neg_min = (float)afi[i].Highlight_NegativeMin[highlight_value];
                        pos_min = (float)afi[i].Highlight_PositiveMin[highlight_value];
                        pos_max = (float)afi[i].Highlight_PositiveMax[highlight_value];
                        itsFirst = false;
                    }
                    else
                    {
                        MergeRowHighlightValues(ref neg_max, ref neg_min, ref pos_min, ref pos_max, i);
                    }
                }
            }

            /// Establishing Max and Min in each row's cell     
            for (i = 0; i < afi.Count; i++)
            {
                if ((afi[i].IsCalc == true) && (afi[i].MeasureCubeName == name) && (afi[i].Calc.HighlightGroup == highlight_group))
                {
                    afi[i].Highlight_NegativeMax[highlight_value] = neg_max;
                    afi[i].Highlight_NegativeMin[highlight_value] = neg_min;
                    afi[i].Highlight_PositiveMin[highlight_value] = pos_min;
                    afi[i].Highlight_PositiveMax[highlight_value] = pos_max;
                    afi[i].Highlight_IsEqualized = true;
                }
            }
        }

        private void MergeRowHighlightTables(ref Hashtable ht_NegMax, ref Hashtable ht_NegMin, ref Hashtable ht_PosMin, ref Hashtable ht_PosMax, int j)
        {
            foreach (string highlight in afi[j].Highlight_NegativeMax.Keys)
            {
                if ((float)afi[j].Highlight_NegativeMax[highlight] < (float)ht_NegMax[highlight])
                {
                    ht_NegMax[highlight] = afi[j].Highlight_NegativeMax[highlight];
                }
            }
            foreach (string highlight in afi[j].Highlight_NegativeMin.Keys)
            {
                if ((float)afi[j].Highlight_NegativeMin[highlight] < 0)
                {
                    if (((float)afi[j].Highlight_NegativeMin[highlight] > (float)ht_NegMin[highlight]) || ((float)ht_NegMin[highlight] == 0))
                    {
                        ht_NegMin[highlight] = afi[j].Highlight_NegativeMin[highlight];
                    }
                }
            }
            foreach (string highlight in afi[j].Highlight_PositiveMin.Keys)
            {
                if ((float)afi[j].Highlight_PositiveMin[highlight] > 0)
                {
                    if (((float)afi[j].Highlight_PositiveMin[highlight] < (float)ht_PosMin[highlight]) || ((float)ht_PosMin[highlight] == 0))
                    {
                        ht_PosMin[highlight] = afi[j].Highlight_PositiveMin[highlight];
                    }
                }
            }
            foreach (string highlight in afi[j].Highlight_PositiveMax.Keys)
            {
                if ((float)afi[j].Highlight_PositiveMax[highlight] > (float)ht_PosMax[highlight])
                {
                    ht_PosMax[highlight] = afi[j].Highlight_PositiveMax[highlight];
                }
            }
        }

        private void MergeRowHighlightValues(ref float neg_max, ref float neg_min, ref float pos_min, ref float pos_max, int j)
        {
            string highlight = "1Row";
            float value;

            if ((float)afi[j].Highlight_NegativeMax[highlight] < neg_max)
            {
                value = (float)afi[j].Highlight_NegativeMax[highlight];
                neg_max = value;
            }
            if ((float)afi[j].Highlight_NegativeMin[highlight] < 0)
            {
                if (((float)afi[j].Highlight_NegativeMin[highlight] > neg_min) || (neg_min == 0))
                {
                    value = (float)afi[j].Highlight_NegativeMin[highlight];
                    neg_min = value;
                }
            }
            if ((float)afi[j].Highlight_PositiveMin[highlight] > 0)
            {
                if (((float)afi[j].Highlight_PositiveMin[highlight] < pos_min) || (pos_min == 0))
                {
                    value = (float)afi[j].Highlight_PositiveMin[highlight];
                    pos_min = value;
                }
            }
            if ((float)afi[j].Highlight_PositiveMax[highlight] > pos_max)
            {
                value = (float)afi[j].Highlight_PositiveMax[highlight];
                pos_max = value;
            }
        }
        #endregion
    }
}
