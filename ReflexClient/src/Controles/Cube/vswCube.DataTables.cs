/*
 * Builds the cube's in-memory report table and fills it from the raw query table.
 * CreateDataTable_Column lays out the columns: three row-key codes forming the primary key, three
 * display texts, six bookkeeping columns and one value column per column-axis header, with
 * calculated headers turned into expression columns. PopulateDataTable_Column then adds one row
 * per row-axis header, and PopulateDataTable_Cube adds each raw measure value to the cell found by
 * its row key and column key. SetCubeSizeCount caps the header counts so the drawn cube stays
 * within 32767 in width and height, asking for confirmation through ConfirmBuild. The fill methods
 * show a message and return false when they cannot continue.
 */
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

            // A new table replaces any earlier _ReportTable, so each build starts with no rows and
            // no columns.
            _ReportTable = new DataTable("columnTable");

            DataColumn[] KeyTab = new DataColumn[3];
            DataColumn[] sKeyTab = new DataColumn[3];
            DataColumn[] iKeyTab = new DataColumn[2];

            // Clés

            if (_RowLevels[0].FieldName.Length == 0)
            {
                // An unused row level still needs a key column, so it gets a placeholder name.
                // Level 2 always takes its field name, which CheckRawTable requires to be
                // non-empty.
                KeyTab[0] = new DataColumn("Key0", System.Type.GetType("System.String"));
            }
            else
            {
                KeyTab[0] = new DataColumn(_RowLevels[0].FieldName, System.Type.GetType("System.String"));
            }

            if (_RowLevels[1].FieldName.Length == 0)
            {
                KeyTab[1] = new DataColumn("Key1", System.Type.GetType("System.String"));
            }
            else
            {
                KeyTab[1] = new DataColumn(_RowLevels[1].FieldName, System.Type.GetType("System.String"));
            }

            KeyTab[2] = new DataColumn(_RowLevels[2].FieldName, System.Type.GetType("System.String"));

            // Column order matters: key codes take positions 0 to 2 and display texts 3 to 5, and
            // PopulateDataTable_Column writes them by index.
            _ReportTable.Columns.AddRange(KeyTab);

            if (_RowLevels[0].DisplayFieldName.Length == 0)
            {
                sKeyTab[0] = new DataColumn("sKey0", System.Type.GetType("System.String"));
            }
            else
            {
                sKeyTab[0] = new DataColumn(_RowLevels[0].DisplayFieldName, System.Type.GetType("System.String"));
            }

            if (_RowLevels[1].DisplayFieldName.Length == 0)
            {
                sKeyTab[1] = new DataColumn("sKey1", System.Type.GetType("System.String"));
            }
            else
            {
                sKeyTab[1] = new DataColumn(_RowLevels[1].DisplayFieldName, System.Type.GetType("System.String"));
            }

            if (_RowLevels[2].DisplayFieldName.Length == 0)
            {
                sKeyTab[2] = new DataColumn("sKey2", System.Type.GetType("System.String"));
            }
            else
            {
                sKeyTab[2] = new DataColumn(_RowLevels[2].DisplayFieldName, System.Type.GetType("System.String"));
            }

            _ReportTable.Columns.AddRange(sKeyTab);

            // Colonnes de calcul, de mesure, de rang et de graphe

            KeyDataColumn = new DataColumn("CalcType", System.Type.GetType("System.Boolean"));
            // Positions 6 to 11 hold CalcType, CalcSum, CubeName, RankCheck, RankIndex and Graph,
            // so value columns start at index 12 (3 + 3 + 3 + 2 + 1).
            _ReportTable.Columns.Add(KeyDataColumn);
            KeyDataColumn = new DataColumn("CalcSum", System.Type.GetType("System.Boolean"));
            _ReportTable.Columns.Add(KeyDataColumn);
            KeyDataColumn = new DataColumn("CubeName", System.Type.GetType("System.String"));
            _ReportTable.Columns.Add(KeyDataColumn);

            iKeyTab[0] = new DataColumn("RankCheck", System.Type.GetType("System.Double"));
            iKeyTab[1] = new DataColumn("RankIndex", System.Type.GetType("System.Double"));
            _ReportTable.Columns.AddRange(iKeyTab);

            KeyDataColumn = new DataColumn("Graph", System.Type.GetType("System.String"));
            _ReportTable.Columns.Add(KeyDataColumn);

            // Création des colonnes dans _ReportTable

            for (int i = 0; i < _AxisColumn.Count; i++)
            {
                // The ranking column holds text and every other header column holds a double. Each
                // column is named by GetDataColumnKey so that fills and expressions can find it by
                // name.
                if (i == _AxisColumn.RankingColumnIndex)
                {
                    measureDataColumn = new DataColumn(_AxisColumn.Headers[i].GetDataColumnKey(), System.Type.GetType("System.String"));
                }
                else
                {
                    measureDataColumn = new DataColumn(_AxisColumn.Headers[i].GetDataColumnKey(), System.Type.GetType("System.Double"));
                }
                _ReportTable.Columns.Add(measureDataColumn);
            }

            int HeaderCount = _AxisColumn.Count;

            // Expressions are set in a second pass, after all header columns exist, because an
            // expression may name any other column of the table.
            for (int i = 0; i < HeaderCount; i++)
            {
                if (_AxisColumn.Headers[i].IsCalc)
                {
                    string Expr = null;

                    DataColumn calcColumn = _ReportTable.Columns[_AxisColumn.Headers[i].GetDataColumnKey()];

                    Expr = GetCalcExpression(_AxisColumn.Headers[i]);

                    try
                    {
                        // DataColumn throws on a malformed expression or an unknown column name.
                        // The message shows the column and the expression, and the build stops.
                        calcColumn.Expression = Expr;
                    }
                    catch (Exception err)
                    {
                        System.Windows.MessageBox.Show("EX025D - " + _AxisColumn.Headers[i].GetDataColumnKey() + Environment.NewLine + "Expr : " + Expr + Environment.NewLine + " Message : " + err.Message);
                        return false;
                    }

                    // The header keeps the expression as the column now holds it.
                    _AxisColumn.Headers[i].Expression = calcColumn.Expression;
                }
            }

            // The three key codes form the primary key used by Rows.Find. Because CaseSensitive is
            // set, codes that differ only in letter case are separate rows.
            _ReportTable.PrimaryKey = KeyTab;

            _ReportTable.CaseSensitive = true;

            return true;
        }

        // Remplissage du DataTable relatif à l'axe des Lignes
        private bool PopulateDataTable_Column()
        {
            int i;

            for (i = 0; i < _AxisRow.Count; i++)
            {
                DataRow row;
                DataRowCollection rows = _ReportTable.Rows;

                object[] size = { _AxisRow.Headers[i].Group[0].Key.Code, _AxisRow.Headers[i].Group[1].Key.Code, _AxisRow.Headers[i].Group[2].Key.Code };
                // A header whose three group codes are already in the table is reported as EX025E
                // instead of letting Rows.Add fail on the primary key.
                row = rows.Find(size);
                if (row != null)
                {
                    System.Windows.MessageBox.Show("EX025E - " + _AxisRow.Headers[i].GetDataColumnKey() + " existe déjà");
                    return false;
                }

                row = _ReportTable.NewRow();
                // Indices follow the layout from CreateDataTable_Column: 3 to 5 are display texts,
                // 0 to 2 are key codes.
                row[3] = _AxisRow.Headers[i].Group[0].Key.Text;
                row[4] = _AxisRow.Headers[i].Group[1].Key.Text;
                row[5] = _AxisRow.Headers[i].Group[2].Key.Text;
                row[0] = _AxisRow.Headers[i].Group[0].Key.Code;
                row[1] = _AxisRow.Headers[i].Group[1].Key.Code;
                row[2] = _AxisRow.Headers[i].Group[2].Key.Code;
                row["CalcType"] = _AxisRow.Headers[i].IsCalc;
                // CalcSum is true only for calculated rows whose operator is exactly Somme.
                row["CalcSum"] = _AxisRow.Headers[i].IsCalc && _AxisRow.Headers[i].Calc.Operat == "Somme";
                
                row["CubeName"] = _AxisRow.Headers[i].MeasureCubeName;
                row["RankCheck"] = 0;
                row["RankIndex"] = 0;

                row["Graph"] = "";
                
                // Value columns begin at index 12 and start at 0, so later sums add onto a number
                // instead of DBNull.
                for (int j = 12; j < _ReportTable.Columns.Count; j++)
                {
                    row[j] = 0;
                }

                _ReportTable.Rows.Add(row);
            }
            // AcceptChanges marks the new rows as unchanged, making them the base state for later
            // edits and deletions.
            _ReportTable.AcceptChanges();

            return true;
        }

        // Size/Count des axes

        private bool SetCubeSizeCount(bool bHeightOnly)
        {
            // Largeur
            if (!bHeightOnly)
            {
                // Total width is row headers plus column headers plus a margin on each side. When
                // it passes 32767, the column count is cut to what fits, e.g. row width 300,
                // margin 10 and cell width 80 give (32767 - 300 - 20) / 80 = 405 with integer
                // division.
                if (_AxisRow.Width + _AxisColumn.Width + _HorizontalMargin * 2 > 32767)
                {
                    // Nombre d'entrées en colonne tel que la largeur n'est pas dépassée
                    _AxisColumn.MaxCount = (32767 - _AxisRow.Width - _HorizontalMargin * 2) / _CellWidth;

                    // The user may still accept the truncated cube; a refusal records error 5.
                    if (!ConfirmBuild(5))
                    {
                        _ErrorNumber = 5;
                        return false;
                    }
                }
            }

            // Hauteur
            if ((!bHeightOnly && _AxisRow.ExistTopRows()) || _VerticalMargin + _AxisColumn.Height + _AxisRow.Height + _VerticalMargin <= 32767)
            {
                return true;
            }

            // The row count is cut the same way, e.g. margins of 10, column headers 60 high and
            // cells 20 high give (32767 - 80) / 20 = 1634.
            _AxisRow.MaxCount = (32767 - _VerticalMargin - ColumnAxis.Height - _VerticalMargin) / _CellHeight;

            if (!ConfirmBuild(6))
            {
                _ErrorNumber = 6;
                return false;
            }

            return true;
        }

        // Remplissage de _ReportTable à partir de _CubeRawTable
        private bool PopulateDataTable_Cube()
        {
            DataRow row = null;

            string _expression = "";

            string[] aKey = new string[3];
            string measureName = "";

            // Only raw rows whose measure field equals the numeric value of eCubeDimension.None
            // are read, narrowed further by the date filter when one is set.
            if (_DateAxisFilter.Length > 0)
                this._DataFilter = ct_MeasureFieldName + "=" + Convert.ToInt32(eCubeDimension.None).ToString() + " and " + _DateAxisFilter;
            else
                this._DataFilter = ct_MeasureFieldName + "=" + Convert.ToInt32(eCubeDimension.None).ToString();

            this._SortString = "";

            // Each raw row is visited once per non-calculated measure, so a row that carries
            // several measures feeds several cells.
            foreach (DataRow dt_cubeRow in _CubeRawTable.Select(_DataFilter, ""))
            {
                for (int i = 0; i < _MeasureList.Count; i++)
                {
                    if (!_MeasureList[i].IsCalc)
                    {
                        _expression = "";

                        // When _MeasureDimension is None, the first measure's CubeName names the
                        // raw value column. Otherwise a level flagged IsMeasure must supply the
                        // name below.
                        if (_MeasureDimension == eCubeDimension.None)
                            measureName = _MeasureList[0].CubeName;
                        else
                            measureName = "";

                        // Décomposition des axes

                        // Axe1
                        if (_AxisColumn.NbLevels == 3)
                        {
                            if (_ColLevels[0].IsMeasure)
                            {
                                measureName = _MeasureList[i].CubeName;
                                _expression = measureName;
                            }
                            else if (!Convert.IsDBNull(dt_cubeRow[_ColLevels[0].FieldName]))
                            {
                                // Trailing spaces are trimmed from the raw value before it becomes
                                // part of the key.
                                _expression = Convert.ToString(dt_cubeRow[_ColLevels[0].FieldName]).TrimEnd();
                            }
                        }
                        // The separator is added even when the level is absent, so the column key
                        // always has three segments joined by @, each empty for a missing level or
                        // DBNull; e.g. two column levels, region North and measure Sales give
                        // @North@Sales.
                        _expression += "@";


                        // Axe2
                        if (_AxisColumn.NbLevels >= 2)
                        {
                            if (_ColLevels[1].IsMeasure)
                            {
                                measureName = _MeasureList[i].CubeName;
                                _expression += measureName;
                            }
                            else if (!Convert.IsDBNull(dt_cubeRow[_ColLevels[1].FieldName]))
                                _expression += Convert.ToString(dt_cubeRow[_ColLevels[1].FieldName]).TrimEnd();
                        }
                        _expression += "@";

                        // Axe3
                        if (_ColLevels[2].IsMeasure)
                        {
                            measureName = _MeasureList[i].CubeName;
                            _expression += measureName;
                        }
                        else if (!Convert.IsDBNull(dt_cubeRow[_ColLevels[2].FieldName]))
                            _expression += Convert.ToString(dt_cubeRow[_ColLevels[2].FieldName]).TrimEnd();

                        // Crosstab avec trois entrées en lignes
                        if (_AxisRow.NbLevels == 3)
                        {
                            // The row key follows the same rules as the column key, but its three
                            // parts stay separate to match the primary key of _ReportTable;
                            // missing levels and DBNull become empty strings.
                            if (_RowLevels[0].IsMeasure)
                            {
                                measureName = _MeasureList[i].CubeName;
                                aKey[0] = measureName;
                            }
                            else if (!Convert.IsDBNull(dt_cubeRow[_RowLevels[0].FieldName]))
                                aKey[0] = Convert.ToString(dt_cubeRow[_RowLevels[0].FieldName]).TrimEnd();
                            else
                                aKey[0] = "";
                        }
                        else
                        {
                            aKey[0] = "";
                        }

                        // Crosstab avec deux entrées en lignes
                        if (_AxisRow.NbLevels >= 2)
                        {
                            if (_RowLevels[1].IsMeasure)
                            {
                                measureName = _MeasureList[i].CubeName;
                                aKey[1] = measureName;
                            }
                            else if (!Convert.IsDBNull(dt_cubeRow[_RowLevels[1].FieldName]))
                                aKey[1] = Convert.ToString(dt_cubeRow[_RowLevels[1].FieldName]).TrimEnd();
                            else
                                aKey[1] = "";
                        }
                        else
                        {
                            aKey[1] = "";
                        }


                        if (_RowLevels[2].IsMeasure)
                        {
                            measureName = _MeasureList[i].CubeName;
                            aKey[2] = measureName;
                        }
                        else if (!Convert.IsDBNull(dt_cubeRow[_RowLevels[2].FieldName]))
                            aKey[2] = Convert.ToString(dt_cubeRow[_RowLevels[2].FieldName]).TrimEnd();
                        else
                            aKey[2] = "";

                        // Pas de mesure
                        if (measureName.Length == 0)
                        {
                            // measureName is still empty only when measures sit on an axis but no
                            // level is flagged IsMeasure, and this stops the fill.
                            System.Windows.MessageBox.Show("EX025F - " + aKey[0] + "@" + aKey[1] + "@" + aKey[2] + " n'a pas de mesure, colonne : " + _expression + " existe pas.");
                            return false;
                        }

                        // Valeur null ou 0 ne sont pas pris en compte
                        if (Convert.IsDBNull(dt_cubeRow[measureName]) == false && (Convert.ToDecimal(dt_cubeRow[measureName]) != 0))
                        {
                            DataRowCollection rows = _ReportTable.Rows;
                            object[] size = aKey;
                            // The key is looked up among the rows created from the row axis. A raw
                            // row whose key has no matching row is rejected with EX026 instead of
                            // being added.
                            row = rows.Find(size);

                            if (row == null)
                            {
                                System.Windows.MessageBox.Show("EX026 - Clé " + aKey[0] + "@" + aKey[1] + "@" + aKey[2] + " existe pas.");
                                return false;
                            }
                            else
                            {
                                if (_ReportTable.Columns.Contains(_expression) == false)
                                {
                                    System.Windows.MessageBox.Show("EX027 - Colonne : " + _expression + " existe pas.");
                                    return false;
                                }

                                // Values are added, not assigned, so several raw rows with the
                                // same row and column keys sum into one cell, e.g. 120 and 30 give
                                // 150.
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
