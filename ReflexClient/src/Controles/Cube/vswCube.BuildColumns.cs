/*
 * Holds build helpers for the cube. FixeCouleurs fills two eleven-entry palettes of calculation
 * font and background colours from application strings. RenvoiLargeurColScore widens the cell
 * width for score columns and measure units. mfln_BuildCol adds date-part columns for an axis
 * level to _CubeRawTable and fills them from each row's date field. mfln_ExplodeCalcAndMeasures
 * checks the measure list and decides on which dimension measures are laid out. Failures are
 * reported with a message box and a false return, which Build uses to stop.
 */
using System;
using System.Data;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Media;
using ReflexClient.Controles.Cube;
using ReflexClient.Common;

namespace ReflexClient.Controles.Cube
{
    public partial class vswCube
    {
        #region Initialisation

        /// <summary>
        /// Indices 0 to 10 of both palettes are filled. Entry 0 of the font and background palettes
        /// is read from the same string key.
        /// </summary>
        private void FixeCouleurs()
        {
            _PaletteCalcFontColor[0] = (Color)ColorConverter.ConvertFromString(TheApp.a(58324));
            _PaletteCalcFontColor[1] = (Color)ColorConverter.ConvertFromString(TheApp.a(61506));
            _PaletteCalcFontColor[2] = (Color)ColorConverter.ConvertFromString(TheApp.a(60443));
            _PaletteCalcFontColor[3] = (Color)ColorConverter.ConvertFromString(TheApp.a(59710));
            _PaletteCalcFontColor[4] = (Color)ColorConverter.ConvertFromString(TheApp.a(57839));
            _PaletteCalcFontColor[5] = (Color)ColorConverter.ConvertFromString(TheApp.a(62688));
            _PaletteCalcFontColor[6] = (Color)ColorConverter.ConvertFromString(TheApp.a(60848));
            _PaletteCalcFontColor[7] = (Color)ColorConverter.ConvertFromString(TheApp.a(58039));
            _PaletteCalcFontColor[8] = (Color)ColorConverter.ConvertFromString(TheApp.a(62403));
            _PaletteCalcFontColor[9] = (Color)ColorConverter.ConvertFromString(TheApp.a(59536));
            _PaletteCalcFontColor[10] = (Color)ColorConverter.ConvertFromString(TheApp.a(57878));

            _PaletteCalcBackColor[0] = (Color)ColorConverter.ConvertFromString(TheApp.a(58324));
            _PaletteCalcBackColor[1] = (Color)ColorConverter.ConvertFromString(TheApp.a(60509));
            _PaletteCalcBackColor[2] = (Color)ColorConverter.ConvertFromString(TheApp.a(58274));
            _PaletteCalcBackColor[3] = (Color)ColorConverter.ConvertFromString(TheApp.a(60201));
            _PaletteCalcBackColor[4] = (Color)ColorConverter.ConvertFromString(TheApp.a(62304));
            _PaletteCalcBackColor[5] = (Color)ColorConverter.ConvertFromString(TheApp.a(61040));
            _PaletteCalcBackColor[6] = (Color)ColorConverter.ConvertFromString(TheApp.a(58422));
            _PaletteCalcBackColor[7] = (Color)ColorConverter.ConvertFromString(TheApp.a(59642));
            _PaletteCalcBackColor[8] = (Color)ColorConverter.ConvertFromString(TheApp.a(61676));
            _PaletteCalcBackColor[9] = (Color)ColorConverter.ConvertFromString(TheApp.a(58406));
            _PaletteCalcBackColor[10] = (Color)ColorConverter.ConvertFromString(TheApp.a(62982));
        }

        private void RenvoiLargeurColScore()
        {
            #region Local

            int l_wid;
            List<string> l_lst_largeurcols;
            Boolean l_bln_hid = false;
            float l_fl_maxW;
            #endregion


            l_fl_maxW = 0.0f;

            l_lst_largeurcols = new List<string>();

            // A score column is shown if the cube's score is visible or if any calculation has
            // ScoreVisible set. Either way, 15 pixels are added only once.
            if (_ScoreVisible)
                l_bln_hid = true;
            else
            {
                // calcul largeurs des colonnes de score
                foreach (vswCubeCalc l_calc in _CalcList)
                {
                    if (l_calc.ScoreVisible)
                    {
                        l_bln_hid = true;
                        break;
                    }
                }
            }

            if (l_bln_hid)
                _CellWidth += 15;

            // calcul mesures liées aux colonnes
            foreach (vswCubeMeasure l_mesure in _MeasureList)
            {
                if (!l_mesure.Visible)
                    continue;
                if (String.IsNullOrEmpty(l_mesure.Style.Format.RightUnit))
                    continue;

                if (l_lst_largeurcols.Contains(l_mesure.Style.Format.RightUnit))
                    continue;

                l_lst_largeurcols.Add(l_mesure.Style.Format.RightUnit);
            }

            // Adds the width of the widest unit text plus 4, rounded up. For example, units of
            // width 8 and 14 give a maximum of 14, so 18 pixels are added.
            if (l_lst_largeurcols.Count > 0)
            {
                foreach (string l_s in l_lst_largeurcols)
                {
                    l_wid = GetTextWidth(l_s, Typeface, FontSize);
                    l_fl_maxW = Math.Max(l_fl_maxW, Convert.ToSingle(l_wid));
                }
                // Ajout de 2 pixels de marge intérieure et extérieure en largeur
                _CellWidth += Convert.ToInt32(Math.Ceiling(l_fl_maxW) + 4);

            }
        }

