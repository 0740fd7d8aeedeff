/*
 * Builds the column axis and the row axis of the cube from the raw cube table and prepares their
 * keys, scores and layout. BuildAxes builds the column axis and then the row axis, and BuildXAxis
 * builds the row axis alone. For each axis, the number of levels is chosen from which of levels 0
 * and 1 have an empty field name, and the one-, two- or three-level engine is picked to match. The
 * shared fields _DataFilter and _SortString are rebuilt before each axis, because the engines read
 * them. An axis left with no visible header stops the build with an empty report and an error
 * number.
 */
using System;
using System.Data;
using CalreVo.Kernel;
using ReflexClient.Common;
using System.Windows.Input;
using System.Windows;

namespace ReflexClient.Controles.Cube
{
    public partial class vswCube
    {
        #region ============================================================================= METHODES PRIVEES ANCIENNES
        /// <summary>
        /// Adds a string column named "A" plus the given measure's code, so code "X1" gives column
        /// "AX1", and fills every row with that code. It also clears the level's display field.
        /// </summary>
        private void AddMeasureColumn(ref vswCubeAxisLevel level, vswCubeMeasure measure)
        {
            string value;
            DataColumn column = null;
            value = "";
            level.DisplayFieldName = "";
            column = new DataColumn("A" + measure.Key.Code, System.Type.GetType("System.String"));
            _CubeRawTable.Columns.Add(column);
            value = measure.Key.Code;

            foreach (DataRow row in _CubeRawTable.Rows)
                row[column] = value;

            // Each measure's key is cloned and added, so every measure, not only the given one,
            // becomes a required key of the level.
            foreach (vswCubeMeasure item in _MeasureList)
            {
                vswCubeKey key = (vswCubeKey) item.Key.Clone();
                level.RequiredKeys.Add(key);
            }
        }

        /// <summary>
        /// Resolves date parts for calculations held by measures and for standalone calculations,
        /// and both must be done before the codes are used.
        /// </summary>
        private void ExtractCalcDateParts()
        {
            foreach (vswCubeMeasure item in _MeasureList)
                if (item.IsCalc) ExtractDateParts(item.Calc);

            foreach (vswCubeCalc item in _CalcList)
                ExtractDateParts(item);
        }
        /// <summary>
        /// Each of the eight wanted codes is resolved against the base year date. The part argument
        /// is scratch space that every call overwrites and that is then discarded.
        /// </summary>
        private void ExtractDateParts(vswCubeCalc calc)
        {
            string part = "";

            calc.AttributeName0 = _CubeDate.Extract_DatePart(_CubeDate.BaseYearDate, calc.WantedCode0, ref part);
            calc.AttributeName1 = _CubeDate.Extract_DatePart(_CubeDate.BaseYearDate, calc.WantedCode1, ref part);
            calc.OperandA.OperandCode0 = _CubeDate.Extract_DatePart(_CubeDate.BaseYearDate, calc.OperandA.WantedCode0, ref part);
            calc.OperandA.OperandCode1 = _CubeDate.Extract_DatePart(_CubeDate.BaseYearDate, calc.OperandA.WantedCode1, ref part);
            calc.OperandA.OperandCode2 = _CubeDate.Extract_DatePart(_CubeDate.BaseYearDate, calc.OperandA.WantedCode2, ref part);
            calc.OperandB.OperandCode0 = _CubeDate.Extract_DatePart(_CubeDate.BaseYearDate, calc.OperandB.WantedCode0, ref part);
            calc.OperandB.OperandCode1 = _CubeDate.Extract_DatePart(_CubeDate.BaseYearDate, calc.OperandB.WantedCode1, ref part);
            calc.OperandB.OperandCode2 = _CubeDate.Extract_DatePart(_CubeDate.BaseYearDate, calc.OperandB.WantedCode2, ref part);
        }
        /// <summary>
        /// Linear search that returns the first measure whose CubeName matches, or null when none
        /// matches.
        /// </summary>
        private vswCubeMeasure FindMeasure(string cubeName)
        {
            int index;
            vswCubeMeasure measure = null;

            for (index = 0; index < _MeasureList.Count; index++)
            {
                if (_MeasureList[index].CubeName == cubeName)
                {
                    measure = _MeasureList[index];
                    break;
                }
            }

            return measure;
        }

