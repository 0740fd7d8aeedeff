/*
 * Builds the total and summary calculations that the cube view model registers with _oCube. Each
 * helper fills a new vswCubeCalc with a localized caption, a code, an operator and display format
 * settings, then hands it to _oCube.AddCalc. AddRowTotalCalcs reads the TopRows of the row level
 * that matches how many row categories are filled, and stops when that count is zero. Otherwise it
 * delegates to the per-measure totals or to the plain line totals, both bounded by the table's
 * line limit. GetMeasureTotalTitle composes a caption and appends measure names only when measures
 * take part in the layout.
 */
using ReflexCube;
using static ReflexClient.Common.dsCubeConfig;
using ReflexClient.Controles.Cube;
using ReflexClient.Models;
using ReflexClient.ViewModels;
using System.Data;
using System.Linq;
using System.Windows;
using System.Windows.Threading;
using vsclient = ReflexClient.Common;

namespace ReflexClient.ViewModels
{
    public partial class VM_Cube : ViewModelBase
    {
        /// <summary>
        /// showMean only chooses the caption, code and operator. All the formatting and operand
        /// setup after the branch is shared by both variants.
        /// </summary>
        private void AddTotalCalc(bool showMean)
        {
            vswCubeCalc calc = new vswCubeCalc();
            calc.UpFieldName = R.M58;
            if (showMean)
            {
                calc.CalcName = _oLocal.GetText(Asy.IdRes, R.Statistics, R.Mean, R.From);
                calc.CalcCode = R.M276;
                calc.Operat = R.C507;
            }
            else
            {
                calc.CalcName = _oLocal.GetText(Asy.IdRes, R.Totaux, R.Lignes);
                calc.CalcCode = R.M3;
                calc.Operat = R.C1;
            }

            // The format comes from the result of Clone on the TotLig_Value entry rather than from
            // the dictionary entry itself. IsPriorityFormat is set right after it.
            calc.Style.Format = (VSCubeFormat)_dic_StyleMesure[vsclient.eCubeStyleMesure.TotLig_Value].Clone();
            calc.IsPriorityFormat = true;
            calc.ScoreVisible = false;
            calc.HighlightVisible = true;
            // HighlightGroup takes its value from Operat, so it follows whichever branch was taken
            // above.
            calc.HighlightGroup = calc.Operat;
            calc.Visible = true;

            // The depth of the column axis decides which WantedCode slots are set, and R.M314
            // always goes in the lowest slot used. If category 1 is empty, only WantedCode2 is
            // set. If categories 0 and 1 are filled but not 2, WantedCode1 and WantedCode2 are
            // set. If all three are filled, WantedCode0 to WantedCode2 are set.
            if (!_Model.Doc.AxeCol.Cat[1].IsFilled)
            {
                calc.OperandA.WantedCode2 = R.M314;
            }
            else if (!_Model.Doc.AxeCol.Cat[2].IsFilled)
            {
                calc.OperandA.WantedCode1 = R.M314;
                calc.OperandA.WantedCode2 = R.M315;
            }
            else
            {
                calc.OperandA.WantedCode0 = R.M314;
                calc.OperandA.WantedCode1 = R.M315;
                calc.OperandA.WantedCode2 = R.M315;
            }

            _oCube.AddCalc(calc);
        }

        /// <summary>
        /// Concatenates R.M741 and the cube name, so a cube named X gives R.M741 followed directly
        /// by X.
        /// </summary>
        public string Cube_Parametrer_Code_Total_Mesure(string p_CubeName) =>
            R.M741 + p_CubeName;

        /// <summary>
        /// Returns the localized caption, followed by "/" and the measure names when measures are
        /// part of the layout. dr_MesureRefCalc is read only in the generic-measure branch.
        /// </summary>
        private string GetMeasureTotalTitle(
          dtCubeMesureRow dr_Mesures,
          dtCubeMesureRow dr_MesureRefCalc,
          string FieldName)
        {
            bool bAvecMesures = false;
            string sMesures = null;
            string sTitre = null;
            if (FieldName == R.M57)
            {
                sTitre = _oLocal.GetText(Asy.IdRes, R.Mesures, R.M316);
                bAvecMesures = true;
            }
            else
            {
                sTitre = _oLocal.GetText(Asy.IdRes, R.Totaux, R.von);
                // For any field name other than R.M57, measures count as present when the last
                // column category is a measure field or the row axis holds a measure category. The
                // null check keeps the first test from failing when Derniere_Categorie is absent.
                if ((this._Model.Doc.AxeCol.Derniere_Categorie != null && this._Model.Doc.AxeCol.Derniere_Categorie.IsMeasureField)
                    || this._Model.Doc.AxeRow.Existe_Categorie_Mesure())
                {
                    bAvecMesures = true;
                }
            }

            if (!bAvecMesures)
                return sTitre;

            // A generic measure is shown together with its reference measure unless the selection
            // holds only generic measures of the same type. For example, title T, measure A and
            // reference B give "T/A/B" in the first case and "T/A" otherwise.
            if (dr_Mesures.Generic && !this._dt_MesureSelectFull.Contains_OnlyGen_WithSameTyp())
                sMesures = dr_Mesures.MeasureName + "/" + dr_MesureRefCalc.MeasureName;
            else
                sMesures = dr_Mesures.MeasureName;
            return sTitre + "/" + sMesures;
        }

