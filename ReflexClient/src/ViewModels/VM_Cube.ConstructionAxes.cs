/*
 * Configures the _oCube control from the document's table settings, then builds it. Cube_Build
 * clears the cube and binds it to the Table_Cube table of ds_Cube. It sets localized labels, day
 * numbering and the base year. It then lays out the column axis and the row axis, and only after
 * that adds measures, report columns, ranking styles and category sorting before returning the
 * result of _oCube.Build(). Build_Column_Axis and Build_Row_Axis map up to three categories per
 * axis onto cube levels through Init_Axis_Level. Build_Column_Axis may also set
 * _LevelIndex_MesuresCalculees_Report, which the report-column steps of Cube_Build read
 * afterwards.
 */
using System;using System.Collections.Generic;using System.Linq;using System.Data;using System.Text;using System.Windows.Media;using System.ComponentModel;using System.Collections.ObjectModel;using Microsoft.VisualBasic.CompilerServices;using ReflexClient.Controles.Cube;using ReflexClient.Fenetres;using ReflexClient.Common;using System.Windows.Controls;
namespace ReflexClient.ViewModels
{
    public partial class VM_Cube : ViewModelBase
    {
        // cubebuild
        public bool Cube_Build()
        {
            bool colAxisHasGap = false;
            bool rowAxisHasGap = false;
            // Reset to -1 on every build so a value from a previous layout is not reused.
            // Build_Column_Axis sets it to 0, 1 or 2 only when it finds a measure category on the
            // column axis; otherwise the report calls below receive -1.
            _LevelIndex_MesuresCalculees_Report = -1;

            // The cube is cleared before the table and every setting are reapplied, so each call
            // to Cube_Build configures it from the start.
            _oCube.Clear();
            _oCube.CubeTable = ds_Cube.Tables["Table_Cube"];
            _oCube.DateFieldName = "C_Date";

            // LANGUE
            _oCube.EmptyCubeText.Text = _oLocal.GetText(Asy.IdRes, "13", "Aucune_donnée_disponible.");
            // Each label is read with GetText from the resource set Asy.IdRes, using a key and a
            // French default text.
            _oCube.AxisTitle.Label1 = _oLocal.GetText(Asy.IdRes, "17", "Sans titre");
            _oCube.AxisTitle.Label2 = _oLocal.GetText(Asy.IdRes, "16", "Total");
            _oCube.CubeDate.DateTimeInfo = _oLocal.DateTimeInfo;
            _oCube.CubeDate.YearLongText = _oLocal.GetText(Asy.IdRes, "12", "an");
            _oCube.CubeDate.QuarterShortText = _oLocal.GetText(Asy.IdRes, "10", "T");
            _oCube.CubeDate.QuarterLongText = _oLocal.GetText(Asy.IdRes, "10", "trimestre");
            _oCube.CubeDate.MonthLongText = _oLocal.GetText(Asy.IdRes, "10", "mois");
            _oCube.CubeDate.WeekLongText = _oLocal.GetText(Asy.IdRes, "10", "semaine");
            _oCube.CubeDate.WeekShortText = _oLocal.GetText(Asy.IdRes, "10", "S");
            _oCube.CubeDate.DayLongText = _oLocal.GetText(Asy.IdRes, "10", "jour");
            _oCube.CubeDate.DateLongText = _oLocal.GetText(Asy.IdRes, "15", "Date");

            // Messages affichés pendant la construction du cube
            _oCube.InitStepMessage = _oLocal.GetText(Asy.IdRes, "10", "Initialisation...");
            _oCube.AxesStepMessage = _oLocal.GetText(Asy.IdRes, "10", "Initialisation des axes...");
            _oCube.CubeStepMessage = _oLocal.GetText(Asy.IdRes, "10", "Remplissage des données...");
            _oCube.CalcStepMessage = _oLocal.GetText(Asy.IdRes, "10", "Calcul des totaux...");
            _oCube.SortStepMessage = _oLocal.GetText(Asy.IdRes, "10", "Tri des données...");

            // Couleur des barres fonction de :
            _oCube.ColorOrderDimension = eCubeDimension.Column;

            // Bars are coloured when the table's ColorisationBarres option is on; otherwise
            // highlighting uses the Textbox style.
            _oCube.HighlightType = _Model.Doc.ConfigTableau.ColorisationBarres ? eCubeHighlightType.Color : eCubeHighlightType.Textbox;

            // Config Date
            _oCube.CubeDate.MonthLag = _Model.Doc.ConfigTableau.Exercice_Mois;
            // Numerotation_Jours picks the day numbering. 0 gives calendar dates. 1 gives week-day
            // numbering when the document has week and day categories, and cumulative numbering
            // when it does not. Any other value gives day of year. DisplayDayAndMonth is switched
            // on only when Existe_categorie() also holds, and in the default case only when week
            // and day categories exist as well.
            switch (_Model.Doc.ConfigTableau.Numerotation_Jours)
            {
                case 0: // Date
                    _oCube.CubeDate.DayNumbering = eCubeDayNumbering.Date;
                    if (Existe_categorie())
                    {
                        _oCube.CubeDate.DisplayDayAndMonth = true;
                    }
                    break;
                case 1: // Semaine - Jour (s'il existe)
                    if (_Model.Doc.Existe_Categories_Semaine_Jour())
                    {
                        _oCube.CubeDate.DayNumbering = eCubeDayNumbering.WeekDay;
                        if (Existe_categorie())
                        {
                            _oCube.CubeDate.DisplayDayAndMonth = true;
                        }
                    }
                    else
                    {
                        _oCube.CubeDate.DayNumbering = eCubeDayNumbering.Cumulative;
                    }
                    break;
                default:
                    _oCube.CubeDate.DayNumbering = eCubeDayNumbering.DayOfYear;
                    if (_Model.Doc.Existe_Categories_Semaine_Jour() && Existe_categorie())
                    {
                        _oCube.CubeDate.DisplayDayAndMonth = true;
                    }
                    break;
            }

            // Paramètres
            if (_Model.Doc.ConfigTableau.AnneeRef_Forcee && _Model.Doc.ConfigTableau.AnneeRef > 0)
            {
                // A forced reference year is used only when it is positive, since year 0 is not a
                // valid DateTime. The base date is 1 January of that year shifted by the fiscal
                // month lag; for example, Exercice_Mois 3 gives 1 April of that year.
                _oCube.CubeDate.BaseYearDate = new DateTime(_Model.Doc.ConfigTableau.AnneeRef, 1, 1);
                _oCube.CubeDate.BaseYearDate = _oCube.CubeDate.BaseYearDate.AddMonths(_Model.Doc.ConfigTableau.Exercice_Mois);
            }
            else
            {
                // Without a forced year, the base date comes from the user's base settings.
                _oCube.CubeDate.BaseYearDate = _oBaseCliente.UserBaseSettings.Date_jour_base;
            }

            // Columns
            m_Set_Formats_Mesures();
            m_ConfigLimite();
            // The column axis is built before the row axis and before any report step, because
            // Build_Column_Axis fixes the report level index those steps pass on.
            Build_Column_Axis();

            // Rows
            Build_Row_Axis();

            // Rows > Columns (Sum individuel- Repartition ind - Cum_ind)
            if (_flag_Calcul_Existe_Categorie_Mesures)
            {
                // Measures are configured through m_CubeConfigMeasure when
                // _flag_Calcul_Existe_Categorie_Mesures is set, and through m_Add_Measure
                // otherwise.
                m_CubeConfigMeasure();
            }
            else
            {
                m_Add_Measure();
            }

            // Values
            m_CubeConfigCellWidth();

            // Filtres Mesures
            Cube_Parametrer_Score();

            // Vérifier si mesure ou premier niveau category (Sum- Cum- Repart)
            if (_Model.Doc.AxeCol.Cat[0].FieldName == "M")
            {
                // When the first column category is the measure field "M", gaps are added at level
                // 0 on the column axis report field.
                Cube_Ajouter_Ecarts(_oCube.ColumnAxis.ReportFieldName, 0);
            }
            // A gap category "G" counts only on the second or third category of an axis. These
            // flags decide whether report columns use measure-based calls at the report level
            // index or indicator-based calls.
            colAxisHasGap = _Model.Doc.AxeCol.Cat[1].FieldName == "G" || _Model.Doc.AxeCol.Cat[2].FieldName == "G";
            rowAxisHasGap = _Model.Doc.AxeRow.Cat[1].FieldName == "G" || _Model.Doc.AxeRow.Cat[2].FieldName == "G";

            // En colonnes
            if (_Model.Doc.Tableau.chk_Sum_C_Report)
            {
                // The column report sum on "C_R" goes through a measure at the report level when
                // the column axis has a gap, and through an indicator otherwise.
                if (colAxisHasGap)
                {
                    Cube_Ajout_Mesure("C_R", _LevelIndex_MesuresCalculees_Report);
                }
                else
                {
                    Cube_Ajout_Indicateur("C_R");
                }
            }
            else
            {
                // Cumul et repartition
                if (_Model.Doc.Tableau.chk_Repartition_C_Report || _Model.Doc.Tableau.chk_Cum_C_Report || _Model.Doc.Tableau.chk_RepartitionCum_C_Report)
                {
                    // Cumulative or distribution report columns need the aggregation even without
                    // a sum. It is added here only when the sum is off, so the "C_R" aggregation
                    // is never added twice.
                    if (colAxisHasGap)
                    {
                        Cube_Ajout_Mesure_Aggregation_WithoutTotalChange("C_R", _LevelIndex_MesuresCalculees_Report);
                    }
                    else
                    {
                        Cube_Ajout_Indicateur_Aggregation("C_R");
                    }
                }
            }

            // cum_c
            if (_Model.Doc.Tableau.chk_Cum_C_Report)
            {
                // Cumulative report columns add totals on "C_R", per measure at the report level
                // index when there is a gap category, and as a category total otherwise.
                if (colAxisHasGap)
                {
                    Cube_Ajouter_Totaux_Mesures("C_R", _LevelIndex_MesuresCalculees_Report);
                }
                else
                {
                    Cube_Ajouter_Total_Categorie("C_R");
                }
            }

            // Repartition_C
            if (_Model.Doc.Tableau.chk_Repartition_C_Report)
            {
                // AddTotalCalc is called with false for plain distribution and with true for
                // cumulative distribution; both can be added in the same build.
                AddTotalCalc(false);
            }

            // repartition_cum_c
            if (_Model.Doc.Tableau.chk_RepartitionCum_C_Report)
            {
                AddTotalCalc(true);
            }

            // calcul des sous total des colonnes 
            AddRowTotalCalcs();

            // En lignes
            if (_Model.Doc.Tableau.chk_Sum_R_Report)
            {
                // The row report "R_R" takes its score flag from chk_Score_R_Report and passes
                // false as the third argument. When the sum is off but
                // _flag_Calcul_Forcer_Sum_R_Report is set, an aggregation is forced instead.
                if (rowAxisHasGap)
                {
                    Cube_Ajout_Mesure("R_R", _Model.Doc.Tableau.chk_Score_R_Report, false);
                }
                else
                {
                    Cube_Ajout_Indicateur("R_R", _Model.Doc.Tableau.chk_Score_R_Report, false);
                }
            }
            else if (_flag_Calcul_Forcer_Sum_R_Report)
            {
                if (rowAxisHasGap)
                {
                    Cube_Ajout_Mesure_Aggregation("R_R");
                }
                else
                {
                    Cube_Ajout_Indicateur_Aggregation_Libelle("R_R");
                }
            }

            // TRI
            if (_Model.Doc.ConfigTableau.Classement)
            {
                // Measure style calculations are added only when ranking (Classement) is enabled.
                AddMeasureStyleCalc();
            }

            // Filtres Cat
            m_CubeConfigSort();

            // Category sorting is configured last, after every measure and calculation. The
            // boolean from _oCube.Build() becomes the result of Cube_Build.
            return _oCube.Build();
        }

