/*
 * Runs the cube in two phases. Build turns the raw table into a report table through a fixed chain
 * of steps, and any step that returns false stops it. Sort then rebuilds the axes and layout from
 * a copy of that report table, following the sort settings of the row levels. The _ReportOK flag
 * links the two: Build sets it only after every step has succeeded, and Sort refuses to run
 * without it and clears it while it works, so a failed Sort leaves the report marked as not ready.
 * Clear puts settings, axis levels and tables back to their defaults, and SetDefaultFont pushes
 * one typeface and size into the titles and the six axis levels. AddCalc and AddMeasure register
 * items and give them the cube's font when they have none.
 */
using System;
using System.Data;
using System.Windows;
using System.Windows.Media;
using ReflexClient.Common;

namespace ReflexClient.Controles.Cube
{
    public partial class vswCube
    {
        /// <summary>
        /// Vérifie les niveaux de tri et réinitialise ceux dont la colonne de tri n'existe plus
        /// </summary>
        private bool CheckSortLevels()
        {
            // Row levels 0 and 1 that sort on a data column must also have a performance key code;
            // without one, a message is shown and false is returned, which makes Sort stop before
            // it rebuilds anything. A sort column that no longer exists in _CubeTable is not an
            // error: the level's sort is reset and processing continues.
            if (this._RowLevels[0].FieldName.Length > 0 && this._RowLevels[0].SortDataColumnKey.Length > 0)
            {
                if (this._RowLevels[0].PerformanceKey.Code.Length == 0)
                {
                    MessageBox.Show(ar.a("", 62019));
                    return false;
                }
                if (!this._CubeTable.Columns.Contains(this._RowLevels[0].SortDataColumnKey))
                {
                    this._RowLevels[0].ResetSort();
                }
            }
            if (this._RowLevels[1].FieldName.Length > 0 && this._RowLevels[1].SortDataColumnKey.Length > 0)
            {
                if (this._RowLevels[1].PerformanceKey.Code.Length == 0)
                {
                    MessageBox.Show(ar.a("", 62271));
                    return false;
                }
                if (!this._CubeTable.Columns.Contains(this._RowLevels[1].SortDataColumnKey))
                {
                    this._RowLevels[1].ResetSort();
                }
            }
            // Level 2 only gets the missing-column reset; it has no field-name or performance-key
            // requirement.
            if (this._RowLevels[2].SortDataColumnKey.Length > 0)
            {
                if (!this._CubeTable.Columns.Contains(this._RowLevels[2].SortDataColumnKey))
                {
                    this._RowLevels[2].ResetSort();
                }
            }
            return true;
        }

