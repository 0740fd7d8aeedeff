using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Forms;
using ReflexClient;
using ReflexClient.Common;
using System.Data;

namespace ReflexClient.Controles.Cube
{
    public partial class vswCube
    {
        private bool CreateDataTable_Column()
        {
            DataColumn KeyDataColumn = null, measureDataColumn;

            dt_column = new DataTable("columnTable");

            DataColumn[] KeyTab = new DataColumn[3];
            DataColumn[] sKeyTab = new DataColumn[3];
            DataColumn[] iKeyTab = new DataColumn[2];

            // Clés

            if (_AxisRowLevels[0].FieldName.Length == 0)
            {
                KeyTab[0] = new DataColumn("Key0", System.Type.GetType("System.String"));
            }
            else
            {
                KeyTab[0] = new DataColumn(_AxisRowLevels[0].FieldName, System.Type.GetType("System.String"));
            }

            if (_AxisRowLevels[1].FieldName.Length == 0)
            {
                KeyTab[1] = new DataColumn("Key1", System.Type.GetType("System.String"));
            }
            else
            {
                KeyTab[1] = new DataColumn(_AxisRowLevels[1].FieldName, System.Type.GetType("System.String"));
            }

            KeyTab[2] = new DataColumn(_AxisRowLevels[2].FieldName, System.Type.GetType("System.String"));

            dt_column.Columns.AddRange(KeyTab);

            if (_AxisRowLevels[0].DisplayFieldName.Length == 0)
            {
                sKeyTab[0] = new DataColumn("sKey0", System.Type.GetType("System.String"));
            }
            else
            {
                sKeyTab[0] = new DataColumn(_AxisRowLevels[0].DisplayFieldName, System.Type.GetType("System.String"));
            }

            if (_AxisRowLevels[1].DisplayFieldName.Length == 0)
            {
                sKeyTab[1] = new DataColumn("sKey1", System.Type.GetType("System.String"));
            }
            else
            {
                sKeyTab[1] = new DataColumn(_AxisRowLevels[1].DisplayFieldName, System.Type.GetType("System.String"));
            }

            if (_AxisRowLevels[2].DisplayFieldName.Length == 0)
            {
                sKeyTab[2] = new DataColumn("sKey2", System.Type.GetType("System.String"));
            }
            else
            {
                sKeyTab[2] = new DataColumn(_AxisRowLevels[2].DisplayFieldName, System.Type.GetType("System.String"));
            }

            dt_column.Columns.AddRange(sKeyTab);

            // Colonnes de calcul, de mesure, de rang et de graphe

            KeyDataColumn = new DataColumn("CalcType", System.Type.GetType("System.Boolean"));
            dt_column.Columns.Add(KeyDataColumn);
            KeyDataColumn = new DataColumn("CalcSum", System.Type.GetType("System.Boolean"));
            dt_column.Columns.Add(KeyDataColumn);
            KeyDataColumn = new DataColumn("CubeName", System.Type.GetType("System.String"));
            dt_column.Columns.Add(KeyDataColumn);

            iKeyTab[0] = new DataColumn("RankCheck", System.Type.GetType("System.Double"));
            iKeyTab[1] = new DataColumn("RankIndex", System.Type.GetType("System.Double"));
            dt_column.Columns.AddRange(iKeyTab);

            KeyDataColumn = new DataColumn("Graph", System.Type.GetType("System.String"));
            dt_column.Columns.Add(KeyDataColumn);

            // Création des colonnes dans dt_column

            for (int i = 0; i < cubeColumnAxis.Count; i++)
            {
                if (i == cubeColumnAxis.RankingColumnIndex)
                {
                    measureDataColumn = new DataColumn(cubeColumnAxis.Headers[i].GetDataColumnKey(), System.Type.GetType("System.String"));
                }
                else
                {
                    measureDataColumn = new DataColumn(cubeColumnAxis.Headers[i].GetDataColumnKey(), System.Type.GetType("System.Double"));
                }
                dt_column.Columns.Add(measureDataColumn);
            }

            int HeaderCount = cubeColumnAxis.Count;

            for (int i = 0; i < HeaderCount; i++)
            {
                if (cubeColumnAxis.Headers[i].IsCalc)
                {
                    string Expr = null;

                    DataColumn oxi = dt_column.Columns[cubeColumnAxis.Headers[i].GetDataColumnKey()];

                    Expr = EcrireCalcul(cubeColumnAxis.Headers[i]);

                    try
                    {
                        oxi.Expression = Expr;
                    }
                    catch (Exception err)
                    {
                        System.Windows.MessageBox.Show("EX025D - " + cubeColumnAxis.Headers[i].GetDataColumnKey() + Environment.NewLine + "Expr : " + Expr + Environment.NewLine + " Message : " + err.Message);
                        return false;
                    }

                    cubeColumnAxis.Headers[i].Expression = oxi.Expression;
                }
            }

            dt_column.PrimaryKey = KeyTab;

            dt_column.CaseSensitive = true;

            return true;
        }