        /// <summary>
        /// Maps the column categories onto ColumnLevel0 to ColumnLevel2, always with the deepest
        /// used category on ColumnLevel2. One category fills level 2, two fill levels 1 and 2, and
        /// three fill levels 0 to 2. For the two- and three-category cases it also sets score
        /// groups, gap columns and sum columns, and records the report level index.
        /// </summary>
        private void Build_Column_Axis()
        {
            int level;

            // Tous les totaux sur axe des colonnes
            if (_Model.Doc.AxeCol.Cat[1].IsFilled && !_Model.Doc.AxeCol.Cat[2].IsFilled)
            {
                Init_Axis_Level(_oCube.ColumnLevel1, _Model.Doc.AxeCol.Cat[0].FieldName);
                Init_Axis_Level(_oCube.ColumnLevel2, _Model.Doc.AxeCol.Cat[1].FieldName);

                if (_Model.Doc.AxeCol.Cat[0].IsMeasureField || _Model.Doc.AxeCol.Cat[1].IsMeasureField)
                {
                    // With two categories, a measure on either of them puts report measures at
                    // level index 1.
                    _LevelIndex_MesuresCalculees_Report = 1;
                }

                // COLUMN2
                Cube_Parametrer_Groupe_Score(_oCube.ColumnLevel2, _Model.Doc.AxeCol.Cat[0].FieldName);
                // A gap on the second category is computed against the first category's field at
                // level 1.
                if (_Model.Doc.AxeCol.Cat[1].IsGapField)
                {
                    Cube_Ajouter_Ecarts(_Model.Doc.AxeCol.Cat[0].FieldName, 1);
                }

                // SUM
                if (_Model.Doc.AxeCol.Cat[0].chk_Sum)
                {
                    // The first category's sum uses a measure with a wanted code at level 1 when
                    // that category is the measure, and an indicator otherwise.
                    if (_Model.Doc.AxeCol.Cat[0].IsMeasureField)
                    {
                        Cube_Ajout_Mesure_WithWantedCode(_Model.Doc.AxeCol.Cat[0].FieldName, 1);
                    }
                    else
                    {
                        Cube_Ajout_Indicateur(_Model.Doc.AxeCol.Cat[0].FieldName);
                    }
                }
            }
            else if (_Model.Doc.AxeCol.Cat[1].IsFilled)
            {
                Init_Axis_Level(_oCube.ColumnLevel0, _Model.Doc.AxeCol.Cat[0].FieldName);

                // 2eme niveau
                Init_Axis_Level(_oCube.ColumnLevel1, _Model.Doc.AxeCol.Cat[1].FieldName);

                // 3eme niveau
                Init_Axis_Level(_oCube.ColumnLevel2, _Model.Doc.AxeCol.Cat[2].FieldName);

                // FI
                if (_Model.Doc.AxeCol.Existe_Categorie_Mesure())
                {
                    // With three levels, any measure category on the column axis sets the report
                    // level index to 0.
                    _LevelIndex_MesuresCalculees_Report = 0;
                }

                // COLUMN1
                Cube_Parametrer_Groupe_Score(_oCube.ColumnLevel1, _Model.Doc.AxeCol.Cat[0].FieldName);

                // COLUMN2
                Cube_Parametrer_Groupe_Score(_oCube.ColumnLevel2, _Model.Doc.AxeCol.Cat[0].FieldName);
                // ColumnLevel2 gets score groups for both parent categories, while ColumnLevel1
                // gets only the first.
                Cube_Parametrer_Groupe_Score(_oCube.ColumnLevel2, _Model.Doc.AxeCol.Cat[1].FieldName);

                // Levels 1 and 2 are checked in turn, and a gap at level n is computed against the
                // category just above it. For example, a gap on Cat[2] calls Cube_Ajouter_Ecarts
                // with Cat[1]'s field and level 2.
                level = 1;
                while (level <= 2)
                {
                    if (_Model.Doc.AxeCol.Cat[level].IsGapField)
                    {
                        Cube_Ajouter_Ecarts(_Model.Doc.AxeCol.Cat[level - 1].FieldName, level);
                    }
                    level = level + 1;
                }

                // SUM
                if (_Model.Doc.AxeCol.Cat[0].chk_Sum)
                {
                    // If Cat[0] is the measure, the sum uses a wanted code at level 0. If the
                    // measure is on Cat[2], the first category's sum is a measure at level 1.
                    // Otherwise it is an indicator.
                    if (_Model.Doc.AxeCol.Cat[0].IsMeasureField)
                    {
                        Cube_Ajout_Mesure_WithWantedCode(_Model.Doc.AxeCol.Cat[0].FieldName, 0);
                    }
                    else
                    {
                        if (_Model.Doc.AxeCol.Cat[2].IsMeasureField)
                        {
                            Cube_Ajout_Mesure(_Model.Doc.AxeCol.Cat[0].FieldName, 1);
                        }
                        else
                        {
                            Cube_Ajout_Indicateur(_Model.Doc.AxeCol.Cat[0].FieldName);
                        }
                    }
                }
                // The second category's sum follows the same choice: level 0 when the measure is
                // first, a wanted code at level 1 when Cat[1] is itself the measure, and an
                // indicator otherwise.
                if (_Model.Doc.AxeCol.Cat[1].chk_Sum)
                {
                    if (_Model.Doc.AxeCol.Cat[0].IsMeasureField)
                    {
                        Cube_Ajout_Mesure_WithWantedCode(_Model.Doc.AxeCol.Cat[1].FieldName, 0);
                    }
                    else
                    {
                        if (_Model.Doc.AxeCol.Cat[1].IsMeasureField)
                        {
                            Cube_Ajout_Mesure_WithWantedCode(_Model.Doc.AxeCol.Cat[1].FieldName, 1);
                        }
                        else
                        {
                            Cube_Ajout_Indicateur(_Model.Doc.AxeCol.Cat[1].FieldName);
                        }
                    }
                }
            }
            else // only 1 category in Columns axe, no Labels or Total
            {
                // A single column category goes straight to ColumnLevel2 with no score groups,
                // gaps or sums.
                Init_Axis_Level(_oCube.ColumnLevel2, _Model.Doc.AxeCol.Cat[0].FieldName);

                // When this single category is named "Mesure", report measures go on level 2;
                // otherwise the index stays -1.
                if (_Model.Doc.AxeCol.Cat[0].FieldName == "Mesure")
                {
                    _LevelIndex_MesuresCalculees_Report = 2;
                }
            }
        }

