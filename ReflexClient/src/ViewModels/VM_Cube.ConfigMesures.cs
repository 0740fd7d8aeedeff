/*
 * Turns the document's axis, table and measure settings into configuration of the `_oCube` pivot
 * control. Row and column categories are filled from the innermost level outwards, so the last
 * used category always lands on level 2. The measure methods work in a set order:
 * `m_Set_Formats_Mesures` must first fill `_dic_StyleMesure`, because `m_Add_Measure` and
 * `m_Add_MeasureCalc` clone their cell formats from it. `m_CubeConfigMeasure` then walks the
 * selected measures by position and sends each one to the plain or calculated builder, which hands
 * it to `_oCube.AddMeasure`. Both builders also write the chosen style id back onto the selection
 * row.
 */
using ReflexCube;
using System;
using System.Collections.Generic;
using ReflexClient.AppLayer;
using ReflexClient.Common;
using ReflexClient.Controles.Cube;
using ReflexClient.Models;

namespace ReflexClient.ViewModels
{
    public partial class VM_Cube : ViewModelBase
    {
        #region Cube
        private void m_CubeConfigSort()
        {
            // Old sort settings are cleared first, so levels not set below keep no stale sort.
            _oCube.ClearSort();

            // An empty `FieldName` in category 1 means only category 0 is used. Category 0 then
            // drives `RowLevel2`, the innermost level, and not `RowLevel0`.
            if (this._Model.Doc.AxeRow.Cat[1].FieldName.Length == 0)
            {
                //'only one row axe
                var rowLevel2 = _oCube.RowLevel2;

                // The sort name holds several values joined by ';'. For example, "Nom;Code" gives
                // the array ["Nom", "Code"].
                var cbo_SortName = _Model.Doc.AxeRow.Cat[0].cbo_SortName.Split(new char[] { ';' });

                rowLevel2.SortValue = cbo_SortName;
                // A sort order of 1 means descending. Any other value, including 0, means
                // ascending.
                _oCube.RowLevel2.DescendingSort = _Model.Doc.AxeRow.Cat[0].cbo_SortOrder == 1;
            }
            else if (_Model.Doc.AxeRow.Cat[2].FieldName.Length == 0)
            {
                //'only two row axes
                _oCube.RowLevel1.SortValue = _Model.Doc.AxeRow.Cat[0].cbo_SortName.Split(new char[] { ';' });
                // With two categories, category 0 drives level 1 and category 1 drives level 2, so
                // level 0 is left unsorted.
                _oCube.RowLevel2.SortValue = _Model.Doc.AxeRow.Cat[1].cbo_SortName.Split(new char[] { ';' });
                _oCube.RowLevel1.DescendingSort = _Model.Doc.AxeRow.Cat[0].cbo_SortOrder == 1;
                _oCube.RowLevel2.DescendingSort = _Model.Doc.AxeRow.Cat[1].cbo_SortOrder == 1;
            }
            else
            {
                //'now do my three row axe sorting
                _oCube.RowLevel0.SortValue = _Model.Doc.AxeRow.Cat[0].cbo_SortName.Split(new char[] { ';' });
                _oCube.RowLevel1.SortValue = _Model.Doc.AxeRow.Cat[1].cbo_SortName.Split(new char[] { ';' });
                _oCube.RowLevel2.SortValue = _Model.Doc.AxeRow.Cat[2].cbo_SortName.Split(new char[] { ';' });

                _oCube.RowLevel0.DescendingSort = _Model.Doc.AxeRow.Cat[0].cbo_SortOrder == 1;
                _oCube.RowLevel1.DescendingSort = _Model.Doc.AxeRow.Cat[1].cbo_SortOrder == 1;
                _oCube.RowLevel2.DescendingSort = _Model.Doc.AxeRow.Cat[2].cbo_SortOrder == 1;
            }

            // Columns get only a sort direction, not a sort value. The same rule as for rows maps
            // categories to levels, from level 2 upwards.
            if (this._Model.Doc.AxeCol.Cat[1].FieldName.Length == 0)
            {
                //'only one column axe
                _oCube.ColumnLevel2.DescendingSort = _Model.Doc.AxeCol.Cat[0].cbo_SortOrder == 1;
                // The early returns keep the two- and three-category cases from overwriting the
                // single-category setting.
                return;
            }

            if (_Model.Doc.AxeCol.Cat[2].FieldName.Length == 0)
            {
                //'only two column axes
                _oCube.ColumnLevel1.DescendingSort = _Model.Doc.AxeCol.Cat[0].cbo_SortOrder == 1;
                _oCube.ColumnLevel2.DescendingSort = _Model.Doc.AxeCol.Cat[1].cbo_SortOrder == 1;
                return;
            }

            //'three column axes
            _oCube.ColumnLevel0.DescendingSort = _Model.Doc.AxeCol.Cat[0].cbo_SortOrder == 1;
            _oCube.ColumnLevel1.DescendingSort = _Model.Doc.AxeCol.Cat[1].cbo_SortOrder == 1;
            _oCube.ColumnLevel2.DescendingSort = _Model.Doc.AxeCol.Cat[2].cbo_SortOrder == 1;
        }


