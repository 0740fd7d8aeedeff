/*
 * Computes the value bounds used to shade cube cells: for each column header the report table is
 * queried for the most negative, least negative, least positive and most positive values, which go
 * into the header's four Highlight Hashtables. GetHighlightRowsQuery builds a row filter that
 * every bound query ANDs in, and SetHeaderHighlightValues fills a header's tables, keyed by
 * measure name or by "1Row". The Equalize methods then fold those tables across _AxisColumn with
 * the two Merge helpers, write one shared result back and set Highlight_IsEqualized. A bound of 0
 * means no value fell on that side of zero, and the merges treat it as unset.
 */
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
            // Builds a DataTable filter of OR-joined equality conditions, each testing the data
            // column at a calc row's level against that row's key at the same level, passed
            // through QuoteText. When ReportSumFirstIndex is set, the summary row's condition
            // comes first and only the rows above it are scanned; otherwise every axis row is.
            // Only calc rows with a hidden highlight add a condition. Two such rows at one level
            // with keys x and y give "[C] = x' OR [C] = y'", where C is that level's column name
            // and x', y' are the QuoteText forms. With no such rows the result is empty.
            string[] keys_headers = null;
            string query_lines = "";
            string logic_sign = "";
            int hdr_level = 0, lastrow = 0;

            if (_AxisRow.ReportSumFirstIndex > -1)
            {
                lastrow = _AxisRow.ReportSumFirstIndex - 1;
                keys_headers = _AxisRow[_AxisRow.ReportSumFirstIndex].GetDataRowKey();
                hdr_level = _AxisRow[_AxisRow.ReportSumFirstIndex].Calc.Level;
                // The key array is indexed by the calc level, so GetDataRowKey must return at
                // least Level + 1 entries.
                query_lines += "[" + _ReportTable.Columns[hdr_level].ColumnName + "] = " + QuoteText(keys_headers[hdr_level]);
            }
            else
            {
                lastrow = _AxisRow.Count - 1;
            }

            for (int i = 0; i <= lastrow; i++)
            {
                if (_AxisRow[i].IsCalc && !_AxisRow[i].Calc.HighlightVisible)
                {
                    keys_headers = _AxisRow[i].GetDataRowKey();
                    hdr_level = _AxisRow[i].Calc.Level;

                    logic_sign = "[" + _ReportTable.Columns[hdr_level].ColumnName + "] = " + QuoteText(keys_headers[hdr_level]);
                    // Contains checks the whole query text built so far, so a row repeating a
                    // listed level and key adds nothing, and the separator below only goes in
                    // after an earlier condition.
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
            // Computes a header's four bounds and adds them to its Highlight tables. In Dim1
            // measure mode each non-calc measure gets an entry under its CubeName, its bounds
            // taken only from that measure's rows; otherwise one set is stored under "1Row".
            // Hashtable.Add throws on a key already present, so the header's tables must not hold
            // these keys yet. The result is always true.
            float[] values = new float[4];

            if (_MeasureDimension == eCubeDimension.Dim1)
            {
                for (int i = 0; i < _MeasureList.Count; i++)
                {
                    if (!_MeasureList[i].IsCalc)
                    {
                        values = ComputeMeasureHighlightValues(cbh_Header, highlight_group, i);
                        //[0] NegativeMax, [1] NegativeMin, [2] PositiveMin, [3] PositiveMax
                        cbh_Header.Highlight_NegativeMax.Add(_MeasureList[i].CubeName, values[0]);
                        cbh_Header.Highlight_NegativeMin.Add(_MeasureList[i].CubeName, values[1]);
                        cbh_Header.Highlight_PositiveMin.Add(_MeasureList[i].CubeName, values[2]);
                        cbh_Header.Highlight_PositiveMax.Add(_MeasureList[i].CubeName, values[3]);
                    }
                }
            }
            else
            {
                string dim3_operator = "";
                if (cbh_Header.IsCalc)
                {
                    dim3_operator = cbh_Header.Calc.Operat;
                    // Division and percent calcs take their bounds from
                    // ComputeOperandHighlightValues, which ignores the row filter; other calcs and
                    // plain headers are measured over their own column.
                    if (dim3_operator == "/" || dim3_operator == "%")
                    {
                        values = ComputeOperandHighlightValues(cbh_Header);
                    }
                    else
                    {
                        values = ComputeHeaderHighlightValues(cbh_Header, highlight_group);
                    }
                }
                else
                {
                    values = ComputeHeaderHighlightValues(cbh_Header, highlight_group);
                }

                cbh_Header.Highlight_NegativeMax.Add("1Row", values[0]);
                cbh_Header.Highlight_NegativeMin.Add("1Row", values[1]);
                cbh_Header.Highlight_PositiveMin.Add("1Row", values[2]);
                cbh_Header.Highlight_PositiveMax.Add("1Row", values[3]);
            }

            return true;
        }

        /// <summary>
        /// Gives every non-calc column the same bounds for each key. The first such column's tables
        /// are cloned as the running result, each later one is folded in by
        /// MergeRowHighlightTables, and the result is cloned back into all of them, so no two
        /// columns share a Hashtable instance. With no non-calc column both loops do nothing.
        /// </summary>
        private void EqualizeRowsHighlight()
        {
            /// Storing 1st cell value
            Hashtable ht_NegMax = new Hashtable(), ht_NegMin = new Hashtable(), ht_PosMin = new Hashtable(), ht_PosMax = new Hashtable();
            int j;
            bool itsFirst = true;

            for (j = 0; j < _AxisColumn.Count; j++)
            {
                if (_AxisColumn[j].IsCalc == false)
                {
                    // Seeding from the first column rather than the empty tables gives the merge
                    // an entry for each key it compares against.
                    if (itsFirst == true)
                    {
                        ht_NegMax = (Hashtable)_AxisColumn[j].Highlight_NegativeMax.Clone();
                        ht_NegMin = (Hashtable)_AxisColumn[j].Highlight_NegativeMin.Clone();
                        ht_PosMin = (Hashtable)_AxisColumn[j].Highlight_PositiveMin.Clone();
                        ht_PosMax = (Hashtable)_AxisColumn[j].Highlight_PositiveMax.Clone();
                        itsFirst = false;
                    }
                    else
                    {
                        // MergeRowHighlightTables casts the accumulated entry for every key of
                        // column j, so each non-calc column must carry the first one's keys.
                        MergeRowHighlightTables(ref ht_NegMax, ref ht_NegMin, ref ht_PosMin, ref ht_PosMax, j);
                    }
                }
            }

            /// Establishing Max and Min in each row's cell     
            for (j = 0; j < _AxisColumn.Count; j++)
            {
                if (_AxisColumn[j].IsCalc == false)
                {
                    _AxisColumn[j].Highlight_NegativeMax = (Hashtable)ht_NegMax.Clone();
                    _AxisColumn[j].Highlight_NegativeMin = (Hashtable)ht_NegMin.Clone();
                    _AxisColumn[j].Highlight_PositiveMin = (Hashtable)ht_PosMin.Clone();
                    _AxisColumn[j].Highlight_PositiveMax = (Hashtable)ht_PosMax.Clone();
                    _AxisColumn[j].Highlight_IsEqualized = true;
                }
            }
        }

        /// <summary>
        /// Shares one set of "1Row" bounds among the non-calc columns of measure name. The first
        /// matching column's values seed the scalars, MergeRowHighlightValues folds in the rest,
        /// and the results replace each matching column's "1Row" entries. Bounds (-5, -2, 3, 8) and
        /// (-7, -1, 0, 4) merge to (-7, -1, 3, 8), the 0 counting as no positive value.
        /// </summary>
        private void EqualizeMeasureHighlight(string name)
        {
            /// Storing 1st cell value
            string highlight_value = "1Row";
            float neg_max = 0, neg_min = 0, pos_min = 0, pos_max = 0;
            bool itsFirst = true;
            int i;

            for (i = 0; i < _AxisColumn.Count; i++)
            {
                if ((_AxisColumn[i].IsCalc == false) && (_AxisColumn[i].MeasureCubeName == name))
                {
                    if (itsFirst == true)
                    {
                        // The cast needs a float already stored under "1Row", which
                        // SetHeaderHighlightValues adds only outside Dim1 mode; a missing entry
                        // makes it throw.
                        neg_max = (float)_AxisColumn[i].Highlight_NegativeMax[highlight_value];
                        neg_min = (float)_AxisColumn[i].Highlight_NegativeMin[highlight_value];
                        pos_min = (float)_AxisColumn[i].Highlight_PositiveMin[highlight_value];
                        pos_max = (float)_AxisColumn[i].Highlight_PositiveMax[highlight_value];
                        itsFirst = false;
                    }
                    else
                    {
                        MergeRowHighlightValues(ref neg_max, ref neg_min, ref pos_min, ref pos_max, i);
                    }
                }
            }

            /// Establishing Max and Min in each row's cell     
            for (i = 0; i < _AxisColumn.Count; i++)
            {
                if (_AxisColumn[i].IsCalc == false)
                {
                    if (_AxisColumn[i].MeasureCubeName == name)
                    {
                        _AxisColumn[i].Highlight_NegativeMax[highlight_value] = neg_max;
                        _AxisColumn[i].Highlight_NegativeMin[highlight_value] = neg_min;
                        _AxisColumn[i].Highlight_PositiveMin[highlight_value] = pos_min;
                        _AxisColumn[i].Highlight_PositiveMax[highlight_value] = pos_max;
                        _AxisColumn[i].Highlight_IsEqualized = true;
                    }
                }
            }
        }

        /// <summary>
        /// Same merge as EqualizeMeasureHighlight, but over calc columns of measure name whose
        /// HighlightGroup equals highlight_group, so each group gets its own scale within one
        /// measure.
        /// </summary>
        private void EqualizeMeasureGroupHighlight(string name, string highlight_group)
        {
            /// Storing 1st cell value
            string highlight_value = "1Row";
            float neg_max = 0, neg_min = 0, pos_min = 0, pos_max = 0;
            bool itsFirst = true;
            int i;

            for (i = 0; i < _AxisColumn.Count; i++)
            {
                if ((_AxisColumn[i].IsCalc == true) && (_AxisColumn[i].MeasureCubeName == name) && (_AxisColumn[i].Calc.HighlightGroup == highlight_group))
                {
                    if (itsFirst == true)
                    {
                        neg_max = (float)_AxisColumn[i].Highlight_NegativeMax[highlight_value];
                        neg_min = (float)_AxisColumn[i].Highlight_NegativeMin[highlight_value];
                        pos_min = (float)_AxisColumn[i].Highlight_PositiveMin[highlight_value];
                        pos_max = (float)_AxisColumn[i].Highlight_PositiveMax[highlight_value];
                        itsFirst = false;
                    }
                    else
                    {
                        MergeRowHighlightValues(ref neg_max, ref neg_min, ref pos_min, ref pos_max, i);
                    }
                }
            }

            /// Establishing Max and Min in each row's cell     
            for (i = 0; i < _AxisColumn.Count; i++)
            {
                if ((_AxisColumn[i].IsCalc == true) && (_AxisColumn[i].MeasureCubeName == name) && (_AxisColumn[i].Calc.HighlightGroup == highlight_group))
                {
                    _AxisColumn[i].Highlight_NegativeMax[highlight_value] = neg_max;
                    _AxisColumn[i].Highlight_NegativeMin[highlight_value] = neg_min;
                    _AxisColumn[i].Highlight_PositiveMin[highlight_value] = pos_min;
                    _AxisColumn[i].Highlight_PositiveMax[highlight_value] = pos_max;
                    _AxisColumn[i].Highlight_IsEqualized = true;
                }
            }
        }

        /// <summary>Les calculs d'un groupe de mise en évidence partagent les mêmes bornes.</summary>
        private void EqualizeGroupHighlight(string highlight_group)
        {
            Hashtable ht_NegMax = new Hashtable(), ht_NegMin = new Hashtable(), ht_PosMin = new Hashtable(), ht_PosMax = new Hashtable();
            bool itsFirst = true;
            int j;

            // Unlike EqualizeMeasureGroupHighlight, this merges whole tables, every key, over all
            // calc columns of the group whatever their measure; the IsCalc test comes first so
            // Calc is only read on calc columns.
            for (j = 0; j < _AxisColumn.Count; j++)
            {
                if (!_AxisColumn[j].IsCalc || _AxisColumn[j].Calc.HighlightGroup != highlight_group)
                    continue;
                if (itsFirst)
                {
                    ht_NegMax = (Hashtable)_AxisColumn[j].Highlight_NegativeMax.Clone();
                    ht_NegMin = (Hashtable)_AxisColumn[j].Highlight_NegativeMin.Clone();
                    ht_PosMin = (Hashtable)_AxisColumn[j].Highlight_PositiveMin.Clone();
                    ht_PosMax = (Hashtable)_AxisColumn[j].Highlight_PositiveMax.Clone();
                    itsFirst = false;
                }
                else
                {
                    MergeRowHighlightTables(ref ht_NegMax, ref ht_NegMin, ref ht_PosMin, ref ht_PosMax, j);
                }
            }

            for (j = 0; j < _AxisColumn.Count; j++)
            {
                if (!_AxisColumn[j].IsCalc || _AxisColumn[j].Calc.HighlightGroup != highlight_group)
                    continue;
                // Each member gets its own clone and the flag, so ComputeHighlight does not
                // equalize the group again from a later member.
                _AxisColumn[j].Highlight_NegativeMax = (Hashtable)ht_NegMax.Clone();
                _AxisColumn[j].Highlight_NegativeMin = (Hashtable)ht_NegMin.Clone();
                _AxisColumn[j].Highlight_PositiveMin = (Hashtable)ht_PosMin.Clone();
                _AxisColumn[j].Highlight_PositiveMax = (Hashtable)ht_PosMax.Clone();
                _AxisColumn[j].Highlight_IsEqualized = true;
            }
        }

        /// <summary>Bornes d'une colonne : [0] plus grand négatif, [1] plus petit négatif, [2] plus petit positif, [3] plus grand positif.</summary>
        private float[] ComputeHeaderHighlightValues(vswCubeHeader header, string filter)
        {
            return ComputeHighlightValues(header, "", filter);
        }

        /// <summary>Bornes d'une colonne pour une mesure.</summary>
        private float[] ComputeMeasureHighlightValues(vswCubeHeader header, string filter, int measureIndex)
        {
            // The measure condition is prefixed to each sign filter, limiting the bounds to rows
            // whose CubeName column holds this measure.
            return ComputeHighlightValues(header, "[CubeName] = " + QuoteText(_MeasureList[measureIndex].CubeName) + " AND ", filter);
        }

        /// <summary>
        /// Runs four DataTable.Compute aggregates over the header's column: MIN and MAX of negative
        /// cells, then MIN and MAX of positive cells, in the [0]..[3] order the callers store. Zero
        /// cells match neither filter, and Compute gives DBNull when no row passes, which is stored
        /// as 0. Example: cells -5, -2, 0, 3, 8 give (-5, -2, 3, 8).
        /// </summary>
        private float[] ComputeHighlightValues(vswCubeHeader header, string prefix, string filter)
        {
            float[] values = new float[4];
            string column = "[" + header.GetDataColumnKey_ForExpression() + "]";
            string[] expressions = { "MIN(" + column + ")", "MAX(" + column + ")", "MIN(" + column + ")", "MAX(" + column + ")" };
            string[] filters = { prefix + column + " < 0", prefix + column + " < 0", prefix + column + " > 0", prefix + column + " > 0" };

            for (int index = 0; index <= 3; index++)
            {
                if (filter.Length > 0)
                    filters[index] += " AND " + filter;
                object result = _ReportTable.Compute(expressions[index], filters[index]);
                values[index] = Convert.IsDBNull(result) ? 0f : Convert.ToSingle(result);
            }
            return values;
        }

        /// <summary>Bornes d'un calcul de part (%) : 0 à la part de son premier opérande (100 sans opérateur).</summary>
        private float[] ComputeOperandHighlightValues(vswCubeHeader header)
        {
            float[] values = new float[4];
            // SetHeaderHighlightValues calls this only with "/" or "%", which takes this branch;
            // an empty ExtraCode leaves all four bounds at 0.
            if (header.Calc.Operat != "")
            {
                if (header.Calc.OperandA.ExtraCode.Length > 0)
                {
                    object result = _ReportTable.Compute("PercentOf(" + CalreVo.Kernel.DatasetTools.PrepareColumnName(header.Calc.OperandA.ExtraCode) + ")", "");
                    // values[0] to [2] stay 0, the value the merge helpers treat as unset.
                    values[3] = Convert.IsDBNull(result) ? 0f : Convert.ToSingle(result);
                }
            }
            else
            {
                values[3] = 100f;
            }
            return values;
        }

        /// <summary>
        /// Folds column j's tables into the accumulators key by key: NegativeMax keeps the lower
        /// value, PositiveMax the higher, and each Min table the value nearest zero on its side. A
        /// Min of 0 in the accumulator counts as unset and yields to any value of the right sign,
        /// while a 0 from column j is ignored. The Max tables need no such test, as 0 never beats a
        /// real bound. Keys come from column j, so a key missing from the accumulator makes its
        /// cast throw.
        /// </summary>
        private void MergeRowHighlightTables(ref Hashtable ht_NegMax, ref Hashtable ht_NegMin, ref Hashtable ht_PosMin, ref Hashtable ht_PosMax, int j)
        {
            foreach (string highlight in _AxisColumn[j].Highlight_NegativeMax.Keys)
            {
                if ((float)_AxisColumn[j].Highlight_NegativeMax[highlight] < (float)ht_NegMax[highlight])
                {
                    ht_NegMax[highlight] = _AxisColumn[j].Highlight_NegativeMax[highlight];
                }
            }
            foreach (string highlight in _AxisColumn[j].Highlight_NegativeMin.Keys)
            {
                if ((float)_AxisColumn[j].Highlight_NegativeMin[highlight] < 0)
                {
                    if (((float)_AxisColumn[j].Highlight_NegativeMin[highlight] > (float)ht_NegMin[highlight]) || ((float)ht_NegMin[highlight] == 0))
                    {
                        ht_NegMin[highlight] = _AxisColumn[j].Highlight_NegativeMin[highlight];
                    }
                }
            }
            foreach (string highlight in _AxisColumn[j].Highlight_PositiveMin.Keys)
            {
                if ((float)_AxisColumn[j].Highlight_PositiveMin[highlight] > 0)
                {
                    if (((float)_AxisColumn[j].Highlight_PositiveMin[highlight] < (float)ht_PosMin[highlight]) || ((float)ht_PosMin[highlight] == 0))
                    {
                        ht_PosMin[highlight] = _AxisColumn[j].Highlight_PositiveMin[highlight];
                    }
                }
            }
            foreach (string highlight in _AxisColumn[j].Highlight_PositiveMax.Keys)
            {
                if ((float)_AxisColumn[j].Highlight_PositiveMax[highlight] > (float)ht_PosMax[highlight])
                {
                    ht_PosMax[highlight] = _AxisColumn[j].Highlight_PositiveMax[highlight];
                }
            }
        }

        /// <summary>
        /// Scalar form of MergeRowHighlightTables for column j's single "1Row" entry, updating the
        /// caller's running bounds through ref. A running neg_min of -2 and a column value of -1
        /// give -1; a running 0 and -4 give -4.
        /// </summary>
        private void MergeRowHighlightValues(ref float neg_max, ref float neg_min, ref float pos_min, ref float pos_max, int j)
        {
            string highlight = "1Row";
            float value;

            if ((float)_AxisColumn[j].Highlight_NegativeMax[highlight] < neg_max)
            {
                value = (float)_AxisColumn[j].Highlight_NegativeMax[highlight];
                neg_max = value;
            }
            if ((float)_AxisColumn[j].Highlight_NegativeMin[highlight] < 0)
            {
                if (((float)_AxisColumn[j].Highlight_NegativeMin[highlight] > neg_min) || (neg_min == 0))
                {
                    value = (float)_AxisColumn[j].Highlight_NegativeMin[highlight];
                    neg_min = value;
                }
            }
            if ((float)_AxisColumn[j].Highlight_PositiveMin[highlight] > 0)
            {
                if (((float)_AxisColumn[j].Highlight_PositiveMin[highlight] < pos_min) || (pos_min == 0))
                {
                    value = (float)_AxisColumn[j].Highlight_PositiveMin[highlight];
                    pos_min = value;
                }
            }
            if ((float)_AxisColumn[j].Highlight_PositiveMax[highlight] > pos_max)
            {
                value = (float)_AxisColumn[j].Highlight_PositiveMax[highlight];
                pos_max = value;
            }
        }
        #endregion
    }
}
