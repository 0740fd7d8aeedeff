/*
 * Builds the headers of one cube axis. It walks the rows of _CubeRawTable in filter and sort order
 * and detects breaks, meaning changes of value in the axis levels. Three VSCubeEngineController
 * objects, one per level, hold the last code and text seen, the index of the last header added, a
 * header count, an optional TopRows cap, and flags telling whether a closed group's calculation
 * rows were already added. When a group ends, get_rupture_rows_count and
 * get_rupture_main_rows_count add the calculation headers that close it for levels 1 and 0, and
 * rupture_add_last adds report-total calculations after the last row of build_engineWithoutCalcs.
 * _limit_control counts added cells against _MaxCellsCount. build_engine compares only levels 1
 * and 2; build_engineWithoutCalcs compares all three.
 */
using ReflexCube;
namespace ReflexClient.Controles.Cube
{

    public partial class vswCube
    {
        /// <summary>
        /// Groups rows by levels 1 and 2 only. Engines[0].Index is never assigned here, so every
        /// level-1 header is attached under its initial value. Returns false when _limit_control
        /// aborts.
        /// </summary>
        private bool build_engine(ref vswCubeAxis oAxis, vswCubeAxisLevel[] oLevels, bool bDeleteTopRows)
        {
            bool bFirst = true;
            bool bHeaderLimitControl = true;
            vswCubeHeader oParentHeader = null;
            int RuptureRows = 0;
            int AddRowCount = 0;
            int AddToAxis = 0;
            int MaxRows = 0;
            var Engines = new VSCubeEngineController[3];
            for (int iEngine = 0; iEngine <= 2; iEngine++)
                Engines[iEngine] = new VSCubeEngineController();
            // This reads _RowLevels[1], not oLevels. With a cap on row level 1, _limit_control
            // skips the one-time confirmation and only reports progress.
            if ((this._RowLevels[1].TopRows) > 0)
                bHeaderLimitControl = false;
            // On a Dimension2 axis, each header counts as many cells as there are column headers;
            // otherwise it counts as 1. For example, with 12 column headers, three added headers
            // give 36.
            AddToAxis = (oAxis.Dimension == ReflexClient.Common.eCubeDimension.Dimension2) ? this._AxisColumn.Count : 1;
            // MaxRows is only the step value that _limit_control passes to RaiseProcessingStep: 65
            // for Dimension2 and 55 otherwise.
            MaxRows = (oAxis.Dimension == ReflexClient.Common.eCubeDimension.Dimension2) ? 65 : 55;
            // TopRows caps become HeaderMax only when bDeleteTopRows is set; otherwise no level is
            // capped.
            if (bDeleteTopRows)
            {
                for (int iEngine = 0; iEngine <= 2; iEngine++)
                {
                    if ((oLevels[iEngine].TopRows) > 0)
                        Engines[iEngine].HeaderMax = oLevels[iEngine].TopRows;
                }
            }

            // Only the previous row is compared, so equal level values must be adjacent in this
            // sort order to form a single group.
            foreach (System.Data.DataRow r in this._CubeRawTable.Select(this._DataFilter, this._SortString))
            {
                oParentHeader = null;
                // Rows that repeat both the level 1 and level 2 values of the previous row do
                // nothing.
                if (bFirst || !SameValue(Engines[1].Last_CodeValue, r[oLevels[1].FieldName]) || !SameValue(Engines[2].Last_CodeValue, r[oLevels[2].FieldName]))
                {
                    // Same level 1 but a new level 2 value adds a level-2 header under
                    // Engines[1].Index. If level 2 cannot add a header, the last values are still
                    // updated below.
                    if (!bFirst && SameValue(Engines[1].Last_CodeValue, r[oLevels[1].FieldName]))
                    {
                        if (Engines[2].CanAddHeader())
                        {
                            if (!_limit_control(ref oAxis, ref AddRowCount, ref bHeaderLimitControl, MaxRows))
                                return false;
                            oParentHeader = init_header(ref oAxis, oLevels, r);
                            oAxis.AddHeader_Measure(oParentHeader, Engines[0].Index, Engines[1].Index);
                            Engines[1].calculs_rupture_faits = false;
                            if (oParentHeader.Visible)
                                Engines[2].HeaderCount += 1;
                            AddRowCount += AddToAxis;
                        }
                    }
                    else
                    {   // Level 1 is changed, so level 2 is also changed 
                        // Level 1 changed, so the previous level-1 group is closed first and its
                        // calculation headers are counted into AddRowCount.
                        if (!bFirst)
                        {
                            RuptureRows = get_rupture_rows_count(ref oAxis, oLevels[1].FieldName, Engines, bDeleteTopRows);
                            Engines[1].calculs_rupture_faits = true;
                            AddRowCount += AddToAxis * RuptureRows;
                        }

                        // Once level 1 reaches its cap, the remaining rows are ignored. The
                        // closing steps after the loop still run.
                        if (!Engines[1].CanAddHeader())
                            break;
                        if (!_limit_control(ref oAxis, ref AddRowCount, ref bHeaderLimitControl, MaxRows))
                            return false;
                        oParentHeader = init_header(ref oAxis, oLevels, r);
                        Engines[1].Index = oAxis.AddHeader(oParentHeader, Engines[0].Index, false);
                        Engines[1].calculs_rupture_faits = false;
                        if (oParentHeader.Visible)
                        {
                            Engines[1].HeaderCount += 1;
                            // The level-2 count restarts at 1 under a visible parent and at 0
                            // under a hidden one. A count of 0 makes get_rupture_rows_count add
                            // nothing for this group.
                            Engines[2].HeaderCount = 1;
                        }
                        else
                            Engines[2].HeaderCount = 0;
                        AddRowCount += AddToAxis;
                    }

                    Engines[1].Last_CodeValue = r[oLevels[1].FieldName];
                    Engines[2].Last_CodeValue = r[oLevels[2].FieldName];
                    // rupture_add_calc reads these texts. They come from the new header when one
                    // was made, otherwise straight from the row.
                    if (oParentHeader != null)
                    {
                        Engines[1].Last_TextValue = oParentHeader.Group[1].Key.Text;
                    }
                    else
                    {
                        Engines[1].Last_TextValue = GetDisplayTextFromRow(r, oLevels[1]);
                    }

                    bFirst = false;
                }
            }

            // After the last row, the last level-1 group is closed unless that was already done,
            // and then level 0 is closed using the axis's ReportFieldName. These counts are not
            // added to AddRowCount.
            if (!bFirst)
            {
                if (!Engines[1].calculs_rupture_faits)
                    RuptureRows = get_rupture_rows_count(ref oAxis, oLevels[1].FieldName, Engines, bDeleteTopRows);
                get_rupture_main_rows_count(ref oAxis, oAxis.ReportFieldName, Engines, bDeleteTopRows);
            }

            return true;
        }

