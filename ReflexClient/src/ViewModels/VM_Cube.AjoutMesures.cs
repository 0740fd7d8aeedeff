/*
 * Builds the cube's total columns as vswCubeCalc objects for the selected measures and for
 * indicators, and adds each one to _oCube. The wrapper overloads fix the visibility and
 * wanted-code flags. The main Cube_Ajout_Mesure then walks the selected measures in position order
 * and sends each one to Cube_AddBaseMesure or Cube_AddCalc. Both look up the reference and
 * counterpart rows for the selection and take style and decimals from one of them through
 * InfoMesure_To_CellStyle. The resulting style id is written back into the selection row.
 * Indicators take their format from the configured default measure row.
 */
using ReflexCube;
using System;
using System.Data;
using System.Linq;
using System.Windows;
using ReflexClient;
using ReflexClient.Models;
using ReflexClient.Common;
using ReflexClient.Controles.Cube;
using ReflexClient.AppLayer;
using static ReflexClient.Common.dsCubeConfig;

namespace ReflexClient.ViewModels
{
    public partial class VM_Cube : ViewModelBase
    {

        /// <summary>
        /// Picks a display style and a decimal count from the reference, counterpart and full rows,
        /// applies them to Calc, and returns the style id.
        /// </summary>
        private short InfoMesure_To_CellStyle(dsCubeConfig.dtCubeMesureRow rowDTRef, dsCubeConfig.dtCubeMesureRow rowDTCtv,
            dsCubeConfig.dtCubeMesureRow rowDTFull, vswCubeCalc Calc)
        {
            eCubeStyleMesure result;

            sbyte t = 0;

            // Any operator containing "CPT" gets the enum's default style; decimals are still set
            // below.
            bool is_ConvertibleCPT = rowDTRef.Operat.Contains("CPT");
            if (is_ConvertibleCPT)
            {
                result = default(eCubeStyleMesure);
            }
            else
            {
                string un_operateur = rowDTRef.Operat;

                // For the operators listed here, a generic full row takes its style from the
                // counterpart row when its SQL contains "CASE", and LOGIC4DEC otherwise. A
                // non-generic full row uses its own style. Every other operator gets LOGIC4DEC.
                if ((un_operateur == "PN") || (un_operateur == "POU") || (un_operateur == "XOU") || (un_operateur == "CPT") || (un_operateur == "CPTD"))
                {
                    if (rowDTFull.Generic)
                    {
                        if (rowDTFull.SQLSelect.Contains("CASE"))
                        {
                            result = (eCubeStyleMesure)rowDTCtv.id_Style;
                        }
                        else
                        {
                            result = eCubeStyleMesure.LOGIC4DEC;
                        }
                    }
                    else
                    {
                        result = (eCubeStyleMesure)rowDTFull.id_Style;
                    }
                }
                else
                {
                    result = eCubeStyleMesure.LOGIC4DEC;
                }
            }

            // The format comes from the style dictionary through Clone, and DecimalDigits is then
            // changed on that result below.
            Calc.Style.Format = (VSCubeFormat)_dic_StyleMesure[result].Clone();

            string operat = rowDTRef.Operat;

            if ((operat == "PN") || (operat == "POU") || (operat == "XOU"))
            {
                if (rowDTFull.Generic)
                {
                    if (rowDTFull.SQLSelect.Contains("CASE"))
                    {
                        t = rowDTCtv.DecimalDigits;
                    }
                    else
                    {
                        // -1 means no override. For example, a generic PN measure without "CASE"
                        // keeps the format's own decimal count.
                        t = -1;
                    }
                }
                else
                {
                    t = rowDTFull.DecimalDigits;
                }
            }
            else
            {
                t = rowDTRef.DecimalDigits;
            }

            // The Excel format string is rebuilt only when the decimal count changes. It uses the
            // export thousands separator and decimal point.
            if (t > -1)
            {
                Calc.Style.Format.DecimalDigits = t;
                Calc.Style.Format.Set_ExcelFormatString(_Export_SepMilliers, _Export_PointDecimal);
            }

            Calc.Style.Colorization = rowDTRef.Colorization;

            // Returned as short so callers can store it in the selection row's id_Style.
            return (short)result;
        }

