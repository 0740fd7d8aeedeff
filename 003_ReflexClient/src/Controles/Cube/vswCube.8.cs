using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows;
using System.Windows.Input;
using CalreVo.Kernel;
using System.Text.RegularExpressions;
using System.Windows.Controls;
using ReflexClient.Common;
using ReflexClient.ViewModels;
using System.Dynamic;
using System.Windows.Threading;
using MahApps.Metro.IconPacks;
using System.Windows.Media.Animation;
using System.Runtime.CompilerServices;

namespace ReflexClient.Controles.Cube
{
    public partial class vswCube
    {
        /// <summary>
        /// ' Calcule l'expression pour une colonne calculée à un  niveau Row ou Col
        /// </summary>
        /// <param name="lIndex"></param>
        /// <param name="sResult"></param>
        /// <returns></returns>
        private bool GetCalcLevelExpression(int lIndex,
                        ref string sResult)
        {
            switch (afh[lIndex].Calc.Level)
            {
                case 0:
                    sResult = "1=1";
                    break;
                case 1:
                    if (afk[0].FieldName.Length != 0)
                    {
                        sResult = "IIF(" + afk[0].FieldName + " = " + ca(afh[lIndex].Group[0].Key.Code);
                    }
                    else
                    {
                        sResult = "1=1";
                    }
                    break;
                case 2:
                    if (afk[1].FieldName.Length == 0)
                    {
                        sResult = "1=1";
                    }
                    else if (afk[0].FieldName.Length == 0)
                    {
                        sResult = "IIF(" + afk[1].FieldName + " = " + ca(afh[lIndex].Group[1].Key.Code);
                    }
                    else
                    {
                        sResult = "IIF(" + afk[0].FieldName + " = " + ca(afh[lIndex].Group[0].Key.Code) + " AND " + afk[1].FieldName + " = " + ca(afh[lIndex].Group[1].Key.Code);
                    }
                    break;
            }

            if (ahb == eCubeDimension.C1F0M1)
            {
                if (string.IsNullOrEmpty(afh[lIndex].Calc.MeasureCubeName))
                {
                    MessageBox.Show("Mesure du cube de calcul absente : " + afh[lIndex].Calc.CalcName);
                    return false;
                }
                sResult = sResult + ", " + ca(afh[lIndex].Calc.MeasureCubeName);
            }
            return true;
        }


        /// <summary>
        /// Calcule l'expression pour une colonne calculée dans les lignes totales
        /// </summary>
        /// <param name="lIndex"></param>
        /// <param name="sResult"></param>
        /// <returns></returns>
        private bool GetCalcTotalExpression(int lIndex, ref string sResult)
        {
            switch (afh[lIndex].Calc.Level)
            {
                case 0:
                    sResult = "1=1";
                    sResult = sResult + " AND " + afk[2].FieldName + " IS NULL";
                    sResult = sResult + " AND " + afk[1].FieldName + " IS NULL";
                    break;
                case 1:
                    if (afk[0].FieldName.Length == 0)
                    {
                        sResult = "1=1";
                        sResult = sResult + " AND " + afk[2].FieldName + " IS NULL";
                    }
                    else if (afk[2].IsMeasure)
                    {
                        sResult = "1=1";
                        sResult = sResult + " AND " + afk[0].FieldName + " = " + ca(afh[lIndex].Group[0].Key.Code);
                    }
                    else
                    {
                        sResult = "1=1";
                        sResult = sResult + " AND " + afk[0].FieldName + " = " + ca(afh[lIndex].Group[0].Key.Code);
                        sResult = sResult + " AND " + afk[2].FieldName + " IS NULL";
                    }
                    break;
                case 2:
                    if (afk[1].FieldName.Length == 0)
                    {
                        sResult = "1=1";
                    }
                    else if (afk[0].FieldName.Length == 0)
                    {
                        sResult = "IIF(" + afk[1].FieldName + " = " + ca(afh[lIndex].Group[1].Key.Code);
                    }
                    else
                    {
                        sResult = "IIF(" + afk[0].FieldName + " = " + ca(afh[lIndex].Group[0].Key.Code) + " AND " + afk[1].FieldName + " = " + ca(afh[lIndex].Group[1].Key.Code);
                    }
                    break;
            }

            if (ahb == eCubeDimension.C1F0M1)
            {
                if (string.IsNullOrEmpty(afh[lIndex].Calc.MeasureCubeName))
                {
                    MessageBox.Show("Mesure du cube de calcul absente : " + afh[lIndex].Calc.CalcName);
                    return false;
                }
                sResult = sResult + " , " + ca(afh[lIndex].Calc.MeasureCubeName);
            }
            return true;
        }