        /// <summary>
        /// Three-level version of build_engine. A level-0 change closes both open groups, and
        /// report totals are added at the end. It always sets OtherRowVisible on _AxisRow,
        /// whichever axis it built.
        /// </summary>
        private bool build_engineWithoutCalcs(ref vswCubeAxis oAxis, vswCubeAxisLevel[] oLevels, bool bDeleteTopRows)
        {
            var Engines = new VSCubeEngineController[3];
            bool bFirst = true;
            bool bHeaderLimitControl = true;
            vswCubeHeader oParentHeader = null;
            int RuptureRows = 0;
            int AddRowCount = 0;
            int AddToAxis = 0;
            int MaxRows = 0;
            for (int iEngine = 0; iEngine <= 2; iEngine++)
                Engines[iEngine] = new VSCubeEngineController();
            // This reads _RowLevels[0]. With a cap on row level 0, only progress is reported past
            // the cell limit.
            if ((this._RowLevels[0].TopRows) > 0)
                bHeaderLimitControl = false;
            AddToAxis = (oAxis.Dimension == ReflexClient.Common.eCubeDimension.Dimension2) ? this._AxisColumn.Count : 1;
            MaxRows = (oAxis.Dimension == ReflexClient.Common.eCubeDimension.Dimension2) ? 65 : 55;
            if (bDeleteTopRows)
            {
                for (int iEngine = 0; iEngine <= 2; iEngine++)
                {
                    if ((oLevels[iEngine].TopRows) > 0)
                        Engines[iEngine].HeaderMax = oLevels[iEngine].TopRows;
                }
            }

            foreach (System.Data.DataRow row in this._CubeRawTable.Select(this._DataFilter, this._SortString))
            {
                oParentHeader = null;
                if (bFirst || !SameValue(Engines[0].Last_CodeValue, row[oLevels[0].FieldName]) || !SameValue(Engines[1].Last_CodeValue, row[oLevels[1].FieldName]) || !SameValue(Engines[2].Last_CodeValue, row[oLevels[2].FieldName]))
                {
                    if (!bFirst && SameValue(Engines[0].Last_CodeValue, row[oLevels[0].FieldName]))
                    {
                        // Once level 1 reaches its cap inside a level-0 group, later rows of that
                        // group add nothing until level 0 changes, and TopRows_atteint is reset
                        // below.
                        if (!Engines[1].TopRows_atteint)
                        {

                            if (SameValue(Engines[1].Last_CodeValue, row[oLevels[1].FieldName]))
                            {
                                if (Engines[2].CanAddHeader())
                                {
                                    if (!_limit_control(ref oAxis, ref AddRowCount, ref bHeaderLimitControl, MaxRows))
                                        return false;
                                    oParentHeader = init_header(ref oAxis, oLevels, row);
                                    oAxis.AddHeader_Measure(oParentHeader, Engines[0].Index, Engines[1].Index);
                                    Engines[0].calculs_rupture_faits = false;
                                    Engines[1].calculs_rupture_faits = false;
                                    if (oParentHeader.Visible)
                                        Engines[2].HeaderCount += 1;
                                    AddRowCount += AddToAxis;
                                }
                            }
                            else
                            {
                                // A new level-1 value inside the same level-0 group first closes
                                // the previous level-1 group, even when the cap then stops a new
                                // header.
                                RuptureRows = get_rupture_rows_count(ref oAxis, oLevels[1].FieldName, Engines, bDeleteTopRows);
                                Engines[1].calculs_rupture_faits = true;
                                AddRowCount += AddToAxis * RuptureRows;
                                if (Engines[1].CanAddHeader())
                                {
                                    if (!_limit_control(ref oAxis, ref AddRowCount, ref bHeaderLimitControl, MaxRows))
                                        return false;
                                    oParentHeader = init_header(ref oAxis, oLevels, row);
                                    Engines[1].Index = oAxis.AddHeader(oParentHeader, Engines[0].Index, false);
                                    Engines[0].calculs_rupture_faits = false;
                                    Engines[1].calculs_rupture_faits = false;
                                    if (oParentHeader.Visible)
                                    {
                                        Engines[1].HeaderCount += 1;
                                        Engines[2].HeaderCount = 1;
                                    }
                                    else
                                        Engines[2].HeaderCount = 0;
                                    AddRowCount += AddToAxis;
                                }
                                else
                                    Engines[1].TopRows_atteint = true;
                            }
                        }
                    }
                    else
                    {   // Level 1 is changed, so level 2 is also changed 
                        // Level 0 changed, so level 1 is closed if that is still pending, and then
                        // level 0 is closed. Both counts go into AddRowCount.
                        if (!bFirst)
                        {
                            if (!Engines[1].calculs_rupture_faits)
                            {
                                RuptureRows = get_rupture_rows_count(ref oAxis, oLevels[1].FieldName, Engines, bDeleteTopRows);
                                Engines[1].calculs_rupture_faits = true;
                                AddRowCount += AddToAxis * RuptureRows;
                            }

                            RuptureRows = get_rupture_main_rows_count(ref oAxis, oLevels[0].FieldName, Engines, bDeleteTopRows);
                            Engines[0].calculs_rupture_faits = true;
                            AddRowCount += AddToAxis * RuptureRows;
                        }

                        // Stops reading rows once level 0 reaches its cap. The closing steps after
                        // the loop still run.
                        if (!Engines[0].CanAddHeader())
                            break;
                        if (!_limit_control(ref oAxis, ref AddRowCount, ref bHeaderLimitControl, MaxRows))
                            return false;
                        oParentHeader = init_header(ref oAxis, oLevels, row);
                        Engines[0].Index = oAxis.AddHeader(oParentHeader, false);
                        // Level 1 starts from the new level-0 header's index, so it never points
                        // into the previous level-0 group.
                        Engines[1].Index = Engines[0].Index;
                        if (oParentHeader.Visible)
                        {
                            Engines[0].HeaderCount += 1;
                            Engines[1].HeaderCount = 1;
                            Engines[2].HeaderCount = 1;
                        }
                        else
                        {
                            Engines[1].HeaderCount = 0;
                            Engines[2].HeaderCount = 0;
                        }

                        Engines[0].calculs_rupture_faits = false;
                        Engines[1].calculs_rupture_faits = false;
                        Engines[1].TopRows_atteint = false;
                        AddRowCount += AddToAxis;

                    }

                    Engines[0].Last_CodeValue = row[oLevels[0].FieldName];
                    Engines[1].Last_CodeValue = row[oLevels[1].FieldName];
                    Engines[2].Last_CodeValue = row[oLevels[2].FieldName];
                    if (oParentHeader != null)
                    {
                        Engines[0].Last_TextValue = oParentHeader.Group[0].Key.Text;
                        Engines[1].Last_TextValue = oParentHeader.Group[1].Key.Text;
                    }
                    else
                    {
                        Engines[0].Last_TextValue = GetDisplayTextFromRow(row, oLevels[0]);
                        Engines[1].Last_TextValue = GetDisplayTextFromRow(row, oLevels[1]);
                    }

                    bFirst = false;
                }
            }

            // Each still-open group is closed only once, then rupture_add_last appends the
            // report-total calculations.
            if (!bFirst)
            {
                if (!Engines[1].calculs_rupture_faits)
                    RuptureRows = get_rupture_rows_count(ref oAxis, oLevels[1].FieldName, Engines, bDeleteTopRows);
                if (!Engines[0].calculs_rupture_faits)
                    RuptureRows = get_rupture_main_rows_count(ref oAxis, oLevels[0].FieldName, Engines, bDeleteTopRows);
                rupture_add_last(ref oAxis, Engines, bDeleteTopRows);
            }

            this._AxisRow.OtherRowVisible = true;
            return true;
        }