        #endregion

        #region Methodes Privées

        /// <summary>
        /// Adds a string column named after the level's field to _CubeRawTable, plus a display
        /// column when the date part has one, and fills them from each row's _DateFieldName. It
        /// returns false when a date part cannot be extracted.
        /// </summary>
        private bool mfln_BuildCol(ref vswCubeAxisLevel aAxeD)
        {
            #region Variables locales

            string[] larr_DateCodes = { };

            string l_strColName = "";
            DataColumn l_drDc;
            string l_strDisplayColName;
            vswCubeKey l_dsDb;

            #endregion

            // Ajout des colonnes nécessaires à la table de donnée
            if (aAxeD.DisplayFieldName.Length > 0)
                if (aAxeD.DisplayFieldName.StartsWith(aAxeD.FieldName))
                    // Utilisé dans le cas de regroupement de mois par année par exemple
                    aAxeD.FieldName = aAxeD.DisplayFieldName;

            // When the display name starts with the field name (for example months grouped by
            // year), the level takes the display name as its field. The display name is then
            // cleared and set again below only if the date part has a display column.
            aAxeD.DisplayFieldName = "";

            aAxeD.RequiredKeys = new List<vswCubeKey>();

            larr_DateCodes = (_CubeDate.FieldName_to_DateCodes((aAxeD.FieldName)));
            // An empty date-code list means the field is not a date part. Success is returned with
            // only the resets above applied.
            if (larr_DateCodes.GetUpperBound(0) == -1)
                return true;

            // Ajout de la colonne avec le bon format
            l_strDisplayColName = _CubeDate.Get_DisplayFieldName_DatePart(larr_DateCodes[0]);

            // The name must not already exist in _CubeRawTable, because DataColumnCollection.Add
            // throws DuplicateNameException for a name already present.
            l_drDc = new DataColumn(aAxeD.FieldName, Type.GetType("System.String"));
            _CubeRawTable.Columns.Add(l_drDc);
            if (l_strDisplayColName.Length > 0)
            {
                l_drDc = new DataColumn(l_strDisplayColName, Type.GetType("System.String"));
                _CubeRawTable.Columns.Add(l_drDc);
                aAxeD.DisplayFieldName = l_strDisplayColName;
            }

            // Les colonnes sont de vrai nomde colonne
            // donc pour les années on met la date avec le bon format
            if (!Char.IsDigit(aAxeD.FieldName, aAxeD.FieldName.Length - 1))
            {
                foreach (DataRow l_dr in _CubeRawTable.Rows)
                {
                    l_dr[aAxeD.FieldName] = _CubeDate.Extract_DatePart((DateTime)(l_dr[_DateFieldName]), larr_DateCodes[0], ref l_strColName);
                    if ((string)l_dr[aAxeD.FieldName] == larr_DateCodes[0])
                    {
                        MessageBox.Show(TheApp.a(61657) + larr_DateCodes[0] + TheApp.a(63069));
                        return false;
                    }
                    if (l_strDisplayColName.Length > 0)
                        l_dr[l_strDisplayColName] = l_strColName;
                }

                return true;
            }

            // If the field name ends in a digit, one fixed key per date code is taken from
            // BaseYearDate and becomes a required key of the level. Each code is then rewritten as
            // its first character followed by the TheApp.a(59445) string.
            for (int Idx = 0; Idx <= larr_DateCodes.GetUpperBound(0); Idx++)
            {
                l_dsDb = new vswCubeKey();
                l_dsDb.Code = _CubeDate.Extract_DatePart(_CubeDate.BaseYearDate, larr_DateCodes[Idx], ref l_strColName);
                if (l_dsDb.Code == larr_DateCodes[Idx])
                {
                    MessageBox.Show(TheApp.a(61657) + l_dsDb.Code + TheApp.a(63069));
                    return false;
                }
                l_dsDb.Text = l_strColName;
                aAxeD.RequiredKeys.Add(l_dsDb);

                larr_DateCodes[Idx] = larr_DateCodes[Idx][0] + TheApp.a(59445);
            }

            // Each row starts with the TheApp.a(59445) value and takes the code of the first
            // required key that matches its date. Extraction here uses the codes rewritten in the
            // loop above, while the keys were built from the original codes.
            foreach (DataRow l_dr in _CubeRawTable.Rows)
            {
                l_dr[aAxeD.FieldName] = TheApp.a(59445);
                for (int i = 0; i <= larr_DateCodes.GetUpperBound(0); i++)
                {
                    if (_CubeDate.Extract_DatePart((DateTime)(l_dr[_DateFieldName]), larr_DateCodes[i], ref l_strColName) != aAxeD.RequiredKeys[i].Code)
                        continue;
                    l_dr[aAxeD.FieldName] = aAxeD.RequiredKeys[i].Code;
                    break;
                }
            }

            // Each such level appends a condition on its field to _DateAxisFilter, joined by the
            // TheApp.a(58165) string. Clear empties the filter again.
            if (_DateAxisFilter.Length > 0)
                _DateAxisFilter += TheApp.a(58165);
            _DateAxisFilter = _DateAxisFilter + TheApp.a(61206) + aAxeD.FieldName + TheApp.a(60876);

            return true;
        }