        /// <summary>
        /// Registers a calc on R.M57 whose code and operator are both R.M38. It shows no decimals,
        /// an automatic sign and a dash for zero, in a fixed cell width of 70.
        /// </summary>
        private void AddMeasureStyleCalc()
        {
            vswCubeCalc calc = new vswCubeCalc();
            calc.UpFieldName = R.M57;
            calc.CalcName = _oLocal.GetText(Asy.IdRes, R.Mesures, R.Vivantes);
            calc.CalcCode = R.M38;
            calc.Operat = R.M38;

            calc.Style.Format.DecimalDigits = 0;
            calc.Style.Format.Sign = vsclient.eCubeSign.Auto;
            calc.Style.Format.Zero = vsclient.eCubeZero.Dash;

            calc.IsPriorityFormat = true;
            calc.CellWidth = 70;

            _oCube.AddCalc(calc);
        }

        private void AddRowTotalCalcs()
        {
            int topRows;
            // Picks the TopRows of the row level that matches the deepest filled row category. One
            // category uses RowLevel2, two use RowLevel1 and three use RowLevel0.
            if (_Model.Doc.AxeRow.Cat[1].FieldName.Length == 0)
                topRows = this._oCube.RowLevel2.TopRows;
            else if (_Model.Doc.AxeRow.Cat[2].FieldName.Length == 0)
                topRows = this._oCube.RowLevel1.TopRows;
            else
                topRows = this._oCube.RowLevel0.TopRows;

            // Nothing is added when the chosen level's TopRows is zero. Beyond that test, the
            // limit passed on below comes from ConfigTableau.Limite_NbLignes, not from TopRows.
            if (topRows == 0)
                return;

            // When R.SubFamily sits on row category 1 or 2, totals are built per measure instead
            // of as the single pair of line totals. Category 0 is not checked.
            if (_Model.Doc.AxeRow.Cat[1].FieldName == R.SubFamily || _Model.Doc.AxeRow.Cat[2].FieldName == R.SubFamily)
            {
                this.AddMeasureTotalCalcs(R.M57, _Model.Doc.ConfigTableau.Limite_NbLignes);
                return;
            }
            this.AddLineTotalCalcs(R.M57, _Model.Doc.ConfigTableau.Limite_NbLignes);
        }

        /// <summary>
        /// Adds up to two calcs on fieldName. The first is added only when lineLimit exceeds 1, and
        /// its caption embeds the limit, so a lineLimit of 10 passes "10" to GetText. The second is
        /// a column total that is always added. Both use zero decimals, a forced negative sign and
        /// blank zeros. Their code switches on whether fieldName is R.Products.
        /// </summary>
        private void AddLineTotalCalcs(string fieldName, int lineLimit)
        {
            if (lineLimit > 1)
            {
                vswCubeCalc calc1 = new vswCubeCalc();
                calc1.UpFieldName = fieldName;
                calc1.CalcName = _oLocal.GetText(Asy.IdRes, R.M397, R.M445, lineLimit.ToString());
                calc1.CalcCode = fieldName == R.Products ? R.M400 : R.M399;
                calc1.Operat = R.M467;
                calc1.Style.Format.DecimalDigits = 0;
                calc1.Style.Format.Sign = vsclient.eCubeSign.ForceNegative;
                calc1.Style.Format.Zero = vsclient.eCubeZero.Blank;
                _oCube.AddCalc(calc1);
            }
            vswCubeCalc calc2 = new vswCubeCalc();
            calc2.UpFieldName = fieldName;
            calc2.CalcName = _oLocal.GetText(Asy.IdRes, R.Totaux, R.Colonnes);
            calc2.CalcCode = fieldName == R.Products ? R.M396 : R.M411;
            calc2.Operat = R.M2;
            calc2.Style.Format.DecimalDigits = 0;
            calc2.Style.Format.Sign = vsclient.eCubeSign.ForceNegative;
            calc2.Style.Format.Zero = vsclient.eCubeZero.Blank;
            _oCube.AddCalc(calc2);
        }