        /// <summary>
        /// Runs before a header is added. Past _MaxCellsCount, the first time with control on, it
        /// sets error 7 (8 on Dimension2) and asks ConfirmBuild. A refusal aborts; acceptance
        /// resets the error and turns control off through the ref. After that, each overrun reports
        /// a progress step and restarts the count at 0. For example, with a limit of 20000 and 100
        /// cells per header, the count is 20100 after 201 headers, so the check before the 202nd
        /// header triggers.
        /// </summary>
        private bool _limit_control(ref vswCubeAxis oAxis, ref int AddRowCount, ref bool bHeaderLimitControl, int MaxRows)
        {
            if (AddRowCount > this._MaxCellsCount)
            {
                if (bHeaderLimitControl)
                {
                    this._ErrorNumber = (oAxis.Dimension != ReflexClient.Common.eCubeDimension.Dimension2) ? 7 : 8;
                    if (!ConfirmBuild(this._ErrorNumber))
                        return false;
                    this._ErrorNumber = 0;
                    bHeaderLimitControl = false;
                }
                else
                {
                    if (!RaiseProcessingStep(MaxRows, this._AxesStepMessage, true))
                        return false;
                    AddRowCount = 0;
                }
            }

            return true;
        }

        /// <summary>
        /// Creates a header with one key per level from the axis's first level to 2. The code is
        /// the trimmed row value and stays at its default when DBNull. Levels that are not measures
        /// also get a display text and a tooltip made of the long name and the code label.
        /// </summary>
        private vswCubeHeader init_header(ref vswCubeAxis oAxis, vswCubeAxisLevel[] fLevels, System.Data.DataRow r)
        {
            int iLevel;
            vswCubeMeasure cm = null;
            vswCubeHeader init_header = null;
            init_header = new vswCubeHeader(oAxis);
            init_header.ScoreVisible = this._ScoreVisible;
            iLevel = oAxis.FirstLevelndex;
            for (; iLevel <= 2; iLevel++)
            {
                if (System.Convert.IsDBNull(r[fLevels[iLevel].FieldName]) == false)
                    init_header[iLevel].Key.Code = System.Convert.ToString(r[fLevels[iLevel].FieldName]).TrimEnd();
                if ((fLevels[iLevel].IsMeasure == false))
                {
                    init_header[iLevel].Key.Text = GetDisplayTextFromRow(r, fLevels[iLevel]);
                    init_header[iLevel].ToolTipText = fLevels[iLevel].LongName + CstColor.CarReturn + init_header[iLevel].Key.GetLabel(ReflexClient.Common.eCubeTitleDisplay.Code, false, CstColor.defaultColorCodeStyleWinPicker);
                }
            }
            // Only the first level flagged IsMeasure is used. Its code is looked up as a measure,
            // whose properties are copied, together with the calculation's properties when the
            // measure is calculated.
            if (! (this._MeasureDimension == ReflexClient.Common.eCubeDimension.None))
            {
                for (iLevel = oAxis.FirstLevelndex; iLevel <= 2; iLevel++)
                {
                    if ((fLevels[iLevel].IsMeasure == true))
                    {
                        cm = this.FindMeasure(init_header[iLevel].Key.Code);
                        init_header.Set_MeasureProperties(cm, iLevel);
                        if (! (cm.IsCalc == true))
                            break;
                        init_header.Set_CalcProperties_NotDuplicatingColumns(cm.Calc, iLevel);
                        break;
                    }
                }
            }
            // With no measure dimension on a Dimension3 axis, the header takes the properties of
            // the first measure in the list.
            if ((this._MeasureDimension == ReflexClient.Common.eCubeDimension.None) && (oAxis.Dimension == ReflexClient.Common.eCubeDimension.Dimension3))
                init_header.Set_MeasureProperties(this._MeasureList[0]);
            return init_header;
        }