        private void ShowStatus(string p_Message)
        {
        }
        /// <summary>
        /// Vide le cube
        /// </summary>
        public void Clear()
        {
            this._DateAxisFilter = "";
            this._Text2 = "";
            this._DataFilter = "";
            this._SortString = "";
            // BaseYearDate drives the fixed date keys that mfln_BuildCol builds for date fields
            // whose name ends in a digit.
            this._CubeDate.BaseYearDate = DateTime.Today;
            this._DateFieldName = ar.a("", 59833);
            this._SumBackColor = (Color)ColorConverter.ConvertFromString(ar.a("", 59346));
            this._SumForeColor = System.Windows.Media.Colors.Black;
            this._Score = new vswCubeScore();
            this._ScoreDimension = eCubeDimension.None;
            this._ScoreVisible = false;
            this._Highlight = false;
            this._HighlightType = eCubeHighlightType.Background;
            this._MeasureDimension = eCubeDimension.None;
            this._PrimaryMeasureCubeName = "";
            this._ColorOrderDimension = eCubeDimension.None;
            this._CubeWidth = 0;
            this._CubeHeight = 0;
            this._Title = new vswCubeTitle();
            this._SubTitle = new vswCubeTitle();
            this._AxisTitle = new vswCubeTitle();
            this._EmptyCubeText = new vswCubeTitle();
            this._Typeface = new Typeface(new FontFamily(ar.a("", 60222)), FontStyles.Normal, FontWeights.Regular, FontStretches.Normal);
            this._FontSize = ct_StyleFontSize;
            this._CellWidth = 80;
            this._LevelMargin = 6;
            this._RowHeadersCount = 8;
            // _limit_control compares the running count of added axis cells against this
            // threshold.
            this._MaxCellsCount = 20000;
            this._CubeDate.Clear();
            this._CalcList.Clear();
            this._MeasureList.Clear();
            this._CubeTable = new DataTable();
            this._ReportTable = new DataTable();
            this._AxisRow = new vswCubeAxis(this, eCubeDimension.X);
            this._AxisColumn = new vswCubeAxis(this, eCubeDimension.Y);
            // The three column levels (dimension Y) and three row levels (dimension X) are
            // recreated here, before SetDefaultFont, because it writes the font into each of them
            // and into the titles created above.
            for (int i = 0; i <= 2; i++)
            {
                this._ColLevels[i] = new vswCubeAxisLevel(this, eCubeDimension.Y, i);
                this._RowLevels[i] = new vswCubeAxisLevel(this, eCubeDimension.X, i);
            }
            // Besides the level fonts, this call also recomputes _CellHeight.
            this.SetDefaultFont(this.Typeface, this.FontSize);
            // Level background colours are assigned after the levels are recreated, so each new
            // level object gets its own colour.
            this._ColLevels[0].Style.BackColor = (Color)ColorConverter.ConvertFromString(ar.a("", 63164));
            this._ColLevels[1].Style.BackColor = (Color)ColorConverter.ConvertFromString(ar.a("", 61720));
            this._ColLevels[2].Style.BackColor = (Color)ColorConverter.ConvertFromString(ar.a("", 57760));
            this._RowLevels[0].Style.BackColor = (Color)ColorConverter.ConvertFromString(ar.a("", 61958));
            this._RowLevels[1].Style.BackColor = (Color)ColorConverter.ConvertFromString(ar.a("", 62799));
            this._RowLevels[2].Style.BackColor = (Color)ColorConverter.ConvertFromString(ar.a("", 61283));
            this._ColLevels[2].SetLevelMode(5);
            // With _ReportOK false, Sort shows its message and returns false until a new Build
            // succeeds.
            this._ReportOK = false;
            this._ReportEmpty = false;
            this._NoDraw = false;
            this._Option1 = false;
            this._Option2 = false;
            this._Option3 = false;
        }
        /// <summary>
        /// Vide les tris des niveaux d'axe
        /// </summary>
        public void ClearSort()
        {
            // Only row levels are reset; column levels keep any sort settings they have.
            for (int i = 0; i <= 2; i++)
            {
                this._RowLevels[i].ResetSort();
            }
        }
        /// <summary>
        /// Met à jour la police et la taille de la police du texte des informations du Cube. Elles deviennent les informations par défaut des labels.
        /// </summary>
        public void SetDefaultFont(System.Windows.Media.Typeface p_Typeface, double p_FontSize)
        {
            this.Typeface = p_Typeface;
            this.FontSize = p_FontSize;
            this._Title.TextTypeface = p_Typeface;
            this._Title.TextFontSize = p_FontSize;
            this._SubTitle.TextTypeface = p_Typeface;
            this._SubTitle.TextFontSize = p_FontSize;
            for (int i = 0; i <= 2; i++)
            {
                this._RowLevels[i].Style.Typeface = p_Typeface;
                this._RowLevels[i].Style.FontSize = p_FontSize;
                this._ColLevels[i].Style.Typeface = p_Typeface;
                this._ColLevels[i].Style.FontSize = p_FontSize;
            }
            // Cell height is the height of one text line in the current font plus 6. For example,
            // a 14-pixel line gives a 20-pixel cell.
            this._CellHeight = GetTextHeight(1, this._Typeface, this._FontSize);
            this._CellHeight += 6;
        }
        /// <summary>
        /// Construit le véritable "Cube".
        /// </summary>
        public bool Build()
        {
            // Flags are cleared first, so a build that fails partway leaves _ReportOK false and
            // Sort will not run on a half-built report.
            this._ReportOK = false;
            this._ReportEmpty = false;
            this._NoDraw = false;
            this._Option1 = false;
            this._Option2 = false;
            this._Option3 = false;
            this._ErrorNumber = 1;
            this.ShowStatus(ar.a("", 59991));
            this.ShowStatus(ar.a("", 57994));
            // Each RaiseProcessingStep call passes a rising step value (40 to 80 here, 82 to 90 in
            // Sort). A false result aborts with false, and _ReportOK stays unset.
            if (!this.RaiseProcessingStep(40, this._InitStepMessage, false))
            {
                return false;
            }
            this.Add_MeasureFieldColumn();
            if (!this.RaiseProcessingStep(42, "", false))
            {
                return false;
            }
            if (!this.ValidateAxisLevels())
            {
                return false;
            }
            if (!this.RaiseProcessingStep(45, "", false))
            {
                return false;
            }
            // This step sets _MeasureDimension, which Sort later uses to choose between
            // DeleteZeroColumnRows and DeleteEmptyRows.
            if (!this.mfln_ExplodeCalcAndMeasures())
            {
                return false;
            }
            this.ExtractCalcDateParts();
            if (!this.CheckRawTable())
            {
                return false;
            }
            // Adds score and unit widths to _CellWidth. The width is increased rather than
            // assigned, starting from the 80 that Clear sets.
            this.RenvoiLargeurColScore();
            if (!this.RaiseProcessingStep(50, this._AxesStepMessage, false))
            {
                return false;
            }
            if (!this.BuildAxes())
            {
                return false;
            }
            if (!this.ConfirmBuild(0))
            {
                return false;
            }
            if (!this.SetCubeSizeCount(false))
            {
                return false;
            }
            if (!this.CreateDataTable_Column())
            {
                return false;
            }
            if (!this.RaiseProcessingStep(70, this._CubeStepMessage, false))
            {
                return false;
            }
            if (!this.PopulateDataTable_Column())
            {
                return false;
            }
            if (!this.RaiseProcessingStep(75, "", false))
            {
                return false;
            }
            if (!this.PopulateDataTable_Cube())
            {
                return false;
            }
            this.HideZeroHeaders();
            if (!this.ProcessAxis())
            {
                return false;
            }
            if (!this.RaiseProcessingStep(77, this._CalcStepMessage, false))
            {
                return false;
            }
            if (!this.CheckRowCalculations())
            {
                return false;
            }
            if (!this.RaiseProcessingStep(80, "", false))
            {
                return false;
            }
            if (!this.ComputeHighlight())
            {
                return false;
            }
            // The finished report is copied into _CubeTable. CheckSortLevels checks each sort
            // column key against this copy.
            this._CubeTable = this._ReportTable.Copy();
            this._ReportOK = true;
            this.ShowStatus(ar.a("", 62205));
            if (!this.Sort())
            {
                return false;
            }
            // Build clears _Option3 at its start and Sort never clears it. If a step during Build
            // or the first Sort sets it, Sort runs a second time.
            if (this._Option3)
            {
                if (!this.Sort())
                {
                    return false;
                }
            }
            return true;
        }
        /// <summary>
        /// Applique les tris sur les axes.
        /// </summary>
        public bool Sort()
        {
            this._ErrorNumber = 1;
            // Sort requires a completed Build, or a previous successful Sort, since both leave
            // _ReportOK true.
            if (!this._ReportOK)
            {
                MessageBox.Show(ar.a("", 62232));
                return false;
            }
            // An empty report counts as sorted: it returns success with error number 0 and leaves
            // _ReportOK true.
            if (this._ReportEmpty)
            {
                this.ShowStatus(ar.a("", 63252));
                this._ErrorNumber = 0;
                return true;
            }
            this.ShowStatus(ar.a("", 58262));
            if (!this.RaiseProcessingStep(82, this._SortStepMessage, false))
            {
                return false;
            }
            // _ReportOK is cleared during sorting, so a failure in any later step leaves the
            // report marked unbuilt.
            this._ReportOK = false;
            this._Option1 = false;
            this._Option2 = false;
            this.SetSortKeyCodes();
            if (!this.CheckSortLevels())
            {
                return false;
            }
            if (!this.RaiseProcessingStep(85, "", false))
            {
                return false;
            }
            // The axis builders read _CubeRawTable, which is replaced here by a fresh copy of
            // _ReportTable.
            this._CubeRawTable = this._ReportTable.Copy();
            if (!this.BuildXAxis())
            {
                return false;
            }
            if (!this.RefreshAxes())
            {
                return false;
            }
            if (!this.SetCubeSizeCount(true))
            {
                return false;
            }
            this.SetSortArrows();
            if (!this.CreateDataTable_Column())
            {
                return false;
            }
            if (!this.ImportLookupRows())
            {
                return false;
            }
            if (!this.RaiseProcessingStep(90, "", false))
            {
                return false;
            }
            if (!this.CheckColumnCalculations())
            {
                return false;
            }
            // Unless _Option3 is set, empty lines are removed. With measures on the X dimension
            // DeleteZeroColumnRows is used; otherwise DeleteEmptyRows is used.
            if (!this._Option3)
            {
                if (this._MeasureDimension == eCubeDimension.X)
                {
                    this.DeleteZeroColumnRows();
                }
                else
                {
                    this.DeleteEmptyRows();
                }
            }
            if (!this.ComputeCumulatedHighlight())
            {
                return false;
            }
            this.FillScoreColumn();
            this._ReportOK = true;
            this.ShowStatus(ar.a("", 62712));
            this._ErrorNumber = 0;
            return true;
        }
        /// <summary>
        /// Réinitialise les indicateurs de tri lorsque le cube est construit.
        /// </summary>
        public void Refresh()
        {
            // Only acts on a built report, and clears the same two flags that Sort clears before
            // it sorts.
            if (!this._ReportOK)
            {
                return;
            }
            this._Option1 = false;
            this._Option2 = false;
        }

