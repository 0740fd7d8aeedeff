/*
 * Builds filter expressions for calculated row headers, then fills calculated total and
 * percentage-of-total columns in the report DataTable. The two expression builders switch on the
 * header's Calc.Level to choose which of the three row levels (_RowLevels 0 to 2) are tested
 * against the header's group codes. When measures lie on the C1F0M1 dimension, they also append
 * the measure cube name. ComputeTotal and ComputePercentOfTotal read the value columns already
 * stored in _ReportTable and write their results into the calculated header's own column in place,
 * so the plain value columns must be filled before either runs.
 */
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
            // Level sets how many row grouping levels the expression tests: 0 tests none, 1 tests
            // the first, 2 tests the first two. An empty FieldName marks an unused level, so its
            // test is dropped, and "1=1" is a condition true for every row. Example: at level 1
            // with _RowLevels[0].FieldName "REGION" and group code "N", sResult becomes
            // "IIF(REGION = " followed by QuoteText("N").
            switch (_AxisRow[lIndex].Calc.Level)
            {
                case 0:
                    sResult = "1=1";
                    break;
                case 1:
                    if (_RowLevels[0].FieldName.Length != 0)
                    {
                        sResult = "IIF(" + _RowLevels[0].FieldName + " = " + QuoteText(_AxisRow[lIndex].Group[0].Key.Code);
                    }
                    else
                    {
                        sResult = "1=1";
                    }
                    break;
                case 2:
                    // At level 2 an unused second level turns off all filtering, and an unused
                    // first level leaves only the second-level test.
                    if (_RowLevels[1].FieldName.Length == 0)
                    {
                        sResult = "1=1";
                    }
                    else if (_RowLevels[0].FieldName.Length == 0)
                    {
                        sResult = "IIF(" + _RowLevels[1].FieldName + " = " + QuoteText(_AxisRow[lIndex].Group[1].Key.Code);
                    }
                    else
                    {
                        sResult = "IIF(" + _RowLevels[0].FieldName + " = " + QuoteText(_AxisRow[lIndex].Group[0].Key.Code) + " AND " + _RowLevels[1].FieldName + " = " + QuoteText(_AxisRow[lIndex].Group[1].Key.Code);
                    }
                    break;
            }

            // With measures on C1F0M1 the expression also has to name the measure, so the cube
            // name is added after a comma. A calc without a measure name shows a message and
            // returns false, and sResult keeps the level part already built.
            if (_MeasureDimension == eCubeDimension.C1F0M1)
            {
                if (string.IsNullOrEmpty(_AxisRow[lIndex].Calc.MeasureCubeName))
                {
                    MessageBox.Show("Mesure du cube de calcul absente : " + _AxisRow[lIndex].Calc.CalcName);
                    return false;
                }
                sResult = sResult + ", " + QuoteText(_AxisRow[lIndex].Calc.MeasureCubeName);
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
            // Levels 0 and 1 build a plain AND chain that starts from "1=1" and add IS NULL tests
            // on deeper levels, so only rows whose deeper level fields are null match. Level 0
            // requires levels 2 and 1 to be null. Level 2 falls back to the same IIF form that
            // GetCalcLevelExpression uses.
            switch (_AxisRow[lIndex].Calc.Level)
            {
                case 0:
                    sResult = "1=1";
                    sResult = sResult + " AND " + _RowLevels[2].FieldName + " IS NULL";
                    sResult = sResult + " AND " + _RowLevels[1].FieldName + " IS NULL";
                    break;
                case 1:
                    // With no first-level field, only the level-2 null test is kept.
                    if (_RowLevels[0].FieldName.Length == 0)
                    {
                        sResult = "1=1";
                        sResult = sResult + " AND " + _RowLevels[2].FieldName + " IS NULL";
                    }
                    else if (_RowLevels[2].IsMeasure)
                    {
                        sResult = "1=1";
                        sResult = sResult + " AND " + _RowLevels[0].FieldName + " = " + QuoteText(_AxisRow[lIndex].Group[0].Key.Code);
                    }
                    else
                    {
                        // Example: group code "N" on field REGION gives "1=1 AND REGION = "
                        // followed by the quoted code, then " AND " plus the level-2 field and "
                        // IS NULL".
                        sResult = "1=1";
                        sResult = sResult + " AND " + _RowLevels[0].FieldName + " = " + QuoteText(_AxisRow[lIndex].Group[0].Key.Code);
                        sResult = sResult + " AND " + _RowLevels[2].FieldName + " IS NULL";
                    }
                    break;
                case 2:
                    if (_RowLevels[1].FieldName.Length == 0)
                    {
                        sResult = "1=1";
                    }
                    else if (_RowLevels[0].FieldName.Length == 0)
                    {
                        sResult = "IIF(" + _RowLevels[1].FieldName + " = " + QuoteText(_AxisRow[lIndex].Group[1].Key.Code);
                    }
                    else
                    {
                        sResult = "IIF(" + _RowLevels[0].FieldName + " = " + QuoteText(_AxisRow[lIndex].Group[0].Key.Code) + " AND " + _RowLevels[1].FieldName + " = " + QuoteText(_AxisRow[lIndex].Group[1].Key.Code);
                    }
                    break;
            }

            if (_MeasureDimension == eCubeDimension.C1F0M1)
            {
                if (string.IsNullOrEmpty(_AxisRow[lIndex].Calc.MeasureCubeName))
                {
                    MessageBox.Show("Mesure du cube de calcul absente : " + _AxisRow[lIndex].Calc.CalcName);
                    return false;
                }
                // The separator here is " , " with a leading space, whereas GetCalcLevelExpression
                // uses ", ".
                sResult = sResult + " , " + QuoteText(_AxisRow[lIndex].Calc.MeasureCubeName);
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

            // Each branch walks every row of _ReportTable and sums the columns of the _AxisColumn
            // headers that sit before this header (index < vswCubeHeader.Index). It skips
            // calculated headers, DBNull cells and, when the calc names a measure, headers of any
            // other measure. The branches differ only in how many group codes must match this
            // header: none at level 0, group 0 at level 1, and groups 0 and 1 otherwise.
            switch (vswCubeHeader.Calc.Level)
            {
                case 0:
                    // Total par ligne sur les colonnes finales
                    colTotal = _ReportTable.Columns[vswCubeHeader.GetDataColumnKey()];
                    rows = _ReportTable.Select();
                    for (int lRow = 0; lRow < rows.Length; lRow++)
                    {
                        row = rows[lRow];
                        dTotal = 0.00;
                        // At level 0 the sum is taken only when the calc's UpFieldName,
                        // upper-cased, equals the column axis report field; otherwise every row
                        // receives 0. Example: preceding non-calc cells 10, DBNull and 5 give a
                        // total of 15.
                        if (vswCubeHeader.Calc.UpFieldName.ToUpper() == _AxisColumn.ReportFieldName)
                        {
                            for (int lCol = 0; lCol < vswCubeHeader.Index; lCol++)
                            {
                                if (_AxisColumn[lCol].IsCalc)
                                {
                                    continue;
                                }
                                // An empty MeasureCubeName on the calc lets columns of every
                                // measure into the sum.
                                if ((!string.IsNullOrEmpty(vswCubeHeader.Calc.MeasureCubeName)) && (vswCubeHeader.Calc.MeasureCubeName != _AxisColumn[lCol].MeasureCubeName))
                                {
                                    // N'inclue pas les mesures non concernées
                                    continue;
                                }
                                colValue = _ReportTable.Columns[_AxisColumn[lCol].GetDataColumnKey()];
                                if (!Convert.IsDBNull(row[colValue]))
                                {
                                    dTotal += Convert.ToDouble(row[colValue]);
                                }
                            }
                        }
                        // The total is written even when nothing matched, so such rows hold 0
                        // rather than DBNull.
                        row[colTotal] = dTotal;
                    }
                    break;
                case 1:
                    // Total par colonne sur les lignes finales
                    colTotal = _ReportTable.Columns[vswCubeHeader.GetDataColumnKey()];
                    rows = _ReportTable.Select();
                    for (int lRow = 0; lRow < rows.Length; lRow++)
                    {
                        row = rows[lRow];
                        dTotal = 0.00;
                        for (int lCol = 0; lCol < vswCubeHeader.Index; lCol++)
                        {
                            if (_AxisColumn[lCol].IsCalc)
                            {
                                continue;
                            }
                            // Only columns under the same first group as this total contribute;
                            // for example, a total under group A adds columns A/x and A/y but not
                            // B/x.
                            if (_AxisColumn[lCol].Group[0].Key.Code != vswCubeHeader.Group[0].Key.Code)
                            {
                                continue;
                            }
                            if ((!string.IsNullOrEmpty(vswCubeHeader.Calc.MeasureCubeName)) && (vswCubeHeader.Calc.MeasureCubeName != _AxisColumn[lCol].MeasureCubeName))
                            {
                                // N'inclue pas les mesures non concernées
                                continue;
                            }
                            colValue = _ReportTable.Columns[_AxisColumn[lCol].GetDataColumnKey()];
                            if (!Convert.IsDBNull(row[colValue]))
                            {
                                dTotal += Convert.ToDouble(row[colValue]);
                            }
                        }
                        row[colTotal] = dTotal;
                    }
                    break;
                // This branch handles level 2 and any higher level, and it also requires the
                // second group code to match.
                default:
                    // Total par parent de moitié de lignes
                    colTotal = _ReportTable.Columns[vswCubeHeader.GetDataColumnKey()];
                    rows = _ReportTable.Select();
                    for (int lRow = 0; lRow < rows.Length; lRow++)
                    {
                        row = rows[lRow];
                        dTotal = 0.00;
                        for (int lCol = 0; lCol < vswCubeHeader.Index; lCol++)
                        {
                            if (_AxisColumn[lCol].IsCalc)
                            {
                                continue;
                            }
                            if (_AxisColumn[lCol].Group[0].Key.Code != vswCubeHeader.Group[0].Key.Code)
                            {
                                continue;
                            }
                            if (_AxisColumn[lCol].Group[1].Key.Code != vswCubeHeader.Group[1].Key.Code)
                            {
                                continue;
                            }
                            if ((!string.IsNullOrEmpty(vswCubeHeader.Calc.MeasureCubeName)) && (vswCubeHeader.Calc.MeasureCubeName != _AxisColumn[lCol].MeasureCubeName))
                            {
                                // N'inclue pas les mesures non concernées
                                continue;
                            }
                            colValue = _ReportTable.Columns[_AxisColumn[lCol].GetDataColumnKey()];
                            if (!Convert.IsDBNull(row[colValue]))
                            {
                                dTotal += Convert.ToDouble(row[colValue]);
                            }
                        }
                        row[colTotal] = dTotal;
                    }
                    break;
            }
            // Returns true on every path.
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

            // The operand codes must name an existing column on the column axis. Otherwise a
            // message made of "fp" plus ExtraCode is shown and false is returned before any row is
            // changed.
            if (!_AxisColumn.Exists_DataColumnKey(vswCubeHeader.Calc.OperandA.OperandCodeArray))
            {
                MessageBox.Show("fp" + vswCubeHeader.Calc.OperandA.ExtraCode);
                return false;
            }

            string sSourceColumn;
            // ExtraCode is used directly as the source column name, both in the Compute expression
            // and when indexing rows.
            sSourceColumn = vswCubeHeader.Calc.OperandA.ExtraCode;
            DataColumn colResult = _ReportTable.Columns[vswCubeHeader.GetDataColumnKey()];
            // With measures on C1F0M1, each measure has its own total, so a row's percentage is
            // relative to rows of the same measure. Otherwise a single grand total over all rows
            // is used.
            if (_MeasureDimension == eCubeDimension.C1F0M1)
            {
                // On doit réaliser un calcul sur la mesure correspondante
                // Type d'algo choisi : calcul du total de la mesure
                for (int lMeasure = 0; lMeasure < _MeasureList.Count; lMeasure++)
                {
                    // Calculated measures get no total, so a row that belongs to one fails the
                    // ContainsKey check below and stops the computation.
                    if (_MeasureList[lMeasure].IsCalc)
                    {
                        continue;
                    }
                    sExpression = "sum([" + CalreVo.Kernel.DatasetTools.PrepareColumnName(sSourceColumn) + "])";
                    sFilter = "[CubeName]=" + QuoteText(_MeasureList[lMeasure].CubeName);
                    // DataTable.Compute sums the source column over the rows whose CubeName equals
                    // this measure. Dictionary.Add throws if two non-calculated measures share a
                    // CubeName.
                    totals.Add(_MeasureList[lMeasure].CubeName, Convert.ToDouble(_ReportTable.Compute(sExpression, sFilter)));
                }

                for (int lRow = 0; lRow < _AxisRow.Count; lRow++)
                {
                    // The three group codes of the row header form the key passed to Rows.Find. A
                    // missing row returns false, and rows handled earlier keep their new
                    // percentages.
                    keys[0] = _AxisRow[lRow].Group[0].Key.Code;
                    keys[1] = _AxisRow[lRow].Group[1].Key.Code;
                    keys[2] = _AxisRow[lRow].Group[2].Key.Code;
                    row = _ReportTable.Rows.Find(keys);
                    if (row == null)
                    {
                        MessageBox.Show("Erreur : Ligne absente du buffer " + keys[0] + " / " + keys[1] + " / " + keys[2]);
                        return false;
                    }

                    sMeasure = _AxisRow[lRow].MeasureCubeName;
                    if (totals.ContainsKey(sMeasure) == false)
                    {
                        MessageBox.Show("Erreur : Mesure absente du buffer " + sMeasure + ".");
                        return false;
                    }
                    dTotal = totals[sMeasure];
                    // A zero total or a null source value stores 0 instead of dividing. Example: a
                    // source of 25 with a measure total of 200 gives 25 / 200 * 100 = 12.5.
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
                // Without a measure dimension, the total is the sum of the source column over the
                // whole table, since the filter "1=1" matches every row.
                sExpression = "sum([" + CalreVo.Kernel.DatasetTools.PrepareColumnName(sSourceColumn) + "])";
                sFilter = "1=1";
                dTotal = Convert.ToDouble(_ReportTable.Compute(sExpression, sFilter));
                rows = _ReportTable.Select();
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