        /// <summary>
        /// Builds one copy of a report-total calculation for header oHead. Group 0 holds the
        /// calculation code and groups 1 and 2 hold oHead's level codes, which also become both
        /// operands' level codes. Measure properties come from the axis level (1, else 2) that
        /// carries measures.
        /// </summary>
        private void rupture_add_measure(ref vswCubeAxis oAxis, VSCubeEngineController[] Engines, vswCubeCalc Calc, vswCubeHeader oHead)
        {
            vswCubeHeader oHeadCalc = new vswCubeHeader(oAxis);
            vswCubeMeasure CMes = null;
            string[] aCalcNames = new string[2];
            var CodeValue = new vswCubeKey();
            var Name = new vswCubeKey();
            CodeValue = oHead.Group[1].Key;
            Name = oHead.Group[2].Key;
            oHeadCalc.Group[0].Key.Code = Calc.CalcCode;
            oHeadCalc.Group[1].Key.Code = CodeValue.Code;
            oHeadCalc.Group[2].Key.Code = Name.Code;
            oHeadCalc.Set_CalcProperties_DuplicatingColumns(Calc, 0);
            if ((oAxis.Level[1].IsMeasure == true))
            {
                CMes = this.FindMeasure(CodeValue.Code);
                oHeadCalc.Set_MeasureProperties(CMes, 1, Calc.StyleMustBeDuplicated);
            }
            else if ((oAxis.Level[2].IsMeasure == true))
            {
                CMes = this.FindMeasure(Name.Code);
                oHeadCalc.Set_MeasureProperties(CMes, 2, Calc.StyleMustBeDuplicated);
            }

            oHeadCalc.Calc.OperandA.LevelCode1 = CodeValue.Code;
            oHeadCalc.Calc.OperandA.LevelCode2 = Name.Code;
            oHeadCalc.Calc.OperandB.LevelCode1 = CodeValue.Code;
            oHeadCalc.Calc.OperandB.LevelCode2 = Name.Code;
            oHeadCalc.SourceIndex = oHead.Index;
            // add header with calculed value 
            if ((oAxis.Dimension == ReflexClient.Common.eCubeDimension.Dimension3) && ((this._ColLevels[2].IsMeasure) || (this._ColLevels[1].IsMeasure)))
            {
                aCalcNames = new string[0];
                oHeadCalc.Group[0].Key.BuildText("", "", Calc, Calc.CalcName, aCalcNames);
                oHeadCalc.Group[1].Key.Text = oHead.Group[1].Key.Text;
                oHeadCalc.Group[2].Key.Text = oHead.Group[2].Key.Text;
                if (Engines[0].Last_Index == -1 || System.Convert.ToString(Engines[0].Last_CodeValue) != oHeadCalc.Group[0].Key.Text)
                {
                    Engines[0].Last_Index = oAxis.AddMeasure(oHeadCalc, -1, -1);
                    Engines[1].Last_Index = Engines[0].Last_Index;
                    Engines[0].Last_CodeValue = oHeadCalc.Group[0].Key.Text;
                    Engines[1].Last_CodeValue = oHeadCalc.Group[1].Key.Text;
                }
                else if (System.Convert.ToString(Engines[1].Last_CodeValue) != oHeadCalc.Group[1].Key.Text)
                {
                    Engines[1].Last_Index = oAxis.AddMeasure(oHeadCalc, Engines[0].Last_Index, -1);
                    Engines[1].Last_CodeValue = oHeadCalc.Group[1].Key.Text;
                }
                else
                    oAxis.AddMeasure(oHeadCalc, Engines[0].Last_Index, Engines[1].Last_Index);
            }
            else
            {
                // Otherwise a plain header is added, and its text combines the calculation name
                // with the level texts.
                aCalcNames = new string[2];
                aCalcNames[0] = CodeValue.GenericText;
                aCalcNames[1] = Name.Text;
                oAxis.AddHeader(oHeadCalc, true);
                oHeadCalc.Group[0].Key.BuildText("", "", Calc, Calc.CalcName, aCalcNames);
                oHeadCalc.Group[1].Key.Text = "";
                oHeadCalc.Group[2].Key.Text = "";
                oHeadCalc.Group[0].ToolTipText = oHeadCalc.Group[0].Key.GetLabel(ReflexClient.Common.eCubeTitleDisplay.Code, false, CstColor.defaultColorCodeStyleWinPicker);
            }
        }