        private void m_CubeConfigCellWidth()
        {
            // A width of -1 asks for the default width of 80.
            if (_Model.Doc.ConfigTableau.CellWidth == -1)
            {
                _oCube.CellWidth = 80;
            }
            else
            {
                _oCube.CellWidth = _Model.Doc.ConfigTableau.CellWidth;
            }
        }

        private void m_ConfigLimite()
        {
            // The filled categories are tested with `IsFilled` here, while `m_CubeConfigSort`
            // tests `FieldName.Length`.
            if (_Model.Doc.AxeRow.Cat[1].IsFilled)
            {
                // Every path through this loop body ends in `return`, so it runs at most once and
                // acts as a test for a third row category.
                while (_Model.Doc.AxeRow.Cat[2].IsFilled)
                {
                    //'3 axes
                    if (_Model.Doc.ConfigTableau.LimiterLignes)
                    {
                        // With three categories, `LimiterLignes` limits level 0, `LimiterLignes_1`
                        // limits level 1 and `LimiterLignes_2` limits level 2. When its flag is
                        // off, a level gets 0.
                        _oCube.RowLevel0.TopRows = _Model.Doc.ConfigTableau.Limite_NbLignes;
                    }
                    else
                    {
                        _oCube.RowLevel0.TopRows = 0;
                    }


                    if (_Model.Doc.ConfigTableau.LimiterLignes_1)
                    {
                        _oCube.RowLevel1.TopRows = _Model.Doc.ConfigTableau.Limite_NbLignes_1;
                    }

                    else
                    {
                        _oCube.RowLevel1.TopRows = 0;
                    }

                    if (_Model.Doc.ConfigTableau.LimiterLignes_2)
                    {
                        _oCube.RowLevel2.TopRows = _Model.Doc.ConfigTableau.Limite_NbLignes_2;
                    }
                    else
                    {
                        _oCube.RowLevel2.TopRows = 0;
                    }
                    return;
                }



                // With two categories, the same flags shift down one level. `LimiterLignes` goes
                // to level 1, `LimiterLignes_1` goes to level 2, and `LimiterLignes_2` is not
                // read.
                if (_Model.Doc.ConfigTableau.LimiterLignes)
                {
                    //'2 axes
                    _oCube.RowLevel1.TopRows = _Model.Doc.ConfigTableau.Limite_NbLignes;
                }

                else
                {
                    _oCube.RowLevel1.TopRows = 0;
                }

                if (_Model.Doc.ConfigTableau.LimiterLignes_1)
                {
                    _oCube.RowLevel2.TopRows = _Model.Doc.ConfigTableau.Limite_NbLignes_1;
                }
                else
                {
                    _oCube.RowLevel2.TopRows = 0;
                }



                return;
            }

            //'1 axe
            if (_Model.Doc.ConfigTableau.LimiterLignes)
            {
                // With one category, only `LimiterLignes` is used, and it applies to the innermost
                // level. Levels 0 and 1 are not written on this path.
                _oCube.RowLevel2.TopRows = _Model.Doc.ConfigTableau.Limite_NbLignes;
            }
            else
            {
                _oCube.RowLevel2.TopRows = 0;
            }
        }


