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
            fi = -1;

            ei.Clear();
            ei.CubeTable = ds_Cube.Tables["Table_Cube"];
            ei.DateFieldName = "C_Date";

            // LANGUE
            ei.EmptyCubeText.Text = _oLocal.GetText(Asy.IdRes, "13", "Aucune_donnée_disponible.");
            ei.AxisTitle.Label1 = _oLocal.GetText(Asy.IdRes, "17", "Sans titre");
            ei.AxisTitle.Label2 = _oLocal.GetText(Asy.IdRes, "16", "Total");
            ei.CubeDate.DateTimeInfo = _oLocal.DateTimeInfo;
            ei.CubeDate.YearLongText = _oLocal.GetText(Asy.IdRes, "12", "an");
            ei.CubeDate.QuarterShortText = _oLocal.GetText(Asy.IdRes, "10", "T");
            ei.CubeDate.QuarterLongText = _oLocal.GetText(Asy.IdRes, "10", "trimestre");
            ei.CubeDate.MonthLongText = _oLocal.GetText(Asy.IdRes, "10", "mois");
            ei.CubeDate.WeekLongText = _oLocal.GetText(Asy.IdRes, "10", "semaine");
            ei.CubeDate.WeekShortText = _oLocal.GetText(Asy.IdRes, "10", "S");
            ei.CubeDate.DayLongText = _oLocal.GetText(Asy.IdRes, "10", "jour");
            ei.CubeDate.DateLongText = _oLocal.GetText(Asy.IdRes, "15", "Date");

            // Messages affichés pendant la construction du cube
            ei.InitStepMessage = _oLocal.GetText(Asy.IdRes, "10", "Initialisation...");
            ei.AxesStepMessage = _oLocal.GetText(Asy.IdRes, "10", "Initialisation des axes...");
            ei.CubeStepMessage = _oLocal.GetText(Asy.IdRes, "10", "Remplissage des données...");
            ei.CalcStepMessage = _oLocal.GetText(Asy.IdRes, "10", "Calcul des totaux...");
            ei.SortStepMessage = _oLocal.GetText(Asy.IdRes, "10", "Tri des données...");

            // Couleur des barres fonction de :
            ei.ColorOrderDimension = eCubeDimension.Column;

            ei.HighlightType = _Model.Doc.ConfigTableau.ColorisationBarres ? eCubeHighlightType.Color : eCubeHighlightType.Textbox;

            // Config Date
            ei.CubeDate.MonthLag = _Model.Doc.ConfigTableau.Exercice_Mois;
            switch (_Model.Doc.ConfigTableau.Numerotation_Jours)
            {
                case 0: // Date
                    ei.CubeDate.DayNumbering = eCubeDayNumbering.Date;
                    if (br())
                    {
                        ei.CubeDate.DisplayDayAndMonth = true;
                    }
                    break;
                case 1: // Semaine - Jour (s'il existe)
                    if (_Model.Doc.Existe_Categories_Semaine_Jour())
                    {
                        ei.CubeDate.DayNumbering = eCubeDayNumbering.WeekDay;
                        if (br())
                        {
                            ei.CubeDate.DisplayDayAndMonth = true;
                        }
                    }
                    else
                    {
                        ei.CubeDate.DayNumbering = eCubeDayNumbering.Cumulative;
                    }
                    break;
                default:
                    ei.CubeDate.DayNumbering = eCubeDayNumbering.DayOfYear;
                    if (_Model.Doc.Existe_Categories_Semaine_Jour() && br())
                    {
                        ei.CubeDate.DisplayDayAndMonth = true;
                    }
                    break;
            }

            // Paramètres
            if (_Model.Doc.ConfigTableau.AnneeRef_Forcee && _Model.Doc.ConfigTableau.AnneeRef > 0)
            {
                ei.CubeDate.BaseYearDate = new DateTime(_Model.Doc.ConfigTableau.AnneeRef, 1, 1);
                ei.CubeDate.BaseYearDate = ei.CubeDate.BaseYearDate.AddMonths(_Model.Doc.ConfigTableau.Exercice_Mois);
            }
            else
            {
                ei.CubeDate.BaseYearDate = _oBaseCliente.UserBaseSettings.Date_jour_base;
            }

            // Columns
            ag();
            af();
            Build_Column_Axis();

            // Rows
            Build_Row_Axis();

            // Rows > Columns (Sum individuel- Repartition ind - Cum_ind)
            if (_flag_Calcul_Existe_Categorie_Mesures)
            {
                ai();
            }
            else
            {
                ah();
            }

            // Values
            ae();

            // Filtres Mesures
            bf();

            // Vérifier si mesure ou premier niveau category (Sum- Cum- Repart)
            if (_Model.Doc.AxeCol.Cat[0].FieldName == "M")
            {
                bd(ei.ColumnAxis.ReportFieldName, 0);
            }
            colAxisHasGap = _Model.Doc.AxeCol.Cat[1].FieldName == "G" || _Model.Doc.AxeCol.Cat[2].FieldName == "G";
            rowAxisHasGap = _Model.Doc.AxeRow.Cat[1].FieldName == "G" || _Model.Doc.AxeRow.Cat[2].FieldName == "G";

            // En colonnes
            if (_Model.Doc.Tableau.chk_Sum_C_Report)
            {
                if (colAxisHasGap)
                {
                    ao("C_R", fi);
                }
                else
                {
                    aw("C_R");
                }
            }
            else
            {
                // Cumul et repartition
                if (_Model.Doc.Tableau.chk_Repartition_C_Report || _Model.Doc.Tableau.chk_Cum_C_Report || _Model.Doc.Tableau.chk_RepartitionCum_C_Report)
                {
                    if (colAxisHasGap)
                    {
                        aq("C_R", fi);
                    }
                    else
                    {
                        ax("C_R");
                    }
                }
            }

            // cum_c
            if (_Model.Doc.Tableau.chk_Cum_C_Report)
            {
                if (colAxisHasGap)
                {
                    bb("C_R", fi);
                }
                else
                {
                    bc("C_R");
                }
            }

            // Repartition_C
            if (_Model.Doc.Tableau.chk_Repartition_C_Report)
            {
                bi(false);
            }

            // repartition_cum_c
            if (_Model.Doc.Tableau.chk_RepartitionCum_C_Report)
            {
                bi(true);
            }

            // calcul des sous total des colonnes 
            bl();

            // En lignes
            if (_Model.Doc.Tableau.chk_Sum_R_Report)
            {
                if (rowAxisHasGap)
                {
                    ar("R_R", _Model.Doc.Tableau.chk_Score_R_Report, false);
                }
                else
                {
                    ay("R_R", _Model.Doc.Tableau.chk_Score_R_Report, false);
                }
            }
            else if (_flag_Calcul_Forcer_Sum_R_Report)
            {
                if (rowAxisHasGap)
                {
                    @as("R_R");
                }
                else
                {
                    az("R_R");
                }
            }

            // TRI
            if (_Model.Doc.ConfigTableau.Classement)
            {
                bk();
            }

            // Filtres Cat
            ad();

            return ei.Build();
        }

        private void Build_Column_Axis()
        {
            int level;

            // Tous les totaux sur axe des colonnes
            if (_Model.Doc.AxeCol.Cat[1].IsFilled && !_Model.Doc.AxeCol.Cat[2].IsFilled)
            {
                Init_Axis_Level(ei.ColumnLevel1, _Model.Doc.AxeCol.Cat[0].FieldName);
                Init_Axis_Level(ei.ColumnLevel2, _Model.Doc.AxeCol.Cat[1].FieldName);

                if (_Model.Doc.AxeCol.Cat[0].IsMeasureField || _Model.Doc.AxeCol.Cat[1].IsMeasureField)
                {
                    fi = 1;
                }

                // COLUMN2
                bg(ei.ColumnLevel2, _Model.Doc.AxeCol.Cat[0].FieldName);
                if (_Model.Doc.AxeCol.Cat[1].IsGapField)
                {
                    bd(_Model.Doc.AxeCol.Cat[0].FieldName, 1);
                }

                // SUM
                if (_Model.Doc.AxeCol.Cat[0].chk_Sum)
                {
                    if (_Model.Doc.AxeCol.Cat[0].IsMeasureField)
                    {
                        ap(_Model.Doc.AxeCol.Cat[0].FieldName, 1);
                    }
                    else
                    {
                        aw(_Model.Doc.AxeCol.Cat[0].FieldName);
                    }
                }
            }
            else if (_Model.Doc.AxeCol.Cat[1].IsFilled)
            {
                Init_Axis_Level(ei.ColumnLevel0, _Model.Doc.AxeCol.Cat[0].FieldName);

                // 2eme niveau
                Init_Axis_Level(ei.ColumnLevel1, _Model.Doc.AxeCol.Cat[1].FieldName);

                // 3eme niveau
                Init_Axis_Level(ei.ColumnLevel2, _Model.Doc.AxeCol.Cat[2].FieldName);

                // FI
                if (_Model.Doc.AxeCol.Existe_Categorie_Mesure())
                {
                    fi = 0;
                }

                // COLUMN1
                bg(ei.ColumnLevel1, _Model.Doc.AxeCol.Cat[0].FieldName);

                // COLUMN2
                bg(ei.ColumnLevel2, _Model.Doc.AxeCol.Cat[0].FieldName);
                bg(ei.ColumnLevel2, _Model.Doc.AxeCol.Cat[1].FieldName);

                level = 1;
                while (level <= 2)
                {
                    if (_Model.Doc.AxeCol.Cat[level].IsGapField)
                    {
                        bd(_Model.Doc.AxeCol.Cat[level - 1].FieldName, level);
                    }
                    level = level + 1;
                }

                // SUM
                if (_Model.Doc.AxeCol.Cat[0].chk_Sum)
                {
                    if (_Model.Doc.AxeCol.Cat[0].IsMeasureField)
                    {
                        ap(_Model.Doc.AxeCol.Cat[0].FieldName, 0);
                    }
                    else
                    {
                        if (_Model.Doc.AxeCol.Cat[2].IsMeasureField)
                        {
                            ao(_Model.Doc.AxeCol.Cat[0].FieldName, 1);
                        }
                        else
                        {
                            aw(_Model.Doc.AxeCol.Cat[0].FieldName);
                        }
                    }
                }
                if (_Model.Doc.AxeCol.Cat[1].chk_Sum)
                {
                    if (_Model.Doc.AxeCol.Cat[0].IsMeasureField)
                    {
                        ap(_Model.Doc.AxeCol.Cat[1].FieldName, 0);
                    }
                    else
                    {
                        if (_Model.Doc.AxeCol.Cat[1].IsMeasureField)
                        {
                            ap(_Model.Doc.AxeCol.Cat[1].FieldName, 1);
                        }
                        else
                        {
                            aw(_Model.Doc.AxeCol.Cat[1].FieldName);
                        }
                    }
                }
            }
            else // only 1 category in Columns axe, no Labels or Total
            {
                Init_Axis_Level(ei.ColumnLevel2, _Model.Doc.AxeCol.Cat[0].FieldName);

                if (_Model.Doc.AxeCol.Cat[0].FieldName == "Mesure")
                {
                    fi = 2;
                }
            }
        }

        private void Build_Row_Axis()
        {
            // 1 col category on axe row
            if (!_Model.Doc.AxeRow.Cat[1].IsFilled)
            {
                Init_Axis_Level(ei.RowLevel2, _Model.Doc.AxeRow.Cat[0].FieldName);
            }
            else if (_Model.Doc.AxeRow.Cat[2].IsFilled == false)
            {
                Init_Axis_Level(ei.RowLevel1, _Model.Doc.AxeRow.Cat[0].FieldName);
                Init_Axis_Level(ei.RowLevel2, _Model.Doc.AxeRow.Cat[1].FieldName);

                // limiter les lignes
                if (ei.RowLevel2.TopRows > 0)
                {
                    if (_Model.Doc.AxeRow.Cat[1].IsMeasureField)
                    {
                        bn(_Model.Doc.AxeRow.Cat[0].FieldName, _Model.Doc.ConfigTableau.Limite_NbLignes_1);
                    }
                    else
                    {
                        bm(_Model.Doc.AxeRow.Cat[0].FieldName, _Model.Doc.ConfigTableau.Limite_NbLignes_1);
                    }
                }
                if (_Model.Doc.AxeRow.Cat[0].chk_Sum)
                {
                    if (_Model.Doc.AxeRow.Cat[1].IsMeasureField)
                    {
                        ar(_Model.Doc.AxeRow.Cat[0].FieldName, _Model.Doc.AxeRow.Cat[0].chk_Score, _Model.Doc.AxeRow.Cat[0].chk_Highlight);
                    }
                    else
                    {
                        ay(_Model.Doc.AxeRow.Cat[0].FieldName, _Model.Doc.AxeRow.Cat[0].chk_Score, _Model.Doc.AxeRow.Cat[0].chk_Highlight);
                    }
                }
                else
                {
                    if (_flag_Calcul_Forcer_Sum_R0)
                    {
                        if (_Model.Doc.AxeRow.Cat[1].IsMeasureField)
                        {
                            @as(_Model.Doc.AxeRow.Cat[0].FieldName);
                        }
                        else
                        {
                            az(_Model.Doc.AxeRow.Cat[0].FieldName);
                        }
                    }
                }
            }
            else // 3 level category on axe row
            {
                Init_Axis_Level(ei.RowLevel0, _Model.Doc.AxeRow.Cat[0].FieldName);
                Init_Axis_Level(ei.RowLevel1, _Model.Doc.AxeRow.Cat[1].FieldName);
                Init_Axis_Level(ei.RowLevel2, _Model.Doc.AxeRow.Cat[2].FieldName);

                // limiter les lignes
                if (ei.RowLevel1.TopRows > 0)
                {
                    if (_Model.Doc.AxeRow.Cat[1].FieldName == "J" || _Model.Doc.AxeRow.Cat[2].FieldName == "J")
                    {
                        bn(_Model.Doc.AxeRow.Cat[0].FieldName, _Model.Doc.ConfigTableau.Limite_NbLignes_1);
                    }
                    else
                    {
                        bm(_Model.Doc.AxeRow.Cat[0].FieldName, _Model.Doc.ConfigTableau.Limite_NbLignes_1);
                    }
                }
                if (ei.RowLevel2.TopRows > 0)
                {
                    if (_Model.Doc.AxeRow.Cat[2].FieldName == "J")
                    {
                        bn(_Model.Doc.AxeRow.Cat[1].FieldName, _Model.Doc.ConfigTableau.Limite_NbLignes_2);
                    }
                    else
                    {
                        bm(_Model.Doc.AxeRow.Cat[1].FieldName, _Model.Doc.ConfigTableau.Limite_NbLignes_2);
                    }
                }
                if (_Model.Doc.AxeRow.Cat[0].chk_Sum)
                {
                    if (!_Model.Doc.AxeRow.Cat[0].IsMeasureField)
                    {
                        if (_Model.Doc.AxeRow.Cat[2].IsMeasureField)
                        {
                            ar(_Model.Doc.AxeRow.Cat[0].FieldName, _Model.Doc.AxeRow.Cat[0].chk_Score, _Model.Doc.AxeRow.Cat[0].chk_Highlight);
                        }
                        else
                        {
                            ay(_Model.Doc.AxeRow.Cat[0].FieldName, _Model.Doc.AxeRow.Cat[0].chk_Score, _Model.Doc.AxeRow.Cat[0].chk_Highlight);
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
                                @as(_Model.Doc.AxeRow.Cat[0].FieldName);
                            }
                            else
                            {
                                az(_Model.Doc.AxeRow.Cat[0].FieldName);
                            }
                        }
                    }
                }
                if (_Model.Doc.AxeRow.Cat[1].chk_Sum)
                {
                    if (!_Model.Doc.AxeRow.Cat[0].IsMeasureField)
                    {
                        ay(_Model.Doc.AxeRow.Cat[1].FieldName, _Model.Doc.AxeRow.Cat[1].chk_Score, _Model.Doc.AxeRow.Cat[1].chk_Highlight);
                    }
                }
                else
                {
                    if (_flag_Calcul_Forcer_Sum_R1)
                    {
                        if (!_Model.Doc.AxeRow.Cat[0].IsMeasureField)
                        {
                            az(_Model.Doc.AxeRow.Cat[1].FieldName);
                        }
                    }
                }
            }
        }

        private void Init_Axis_Level(vswCubeAxisLevel level, string fieldName)
        {
            Common.dsCubeConfig.dtCubeCategorieRow catRow = null;

            catRow = (Common.dsCubeConfig.dtCubeCategorieRow)_dt_CatRef.Rows.Find(fieldName);
            level.FieldName = fieldName;
            level.DisplayFieldName = catRow.DisplayName;
            level.LongName = el.Get_Libelle_Categorie_Singulier(fieldName);
            level.IsFilterable = catRow.IsFilterable;

            // filtre appliqué dans le cube
            level.IsFiltered = false;
            foreach (string filterCat in el.Get_Liste_Categories_Filtrage(catRow.FieldName))
            {
                if (((Common.dsCubeConfig.dtCubeCategorieRow)_dt_CatRef.Rows.Find(filterCat)).IsFiltered)
                {
                    level.IsFiltered = true;
                    break;
                }
            }
            level.TitleDisplay = (Common.eCubeTitleDisplay)catRow.TitleDisplay;

            if (bq(fieldName))
            {
                level.IsScoreGroup = false;
            }
        }
    }
}