        /// <summary>
        /// Adds the non-duplicated header of a calculation that closes a level-0 group. Group 0
        /// holds the group's last code and text, group 1 the calculation code, and group 2 the
        /// CubeOpPlusText code. Equality operators get the totals background.
        /// </summary>
        private void rupture_add_calc(ref vswCubeAxis oAxis, string Prefix, VSCubeEngineController[] Engines, vswCubeCalc Calc)
        {
            vswCubeHeader oHeadCalc = new vswCubeHeader(oAxis);
            vswCubeKey ParentValue = new vswCubeKey();
            vswCubeKey CodeValue = null;
            string[] aCalcNames = new string[1];
            string[] aSegments = null;
            string Operat;
            ParentValue.Code = Engines[0].Last_CodeValue_ToString();
            ParentValue.Text = Engines[0].Last_TextValue_ToString();
            CodeValue = new vswCubeKey(CstCube.CubeOpPlusText, "");
            oHeadCalc.Group[0].Key.Code = ParentValue.Code;
            oHeadCalc.Group[1].Key.Code = Calc.CalcCode;
            oHeadCalc.Group[2].Key.Code = CodeValue.Code;
            oHeadCalc.Set_CalcProperties_DuplicatingColumns(Calc, 1);
            Operat = Calc.Operat;
            if ((Operat == CstCube.cstCalcOperatEgal) || (Operat == CstCube.cstCalcOperatEgalInvisible))
                oHeadCalc.Calc.Style.BackColor = (System.Windows.Media.Color)System.Windows.Media.ColorConverter.ConvertFromString(CstColor.defaultColorTotals);
            aCalcNames[0] = CodeValue.Text;

            // Dimension3 with measures on column level 2: the calculation name is split into two
            // segments for groups 1 and 2. A new second-level entry under Engines[0].Index starts
            // whenever group 1 text differs from the last one. get_rupture_main_rows_count resets
            // Last_Index to -1, so the first calculation of each break always starts one.
            if ((oAxis.Dimension == ReflexClient.Common.eCubeDimension.Dimension3) && (this._ColLevels[2].IsMeasure))
            {
                aSegments = Calc.Get_CalcName_2Segments();
                oHeadCalc.Group[0].Key.Text = ParentValue.Text;
                oHeadCalc.Group[1].Key.BuildText(Prefix, ParentValue.Code, Calc, aSegments[0], aCalcNames);
                oHeadCalc.Group[2].Key.BuildText(Prefix, ParentValue.Code, Calc, aSegments[1], aCalcNames);
                if (Engines[1].Last_Index == -1 || System.Convert.ToString(Engines[1].Last_CodeValue) != oHeadCalc.Group[1].Key.Text)
                {
                    Engines[1].Last_Index = oAxis.AddMeasure(oHeadCalc, Engines[0].Index, -1);
                    Engines[1].Last_CodeValue = oHeadCalc.Group[1].Key.Text;
                }
                else
                    oAxis.AddMeasure(oHeadCalc, Engines[0].Index, Engines[1].Last_Index);
            }
            else
            {
                oAxis.AddHeader(oHeadCalc, Engines[0].Index, true);
                oHeadCalc.Group[0].Key.Text = ParentValue.Text;
                oHeadCalc.Group[1].Key.BuildText(Prefix, ParentValue.Code, Calc, Calc.CalcName, aCalcNames);
                oHeadCalc.Group[2].Key.Text = "";
                // The tooltip is the bare code label for calculations on the report field;
                // otherwise level 1's long name comes first.
                if ((Calc.UpFieldName.ToUpper() == oAxis.ReportFieldName))
                    oHeadCalc.Group[1].ToolTipText = oHeadCalc.Group[1].Key.GetLabel(ReflexClient.Common.eCubeTitleDisplay.Code, false, CstColor.defaultColorCodeStyleWinPicker);
                else
                    oHeadCalc.Group[1].ToolTipText = oAxis.Level[1].LongName + CstColor.CarReturn + oHeadCalc[1].Key.GetLabel(ReflexClient.Common.eCubeTitleDisplay.Code, false, CstColor.defaultColorCodeStyleWinPicker);
            }
        }
    