        /// <summary>
        /// The style id is taken straight from the row. Decimals follow the same rule as above: -1
        /// keeps the format's own digits.
        /// </summary>
        private short InfoMesure_To_CellStyle(dsCubeConfig.dtCubeMesureRow rowDTRef, vswCubeCalc Calc)
        {
            eCubeStyleMesure result = (eCubeStyleMesure)rowDTRef.id_Style;

            Calc.Style.Format = (VSCubeFormat)_dic_StyleMesure[result].Clone();

            if (rowDTRef.DecimalDigits > -1)
            {
                Calc.Style.Format.DecimalDigits = rowDTRef.DecimalDigits;
                Calc.Style.Format.Set_ExcelFormatString(_Export_SepMilliers, _Export_PointDecimal);
            }

            Calc.Style.Colorization = rowDTRef.Colorization;

            return (short)result;
        }

        private void Cube_Ajout_Mesure(string Mesure, int WantedCode)
        {
            // Flags passed, in order: score hidden, highlight shown, column visible, no wanted
            // code.
            Cube_Ajout_Mesure(Mesure, WantedCode, false, true, true, false);
        }

        private void Cube_Ajout_Mesure_WithWantedCode(string Mesure, int WantedCode)
        {
            // Like the call above, but the measure's cube name is also written to WantedCode0 or
            // WantedCode1.
            Cube_Ajout_Mesure(Mesure, WantedCode, false, true, true, true);
        }

        private void Cube_Ajout_Mesure_Aggregation_WithoutTotalChange(string Mesure, int WantedCode)
        {
            Cube_Ajout_Mesure(Mesure, WantedCode, false, false, false, false);
        }

        private void Cube_Ajout_Mesure(string Mesure, bool ScoreVisible, bool highlightVisible)
        {
            // Passes WantedCode -1, which makes Cube_AddCalc return at once. Only base measures
            // get total columns through this overload and the next one.
            Cube_Ajout_Mesure(Mesure, -1, ScoreVisible, highlightVisible, true, false);
        }

        private void Cube_Ajout_Mesure_Aggregation(string Mesure)
        {
            Cube_Ajout_Mesure(Mesure, -1, false, false, false, false);
        }

        /// <summary>
        /// Ajoute au cube chaque mesure sélectionnée, dans l'ordre de position
        /// </summary>
        /// <param name="Mesure"></param>
        /// <param name="WantedCode"></param>
        /// <param name="ScoreVisible"></param>
        /// <param name="highlightVisible"></param>
        /// <param name="Visible"></param>
        /// <param name="withWantedCode"></param>
        private void Cube_Ajout_Mesure(string Mesure, int WantedCode, bool ScoreVisible, bool highlightVisible, bool Visible, bool withWantedCode)
        {
            // An empty filter selects every row, sorted ascending by position, so columns are
            // added in display order. An empty selection adds nothing.
            DataRow[] mesuresSelected = _dt_MesureSelectFull.Select("", _dt_MesureSelectFull.PositionColumn.ColumnName);

            foreach (dsCubeConfig.dtCubeMesureSelectRow rowDTMesureSelected in mesuresSelected)
            {
                if (rowDTMesureSelected.IsCalc)
                {
                    Cube_AddCalc(rowDTMesureSelected, Mesure, WantedCode, ScoreVisible, highlightVisible, Visible, withWantedCode);
                }
                else
                {
                    Cube_AddBaseMesure(rowDTMesureSelected, Mesure, WantedCode, ScoreVisible, highlightVisible, Visible, withWantedCode);
                }
            }
        }