        private void m_Set_Formats_Mesures()
        {
            // The dictionary is rebuilt on each call, so formats from an earlier document do not
            // carry over.
            this._dic_StyleMesure = new Dictionary<eCubeStyleMesure, VSCubeFormat>();

            // One format is created for each value of `eCubeStyleMesure`. If two enum members
            // shared a value, `Add` would throw on the duplicate key.
            foreach (eCubeStyleMesure mtyp in Enum.GetValues(typeof(eCubeStyleMesure)))
            {
                this._dic_StyleMesure.Add(mtyp, new VSCubeFormat(mtyp));
            }

            //'taille
            this._dic_StyleMesure[eCubeStyleMesure.cmPoids].DecimalDigits = 2;
            this._dic_StyleMesure[eCubeStyleMesure.cmPoids].Sign = eCubeSign.cmToutesNegatives;
            this._dic_StyleMesure[eCubeStyleMesure.cmPoids].Zero = eCubeZero.cmToujours;
            this._dic_StyleMesure[eCubeStyleMesure.cmPoids].RightUnit = " kg.";

            //'monetaire
            this._dic_StyleMesure[eCubeStyleMesure.cmMonetaire].DecimalDigits = 0;
            this._dic_StyleMesure[eCubeStyleMesure.cmMonetaire].Sign = eCubeSign.cmToutesNegatives;
            this._dic_StyleMesure[eCubeStyleMesure.cmMonetaire].Zero = eCubeZero.cmToujours;
            if (!_Model.Doc.ConfigTableau.CacherDevises) { _dic_StyleMesure[eCubeStyleMesure.cmMonetaire].RightUnit = _App_Cube.Parametre_Devise; }

            //'distance
            this._dic_StyleMesure[eCubeStyleMesure.cmNautDistance].DecimalDigits = 3;
            this._dic_StyleMesure[eCubeStyleMesure.cmNautDistance].Sign = eCubeSign.cmToutesNegatives;
            this._dic_StyleMesure[eCubeStyleMesure.cmNautDistance].Zero = eCubeZero.cmToujours;
            if (!_Model.Doc.ConfigTableau.CacherUnites) { this._dic_StyleMesure[eCubeStyleMesure.cmNautDistance].RightUnit = " m."; }

            //'poids (mini)
            this._dic_StyleMesure[eCubeStyleMesure.cmPoidsMin].DecimalDigits = 0;
            this._dic_StyleMesure[eCubeStyleMesure.cmPoidsMin].Sign = eCubeSign.cmToutesNegatives;
            this._dic_StyleMesure[eCubeStyleMesure.cmPoidsMin].Zero = eCubeZero.cmToujours;
            if (!_Model.Doc.ConfigTableau.CacherUnites) { this._dic_StyleMesure[eCubeStyleMesure.cmPoidsMin].RightUnit = " mn kg"; }

            //'poids (max)
            this._dic_StyleMesure[eCubeStyleMesure.cmPoidsMax].DecimalDigits = 0;
            this._dic_StyleMesure[eCubeStyleMesure.cmPoidsMax].Sign = eCubeSign.cmToutesNegatives;
            this._dic_StyleMesure[eCubeStyleMesure.cmPoidsMax].Zero = eCubeZero.cmToujours;
            if (!_Model.Doc.ConfigTableau.CacherUnites) { this._dic_StyleMesure[eCubeStyleMesure.cmPoidsMax].RightUnit = " mx kg"; }

            //'entier
            this._dic_StyleMesure[eCubeStyleMesure.cmEntier].DecimalDigits = 0;
            this._dic_StyleMesure[eCubeStyleMesure.cmEntier].Sign = eCubeSign.cmToutesNegatives;
            this._dic_StyleMesure[eCubeStyleMesure.cmEntier].Zero = eCubeZero.cmToujours;

            //'temps - minutes
            this._dic_StyleMesure[eCubeStyleMesure.cmTimeMinutes].DecimalDigits = 0;
            this._dic_StyleMesure[eCubeStyleMesure.cmTimeMinutes].Sign = eCubeSign.cmToutesNegatives;
            this._dic_StyleMesure[eCubeStyleMesure.cmTimeMinutes].Zero = eCubeZero.cmToujours;
            if (!_Model.Doc.ConfigTableau.CacherUnites) { this._dic_StyleMesure[eCubeStyleMesure.cmTimeMinutes].RightUnit = " mn"; }

            //' distance - nm
            this._dic_StyleMesure[eCubeStyleMesure.cmDistanceNM].DecimalDigits = 2;
            this._dic_StyleMesure[eCubeStyleMesure.cmDistanceNM].Sign = eCubeSign.cmToutesNegatives;
            this._dic_StyleMesure[eCubeStyleMesure.cmDistanceNM].Zero = eCubeZero.cmToujours;
            if (!_Model.Doc.ConfigTableau.CacherUnites) { this._dic_StyleMesure[eCubeStyleMesure.cmDistanceNM].RightUnit = " nm"; }

            //'temps - heures
            this._dic_StyleMesure[eCubeStyleMesure.cmTimeHeures].DecimalDigits = 0;
            this._dic_StyleMesure[eCubeStyleMesure.cmTimeHeures].Sign = eCubeSign.cmToutesNegatives;
            this._dic_StyleMesure[eCubeStyleMesure.cmTimeHeures].Zero = eCubeZero.cmToujours;
            // The hours unit text comes from `_oLocal.GetText`, not from a literal.
            if (!_Model.Doc.ConfigTableau.CacherUnites) { this._dic_StyleMesure[eCubeStyleMesure.cmTimeHeures].RightUnit = _oLocal.GetText(Asy.IdRes, "", " hr"); }

            //'pourcentage
            this._dic_StyleMesure[eCubeStyleMesure.cmPourcentage].DecimalDigits = 0;
            this._dic_StyleMesure[eCubeStyleMesure.cmPourcentage].Sign = eCubeSign.cmToutesNegatives;
            this._dic_StyleMesure[eCubeStyleMesure.cmPourcentage].Zero = eCubeZero.cmToujours;

            foreach (VSCubeFormat fmt in this._dic_StyleMesure.Values)
            {
                // The Excel format string is built from the settings above, so it is computed only
                // after every format has its decimals, sign, zero and unit. It also uses the
                // export thousands separator and decimal point.
                fmt.Set_ExcelFormatString(_Export_SepMilliers, _Export_PointDecimal);
            }
        }