        /// <summary>
        /// Entête d'un calcul du total du rapport (sur tout l'axe), sans parent
        /// </summary>
        private void rupture_add_total(ref vswCubeAxis oAxis, VSCubeEngineController[] Engines, vswCubeCalc Calc)
        {
            vswCubeHeader oHeadCalc = new vswCubeHeader(oAxis);
            vswCubeKey Level1Value = new vswCubeKey(CstCube.CubeOpPlusText, "");
            vswCubeKey Level2Value = new vswCubeKey(CstCube.CubeOpPlusText, "");
            string[] aCalcNames = new string[2];
            string[] aSegments;
            string Operat;

            // Group 0 holds the calculation code and both lower groups hold the CubeOpPlusText
            // code, so the header has no parent.
            oHeadCalc.Group[0].Key.Code = Calc.CalcCode;
            oHeadCalc.Group[1].Key.Code = Level1Value.Code;
            oHeadCalc.Group[2].Key.Code = Level2Value.Code;
            oHeadCalc.Set_CalcProperties_DuplicatingColumns(Calc, 0);
            Operat = Calc.Operat;
            if ((Operat == CstCube.cstCalcOperatEgal) || (Operat == CstCube.cstCalcOperatEgalInvisible))
                oHeadCalc.Calc.Style.BackColor = (System.Windows.Media.Color)System.Windows.Media.ColorConverter.ConvertFromString(CstColor.defaultColorTotals);

            // Dimension3 with measures on column level 2: invisible calculations become plain
            // headers, and visible ones are nested by group 0 text through AddMeasure2.
            if ((oAxis.Dimension == ReflexClient.Common.eCubeDimension.Dimension3) && (this._ColLevels[2].IsMeasure))
            {
                aSegments = Calc.Get_CalcName_2Segments();
                aCalcNames[0] = "";
                aCalcNames[1] = "";
                oHeadCalc.Group[0].Key.BuildText("", "", Calc, aSegments[0], aCalcNames);
                oHeadCalc.Group[1].Key.Text = "";
                oHeadCalc.Group[2].Key.BuildText("", "", Calc, aSegments[1], aCalcNames);
                if (!oHeadCalc.Calc.Visible)
                {
                    oAxis.AddHeader(oHeadCalc, true);
                    return;
                }
                if (Engines[0].Last_Index == -1 || System.Convert.ToString(Engines[0].Last_CodeValue) != oHeadCalc.Group[0].Key.Text)
                {
                    Engines[0].Last_Index = oAxis.AddMeasure2(oHeadCalc, -1);
                    Engines[0].Last_CodeValue = oHeadCalc.Group[0].Key.Text;
                    return;
                }
                oAxis.AddMeasure2(oHeadCalc, Engines[0].Last_Index);
                return;
            }

            oAxis.AddHeader(oHeadCalc, true);
            aCalcNames[0] = Level1Value.Text;
            aCalcNames[1] = Level2Value.Text;
            oHeadCalc.Group[0].Key.BuildText("", "", Calc, Calc.CalcName, aCalcNames);
            oHeadCalc.Group[1].Key.Text = "";
            oHeadCalc.Group[2].Key.Text = "";
            oHeadCalc.Group[0].ToolTipText = oHeadCalc.Group[0].Key.GetLabel(ReflexClient.Common.eCubeTitleDisplay.Code, false, CstColor.defaultColorCodeStyleWinPicker);
        }