        /// <summary>
        /// Calcule les ligne de totaux
        /// </summary>
        /// <param name="vswCubeHeader"></param>
        /// <returns></returns>
        private bool ComputeTotal(vswCubeHeader vswCubeHeader)
        {
            double dTotal = default;
            DataColumn colTotal = null;
            DataColumn colValue = default;
            DataRow[] rows = default;
            DataRow row = default;

            switch (vswCubeHeader.Calc.Level)
            {
                case 0:
                    // Total par ligne sur les colonnes finales
                    colTotal = aff.Columns[vswCubeHeader.GetDataColumnKey()];
                    rows = aff.Select();
                    for (int lRow = 0; lRow < rows.Length; lRow++)
                    {
                        row = rows[lRow];
                        dTotal = 0.00;
                        if (vswCubeHeader.Calc.UpFieldName.ToUpper() == afi.ReportFieldName)
                        {
                            for (int lCol = 0; lCol < vswCubeHeader.Index; lCol++)
                            {
                                if (afi[lCol].IsCalc)
                                {
                                    continue;
                                }
                                if ((!string.IsNullOrEmpty(vswCubeHeader.Calc.MeasureCubeName)) && (vswCubeHeader.Calc.MeasureCubeName != afi[lCol].MeasureCubeName))
                                {
                                    // N'inclue pas les mesures non concernées
                                    continue;
                                }
                                colValue = aff.Columns[afi[lCol].GetDataColumnKey()];
                                if (!Convert.IsDBNull(row[colValue]))
                                {
                                    dTotal += Convert.ToDouble(row[colValue]);
                                }
                            }
                        }
                        row[colTotal] = dTotal;
                    }
                    break;
                case 1:
                    // Total par colonne sur les lignes finales
                    colTotal = aff.Columns[vswCubeHeader.GetDataColumnKey()];
                    rows = aff.Select();
                    for (int lRow = 0; lRow < rows.Length; lRow++)
                    {
                        row = rows[lRow];
                        dTotal = 0.00;
                        for (int lCol = 0; lCol < vswCubeHeader.Index; lCol++)
                        {
                            if (afi[lCol].IsCalc)
                            {
                                continue;
                            }
                            if (afi[lCol].Group[0].Key.Code != vswCubeHeader.Group[0].Key.Code)
                            {
                                continue;
                            }
                            if ((!string.IsNullOrEmpty(vswCubeHeader.Calc.MeasureCubeName)) && (vswCubeHeader.Calc.MeasureCubeName != afi[lCol].MeasureCubeName))
                            {
                                // N'inclue pas les mesures non concernées
                                continue;
                            }
                            colValue = aff.Columns[afi[lCol].GetDataColumnKey()];
                            if (!Convert.IsDBNull(row[colValue]))
                            {
                                dTotal += Convert.ToDouble(row[colValue]);
                            }
                        }
                        row[colTotal] = dTotal;
                    }
                    break;
                default:
                    // Total par parent de moitié de lignes
                    colTotal = aff.Columns[vswCubeHeader.GetDataColumnKey()];
                    rows = aff.Select();
                    for (int lRow = 0; lRow < rows.Length; lRow++)
                    {
                        row = rows[lRow];
                        dTotal = 0.00;
                        for (int lCol = 0; lCol < vswCubeHeader.Index; lCol++)
                        {
                            if (afi[lCol].IsCalc)
                            {
                                continue;
                            }
                            if (afi[lCol].Group[0].Key.Code != vswCubeHeader.Group[0].Key.Code)
                            {
                                continue;
                            }
                            if (afi[lCol].Group[1].Key.Code != vswCubeHeader.Group[1].Key.Code)
                            {
                                continue;
                            }
                            if ((!string.IsNullOrEmpty(vswCubeHeader.Calc.MeasureCubeName)) && (vswCubeHeader.Calc.MeasureCubeName != afi[lCol].MeasureCubeName))
                            {
                                // N'inclue pas les mesures non concernées
                                continue;
                            }
                            colValue = aff.Columns[afi[lCol].GetDataColumnKey()];
                            if (!Convert.IsDBNull(row[colValue]))
                            {
                                dTotal += Convert.ToDouble(row[colValue]);
                            }
                        }
                        row[colTotal] = dTotal;
                    }
                    break;
            }
            return true;
        }