		public void AddCalc(vswCubeCalc CubeCalc)
		{
			// Only the typeface is filled in here; the font size of the calculation's style is
			// left as it is.
			if (CubeCalc.Style.Typeface is null)
			{
				CubeCalc.Style.Typeface = Typeface;
			}
			_CalcList.Add(CubeCalc);
		}
        public bool ExistsCalc(string p_CalcCode)
        {
            // Linear search with an exact, case-sensitive comparison of CalcCode; it returns false
            // for an empty list.
            foreach (vswCubeCalc CubeCalc in _CalcList)
            {
                if (CubeCalc.CalcCode == p_CalcCode)
                {
                    return true;
                }
            }
            return false;
        }
        /// <summary>
        /// Ajoute une mesure.
        /// </summary>
        public void AddMeasure(vswCubeMeasure p_Measure)
        {
            // For a calculated measure, the calculation's style is filled as well as the measure's
            // own style. In both, the font size is set only together with a missing typeface, so a
            // style that already has a typeface keeps its size.
            if (p_Measure.IsCalc)
            {
                if (p_Measure.Calc.Style.Typeface is null)
                {
                    p_Measure.Calc.Style.Typeface = Typeface;
                    p_Measure.Calc.Style.FontSize = FontSize;
                }
            }
            if (p_Measure.Style.Typeface is null)
            {
                p_Measure.Style.Typeface = Typeface;
                p_Measure.Style.FontSize = FontSize;
            }
            _MeasureList.Add(p_Measure);
        }
    }
}