        private void m_Add_Measure()
        {
            dsCubeConfig.dtCubeMesureRow DirRow = default;
            vswCubeMeasure val_cubeMesure = null;

            // The default measure is looked up by primary key. If it is not found, `DirRow` is
            // null and the next line that reads it throws.
            DirRow = (dsCubeConfig.dtCubeMesureRow)_dt_MesureRef.Rows.Find(_Model.Doc.ConfigTableau.DefaultMeasure);

            val_cubeMesure = new vswCubeMeasure();
            {
                // The cube name is fixed to "Score" here, while the list-based builders take it
                // from the selection row.
                val_cubeMesure.CubeName = "Score";
                val_cubeMesure.MeasureName = DirRow.MeasureName;

                val_cubeMesure.LongName = DirRow.CondensedLongName;

                // The format is cloned so that changing the decimals for this measure does not
                // alter the shared entry in `_dic_StyleMesure`.
                val_cubeMesure.Style.Format = (VSCubeFormat)this._dic_StyleMesure[(eCubeStyleMesure)DirRow.id_Style].Clone();

                // A value of -1 for `DecimalDigits` keeps the style's own decimals. Any other
                // value replaces them, and the Excel string is rebuilt to match.
                if (DirRow.DecimalDigits > -1)
                {
                    val_cubeMesure.Style.Format.DecimalDigits = DirRow.DecimalDigits;
                    val_cubeMesure.Style.Format.Set_ExcelFormatString(_Export_SepMilliers, _Export_PointDecimal);
                }


                val_cubeMesure.Style.Colorization = DirRow.Colorization;
            }


            // Score ranges are set before the measure is added to the cube.
            this.Cube_Parametrer_Plages_Score(val_cubeMesure.Score);

            this._oCube.AddMeasure(val_cubeMesure);

            // The label of the current measure is read from the default measure's name.
            mstrTableauMesureEnCours = _App_Cube.Get_Libelle_Mesure(_Model.Doc.ConfigTableau.DefaultMeasure);
        }

        private void m_CubeConfigMeasure()
        {
            dsCubeConfig.dtCubeMesureSelectRow DirSelect = null;
            // This flag decides two things: whether generic measures get their type appended to
            // their names, and whether the main label is set at the end.
            var blnSameTyp = _dt_MesureSelectFull.Contains_OnlyGen_WithSameTyp();
            // An empty filter selects all rows, and these are ordered by the position column. This
            // order fixes the order in which measures reach the cube.
            var DirArr = _dt_MesureSelectFull.Select("", _dt_MesureSelectFull.PositionColumn.ColumnName);

            string strMainName = "";

            for (var i = 0; i < DirArr.Length; i++)
            {
                DirSelect = (dsCubeConfig.dtCubeMesureSelectRow)DirArr[i];
                if (DirSelect.IsCalc)
                {
                    // When `_LevelIndex_MesuresCalculees_Report` is -1 or less, calculated
                    // measures are skipped entirely. A skipped row also does not update
                    // `strMainName`.
                    if (this._LevelIndex_MesuresCalculees_Report <= -1) continue;
                    this.m_Add_MeasureCalc(DirSelect, blnSameTyp);
                }
                else
                {
                    this.m_Add_Measure(DirSelect, blnSameTyp);
                }
                // After the loop, `strMainName` holds the type of the last measure that was added.
                // If nothing was added, it stays "".
                strMainName = DirSelect.FieldName_Typ;
            }

            //'main
            if (!blnSameTyp) { this.mstrTableauMesureEnCours = _App_Cube.Get_Libelle_Mesure(strMainName); }
        }