        /// <summary>
        /// Ajout d'une mesure de base
        /// </summary>
        /// <param name="rowDT"></param>
        /// <param name="Mesure"></param>
        /// <param name="WantedCode"></param>
        /// <param name="ScoreVisible"></param>
        /// <param name="highlightVisible"></param>
        /// <param name="Visible"></param>
        /// <param name="withWantedCode"></param>
        private void Cube_AddBaseMesure(dsCubeConfig.dtCubeMesureSelectRow rowDT, string Mesure, int WantedCode,
            bool ScoreVisible, bool highlightVisible, bool Visible, bool withWantedCode)
        {
            dsCubeConfig.dtCubeMesureRow rowDTRef;
            dsCubeConfig.dtCubeMesureRow rowDTCntv;

            _dt_MesureRef.FindSelectedMeasures(rowDT, out rowDTRef, out rowDTCntv);

            vswCubeCalc calc = new Controles.Cube.vswCubeCalc();

            calc.UpFieldName = Mesure;
            calc.Operat = "SUM";
            calc.IsTotal = true;

            // A WantedCode of 0 fills WantedCode0. Any other value fills WantedCode1.
            if (withWantedCode)
            {
                if (WantedCode == 0)
                {
                    calc.WantedCode0 = rowDT.CubeName;
                }
                else
                {
                    calc.WantedCode1 = rowDT.CubeName;
                }
            }

            calc.CalcName = GetMeasureTotalTitle(rowDTRef, rowDTCntv, Mesure);
            // Uses the same call that Cube_AddCalc applies to operand cube names.
            calc.CalcCode = Cube_Parametrer_Code_Total_Mesure(rowDT.CubeName);
            calc.MeasureCubeName = rowDT.CubeName;

            // A generic reference row takes its formatting from the counterpart row.
            if (rowDTRef.Generic)
            {
                rowDT.id_Style = InfoMesure_To_CellStyle(rowDTCntv, calc);
            }
            else
            {
                rowDT.id_Style = InfoMesure_To_CellStyle(rowDTRef, calc);
            }

            calc.ScoreVisible = ScoreVisible;
            calc.HighlightVisible = highlightVisible;
            // For MIN and MAX the highlight group is the operator set above, so base measures are
            // grouped under "SUM".
            if ((Mesure == "MIN") || (Mesure == "MAX"))
            {
                calc.HighlightGroup = calc.Operat;
            }

            // The column is shown only if the caller and the selection row both allow it.
            calc.Visible = Visible && rowDT.Visible;

            _oCube.AddCalc(calc);
        }