        /// <summary>
        /// Maps row categories onto RowLevel0 to RowLevel2, deepest last as for the columns, then
        /// adds row limits and sums. Sums use a measure call when the deepest category is the
        /// measure and an indicator otherwise. When a sum is unchecked but
        /// _flag_Calcul_Forcer_Sum_R0 or _flag_Calcul_Forcer_Sum_R1 is set, an aggregation is added
        /// instead. With three levels, nothing is summed when the first category is the measure.
        /// </summary>
        private void Build_Row_Axis()
        {
            // 1 col category on axe row
            if (!_Model.Doc.AxeRow.Cat[1].IsFilled)
            {
                // One row category fills only RowLevel2, and no limits or sums are added.
                Init_Axis_Level(_oCube.RowLevel2, _Model.Doc.AxeRow.Cat[0].FieldName);
            }
            else if (_Model.Doc.AxeRow.Cat[2].IsFilled == false)
            {
                Init_Axis_Level(_oCube.RowLevel1, _Model.Doc.AxeRow.Cat[0].FieldName);
                Init_Axis_Level(_oCube.RowLevel2, _Model.Doc.AxeRow.Cat[1].FieldName);

                // limiter les lignes
                if (_oCube.RowLevel2.TopRows > 0)
                {
                    // A positive TopRows on the deepest level adds a total calc grouped on the
                    // first category with Limite_NbLignes_1. It is measure-aware when the second
                    // category is the measure.
                    if (_Model.Doc.AxeRow.Cat[1].IsMeasureField)
                    {
                        AddMeasureTotalCalcs(_Model.Doc.AxeRow.Cat[0].FieldName, _Model.Doc.ConfigTableau.Limite_NbLignes_1);
                    }
                    else
                    {
                        AddLineTotalCalcs(_Model.Doc.AxeRow.Cat[0].FieldName, _Model.Doc.ConfigTableau.Limite_NbLignes_1);
                    }
                }
                if (_Model.Doc.AxeRow.Cat[0].chk_Sum)
                {
                    if (_Model.Doc.AxeRow.Cat[1].IsMeasureField)
                    {
                        Cube_Ajout_Mesure(_Model.Doc.AxeRow.Cat[0].FieldName, _Model.Doc.AxeRow.Cat[0].chk_Score, _Model.Doc.AxeRow.Cat[0].chk_Highlight);
                    }
                    else
                    {
                        Cube_Ajout_Indicateur(_Model.Doc.AxeRow.Cat[0].FieldName, _Model.Doc.AxeRow.Cat[0].chk_Score, _Model.Doc.AxeRow.Cat[0].chk_Highlight);
                    }
                }
                else
                {
                    if (_flag_Calcul_Forcer_Sum_R0)
                    {
                        if (_Model.Doc.AxeRow.Cat[1].IsMeasureField)
                        {
                            Cube_Ajout_Mesure_Aggregation(_Model.Doc.AxeRow.Cat[0].FieldName);
                        }
                        else
                        {
                            Cube_Ajout_Indicateur_Aggregation_Libelle(_Model.Doc.AxeRow.Cat[0].FieldName);
                        }
                    }
                }
            }
            else // 3 level category on axe row
            {
                Init_Axis_Level(_oCube.RowLevel0, _Model.Doc.AxeRow.Cat[0].FieldName);
                Init_Axis_Level(_oCube.RowLevel1, _Model.Doc.AxeRow.Cat[1].FieldName);
                Init_Axis_Level(_oCube.RowLevel2, _Model.Doc.AxeRow.Cat[2].FieldName);

                // limiter les lignes
                if (_oCube.RowLevel1.TopRows > 0)
                {
                    // With three levels, the measure-aware limit is chosen when field "J" is on
                    // the second or third category. Limits on RowLevel1 group on Cat[0] with
                    // Limite_NbLignes_1; limits on RowLevel2 group on Cat[1] with
                    // Limite_NbLignes_2, and the latter checks only Cat[2] for "J".
                    if (_Model.Doc.AxeRow.Cat[1].FieldName == "J" || _Model.Doc.AxeRow.Cat[2].FieldName == "J")
                    {
                        AddMeasureTotalCalcs(_Model.Doc.AxeRow.Cat[0].FieldName, _Model.Doc.ConfigTableau.Limite_NbLignes_1);
                    }
                    else
                    {
                        AddLineTotalCalcs(_Model.Doc.AxeRow.Cat[0].FieldName, _Model.Doc.ConfigTableau.Limite_NbLignes_1);
                    }
                }
                if (_oCube.RowLevel2.TopRows > 0)
                {
                    if (_Model.Doc.AxeRow.Cat[2].FieldName == "J")
                    {
                        AddMeasureTotalCalcs(_Model.Doc.AxeRow.Cat[1].FieldName, _Model.Doc.ConfigTableau.Limite_NbLignes_2);
                    }
                    else
                    {
                        AddLineTotalCalcs(_Model.Doc.AxeRow.Cat[1].FieldName, _Model.Doc.ConfigTableau.Limite_NbLignes_2);
                    }
                }
                if (_Model.Doc.AxeRow.Cat[0].chk_Sum)
                {
                    // No first-level sum or forced aggregation is added when the first row
                    // category is itself the measure.
                    if (!_Model.Doc.AxeRow.Cat[0].IsMeasureField)
                    {
                        if (_Model.Doc.AxeRow.Cat[2].IsMeasureField)
                        {
                            Cube_Ajout_Mesure(_Model.Doc.AxeRow.Cat[0].FieldName, _Model.Doc.AxeRow.Cat[0].chk_Score, _Model.Doc.AxeRow.Cat[0].chk_Highlight);
                        }
                        else
                        {
                            Cube_Ajout_Indicateur(_Model.Doc.AxeRow.Cat[0].FieldName, _Model.Doc.AxeRow.Cat[0].chk_Score, _Model.Doc.AxeRow.Cat[0].chk_Highlight);
                        }
                    }
                }
                else
                {
                    if (_flag_Calcul_Forcer_Sum_R0)
                    {
                        if (!_Model.Doc.AxeRow.Cat[0].IsMeasureField)
                        {
                            if (_Model.Doc.AxeRow.Cat[2].IsMeasureField)
                            {
                                Cube_Ajout_Mesure_Aggregation(_Model.Doc.AxeRow.Cat[0].FieldName);
                            }
                            else
                            {
                                Cube_Ajout_Indicateur_Aggregation_Libelle(_Model.Doc.AxeRow.Cat[0].FieldName);
                            }
                        }
                    }
                }
                if (_Model.Doc.AxeRow.Cat[1].chk_Sum)
                {
                    if (!_Model.Doc.AxeRow.Cat[0].IsMeasureField)
                    {
                        // The second-level sum is always an indicator, even when Cat[2] is the
                        // measure.
                        Cube_Ajout_Indicateur(_Model.Doc.AxeRow.Cat[1].FieldName, _Model.Doc.AxeRow.Cat[1].chk_Score, _Model.Doc.AxeRow.Cat[1].chk_Highlight);
                    }
                }
                else
                {
                    if (_flag_Calcul_Forcer_Sum_R1)
                    {
                        if (!_Model.Doc.AxeRow.Cat[0].IsMeasureField)
                        {
                            Cube_Ajout_Indicateur_Aggregation_Libelle(_Model.Doc.AxeRow.Cat[1].FieldName);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Copies a category's definition from _dt_CatRef onto a cube level; Rows.Find looks the
        /// field name up by primary key. IsFiltered is reset, then set as soon as any category
        /// listed by Get_Liste_Categories_Filtrage for this field is filtered, so a level can show
        /// as filtered because of a related category. Graph categories lose their score group flag,
        /// while others keep the IsScoreGroup value they already had.
        /// </summary>
        private void Init_Axis_Level(vswCubeAxisLevel level, string fieldName)
        {
            Common.dsCubeConfig.dtCubeCategorieRow catRow = null;

            catRow = (Common.dsCubeConfig.dtCubeCategorieRow)_dt_CatRef.Rows.Find(fieldName);
            level.FieldName = fieldName;
            level.DisplayFieldName = catRow.DisplayName;
            level.LongName = _App_Cube.Get_Libelle_Categorie_Singulier(fieldName);
            level.IsFilterable = catRow.IsFilterable;

            // filtre appliqué dans le cube
            level.IsFiltered = false;
            // The loop stops at the first filtered category, since one is enough to mark the
            // level.
            foreach (string filterCat in _App_Cube.Get_Liste_Categories_Filtrage(catRow.FieldName))
            {
                if (((Common.dsCubeConfig.dtCubeCategorieRow)_dt_CatRef.Rows.Find(filterCat)).IsFiltered)
                {
                    level.IsFiltered = true;
                    break;
                }
            }
            level.TitleDisplay = (Common.eCubeTitleDisplay)catRow.TitleDisplay;

            if (Est_categorie_graphique(fieldName))
            {
                level.IsScoreGroup = false;
            }
        }
    }
}