        /// <summary>
        /// Mesure calculée : son opération vient de la mesure, sinon de son type ; sans opération elle n'est pas ajoutée.
        /// Les opérandes sont posés au niveau des colonnes qui porte les mesures.
        /// </summary>
        private void m_Add_MeasureCalc(dsCubeConfig.dtCubeMesureSelectRow DirMeasure, bool blnSameTyp)
        {
            // `DirMesure` is the measure's own row and `DirTyp` is its type row. Both are filled
            // by `FindSelectedMeasures`.
            dsCubeConfig.dtCubeMesureRow DirMesure = null, DirTyp = null, DirCalc;

            _dt_MesureRef.FindSelectedMeasures(DirMeasure, out DirMesure, out DirTyp);

            var Val_cubeMesure = new vswCubeMeasure();
            Val_cubeMesure.CubeName = DirMeasure.CubeName;
            Val_cubeMesure.MeasureName = DirMesure.MeasureName;
            Val_cubeMesure.LongName = DirMesure.CondensedLongName.Trim();
            // A generic measure shown next to measures of other types gets its type appended. For
            // example, "Ratio" of type "Vol" becomes "Ratio : Vol" in both the short and long
            // names.
            if (DirMesure.Generic && !blnSameTyp)
            {
                Val_cubeMesure.MeasureName = Val_cubeMesure.MeasureName + " : " + DirTyp.MeasureName;
                Val_cubeMesure.LongName = Val_cubeMesure.LongName + " : " + DirTyp.CondensedLongName.Trim();
            }
            Val_cubeMesure.Visible = DirMeasure.Visible;
            Val_cubeMesure.IsCalc = true;

            // The names and flags above are set before this check. If neither row has an
            // operation, the method returns and the measure is never added to the cube.
            if (DirMesure.Operat.Length > 0)
                DirCalc = DirMesure;
            else if (DirTyp != null && DirTyp.Operat.Length > 0)
                DirCalc = DirTyp;
            else
                return;

            vswCubeCalc calc = Val_cubeMesure.Calc;
            calc.CalcName = Val_cubeMesure.MeasureName;
            calc.CalcCode = Val_cubeMesure.CubeName;
            calc.OperandCumExists = DirCalc.OperandCumExists;
            calc.MeasureCubeName = Val_cubeMesure.CubeName;
            calc.UpFieldName = "";
            calc.Operat = DirCalc.Operat;
            calc.Expression = DirCalc.Expression;
            // Only the three column categories are scanned. For each category flagged as carrying
            // measures, its category index is converted to a cube level, and operands A and B are
            // recorded at that level.
            for (int i = 0; i < 3; i++)
            {
                if (!_Model.Doc.AxeCol.Cat[i].IsMeasureField) continue;
                int level = _Model.Doc.AxeCol.Convert_CatIndex_2_LevelIndex(i);
                calc.OperandA.WantedCode[level] = DirMeasure.CubeName_OperandA;
                calc.OperandB.WantedCode[level] = DirMeasure.CubeName_OperandB;
            }
            calc.HighlightVisible = true;

            // For a generic calculation, the style also takes into account the type row and the
            // row of operand A, which is looked up by key. The chosen style id is stored on the
            // selection row.
            if (DirCalc.Generic)
                DirMeasure.id_Style = InfoMesure_To_CellStyle(DirCalc, DirTyp, (dsCubeConfig.dtCubeMesureRow)_dt_MesureRef.Rows.Find(DirCalc.OperandA), calc);
            else
                DirMeasure.id_Style = InfoMesure_To_CellStyle(DirCalc, calc);

            // The measure named as the score measure in the table settings gets score ranges and
            // becomes the cube's primary measure.
            if (DirMeasure.CubeName == _Model.Doc.ConfigTableau.ScoreMeasure)
            {
                this.Cube_Parametrer_Plages_Score(Val_cubeMesure.Score);
                _oCube.PrimaryMeasureCubeName = DirMeasure.CubeName;
            }
            this._oCube.AddMeasure(Val_cubeMesure);
        }