        /// <summary>
        /// Lignes des calculs du total du rapport, après la dernière rupture : un entête par calcul de
        /// l'axe (dupliqué sous chaque entête du premier groupe s'il le demande)
        /// </summary>
        private int rupture_add_last(ref vswCubeAxis oAxis, VSCubeEngineController[] Engines, bool bDeleteTopRows)
        {
            int RowCount = 0;
            // Both indexes are reset so the first total calculation always starts a new group in
            // rupture_add_measure or rupture_add_total.
            Engines[0].Last_Index = -1;
            Engines[1].Last_Index = -1;

            foreach (vswCubeCalc Calc in this._CalcList)
            {
                // Only calculations whose upper-cased UpFieldName equals ReportFieldName apply,
                // and ranking calculations are skipped. ReportFieldName itself is not upper-cased
                // here.
                if (Calc.UpFieldName.ToUpper() != oAxis.ReportFieldName)
                    continue;
                if (Calc.IsRanking)
                    continue;
                // When TopRows rows are being removed, Sum and Calc totals are dropped if level 0
                // cannot add its extra row.
                if ((Calc.Operat == "Sum" || Calc.Operat == "Calc") && bDeleteTopRows && !Engines[0].CanAddOtherRow())
                    continue;

                // A duplicated calculation gets one header per index from
                // Get_HeaderIndexList_ToDuplicate(0), but RowCount still grows by 1 per
                // calculation, not per header.
                if (Calc.MustBeDuplicated)
                {
                    foreach (int iHeader in oAxis.Get_HeaderIndexList_ToDuplicate(0))
                        rupture_add_measure(ref oAxis, Engines, Calc, oAxis[iHeader]);
                }
                else
                {
                    rupture_add_total(ref oAxis, Engines, Calc);
                }
                RowCount += 1;
            }

            return RowCount;
        }