        /// <summary>
        /// Cube_Ajout_Mesure_Calcul
        /// </summary>
        /// <param name="rowDT"></param>
        /// <param name="Operation"></param>
        /// <param name="withCode"></param>
        /// <param name="ScoreVisible"></param>
        /// <param name="highlightVisible"></param>
        /// <param name="Visible"></param>
        /// <param name="withWantedCode"></param>
        private void Cube_AddCalc(dsCubeConfig.dtCubeMesureSelectRow rowDT, string Operation, int withCode, bool ScoreVisible, bool highlightVisible, bool Visible, bool withWantedCode)
        {
            string _CodeColumOp1 = "";
            string _CodeColumOp2 = "";
            dsCubeConfig.dtCubeMesureRow rowDTRef = null;
            dsCubeConfig.dtCubeMesureRow rowDTCntv;

            // Returns before anything else for -1, the value sent by the overloads that add no
            // calc measures.
            if (withCode == -1) return;

            //On vérifie les conditions d'application des mesures calcul
            _dt_MesureRef.FindSelectedMeasures(rowDT, out rowDTRef, out rowDTCntv);

            // No calc measure is added when measures sit on the first column level of a
            // multi-level axis, or on the second level of a three-level axis. For example, a
            // two-level axis whose Cat[0] is a measure field returns here.
            if ((_Model.Doc.AxeCol.Get_NbLevels() > 1 && _Model.Doc.AxeCol.Cat[0].IsMeasureField) ||
                (_Model.Doc.AxeCol.Get_NbLevels() == 3 && _Model.Doc.AxeCol.Cat[1].IsMeasureField)) return;

            //récupération des colonnes opérandes
            if (rowDT.CubeName_OperandA.Length > 0)
            {
                // Operand A is required: an empty name stops here and adds no column.
                _CodeColumOp1 = Cube_Parametrer_Code_Total_Mesure(rowDT.CubeName_OperandA);
            }
            else
            {
                return;
            }

            // Operand B is optional. When it is absent, its code stays empty and it gets no "*"
            // below.
            if (rowDT.CubeName_OperandB.Length > 0)
            {
                _CodeColumOp2 = Cube_Parametrer_Code_Total_Mesure(rowDT.CubeName_OperandB);
            }

            vswCubeCalc calc = new Controles.Cube.vswCubeCalc();

            calc.CalcName = GetMeasureTotalTitle(rowDTRef, rowDTCntv, Operation);

            if (withWantedCode)
            {
                if (withCode == 0)
                {
                    calc.WantedCode0 = rowDT.CubeName;
                }
                else
                {
                    calc.WantedCode1 = rowDT.CubeName;
                }
            }

            calc.UpFieldName = Operation;
            calc.CalcCode = Cube_Parametrer_Code_Total_Mesure(rowDT.CubeName);
            calc.MeasureCubeName = rowDT.CubeName; ;

            // withCode picks the level that carries the operand codes. Deeper levels get "*" when
            // that operand exists, and higher levels are left unset. For example, withCode 1 with
            // operand A "X" sets OperandA.WantedCode1 to "X" and OperandA.WantedCode2 to "*". Any
            // value other than 0, 1 or 2 sets no operand codes.
            switch (withCode)
            {
                case 0:
                    calc.OperandA.WantedCode0 = _CodeColumOp1;
                    calc.OperandB.WantedCode0 = _CodeColumOp2;
                    calc.OperandA.WantedCode1 = _CodeColumOp1.Length > 0 ? "*" : "";
                    calc.OperandB.WantedCode1 = _CodeColumOp2.Length > 0 ? "*" : "";
                    calc.OperandA.WantedCode2 = _CodeColumOp1.Length > 0 ? "*" : "";
                    calc.OperandB.WantedCode2 = _CodeColumOp2.Length > 0 ? "*" : "";
                    break;
                case 1:
                    calc.OperandA.WantedCode1 = _CodeColumOp1;
                    calc.OperandB.WantedCode1 = _CodeColumOp2;
                    calc.OperandA.WantedCode2 = _CodeColumOp1.Length > 0 ? "*" : "";
                    calc.OperandB.WantedCode2 = _CodeColumOp2.Length > 0 ? "*" : "";
                    break;
                case 2:
                    calc.OperandA.WantedCode2 = _CodeColumOp1;
                    calc.OperandB.WantedCode2 = _CodeColumOp2;
                    break;
            }

            calc.IsTotal = true;


            // The operator and expression come from the counterpart row only when the reference
            // row's operator is empty. If both are empty, the calc keeps its own defaults.
            if (rowDTRef.Operat.Length > 0)   //dans le cas des cpt il faut prendre l'operateur defini dans la source
            {
                calc.Operat = rowDTRef.Operat;
                calc.Expression = rowDTRef.Expression;
            }
            else if ((rowDTCntv != null) && (rowDTCntv.Operat.Length > 0))
            {
                calc.Operat = rowDTCntv.Operat;
                calc.Expression = rowDTCntv.Expression;
            }

            if (rowDTRef.Generic)
            {
                rowDT.id_Style = InfoMesure_To_CellStyle(rowDTCntv, calc);
            }
            else
            {
                rowDT.id_Style = InfoMesure_To_CellStyle(rowDTRef, calc);
            }

            // Set to true whatever highlightVisible holds.
            calc.HighlightVisible = true;
            if ((Operation == "MIN") || (Operation == "MAX"))
            {
                calc.HighlightGroup = calc.Operat;
            }

            calc.Visible = Visible && rowDT.Visible;

            _oCube.AddCalc(calc);
        }