        /// <summary>
        /// Walks the selected measures once per calc kind. When lineLimit exceeds 1, a first pass
        /// adds one limited calc per measure. A second pass always adds one total calc per measure.
        /// With three measures and lineLimit 5, six calcs are added; with lineLimit 1, only three.
        /// </summary>
        private void AddMeasureTotalCalcs(string fieldName, int lineLimit)
        {
            dtCubeMesureRow dr1 = null;
            dtCubeMesureRow dr2 = null;
            DataRow[] rows;

            if (lineLimit > 1)
            {
                // Select with an empty filter returns every row, sorted by PositionColumn, so the
                // calcs are added in position order.
                rows = _dt_MesureSelectFull.Select(string.Empty, _dt_MesureSelectFull.PositionColumn.ColumnName);
                for (int index = 0; index < rows.Length; ++index)
                {
                    dtCubeMesureSelectRow row = (dtCubeMesureSelectRow)rows[index];
                    // FindSelectedMeasures supplies dr1, whose name, style, decimals and
                    // colorization drive the calc. dr2 is filled but not read here.
                    this._dt_MesureRef.FindSelectedMeasures(row, out dr1, out dr2);

                    vswCubeCalc calc1 = new vswCubeCalc();
                    calc1.UpFieldName = fieldName;
                    calc1.CalcName = _oLocal.GetText(Asy.IdRes, R.Totaux, R.Tableau, lineLimit.ToString()) + ", " + dr1.MeasureName + " (%)";
                    // Each code is a prefix followed by the measure's cube name, so measures with
                    // different cube names get different codes.
                    calc1.CalcCode = fieldName == R.Products ? R.M6 + row.CubeName : R.M8 + row.CubeName;
                    calc1.Operat = R.C12;
                    calc1.MeasureCubeName = row.CubeName;
                    calc1.Style.Format = (VSCubeFormat)_dic_StyleMesure[(vsclient.eCubeStyleMesure)dr1.id_Style].Clone();
                    // A DecimalDigits of -1 or less keeps the digits of the cloned style. Any
                    // other value overrides them, and the export format string is rebuilt with
                    // _Export_SepMilliers and _Export_PointDecimal.
                    if (dr1.DecimalDigits > -1)
                    {
                        calc1.Style.Format.DecimalDigits = dr1.DecimalDigits;
                        calc1.Style.Format.Set_ExcelFormatString(_Export_SepMilliers, _Export_PointDecimal);
                    }
                    calc1.Style.Colorization = dr1.Colorization;
                    _oCube.AddCalc(calc1);
                }
            }

            // The rows are selected again with the same sort for the second pass, and dr1 is
            // looked up anew for each row.
            rows = _dt_MesureSelectFull.Select(string.Empty, _dt_MesureSelectFull.PositionColumn.ColumnName);
            for (int index = 0; index < rows.Length; ++index)
            {
                dtCubeMesureSelectRow row1 = (dtCubeMesureSelectRow)rows[index];
                this._dt_MesureRef.FindSelectedMeasures(row1, out dr1, out dr2);

                vswCubeCalc calc2 = new vswCubeCalc();
                calc2.UpFieldName = fieldName;
                calc2.CalcName = _oLocal.GetText(Asy.IdRes, R.Totaux, R.von) + ", " + dr1.MeasureName + " (%)";
                calc2.CalcCode = fieldName == R.Products ? R.M414 + row1.CubeName : R.M409 + row1.CubeName;
                calc2.Operat = R.M422;
                calc2.MeasureCubeName = row1.CubeName;
                calc2.Style.Format = (VSCubeFormat)_dic_StyleMesure[(vsclient.eCubeStyleMesure)dr1.id_Style].Clone();
                if (dr1.DecimalDigits > -1)
                {
                    calc2.Style.Format.DecimalDigits = dr1.DecimalDigits;
                    calc2.Style.Format.Set_ExcelFormatString(_Export_SepMilliers, _Export_PointDecimal);
                }
                calc2.Style.Colorization = dr1.Colorization;
                _oCube.AddCalc(calc2);
            }
        }
    }
}