        /// <summary>
        /// Calcule les lignes de pourcentages de total
        /// </summary>
        /// <param name="vswCubeHeader"></param>
        /// <returns></returns>
        private bool ComputePercentOfTotal(vswCubeHeader vswCubeHeader)
        {
            DataRow row = default;
            double dTotal = default;
            string sExpression = default;
            string sFilter = "";
            string sMeasure = default;
            Dictionary<string, double> totals = new Dictionary<string, double>();
            DataRow[] rows = default;
            string[] keys = new string[3];

            if (!afi.l(vswCubeHeader.Calc.OperandA.d))
            {
                MessageBox.Show("fp" + vswCubeHeader.Calc.OperandA.h);
                return false;
            }

            string sSourceColumn;
            sSourceColumn = vswCubeHeader.Calc.OperandA.h;
            DataColumn colResult = aff.Columns[vswCubeHeader.GetDataColumnKey()];
            if (ahb == eCubeDimension.C1F0M1)
            {
                // On doit réaliser un calcul sur la mesure correspondante
                // Type d'algo choisi : calcul du total de la mesure
                for (int lMeasure = 0; lMeasure < afm.Count; lMeasure++)
                {
                    if (afm[lMeasure].IsCalc)
                    {
                        continue;
                    }
                    sExpression = "[" + CalreVo.Kernel.DatasetTools.PrepareColumnName(sSourceColumn) + "]";
                    sFilter = "[" + ca(afm[lMeasure].CubeName);
                    totals.Add(afm[lMeasure].CubeName, Convert.ToDouble(aff.Compute(sExpression, sFilter)));
                }

                for (int lRow = 0; lRow < afh.Count; lRow++)
                {
                    keys[0] = afh[lRow].Group[0].Key.Code;
                    keys[1] = afh[lRow].Group[1].Key.Code;
                    keys[2] = afh[lRow].Group[2].Key.Code;
                    row = aff.Rows.Find(keys);
                    if (row == null)
                    {
                        MessageBox.Show("Erreur : Ligne absente du buffer " + keys[0] + " / " + keys[1] + " / " + keys[2]);
                        return false;
                    }

                    sMeasure = afh[lRow].MeasureCubeName;
                    if (totals.ContainsKey(sMeasure) == false)
                    {
                        MessageBox.Show("Erreur : Mesure absente du buffer " + sMeasure + ".");
                        return false;
                    }
                    dTotal = totals[sMeasure];
                    if (dTotal == 0 || Convert.IsDBNull(row[sSourceColumn]))
                    {
                        row[colResult] = 0;
                    }
                    else
                    {
                        row[colResult] = Convert.ToDouble(row[sSourceColumn]) / dTotal * 100;
                    }
                }
            }
            else
            {
                sExpression = "[" + CalreVo.Kernel.DatasetTools.PrepareColumnName(sSourceColumn) + "]";
                sFilter = "1=1";
                dTotal = Convert.ToDouble(aff.Compute(sExpression, sFilter));
                rows = aff.Select();
                for (int lRow = 0; lRow < rows.Length; lRow++)
                {
                    row = rows[lRow];
                    if (dTotal == 0 || System.Convert.IsDBNull(row[sSourceColumn]))
                    {
                        row[colResult] = 0;
                    }
                    else
                    {
                        row[colResult] = Convert.ToDouble(row[sSourceColumn]) / dTotal * 100;
                    }
                }
            }
            return true;
        }
    }
}