        /// <summary>
        /// cette procédure configure une seule mesure à la fois, de fait, tout (ou presque) de ce
        /// qui a trait à la configuration de la partie tableau du cube peut être factorisé
        /// </summary>
        /// <param name="DirMeasure"></param>
        /// <param name="blnSameTyp"></param>
        private void m_Add_Measure(dsCubeConfig.dtCubeMesureSelectRow DirMeasure, bool blnSameTyp)
        {
            // This value stays -1 when the style's default decimals are to be kept. Otherwise it
            // takes the decimals from the measure row or the type row.
            sbyte intDecimalDigits = 0;
            dsCubeConfig.dtCubeMesureRow DirMesure = null, DirCst = null;

            var Val_cubeMesure = new vswCubeMeasure();

            // `DirCst` receives the second row found for the selection. For a generic measure,
            // this row supplies the type name, style, decimals and colorization.
            _dt_MesureRef.FindSelectedMeasures(DirMeasure, out DirMesure, out DirCst);

            Val_cubeMesure.CubeName = DirMeasure.CubeName;
            Val_cubeMesure.MeasureName = DirMesure.MeasureName;
            Val_cubeMesure.LongName = DirMesure.CondensedLongName;
            Val_cubeMesure.Visible = DirMeasure.Visible;

            if (DirMesure.Generic)
            {
                if (!(blnSameTyp == true))
                {
                    Val_cubeMesure.MeasureName = Val_cubeMesure.MeasureName + " : " + DirCst.MeasureName;
                    Val_cubeMesure.LongName = Val_cubeMesure.LongName + " : " + DirCst.CondensedLongName.Trim();
                }

                // A generic measure whose field starts with "Rec" and whose SQL does not contain
                // the lowercase text "avg" is shown as an integer. The decimals are left at the
                // style default and no colorization is set.
                if (DirMesure.FieldName.StartsWith("Rec") && !DirMesure.SQLSelect.Contains("avg"))//'sql might be something random, have to inspect actual name
                {
                    DirMeasure.id_Style = (short)eCubeStyleMesure.cmEntier;
                    Val_cubeMesure.Style.Format = (VSCubeFormat)this._dic_StyleMesure[(eCubeStyleMesure)DirMeasure.id_Style].Clone();
                    intDecimalDigits = -1;
                }
                else
                {
                    // For other generic measures, the style, decimals and colorization come from
                    // the type row, not from the measure's own row.
                    DirMeasure.id_Style = DirCst.id_Style;
                    Val_cubeMesure.Style.Format = (VSCubeFormat)this._dic_StyleMesure[(eCubeStyleMesure)DirMeasure.id_Style].Clone();
                    intDecimalDigits = DirCst.DecimalDigits;
                    Val_cubeMesure.Style.Colorization = DirCst.Colorization;
                }
            }
            else
            {
                // A non-generic measure takes its style, decimals and colorization from its own
                // row.
                DirMeasure.id_Style = DirMesure.id_Style;
                Val_cubeMesure.Style.Format = (VSCubeFormat)this._dic_StyleMesure[(eCubeStyleMesure)DirMeasure.id_Style].Clone();
                intDecimalDigits = DirMesure.DecimalDigits;
                Val_cubeMesure.Style.Colorization = DirMesure.Colorization;
            }

            // When set, this replaces the decimals of the cloned format and rebuilds its Excel
            // string. The entry in `_dic_StyleMesure` is not changed.
            if (intDecimalDigits > -1)
            {
                Val_cubeMesure.Style.Format.DecimalDigits = intDecimalDigits;
                Val_cubeMesure.Style.Format.Set_ExcelFormatString(_Export_SepMilliers, _Export_PointDecimal);
            }


            // As with calculated measures, the score measure gets score ranges and becomes the
            // primary measure before it is added.
            if (DirMeasure.CubeName == _Model.Doc.ConfigTableau.ScoreMeasure)
            {
                this.Cube_Parametrer_Plages_Score(Val_cubeMesure.Score);
                _oCube.PrimaryMeasureCubeName = DirMeasure.CubeName;
            }

            this._oCube.AddMeasure(Val_cubeMesure);
        }
        #endregion
    }
}