        /// <summary>
        /// With Vertical measures, the result is false only when column header IdxR is a
        /// calculation with priority format, and true otherwise. For any other dimension, the
        /// result is true only when row header IdxC is such a calculation. Note that IdxR indexes
        /// _AxisColumn and IdxC indexes _AxisRow.
        /// </summary>
        private bool mfln_CheckSpecificDate(int IdxC, int IdxR)
        {
            #region Local 

            eCubeDimension mintTyp;

            #endregion


            mintTyp = _MeasureDimension;
            switch (mintTyp)
            {
                // Si l'axe de date est vertical
                case eCubeDimension.Vertical:

                    //Si la colonne traitée est un calcul

                    if (_AxisColumn.Headers[IdxR].IsCalc)
                        if (_AxisColumn.Headers[IdxR].Calc.IsPriorityFormat)
                            return false;
                    break;

                default:
                    //Si la ligne traité est un calcul
                    if (_AxisRow.Headers[IdxC].IsCalc)
                        if (_AxisRow.Headers[IdxC].Calc.IsPriorityFormat)
                            return true;
                    return false;
            }

            return true;
        }

        private bool mfln_ExplodeCalcAndMeasures()
        {
            #region Local

            bool sbln_WritableCubeDetected = false;

            vswCubeMeasure l_mesureX = null;

            int l_idx;

            #endregion

            #region Vérification de la présence d'au moins une mesure
            // An empty measure list stops the build here, before any axis is built.
            if (_MeasureList.Count == 0)
            {
                MessageBox.Show(TheApp.a(58128));
                return false;
            }
            #endregion

            #region Recherche de la première mesure qui n'est pas un calcul
            // The first non-calculated measure is the one attached to the measure level. A list
            // made only of calculations is rejected.
            for (int Idx = 0; Idx < _MeasureList.Count; Idx++)
                if (!_MeasureList[Idx].IsCalc)
                {
                    l_mesureX = _MeasureList[Idx];
                    break;
                }

            if (l_mesureX == null)
            {
                MessageBox.Show(TheApp.a(61125));
                return false;
            }

            #endregion

            l_idx = 0;

            #region Application des Mesures / axes correspondants

            // Levels 0 to 2 are scanned, column before row at each index. A second level flagged
            // IsMeasure anywhere gives a message and false, so at most one level carries measures.
            // For example, measures [calc, sales] with row level 1 flagged attach sales to row
            // level 1 and set Vertical.
            while (l_idx <= 2)
            {
                if (_ColLevels[l_idx].IsMeasure)
                {
                    if (sbln_WritableCubeDetected)
                    {
                        MessageBox.Show(TheApp.a(61693));
                        return false;
                    }
                    // La mesure détectée est appliquée au niveau de l'axe
                    mfln_Cube_AddMeasure(ref _ColLevels[l_idx], l_mesureX);
                    _MeasureDimension = eCubeDimension.Horizontal;
                    sbln_WritableCubeDetected = true;
                }
                if (_RowLevels[l_idx].IsMeasure)
                {
                    if (sbln_WritableCubeDetected)
                    {
                        MessageBox.Show(TheApp.a(61693));
                        return false;
                    }
                    mfln_Cube_AddMeasure(ref _RowLevels[l_idx], l_mesureX);
                    _MeasureDimension = eCubeDimension.Vertical;
                    sbln_WritableCubeDetected = true;
                }
                if (l_idx == 2)
                    break;
                l_idx++;
            }
            #endregion

            #region Vérification si le cube rentre dans le gabarit

            // With no measure level the cube is NoCube, which is allowed only with exactly one
            // measure.
            if (!sbln_WritableCubeDetected)
            {
                _MeasureDimension = eCubeDimension.NoCube;

                if (_MeasureList.Count > 1)
                {
                    MessageBox.Show(TheApp.a(63502));
                    return false;
                }
            }
            #endregion

            return true;
        }

        #endregion

    }
}