        // Remplissage du DataTable relatif à l'axe des Lignes
        private bool PopulateDataTable_Column()
        {
            int i;

            for (i = 0; i < cubeRowAxis.Count; i++)
            {
                DataRow row;
                DataRowCollection rows = dt_column.Rows;

                object[] size = { cubeRowAxis.Headers[i].Group[0].Key.Code, cubeRowAxis.Headers[i].Group[1].Key.Code, cubeRowAxis.Headers[i].Group[2].Key.Code };
                row = rows.Find(size);
                if (row != null)
                {
                    System.Windows.MessageBox.Show("EX025E - " + cubeRowAxis.Headers[i].GetDataColumnKey() + " existe déjà");
                    return false;
                }

                row = dt_column.NewRow();
                row[3] = cubeRowAxis.Headers[i].Group[0].Key.Text;
                row[4] = cubeRowAxis.Headers[i].Group[1].Key.Text;
                row[5] = cubeRowAxis.Headers[i].Group[2].Key.Text;
                row[0] = cubeRowAxis.Headers[i].Group[0].Key.Code;
                row[1] = cubeRowAxis.Headers[i].Group[1].Key.Code;
                row[2] = cubeRowAxis.Headers[i].Group[2].Key.Code;
                row["CalcType"] = cubeRowAxis.Headers[i].IsCalc;
                row["CalcSum"] = cubeRowAxis.Headers[i].IsCalc && cubeRowAxis.Headers[i].Calc.Operat == "Somme";
                
                row["CubeName"] = cubeRowAxis.Headers[i].MeasureCubeName;
                row["RankCheck"] = 0;
                row["RankIndex"] = 0;

                row["Graph"] = "";
                
                for (int j = 12; j < dt_column.Columns.Count; j++)
                {
                    row[j] = 0;
                }

                dt_column.Rows.Add(row);
            }
            dt_column.AcceptChanges();

            return true;
        }

        // Size/Count des axes

        private bool SetCubeSizeCount(bool bHeightOnly)
        {
            // Largeur
            if (!bHeightOnly)
            {
                if (cubeRowAxis.Width + cubeColumnAxis.Width + VepBorderWidth * 2 > 32767)
                {
                    // Nombre d'entrées en colonne tel que la largeur n'est pas dépassée
                    cubeColumnAxis.MaxCount = (32767 - cubeRowAxis.Width - VepBorderWidth * 2) / ColumnStringLevelsSize;

                    if (!ApplyCubeStep(5))
                    {
                        _errorCodeStep = 5;
                        return false;
                    }
                }
            }

            // Hauteur
            if ((!bHeightOnly && cubeRowAxis.ExistTopRows()) || sTopHeight + cubeColumnAxis.Height + cubeRowAxis.Height + sBottomHeight <= 32767)
            {
                return true;
            }

            cubeRowAxis.MaxCount = (32767 - sTopHeight - ColumnAxis.Height - sBottomHeight) / RowStringLevelsSize;

            if (!ApplyCubeStep(6))
            {
                _errorCodeStep = 6;
                return false;
            }

            return true;
        }