        /// <summary>
        /// Returns an empty filter when measures lie on PositionX. Otherwise it ORs a "&lt;&gt; ''"
        /// test for each non-calculated measure, and the result is still empty when there is none.
        /// </summary>
        private string GetMeasureFilter()
        {
            string filter;
            int index;

            filter = "";
            if (_MeasureDimension == eCubeDimension.PositionX)
                return filter;

            for (index = 0; index < _MeasureList.Count; index++)
                if (!_MeasureList[index].IsCalc) SqlTools.addOr(ref filter, _MeasureList[index].CubeName + " <> ''");

            return filter;
        }
        /// <summary>
        /// Uses the same "A" prefix as AddMeasureColumn to test the column of each header that is a
        /// measure calculation.
        /// </summary>
        private string GetCalcHeaderFilter()
        {
            string filter;

            filter = "";

            if (_MeasureDimension == eCubeDimension.PositionX)
                return filter;

            foreach (vswCubeHeader header in _AxisColumn.Headers)
            {
                if (!header.IsMeasureCalc) continue;
                SqlTools.addOr(ref filter, "A" + header.GetDataColumnKey() + " <> ''");
            }

            return filter;
        }
        private bool BuildAxes()
        {
            string tag;

            tag = "";
            ShowStatus(tag);

            // Makes the string comparisons in the later Select filters case-sensitive.
            _CubeRawTable.CaseSensitive = true;
            // Starts with the rows whose measure field equals None, narrowed by the date-axis
            // filter when one is set, and then ORs in the rows that carry PositionY.
            _DataFilter = ct_MeasureFieldName + " = " + Convert.ToInt32(eCubeDimension.None).ToString();
            if (_DateAxisFilter.Length > 0) SqlTools.addAnd(ref _DataFilter, _DateAxisFilter);
            SqlTools.addOr(ref _DataFilter, ct_MeasureFieldName + " = " + Convert.ToInt32(eCubeDimension.PositionY).ToString());

            _SortString = "";
            _AxisColumn = new vswCubeAxis(this, eCubeDimension.PositionY);
            _AxisColumn.Level = _ColLevels;

            // With column field names "", "" and "Region", levels 0 and 1 are empty, so the axis
            // has one level built from level 2 alone. The ranking header then goes to level 2.
            // With only level 0 empty, the axis has two levels, and otherwise it has three.
            if (_ColLevels[0].FieldName.Length == 0 && _ColLevels[1].FieldName.Length == 0)
            {
                _ColLevels[2].AppendSortString(ref _SortString);
                _AxisColumn.NbLevels = 1;
                _AxisColumn.Complete_CubeTable();

                AddRankingHeader(2);

                if (!build_engineOneLevel(ref _AxisColumn, _ColLevels, false))
                    return false;
            }
            else if (_ColLevels[0].FieldName.Length == 0)
            {
                _ColLevels[1].AppendSortString(ref _SortString);
                _ColLevels[2].AppendSortString(ref _SortString);
                _AxisColumn.NbLevels = 2;
                _AxisColumn.Complete_CubeTable();

                AddRankingHeader(1);

                if (!build_engine(ref _AxisColumn, _ColLevels, false))
                    return false;
            }
            else
            {
                _ColLevels[0].AppendSortString(ref _SortString);
                _ColLevels[1].AppendSortString(ref _SortString);
                _ColLevels[2].AppendSortString(ref _SortString);
                _AxisColumn.NbLevels = 3;
                _AxisColumn.Complete_CubeTable();
                AddRankingHeader(0);

                if (!build_engineWithoutCalcs(ref _AxisColumn, _ColLevels, false))
                    return false;
            }

            // An empty column axis still marks the report OK but empty, clears the drawing flags
            // and sets error 3. The row axis uses 4.
            if (_AxisColumn.VisibleCount == 0)
            {
                _ReportOK = true;
                _ReportEmpty = true;
                _NoDraw = _Option1 = _Option2 = false;

                _ErrorNumber = 3;
                return false;
            }

            // The filter is rebuilt for the row axis on PositionX. It is parenthesised before
            // being ANDed with the measure filter, so that this condition applies to the whole
            // expression.
            _DataFilter = ct_MeasureFieldName + " = " + Convert.ToInt32(eCubeDimension.None).ToString();
            if (_DateAxisFilter.Length > 0) SqlTools.addAnd(ref _DataFilter, _DateAxisFilter);

            SqlTools.addOr(ref _DataFilter, ct_MeasureFieldName + " = " + Convert.ToInt32(eCubeDimension.PositionX).ToString());

            SqlTools.addParentheses(ref _DataFilter);
            SqlTools.addAnd(ref _DataFilter, GetMeasureFilter());

            _SortString = "";
            // Progress is reported at 60, and a false return stops the build before the row axis
            // is made.
            if (!RaiseProcessingStep(60, _AxesStepMessage, false))
                return false;

            _AxisRow = new vswCubeAxis(this, eCubeDimension.PositionX);
            _AxisRow.Level = _RowLevels;

            if (_RowLevels[0].FieldName.Length == 0 && _RowLevels[1].FieldName.Length == 0)
            {
                // The row sort uses plain field names joined by ", ", not AppendSortString.
                _SortString = _RowLevels[2].FieldName;
                _AxisRow.NbLevels = 1;
                _AxisRow.Complete_CubeTable();

                if (!build_engineOneLevel(ref _AxisRow, _RowLevels, false))
                    return false;
            }
            else if (_RowLevels[0].FieldName.Length == 0)
            {
                _SortString = _RowLevels[1].FieldName + ", " + _RowLevels[2].FieldName;
                _AxisRow.NbLevels = 2;
                _AxisRow.Complete_CubeTable();

                if (!build_engine(ref _AxisRow, _RowLevels, false))
                    return false;
            }
            else
            {
                _SortString = _RowLevels[0].FieldName + ", " + _RowLevels[1].FieldName + ", " + _RowLevels[2].FieldName;
                _AxisRow.NbLevels = 3;
                _AxisRow.Complete_CubeTable();

                if (!build_engineWithoutCalcs(ref _AxisRow, _RowLevels, false))
                    return false;
            }

            if (_AxisRow.VisibleCount == 0)
            {
                _ReportOK = true;
                _ReportEmpty = true;
                _NoDraw = _Option1 = _Option2 = false;

                _ErrorNumber = 4;
                return false;
            }

            // Level keys and the calculated column key are set only once both axes exist.
            _AxisRow.Init_LevelKeys();

            _AxisColumn.Init_LevelKeys();

            _AxisColumn.SetCalcColumnKey();

            return true;
        }
        private bool BuildXAxis()
        {
            // Starts from a fixed base filter and rebuilds only the row axis. The engines receive
            // true here, so a TopRows value on level 2 caps the number of headers in
            // build_engineOneLevel.
            _DataFilter = ar.a("", 59737);

            #region axe des X
            _SortString = "";

            _AxisRow = new vswCubeAxis(this, eCubeDimension.PositionX);
            _AxisRow.Level = _RowLevels;
            if (_RowLevels[0].FieldName.Length == 0 && _RowLevels[1].FieldName.Length == 0)
            {
                _AxisRow.NbLevels = 1;
                AppendRowSort_Level2();
                if (!build_engineOneLevel(ref _AxisRow, _RowLevels, true))
                    return false;
            }
            else if (_RowLevels[0].FieldName.Length == 0)
            {
                _AxisRow.NbLevels = 2;
                AppendRowSort_Level1();
                AppendRowSort_Level2();
                if (!build_engine(ref _AxisRow, _RowLevels, true))
                    return false;
            }
            else
            {
                _AxisRow.NbLevels = 3;
                // With three levels, RefreshTopLevelFilter appends the level 0 sort before the
                // sorts of levels 1 and 2, so the top-level groups order the rows.
                RefreshTopLevelFilter();
                AppendRowSort_Level1();
                AppendRowSort_Level2();
                if (!build_engineWithoutCalcs(ref _AxisRow, _RowLevels, true))
                    return false;
            }

            if (_AxisRow.VisibleCount == 0)
            {
                _ReportOK = true;
                _ReportEmpty = true;
                _NoDraw = _Option1 = _Option2 = false;

                _ErrorNumber = 4;
                return false;
            }


            #endregion

            return true;
        }
        /// <summary>
        /// Recomputes scores and layout on the axes that already exist, and it always returns true.
        /// </summary>
        private bool RefreshAxes()
        {
            vswCubeAxis axis;

            axis = _AxisRow;
            axis.ClearSpan();

            // Scores are initialised on the axis opposite the measures, only when scores and
            // measures lie on different positions.
            if (_ScoreDimension == eCubeDimension.PositionY && _MeasureDimension == eCubeDimension.PositionX)
                _AxisColumn.Init_Scores();

            if (_ScoreDimension == eCubeDimension.PositionX && _MeasureDimension == eCubeDimension.PositionY)
                _AxisRow.Init_Scores();

            // The score progression is recalculated on the score axis whatever the measure
            // position. Then the row axis texts, column sizes and layout are rebuilt, in that
            // order.
            if (_ScoreDimension == eCubeDimension.PositionX)
                _AxisRow.ReCalc_ScoreProgression();
            else if (_ScoreDimension == eCubeDimension.PositionY)
                _AxisColumn.ReCalc_ScoreProgression();

            _AxisRow.Build_TextToWrite();
            _AxisRow.RedimColonnes();
            _AxisRow.ComputeLayout();

            return true;
        }
        #endregion
    }
}