        /// <summary>
        /// Lignes des calculs sur la rupture du niveau 0 qui vient de se terminer
        /// </summary>
        private int get_rupture_main_rows_count(ref vswCubeAxis oAxis, string FieldName, VSCubeEngineController[] Engines, bool bDeleteTopRows)
        {
            int RowCount = 0;
            string OldValue;
            Engines[0].Last_Index = -1;
            Engines[1].Last_Index = -1;
            FieldName = FieldName.ToUpper();
            // OldValue is the code of the level-0 group that just ended. A calculation restricted
            // by AttributeName0 applies only when that code matches.
            OldValue = Engines[0].Last_CodeValue_ToString();

            foreach (vswCubeCalc Calc in this._CalcList)
            {
                if (Calc.UpFieldName.ToUpper() != FieldName)
                    continue;
                if (Calc.AttributeName0.Length != 0 && Calc.AttributeName0 != OldValue)
                    continue;
                if (Calc.IsRanking)
                    continue;
                // Under TopRows removal, Sum and Calc rows are dropped when level 1 cannot add its
                // extra row.
                if ((Calc.Operat == "Sum" || Calc.Operat == "Calc") && bDeleteTopRows && !Engines[1].CanAddOtherRow())
                    continue;

                // Duplicated calculations add one header per index from
                // Get_HeaderIndexList_ToDuplicate(1), yet count as a single row toward
                // AddRowCount.
                if (Calc.MustBeDuplicated)
                {
                    foreach (int iHeader in oAxis.Get_HeaderIndexList_ToDuplicate(1))
                        rupture_add_calc_duplicate(ref oAxis, FieldName, Engines, Calc, oAxis[iHeader]);
                }
                else
                {
                    rupture_add_calc(ref oAxis, FieldName, Engines, Calc);
                }
                RowCount += 1;
            }

            return RowCount;
        }

        /// <summary>
        /// Lignes des calculs sur la rupture du niveau 1 qui vient de se terminer (aucune quand le
        /// niveau 2 n'a pas d'entête visible)
        /// </summary>
        private int get_rupture_rows_count(ref vswCubeAxis oAxis, string FieldName, VSCubeEngineController[] Engines, bool bDeleteTopRows)
        {
            int RowCount = 0;
            string Value1;
            string Value2;

            // A group with no visible level-2 header gets no closing calculations.
            if (Engines[2].HeaderCount == 0)
                return 0;

            FieldName = FieldName.ToUpper();
            Value1 = Engines[0].Last_CodeValue_ToString();
            Value2 = Engines[1].Last_CodeValue_ToString();

            foreach (vswCubeCalc Calc in this._CalcList)
            {
                if (Calc.UpFieldName.ToUpper() != FieldName)
                    continue;
                // Both attribute filters must match. For example, AttributeName0 "FR" with an
                // empty AttributeName1 closes every level-1 group under level-0 code "FR".
                if (Calc.AttributeName0.Length != 0 && Calc.AttributeName0 != Value1)
                    continue;
                if (Calc.AttributeName1.Length != 0 && Calc.AttributeName1 != Value2)
                    continue;
                if (Calc.IsRanking)
                    continue;
                // Under TopRows removal, Sum and Calc rows are dropped when level 2 cannot add its
                // extra row.
                if ((Calc.Operat == "Sum" || Calc.Operat == "Calc") && bDeleteTopRows && !Engines[2].CanAddOtherRow())
                    continue;

                rupture_add_calc_level2(ref oAxis, FieldName, Engines, Calc);
                RowCount += 1;
            }

            return RowCount;
        }
    }
}