        // Remplissage de dt_column à partir de dt_cube
        private bool PopulateDataTable_Cube()
        {
            DataRow row = null;

            string _expression = "";

            string[] aKey = new string[3];
            string measureName = "";

            if (strCubeFilterColumnCode.Length > 0)
                this.strCubeFilterColumnCodeFinal = "CubeFilter=" + Convert.ToInt32(eCubeDimension.Entier).ToString() + " and column like '" + strCubeFilterColumnCode;
            else
                this.strCubeFilterColumnCodeFinal = "CubeFilter=" + Convert.ToInt32(eCubeDimension.Entier).ToString();

            this.sColumnFirstLevelKeyCode = "";

            foreach (DataRow dt_cubeRow in dt_cube.Select(strCubeFilterColumnCodeFinal, ""))
            {
                for (int i = 0; i < cubeMeasures.Count; i++)
                {
                    if (!cubeMeasures[i].IsCalc)
                    {
                        _expression = "";

                        if (_pivotMode == eCubeDimension.Entier)
                            measureName = cubeMeasures[0].CubeName;
                        else
                            measureName = "";

                        // Décomposition des axes

                        // Axe1
                        if (cubeColumnAxis.NbLevels == 3)
                        {
                            if (_AxisColLevels[0].IsMeasure)
                            {
                                measureName = cubeMeasures[i].CubeName;
                                _expression = measureName;
                            }
                            else if (!Convert.IsDBNull(dt_cubeRow[_AxisColLevels[0].FieldName]))
                            {
                                _expression = Convert.ToString(dt_cubeRow[_AxisColLevels[0].FieldName]).TrimEnd();
                            }
                        }
                        _expression += "@";


                        // Axe2
                        if (cubeColumnAxis.NbLevels >= 2)
                        {
                            if (_AxisColLevels[1].IsMeasure)
                            {
                                measureName = cubeMeasures[i].CubeName;
                                _expression += measureName;
                            }
                            else if (!Convert.IsDBNull(dt_cubeRow[_AxisColLevels[1].FieldName]))
                                _expression += Convert.ToString(dt_cubeRow[_AxisColLevels[1].FieldName]).TrimEnd();
                        }
                        _expression += "@";

                        // Axe3
                        if (_AxisColLevels[2].IsMeasure)
                        {
                            measureName = cubeMeasures[i].CubeName;
                            _expression += measureName;
                        }
                        else if (!Convert.IsDBNull(dt_cubeRow[_AxisColLevels[2].FieldName]))
                            _expression += Convert.ToString(dt_cubeRow[_AxisColLevels[2].FieldName]).TrimEnd();

                        // Crosstab avec trois entrées en lignes
                        if (cubeRowAxis.NbLevels == 3)
                        {
                            if (_AxisRowLevels[0].IsMeasure)
                            {
                                measureName = cubeMeasures[i].CubeName;
                                aKey[0] = measureName;
                            }
                            else if (!Convert.IsDBNull(dt_cubeRow[_AxisRowLevels[0].FieldName]))
                                aKey[0] = Convert.ToString(dt_cubeRow[_AxisRowLevels[0].FieldName]).TrimEnd();
                            else
                                aKey[0] = "";
                        }
                        else
                        {
                            aKey[0] = "";
                        }

                        // Crosstab avec deux entrées en lignes
                        if (cubeRowAxis.NbLevels >= 2)
                        {
                            if (_AxisRowLevels[1].IsMeasure)
                            {
                                measureName = cubeMeasures[i].CubeName;
                                aKey[1] = measureName;
                            }
                            else if (!Convert.IsDBNull(dt_cubeRow[_AxisRowLevels[1].FieldName]))
                                aKey[1] = Convert.ToString(dt_cubeRow[_AxisRowLevels[1].FieldName]).TrimEnd();
                            else
                                aKey[1] = "";
                        }
                        else
                        {
                            aKey[1] = "";
                        }


                        if (_AxisRowLevels[2].IsMeasure)
                        {
                            measureName = cubeMeasures[i].CubeName;
                            aKey[2] = measureName;
                        }
                        else if (!Convert.IsDBNull(dt_cubeRow[_AxisRowLevels[2].FieldName]))
                            aKey[2] = Convert.ToString(dt_cubeRow[_AxisRowLevels[2].FieldName]).TrimEnd();
                        else
                            aKey[2] = "";

                        // Pas de mesure
                        if (measureName.Length == 0)
                        {
                            System.Windows.MessageBox.Show("EX025F - " + aKey[0] + "@" + aKey[1] + "@" + aKey[2] + " n'a pas de mesure, colonne : " + _expression + " existe pas.");
                            return false;
                        }

                        // Valeur null ou 0 ne sont pas pris en compte
                        if (Convert.IsDBNull(dt_cubeRow[measureName]) == false && (Convert.ToDecimal(dt_cubeRow[measureName]) != 0))
                        {
                            DataRowCollection rows = dt_column.Rows;
                            object[] size = aKey;
                            row = rows.Find(size);

                            if (row == null)
                            {
                                System.Windows.MessageBox.Show("EX026 - Clé " + aKey[0] + "@" + aKey[1] + "@" + aKey[2] + " existe pas.");
                                return false;
                            }
                            else
                            {
                                if (dt_column.Columns.Contains(_expression) == false)
                                {
                                    System.Windows.MessageBox.Show("EX027 - Colonne : " + _expression + " existe pas.");
                                    return false;
                                }

                                row[_expression] = Convert.ToDecimal(row[_expression]) + Convert.ToDecimal(dt_cubeRow[measureName]);
                            }
                        }
                    }
                }
            }
            return true;
        }

    }
}
