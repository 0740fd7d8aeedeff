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

        private void FixeCouleurs()
        {
            ahc[0] = (Color)ColorConverter.ConvertFromString(TheApp.a(58324));
            ahc[1] = (Color)ColorConverter.ConvertFromString(TheApp.a(61506));
            ahc[2] = (Color)ColorConverter.ConvertFromString(TheApp.a(60443));
            ahc[3] = (Color)ColorConverter.ConvertFromString(TheApp.a(59710));
            ahc[4] = (Color)ColorConverter.ConvertFromString(TheApp.a(57839));
            ahc[5] = (Color)ColorConverter.ConvertFromString(TheApp.a(62688));
            ahc[6] = (Color)ColorConverter.ConvertFromString(TheApp.a(60848));
            ahc[7] = (Color)ColorConverter.ConvertFromString(TheApp.a(58039));
            ahc[8] = (Color)ColorConverter.ConvertFromString(TheApp.a(62403));
            ahc[9] = (Color)ColorConverter.ConvertFromString(TheApp.a(59536));
            ahc[10] = (Color)ColorConverter.ConvertFromString(TheApp.a(57878));

            ahd[0] = (Color)ColorConverter.ConvertFromString(TheApp.a(58324));
            ahd[1] = (Color)ColorConverter.ConvertFromString(TheApp.a(60509));
            ahd[2] = (Color)ColorConverter.ConvertFromString(TheApp.a(58274));
            ahd[3] = (Color)ColorConverter.ConvertFromString(TheApp.a(60201));
            ahd[4] = (Color)ColorConverter.ConvertFromString(TheApp.a(62304));
            ahd[5] = (Color)ColorConverter.ConvertFromString(TheApp.a(61040));
            ahd[6] = (Color)ColorConverter.ConvertFromString(TheApp.a(58422));
            ahd[7] = (Color)ColorConverter.ConvertFromString(TheApp.a(59642));
            ahd[8] = (Color)ColorConverter.ConvertFromString(TheApp.a(61676));
            ahd[9] = (Color)ColorConverter.ConvertFromString(TheApp.a(58406));
            ahd[10] = (Color)ColorConverter.ConvertFromString(TheApp.a(62982));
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

            if (agc)
                l_bln_hid = true;
            else
            {
                // calcul largeurs des colonnes de score
                foreach (vswCubeCalc l_calc in afl)
                {
                    if (l_calc.ScoreVisible)
                    {
                        l_bln_hid = true;
                        break;
                    }
                }
            }

            if (l_bln_hid)
                afo += 15;

            // calcul mesures liées aux colonnes
            foreach (vswCubeMeasure l_mesure in afm)
            {
                if (!l_mesure.Visible)
                    continue;
                if (String.IsNullOrEmpty(l_mesure.Style.Format.RightUnit))
                    continue;

                if (l_lst_largeurcols.Contains(l_mesure.Style.Format.RightUnit))
                    continue;

                l_lst_largeurcols.Add(l_mesure.Style.Format.RightUnit);
            }

            if (l_lst_largeurcols.Count > 0)
            {
                foreach (string l_s in l_lst_largeurcols)
                {
                    l_wid = GetTextWidth(l_s, Typeface, FontSize);
                    l_fl_maxW = Math.Max(l_fl_maxW, Convert.ToSingle(l_wid));
                }
                // Ajout de 2 pixels de marge intérieure et extérieure en largeur
                afo += Convert.ToInt32(Math.Ceiling(l_fl_maxW) + 4);

            }
        }

        #endregion

        #region Methodes Privées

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

            aAxeD.DisplayFieldName = "";

            aAxeD.RequiredKeys = new List<vswCubeKey>();

            larr_DateCodes = (ahe.FieldName_to_DateCodes((aAxeD.FieldName)));
            if (larr_DateCodes.GetUpperBound(0) == -1)
                return true;

            // Ajout de la colonne avec le bon format
            l_strDisplayColName = ahe.Get_DisplayFieldName_DatePart(larr_DateCodes[0]);

            l_drDc = new DataColumn(aAxeD.FieldName, Type.GetType("System.String"));
            afe.Columns.Add(l_drDc);
            if (l_strDisplayColName.Length > 0)
            {
                l_drDc = new DataColumn(l_strDisplayColName, Type.GetType("System.String"));
                afe.Columns.Add(l_drDc);
                aAxeD.DisplayFieldName = l_strDisplayColName;
            }

            // Les colonnes sont de vrai nomde colonne
            // donc pour les années on met la date avec le bon format
            if (!Char.IsDigit(aAxeD.FieldName, aAxeD.FieldName.Length - 1))
            {
                foreach (DataRow l_dr in afe.Rows)
                {
                    l_dr[aAxeD.FieldName] = ahe.Extract_DatePart((DateTime)(l_dr[afz]), larr_DateCodes[0], ref l_strColName);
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

            for (int Idx = 0; Idx <= larr_DateCodes.GetUpperBound(0); Idx++)
            {
                l_dsDb = new vswCubeKey();
                l_dsDb.Code = ahe.Extract_DatePart(ahe.BaseYearDate, larr_DateCodes[Idx], ref l_strColName);
                if (l_dsDb.Code == larr_DateCodes[Idx])
                {
                    MessageBox.Show(TheApp.a(61657) + l_dsDb.Code + TheApp.a(63069));
                    return false;
                }
                l_dsDb.Text = l_strColName;
                aAxeD.RequiredKeys.Add(l_dsDb);

                larr_DateCodes[Idx] = larr_DateCodes[Idx][0] + TheApp.a(59445);
            }

            foreach (DataRow l_dr in afe.Rows)
            {
                l_dr[aAxeD.FieldName] = TheApp.a(59445);
                for (int i = 0; i <= larr_DateCodes.GetUpperBound(0); i++)
                {
                    if (ahe.Extract_DatePart((DateTime)(l_dr[afz]), larr_DateCodes[i], ref l_strColName) != aAxeD.RequiredKeys[i].Code)
                        continue;
                    l_dr[aAxeD.FieldName] = aAxeD.RequiredKeys[i].Code;
                    break;
                }
            }

            if (agv.Length > 0)
                agv += TheApp.a(58165);
            agv = agv + TheApp.a(61206) + aAxeD.FieldName + TheApp.a(60876);

            return true;
        }

        private bool mfln_CheckSpecificDate(int IdxC, int IdxR)
        {
            #region Local 

            eCubeDimension mintTyp;

            #endregion


            mintTyp = ahb;
            switch (mintTyp)
            {
                // Si l'axe de date est vertical
                case eCubeDimension.Vertical:

                    //Si la colonne traitée est un calcul

                    if (afi.Headers[IdxR].IsCalc)
                        if (afi.Headers[IdxR].Calc.IsPriorityFormat)
                            return false;
                    break;

                default:
                    //Si la ligne traité est un calcul
                    if (afh.Headers[IdxC].IsCalc)
                        if (afh.Headers[IdxC].Calc.IsPriorityFormat)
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
            if (afm.Count == 0)
            {
                MessageBox.Show(TheApp.a(58128));
                return false;
            }
            #endregion

            #region Recherche de la première mesure qui n'est pas un calcul
            for (int Idx = 0; Idx < afm.Count; Idx++)
                if (!afm[Idx].IsCalc)
                {
                    l_mesureX = afm[Idx];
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

            while (l_idx <= 2)
            {
                if (afj[l_idx].IsMeasure)
                {
                    if (sbln_WritableCubeDetected)
                    {
                        MessageBox.Show(TheApp.a(61693));
                        return false;
                    }
                    // La mesure détectée est appliquée au niveau de l'axe
                    mfln_Cube_AddMeasure(ref afj[l_idx], l_mesureX);
                    ahb = eCubeDimension.Horizontal;
                    sbln_WritableCubeDetected = true;
                }
                if (afk[l_idx].IsMeasure)
                {
                    if (sbln_WritableCubeDetected)
                    {
                        MessageBox.Show(TheApp.a(61693));
                        return false;
                    }
                    mfln_Cube_AddMeasure(ref afk[l_idx], l_mesureX);
                    ahb = eCubeDimension.Vertical;
                    sbln_WritableCubeDetected = true;
                }
                if (l_idx == 2)
                    break;
                l_idx++;
            }
            #endregion

            #region Vérification si le cube rentre dans le gabarit

            if (!sbln_WritableCubeDetected)
            {
                ahb = eCubeDimension.NoCube;

                if (afm.Count > 1)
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
