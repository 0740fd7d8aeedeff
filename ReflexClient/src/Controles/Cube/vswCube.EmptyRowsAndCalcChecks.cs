using System;
using System.Linq;
using System.Collections.Generic;
using System.Text.RegularExpressions;

using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

using System.Data;
using CalreVo.Kernel;
using ReflexClient.Common;

namespace ReflexClient.Controles.Cube
{
    public partial class vswCube
    {
        //------------------------------------------------------------------------------------------------------------------
        private void HideZeroHeaders()
        {
            // Masquage de headers calculé lors d'un premier calcul total puis nouveau calcul partiel
            bool levelRequired = false;

            // OPTIMISATION PAR LEVEL
            if (_AxisColumn.Level[_AxisColumn.Level.GetUpperBound(0)].RequiredKeys.Count == 0)
                for (int lvl = 0; lvl < _AxisColumn.Level.GetUpperBound(0); lvl++)
                    if (_AxisColumn.Level[lvl].RequiredKeys.Count > 0)
                    { levelRequired = true; break; }

            if (!levelRequired)
                return;

            foreach (vswCubeHeader colFil in _AxisColumn.Headers)
                if (colFil.Visible)
                    if (colFil.IsLevelCalc == false)
                    {
                        if (_ScoreVisible == false | colFil.Score.ScoreType == eCubeScoreType.NoScore)     // sauf pour le total
                            if ((Convert.ToDouble(_ReportTable.Compute(string.Format("IsNull({0}, -999999999999.9999)", colFil.GetDataColumnKey_ForExpression()), "")) == 0))
                                // CA MASQUE TOUTES LES CELLULES D'UNE RUBRIQUE DE 0
                                colFil.Visible = false;
                    }
        }

        //------------------------------------------------------------------------------------------------------------------
        private void DeleteEmptyRows()
        {
            // parcours et suppression des DataRow totalement vide

            List<string> lstColKey = _AxisColumn.Get_Visible_DataColumnKey_List();

            foreach (DataRow eln in _ReportTable.Rows)
            {
                bool ko = true;

                foreach (string colKey in lstColKey)
                    if (Convert.ToDecimal(eln[colKey]) != decimal.Zero)
                    { ko = false; break; }

                if (ko)
                {
                    eln.Delete();
                    _Option3 = true;
                }
            }
            _ReportTable.AcceptChanges();
        }

        //------------------------------------------------------------------------------------------------------------------
        private void DeleteZeroColumnRows()
        {
            // suppression des cellules   E  =  D / c  (   %   )
            // lors du calcul, en premier temps, chaque  dénominateur à zéro provoque un pourcentage à 999 999 999 999.9999.
            // mais parfois  ( D  et   C  sont à zéro )   =>   E  est encore à 999 999 999 999.9999.
            // qui n'est pas égale à zéro et n'est donc pas supprimé dans le "HideZeroHeaders()"... 
            // ... d'où ce complément ici  "details.Delete()"

            string dataColumnKey = "";
            Dictionary<string, bool> colZero = new Dictionary<string, bool>();
            List<string> lstColKey;
            int lin = 0;
            DataRow colFil = null;

            for (int col = 0; col < _AxisRow.Count; col++)
            {
                dataColumnKey = _AxisRow[col].GetDataColumnKey_WithoutMeasure();

                //si la colonne est déjà suivie
                if (colZero.ContainsKey(dataColumnKey))
                {
                    //passage à la valeur suivante si la colonne est déjà à false
                    if (colZero[dataColumnKey] == false)
                        continue;
                }
                else
                    //enregistre dans le dico si la colonne est à zéro
                    colZero.Add(dataColumnKey, true);

                // on retrouve notre cellule du cube
                colFil = _ReportTable.Rows.Find(_AxisRow[col].GetDataRowKey());

                if (colFil == null)
                {   // probleme pour retrouver les cellules de départ ???
                    MessageBox.Show("CET USERCONTROLE N'A PERDU LES VALEURS INITIALES  " + _AxisRow[col].GetDataColumnKey());
                    return;
                }
                else
                {
                    //on regarde si toutes les lignes de la colonne courante sont à zéro
                    lstColKey = _AxisColumn.Get_Visible_DataColumnKey_List();
                    foreach (string colKey in lstColKey)
                        if (Convert.ToDecimal(colFil[colKey]) != decimal.Zero)
                        {   //si une cellule ne vaut pas zéro alors on enregistre la valeur dans le dico comme quoi cette colonne ne doit pas être supprimée
                            colZero[dataColumnKey] = false;
                            break;
                        }
                }
            }

            // parcours et suppression des DataRow de val 99 99 99 etc
            for (lin = 0; lin < _AxisRow.Count; lin++)
            {
                dataColumnKey = _AxisRow[lin].GetDataColumnKey_WithoutMeasure();

                if (colZero[dataColumnKey] == false)
                    continue;

                colFil = _ReportTable.Rows.Find(_AxisRow[lin].GetDataRowKey());
                colFil.Delete();
                _Option3 = true;
            }
            _ReportTable.AcceptChanges();
        }

