/*
 * Builds the cube's calculated columns and its score and highlight settings from the document's
 * column and row axis configuration, adding each calc to _oCube through AddCalc.
 * Cube_Ajouter_Totaux_Mesures adds one addition total per visible selected measure,
 * Cube_Ajouter_Total_Categorie adds a grand total for a category based on the default measure, and
 * Cube_Ajouter_Ecarts adds value and/or percentage differences according to the flags stored for a
 * column category. In every calc builder, which WantedCode slots of the operands are set depends
 * on how many column categories are filled (Cat[1] and Cat[2]). Cube_Parametrer_Score,
 * Cube_Parametrer_Groupe_Score and Cube_Parametrer_Plages_Score then set the score dimension,
 * visibility, year grouping and VU-meter thresholds from the row axis and table configuration.
 */
using ReflexCube;
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows;
using System.Windows.Controls;
using ReflexClient.AppLayer;
using ReflexClient.Controles;
using ReflexClient.Controles.Cube;
using ReflexClient.Fenetres;
using ReflexClient.Common;
using static ReflexClient.Common.dsCubeConfig;

namespace ReflexClient.ViewModels
{
    public partial class VM_Cube :ViewModelBase
    {
        #region Définition des opérations CUBE
        /// <summary>
        /// Walks the selected measures and adds an addition calc for each one that has a style,
        /// skipping any whose total code the cube already holds, so calling it again with the same
        /// selection adds no second total under that code.
        /// </summary>
        private void Cube_Ajouter_Totaux_Mesures(string fieldName, int categorie)
        {
            int index = 0;
            // Only rows whose Visible column is true take part, and they are visited in the order
            // of their Position column, so totals are added in display order.
            DataRow[] lignes = _dt_MesureSelectFull.Select(_dt_MesureSelectFull.VisibleColumn.ColumnName + " = True", _dt_MesureSelectFull.PositionColumn.ColumnName);
            while (index < lignes.Length)
            {
                dtCubeMesureSelectRow selection = (dtCubeMesureSelectRow)lignes[index];
                dtCubeMesureRow mesure;
                dtCubeMesureRow mesureDetail;
                // FindSelectedMeasures returns the main measure and a detail measure; for a
                // generic measure the detail one supplies the second part of the name and the
                // style.
                _dt_MesureRef.FindSelectedMeasures(selection, out mesure, out mesureDetail);
                // Measures whose id_Style is 0 get no total column.
                if (mesure.id_Style != 0)
                {
                    string codeTotal;
                    // The code is computed and assigned inside the condition, so codeTotal holds
                    // the value from Cube_Parametrer_Code_Total_Mesure whether or not a calc
                    // already exists.
                    if (!_oCube.ExistsCalc(codeTotal = Cube_Parametrer_Code_Total_Mesure(selection.CubeName)))
                    {
                        var calc = new vswCubeCalc
                        {
                            UpFieldName = fieldName
                        };
                        // Generic measures append the detail measure's name, giving names of the
                        // form "<total label>_<measure>_<detail>" instead of "<total
                        // label>_<measure>".
                        if (mesure.Generic)
                        {
                            calc.CalcName = _oLocal.GetText(Asy.IdRes, "COLCO", "CUBECOLCO1", "Total " + _App_Cube.Get_Libelle_Categorie(fieldName)) + "_" + mesure.MeasureName + "_" + mesureDetail.MeasureName;
                        }
                        else
                        {
                            calc.CalcName = _oLocal.GetText(Asy.IdRes, "COLCO", "CUBECOLCO1", "Total " + _App_Cube.Get_Libelle_Categorie(fieldName)) + "_" + mesure.MeasureName;
                        }
                        calc.CalcCode = vswCubeCalc._CONSTANTBYFIELDPREFIXE + selection.CubeName;
                        calc.Operat = vswCubeCalc._ADD;
                        // The total code goes in the deepest filled column slot and the slots
                        // below it are marked undefined; for example with only Cat[0] filled only
                        // WantedCode2 is set, while with all three filled WantedCode0 gets the
                        // code and slots 1 and 2 get _UNDEFINED.
                        if (!_Model.Doc.AxeCol.Cat[1].IsFilled)
                        {
                            calc.OperandA.WantedCode2 = codeTotal;
                        }
                        else if (!_Model.Doc.AxeCol.Cat[2].IsFilled)
                        {
                            calc.OperandA.WantedCode1 = codeTotal;
                            calc.OperandA.WantedCode2 = vswCubeCalc._UNDEFINED;
                        }
                        else
                        {
                            calc.OperandA.WantedCode0 = codeTotal;
                            calc.OperandA.WantedCode1 = vswCubeCalc._UNDEFINED;
                            calc.OperandA.WantedCode2 = vswCubeCalc._UNDEFINED;
                        }
                        calc.MeasureCubeName = selection.CubeName;
                        if (mesure.Generic)
                        {
                            // The style id returned for the measure (the detail measure when
                            // generic) is written back onto the selection row, so the row carries
                            // the style used for this total.
                            selection.id_Style = InfoMesure_To_CellStyle(mesureDetail, calc);
                        }
                        else
                        {
                            selection.id_Style = InfoMesure_To_CellStyle(mesure, calc);
                        }
                        calc.ScoreVisible = false;
                        calc.HighlightVisible = true;
                        // The total follows the visibility of its selection row; since only
                        // visible rows are selected above, it is true here.
                        calc.Visible = selection.Visible;
                        // Using the operator as highlight group puts every addition total in the
                        // same highlight group.
                        calc.HighlightGroup = calc.Operat;
                        _oCube.AddCalc(calc);
                    }
                }
                index++;
            }
        }
        /// <summary>
        /// Adds one grand-total calc for the category, based on the document's default measure, and
        /// adds nothing when that measure has no style.
        /// </summary>
        private void Cube_Ajouter_Total_Categorie(string fieldName)
        {
            // Rows.Find looks the default measure up by the table's primary key.
            dtCubeMesureRow mesure = (dtCubeMesureRow)_dt_MesureRef.Rows.Find(_Model.Doc.ConfigTableau.DefaultMeasure);
            if (mesure.id_Style == 0)
            {
                return;
            }
            vswCubeCalc vswCubeCalc = new vswCubeCalc();
            vswCubeCalc.UpFieldName = fieldName;
            vswCubeCalc.CalcName = _oLocal.GetText(Asy.IdRes, "CUBE1", "CUBECOL1", "Total général des " + _App_Cube.Get_Libelle_Categorie(fieldName));
            // The CT0 field gets the plain constant-calc code; any other field gets the by-field
            // prefix alone, with no cube name appended as in the per-measure totals.
            if (fieldName == "CT0")
            {
                vswCubeCalc.CalcCode = vswCubeCalc._CONSTANTCALC;
            }
            else
            {
                vswCubeCalc.CalcCode = vswCubeCalc._CONSTANTBYFIELDPREFIXE;
            }
            vswCubeCalc.Operat = vswCubeCalc._ADD;
            // Unlike the per-measure totals, every slot down to the deepest filled column category
            // is set to _UNDEFINED; with all three filled, slots 0, 1 and 2 all are.
            if (!_Model.Doc.AxeCol.Cat[1].IsFilled)
            {
                vswCubeCalc.OperandA.WantedCode2 = vswCubeCalc._UNDEFINED;
            }
            else if (!_Model.Doc.AxeCol.Cat[2].IsFilled)
            {
                vswCubeCalc.OperandA.WantedCode1 = vswCubeCalc._UNDEFINED;
                vswCubeCalc.OperandA.WantedCode2 = vswCubeCalc._UNDEFINED;
            }
            else
            {
                vswCubeCalc.OperandA.WantedCode0 = vswCubeCalc._UNDEFINED;
                vswCubeCalc.OperandA.WantedCode1 = vswCubeCalc._UNDEFINED;
                vswCubeCalc.OperandA.WantedCode2 = vswCubeCalc._UNDEFINED;
            }
            // The format comes from the style dictionary keyed by the measure's style and is
            // cloned before its digits and Excel string are adjusted for this calc.
            vswCubeCalc.Style.Format = (VSCubeFormat)_dic_StyleMesure[(eCubeStyleMesure)mesure.id_Style].Clone();
            vswCubeCalc.Style.Format.DecimalDigits = mesure.DecimalDigits;
            // A DecimalDigits of -1 keeps the format without an Excel format string; 0 or more
            // builds one using the export thousands and decimal separators.
            if (mesure.DecimalDigits > -1)
            {
                vswCubeCalc.Style.Format.Set_ExcelFormatString(_Export_SepMilliers, _Export_PointDecimal);
            }
            vswCubeCalc.Style.Colorization = mesure.Colorization;
            vswCubeCalc.ScoreVisible = false;
            vswCubeCalc.HighlightVisible = true;
            vswCubeCalc.Visible = true;
            vswCubeCalc.HighlightGroup = vswCubeCalc.Operat;
            _oCube.AddCalc(vswCubeCalc);
        }
        /// <summary>
        /// Reads the difference flags for the given column category and adds the value difference
        /// before the percentage difference when both are set.
        /// </summary>
        private void Cube_Ajouter_Ecarts(string fieldName, int categorie)
        {
            // cbo_SortName is parsed as eCubeEcart; an unknown or empty text gives Aucun and no
            // difference is added, while a comma-separated list such as "VariationValeur,
            // VariationPourcentage" sets both flags.
            eCubeEcart ecarts = Enum.TryParse<eCubeEcart>(_Model.Doc.AxeCol.Cat[categorie].cbo_SortName, out var ecartLu) ? ecartLu : eCubeEcart.Aucun;
            if (ecarts.HasFlag(eCubeEcart.VariationValeur))
            {
                Cube_Ajouter_Ecart(fieldName, categorie, pourcentage: false);
            }
            if (ecarts.HasFlag(eCubeEcart.VariationPourcentage))
            {
                Cube_Ajouter_Ecart(fieldName, categorie, pourcentage: true);
            }
        }
        /// <summary>
        /// Builds one difference calc between the operands tagged OPERANDE_A and OPERANDE_B, either
        /// as a value (operator "-") or as a percentage (operator "%").
        /// </summary>
        private void Cube_Ajouter_Ecart(string fieldName, int categorie, bool pourcentage)
        {
            dtCubeMesureRow dtCubeMesureRow = (dtCubeMesureRow)_dt_MesureRef.Rows.Find(_Model.Doc.ConfigTableau.DefaultMeasure);
            var vswCubeCalc = new vswCubeCalc
            {
                UpFieldName = fieldName
            };
            // MustBeDuplicated is set for both kinds of difference.
            vswCubeCalc.MustBeDuplicated = true;
            if (pourcentage)
            {
                vswCubeCalc.CalcName = _oLocal.GetText(Asy.IdRes, "COLCO", "CUBECOLCOV1");
            }
            else
            {
                vswCubeCalc.CalcName = _oLocal.GetText(Asy.IdRes, "COLCO", "CUBECOLCO2");
            }
            if (pourcentage)
            {
                // The percentage difference uses the shared percentage style with a sign always
                // shown and the default measure's colorization, and marks its format as having
                // priority.
                vswCubeCalc.CalcCode = "ECARTPCT";
                vswCubeCalc.Operat = "%";
                vswCubeCalc.StyleMustBeDuplicated = false;
                vswCubeCalc.Style.Format = (VSCubeFormat)_dic_StyleMesure[eCubeStyleMesure.Pourcentage].Clone();
                vswCubeCalc.Style.Format.Sign = eCubeSign.Toujours;
                vswCubeCalc.Style.Colorization = dtCubeMesureRow.Colorization;
                vswCubeCalc.IsPriorityFormat = true;
            }
            else
            {
                // The value difference sets StyleMustBeDuplicated and receives no format of its
                // own here.
                vswCubeCalc.CalcCode = "ECARTVAL";
                vswCubeCalc.Operat = "-";
                vswCubeCalc.StyleMustBeDuplicated = true;
            }
            vswCubeCalc.IsVisibleInGraph = false;
            // Slot choice: with Cat[1] empty slot 2 is used; with all three filled the slot equals
            // categorie; with two filled, categorie 1 uses slot 2 and any other uses slot 1, so
            // for categorie 0 and categories 0 and 1 filled, WantedCode1 gets the operand tags.
            if (!_Model.Doc.AxeCol.Cat[1].IsFilled)
            {
                vswCubeCalc.OperandA.WantedCode2 = "OPERANDE_A";
                vswCubeCalc.OperandB.WantedCode2 = "OPERANDE_B";
            }
            else
            {
                if (_Model.Doc.AxeCol.Cat[2].IsFilled)
                {
                    vswCubeCalc.OperandA.WantedCode[categorie] = "OPERANDE_A";
                    vswCubeCalc.OperandB.WantedCode[categorie] = "OPERANDE_B";
                }
                else if (categorie == 1)
                {
                    vswCubeCalc.OperandA.WantedCode2 = "OPERANDE_A";
                    vswCubeCalc.OperandB.WantedCode2 = "OPERANDE_B";
                }
                else
                {
                    vswCubeCalc.OperandA.WantedCode1 = "OPERANDE_A";
                    vswCubeCalc.OperandB.WantedCode1 = "OPERANDE_B";
                }
            }
            vswCubeCalc.ScoreVisible = false;
            vswCubeCalc.HighlightVisible = true;
            vswCubeCalc.Visible = true;
            // Grouping the highlight by CalcCode keeps ECARTVAL and ECARTPCT columns in separate
            // highlight groups.
            vswCubeCalc.HighlightGroup = vswCubeCalc.CalcCode;
            _oCube.AddCalc(vswCubeCalc);
        }
        private void Cube_Parametrer_Score()
        {
            // Score settings are applied only when the columns contain a graphic category and at
            // least one row category or the report option asks for a score; the highlight setting
            // below applies in every case.
            if (Colonnes_contiennent_categorie_graphique() && (_Model.Doc.AxeRow.Cat[0].chk_Score || _Model.Doc.AxeRow.Cat[1].chk_Score || _Model.Doc.AxeRow.Cat[2].chk_Score || _Model.Doc.Tableau.chk_Score_R_Report))
            {
                _oCube.ScoreDimension = eCubeDimension.Column;
                // The flag read depends on the filled row categories: with Cat[1] filled Cat[0]'s
                // flag is used, with only Cat[2] filled Cat[1]'s, otherwise Cat[2]'s.
                if (_Model.Doc.AxeRow.Cat[1].IsFilled)
                {
                    _oCube.ScoreVisible = _Model.Doc.AxeRow.Cat[0].chk_Score;
                }
                else if (_Model.Doc.AxeRow.Cat[2].IsFilled)
                {
                    _oCube.ScoreVisible = _Model.Doc.AxeRow.Cat[1].chk_Score;
                }
                else
                {
                    _oCube.ScoreVisible = _Model.Doc.AxeRow.Cat[2].chk_Score;
                }
                // Score ranges are set only when one of the three row categories is the CT0 field.
                if (_Model.Doc.AxeRow.Cat[0].FieldName == "CT0" || _Model.Doc.AxeRow.Cat[1].FieldName == "CT0" || _Model.Doc.AxeRow.Cat[2].FieldName == "CT0")
                {
                    Cube_Parametrer_Plages_Score(_oCube.Score);
                }
            }
            // Highlight follows the same category choice as ScoreVisible, using chk_Highlight
            // instead of chk_Score.
            if (_Model.Doc.AxeRow.Cat[1].IsFilled)
            {
                _oCube.Highlight = _Model.Doc.AxeRow.Cat[0].chk_Highlight;
            }
            else if (_Model.Doc.AxeRow.Cat[2].IsFilled)
            {
                _oCube.Highlight = _Model.Doc.AxeRow.Cat[1].chk_Highlight;
            }
            else
            {
                _oCube.Highlight = _Model.Doc.AxeRow.Cat[2].chk_Highlight;
            }
        }
        private void Cube_Parametrer_Groupe_Score(vswCubeAxisLevel niveau, string regroupement)
        {
            // Only ANNEE or MOIS-prefixed groupings on fields starting with A or S are affected;
            // any other level keeps its IsScoreGroup value.
            if ((regroupement == "ANNEE" || regroupement.StartsWith("MOIS")) && (niveau.FieldName.StartsWith("A") || niveau.FieldName.StartsWith("S")))
            {
                niveau.IsScoreGroup = _Model.Doc.ConfigTableau.Score_CompAnnee;
            }
        }
        private void Cube_Parametrer_Plages_Score(vswCubeScore score)
        {
            // Values below the first threshold use image 1, and the four configured progression
            // thresholds map to images 2 to 5 in order.
            score.ScoreType = eCubeScoreType.VUMeter;
            score.BaseImageIndex = 0;
            score.SetLowRange(1);
            score.AddRange(_Model.Doc.ConfigTableau.Score_Progression2, 2);
            score.AddRange(_Model.Doc.ConfigTableau.Score_Progression3, 3);
            score.AddRange(_Model.Doc.ConfigTableau.Score_Progression4, 4);
            score.AddRange(_Model.Doc.ConfigTableau.Score_Progression5, 5);
        }
        #endregion
    }
}