        private void Cube_Ajout_Indicateur(string indicateur)
        {
            Cube_Ajout_Indicateur(indicateur, false, true, true, false);
        }

        private void Cube_Ajout_Indicateur_Aggregation(string indicateur)
        {
            Cube_Ajout_Indicateur(indicateur, false, false, false, false);
        }

        private void Cube_Ajout_Indicateur(string indicateur, bool ScoreVisible, bool highlightVisible)
        {
            Cube_Ajout_Indicateur(indicateur, ScoreVisible, highlightVisible, true, true);
        }

        private void Cube_Ajout_Indicateur_Aggregation_Libelle(string indicateur)
        {
            Cube_Ajout_Indicateur(indicateur, false, false, false, true);
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="indicateur"></param>
        /// <param name="ScoreVisible"></param>
        /// <param name="highlightVisible"></param>
        /// <param name="Visible"></param>
        /// <param name="withLibelle"></param>
        private void Cube_Ajout_Indicateur(string indicateur, bool ScoreVisible, bool highlightVisible, bool Visible, bool withLibelle)
        {
            vswCubeCalc calc = new vswCubeCalc();
            dsCubeConfig.dtCubeMesureRow rowDT;

            // Rows.Find looks up the primary key. DefaultMeasure must match a row, because rowDT
            // is read below without a null test.
            rowDT = (dsCubeConfig.dtCubeMesureRow)_dt_MesureRef.Rows.Find(_Model.Doc.ConfigTableau.DefaultMeasure);

            calc.UpFieldName = indicateur;
            calc.Operat = "%";
            calc.IsTotal = true;

            // The test ignores case, so "Moyenne" and "moy" both get code {C2}. MIN and MAX get
            // {C1} and the highlight title. Any other indicator gets {C2}, and with withLibelle
            // its category label is appended after "Total ".
            if (indicateur.ToLower().StartsWith("moy"))
            {
                calc.CalcName = _oLocal.GetText(Asy.IdRes, "%L_Total_%", "Total");
                calc.CalcCode = "{C2}";
            }
            else if (indicateur == "MIN" || indicateur == "MAX")
            {
                calc.CalcName = _oLocal.GetText(Asy.IdRes, "%L_TotalHighlight_%", "Total");
                calc.CalcCode = "{C1}";
                calc.HighlightGroup = calc.Operat;
            }
            else
            {
                calc.CalcName = _oLocal.GetText(Asy.IdRes, "%L_Total_%", "Total");
                if (withLibelle)
                {
                    calc.CalcName += " " + _App_Cube.Get_Libelle_Categorie(indicateur);
                }
                calc.CalcCode = "{C2}";
            }

            // id_Style is converted to byte before the enum cast and used as the dictionary key.
            calc.Style.Format = (VSCubeFormat)_dic_StyleMesure[(eCubeStyleMesure)(byte)rowDT.id_Style].Clone();

            if (rowDT.DecimalDigits > -1)
            {
                calc.Style.Format.DecimalDigits = rowDT.DecimalDigits;
                calc.Style.Format.Set_ExcelFormatString(_Export_SepMilliers, _Export_PointDecimal);
            }

            calc.Style.Colorization = rowDT.Colorization;

            calc.ScoreVisible = ScoreVisible;
            calc.HighlightVisible = highlightVisible;
            // Unlike the measure paths, no selection-row visibility is combined here.
            calc.Visible = Visible;

            _oCube.AddCalc(calc);
        }
    }
}