        //------------------------------------------------------------------------------------------------------------------
        private string GetCalcExpression(vswCubeHeader header)
        {
            if (header.Calc.Operat == claDataColumnExpression.SumAbsolute)
            {
                if (_AxisColumn.Count <= 256)
                    // du moins non hard code
                    return GetSubtotalExpression(header);
                return "";
            }

            // hard code
            return new claDataColumnExpression() { Operat = header.Calc.Operat, OperandA = header.Calc.OperandA.ExtraCode, OperandB = header.Calc.OperandB.ExtraCode, Expression = header.Calc.Expression }.Construire_Expression();
        }

        //------------------------------------------------------------------------------------------------------------------
        private string GetSubtotalExpression(vswCubeHeader header)
        {   // code non hard pour le calcul à partir des composants originel et non du calcul
            string expression = "";

            switch (header.Calc.Level)
            {
                case 0:
                    if (header.Calc.UpFieldName.ToUpper() == _AxisColumn.ReportFieldName)
                        for (int i = 0; i < header.Index; i++)
                            if (!_AxisColumn.Headers[i].IsCalc)
                                if (string.IsNullOrEmpty(header.Calc.MeasureCubeName) || header.Calc.MeasureCubeName == _AxisColumn.Headers[i].MeasureCubeName)
                                    expression = SqlTools.addOperateur("+", expression, _AxisColumn.Headers[i].GetDataColumnKey_ForExpression());
                    break;

                case 1:
                    for (int i = 0; i < header.Index; i++)
                        if (!_AxisColumn.Headers[i].IsCalc)
                            if (_AxisColumn.Headers[i].Group[0].Key.Code == header.Group[0].Key.Code)
                                if (string.IsNullOrEmpty(header.Calc.MeasureCubeName) || header.Calc.MeasureCubeName == _AxisColumn.Headers[i].MeasureCubeName)
                                    expression = SqlTools.addOperateur("+", expression, _AxisColumn.Headers[i].GetDataColumnKey_ForExpression());
                    break;

                default:
                    for (int i = 0; i < header.Index; i++)
                        if (!_AxisColumn.Headers[i].IsCalc)
                            if (_AxisColumn.Headers[i].Group[0].Key.Code == header.Group[0].Key.Code)
                                if (_AxisColumn.Headers[i].Group[1].Key.Code == header.Group[1].Key.Code)
                                    if (string.IsNullOrEmpty(header.Calc.MeasureCubeName) || header.Calc.MeasureCubeName == _AxisColumn.Headers[i].MeasureCubeName)
                                        expression = SqlTools.addOperateur("+", expression, _AxisColumn.Headers[i].GetDataColumnKey_ForExpression());
                    break;
            }
            return expression;
        }

        //------------------------------------------------------------------------------------------------------------------
        private bool CheckRowCalculations()
        {
            // VERIFICATION DES CALCULS
            // verif pour chaque axe Colonne
            // tous les calculs d'addition de subtotaux  (non hard)

            string[] dataRowKey = new string[3];
            DataRow dataRow = null;

            for (int lin = 0; lin < _AxisRow.Count; lin++)
                if (_AxisRow.Headers[lin].IsCalc)
                    if (_AxisRow.Headers[lin].Calc.Operat == claDataColumnExpression.SumRelative)
                    {
                        dataRowKey[0] = _AxisRow.Headers[lin].Group[0].Key.Code;
                        dataRowKey[1] = _AxisRow.Headers[lin].Group[1].Key.Code;
                        dataRowKey[2] = _AxisRow.Headers[lin].Group[2].Key.Code;
                        dataRow = _ReportTable.Rows.Find(dataRowKey);
                        if (dataRow == null)
                        {
                            MessageBox.Show("DONNÉES SOURCE PERDUES DANS LE CUBE VSW  " + dataRowKey[0] + ", " + dataRowKey[1] + ", " + dataRowKey[2]);
                            return false;
                        }

                        if (!this.CumulateRow(ref dataRow, lin))
                            return false;
                    }

            // verif pour chaque axe Rawber
            for (int col = 0; col < _AxisColumn.Count; col++)
                if (_AxisColumn[col].IsCalc)
                {
                    string op = _AxisColumn[col].Calc.Operat;
                    if (op == claDataColumnExpression.SumRelative)
                    {
                        if (_AxisColumn.Count > 256 && !ComputeTotal(_AxisColumn[col]))
                            return false;
                    }
                    else if (op == claDataColumnExpression.SumAbsolute)
                    {
                        if (ComputePercentOfTotal(_AxisColumn[col]) == false)
                            return false;
                    }
                }

            return true;
        }

        //------------------------------------------------------------------------------------------------------------------
        private bool CheckColumnCalculations()
        {
            // VERIFICATION DES CALCULS

            // verif pour chaque axe Ligne
            // a) calcul des colonnes sous totaux  dont la somme doit etre a toujours à zero (non hard)
            for (int lin = 0; lin < _AxisRow.Count; lin++)
                if (_AxisRow[lin].IsCalc)
                {
                    string op = _AxisRow[lin].Calc.Operat;
                    if (op == claDataColumnExpression.AvgMove)
                    {
                        if (FillCalculatedColumns(_AxisRow[lin]) == false)
                            return false;
                    }
                    else if (op == claDataColumnExpression.AvgYear)
                    {
                        if (FillCalculatedRows(_AxisRow[lin]) == false)
                            return false;
                    }
                }

            // b) ces 2 calculs (%) est hard car etape intermediaire dans la construction du cube
            // utile particulierement avec le plus avec le filtre personnalisé
            for (int col = 0; col < _AxisColumn.Count; col++)
                if (_AxisColumn[col].IsCalc)
                {
                    string op = _AxisColumn[col].Calc.Operat;
                    if (op == claDataColumnExpression.SumAbsolute)
                    {
                        if (FillMeasureColumns(_AxisColumn[col], false) == false)
                            return false;
                    }
                    else if (op == claDataColumnExpression.SumRelative)
                    {
                        if (FillMeasureColumns(_AxisColumn[col], true) == false)
                            return false;
                    }
                }

            FillRankingColumn();     // faire le total car toujours renommaé en haut à gauche
            return true;
        }

        //------------------------------------------------------------------------------------------------------------------
        private bool CumulateRow(ref DataRow dataRow, int index)
        {
            // calcul des lignes cumulé  (non hard)
            // appeler par  CheckRowCalculations()
            string expression = null;
            string rowFilter = "";

            if (!this.GetCalcLevelExpression(index, ref rowFilter))
                return false;

            for (int col = 0; col < _AxisColumn.Count; col++)
            {
                if (_AxisColumn[col].IsCalc == false)
                {
                    expression = string.Format("SUM ({0})", _AxisColumn[col].GetDataColumnKey_ForExpression());
                    dataRow[_AxisColumn[col].GetDataColumnKey()] = _ReportTable.Compute(expression, rowFilter);
                }
            }
            return true;
        }
    }
}
