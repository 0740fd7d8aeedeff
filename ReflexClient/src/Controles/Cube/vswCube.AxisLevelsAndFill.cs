using System.Collections;
using ReflexCube;
using System.Collections.Generic;
using System.Data;
using System.Windows;
using ReflexClient.Common;

namespace ReflexClient.Controles.Cube
{
    public partial class vswCube
    {
        /// <summary>
        /// Les niveaux de date des deux axes reçoivent leurs colonnes de date dans la table du cube
        /// (le filtre de base est reconstruit par chacun).
        /// </summary>
        private bool ValidateAxisLevels()
        {
            this._DateAxisFilter = "";
            for (int i = 0; i <= 2; i++)
            {
                if (this.IsDateLevel(this._ColLevels[i]) && !this.mfln_BuildCol(ref this._ColLevels[i]))
                    return false;
                if (this.IsDateLevel(this._RowLevels[i]) && !this.mfln_BuildCol(ref this._RowLevels[i]))
                    return false;
            }
            return true;
        }

        /// <summary>Un niveau de date : son champ (ou son champ d'affichage) désigne des parties de date.</summary>
        private bool IsDateLevel(vswCubeAxisLevel p_Level)
        {
            return this._CubeDate.FieldName_to_DateCodes(p_Level.FieldName).Length > 0
                || (p_Level.DisplayFieldName.Length > 0 && this._CubeDate.FieldName_to_DateCodes(p_Level.DisplayFieldName).Length > 0);
        }

        /// <summary>
        /// Mise en page de l'axe des colonnes : index visibles, fusions, niveaux découpés et
        /// sous-niveaux, textes, nombres de lignes, puis tailles et boîtes.
        /// </summary>
        private bool ProcessAxis()
        {
            this._AxisColumn.ReCalc_VisibleIndex();
            this._AxisColumn.ClearSpan();
            this._AxisColumn.ReCalc_SplitMeasures();
            this._AxisColumn.ReCalc_SubLevels();
            this._AxisColumn.Build_TextToWrite();
            this._AxisColumn.ReCalc_Span();
            this._AxisColumn.ComputeLayout();
            return true;
        }

        /// <summary>
        /// La table du rapport reprend, dans l'ordre des lignes de l'axe trié, les lignes de la table
        /// construite ; une ligne introuvable arrête le tri.
        /// </summary>
        private bool ImportLookupRows()
        {
            for (int i = 0; i < this._AxisRow.Count; i++)
            {
                string[] keys = this._AxisRow[i].GetDataRowKey();
                DataRow row = this._CubeTable.Rows.Find(keys);
                if (row == null)
                {
                    MessageBox.Show(string.Join(" / ", keys));
                    return false;
                }
                this._ReportTable.ImportRow(row);
            }
            this._ReportTable.AcceptChanges();
            return true;
        }

        /// <summary>
        /// Valeurs de la ligne p_Header pour les colonnes du niveau demandé et les mesures données
        /// (pour le graphique).
        /// </summary>
        public double[] GetValues_RowAxis(int p_ColumnLevelIndex, List<string> p_MeasureList, vswCubeHeader p_Header)
        {
            ArrayList values = new ArrayList();

            if (p_ColumnLevelIndex < this._AxisColumn.FirstLevelndex || p_ColumnLevelIndex > this._ColLevels.GetUpperBound(0))
            {
                MessageBox.Show("Error niveau mesure : " + p_ColumnLevelIndex.ToString());
                return (double[])values.ToArray(typeof(double));
            }

            DataRow row = this._ReportTable.Rows.Find(p_Header.GetDataRowKey());
            if (row == null)
            {
                MessageBox.Show("Header " + p_Header.GetDataColumnKey() + " non trouvé.");
                return (double[])values.ToArray(typeof(double));
            }

            Dictionary<string, string> measures = this._AxisColumn.GetNumerateurs(p_ColumnLevelIndex, p_MeasureList);
            bool totalOnly = p_ColumnLevelIndex == 2 && this._AxisColumn.NbLevels > 1 && this._AxisColumn.Level[2].IsMeasure;

            for (int c = 0; c < this._AxisColumn.Count; c++)
            {
                vswCubeHeader column = this._AxisColumn[c];
                if (!column.Visible || (column.IsCalc && !column.Calc.IsVisibleInGraph))
                    continue;

                foreach (KeyValuePair<string, string> measure in measures)
                {
                    bool valid;
                    if (totalOnly)
                        valid = column.IsLevelCalc && column.Calc.IsReportTotal && column.MeasureCubeName == measure.Key;
                    else if (measure.Value.Length == 0)
                        valid = !column.IsLevelCalc && (this.MeasureDimension != eCubeDimension.Column || column.MeasureCubeName == measure.Key);
                    else
                        valid = measure.Value == column.Group[p_ColumnLevelIndex + 1].Key.Code
                            && (this.MeasureDimension != eCubeDimension.Column || column.MeasureCubeName == measure.Key);

                    if (valid)
                        values.Add(System.Convert.ToDouble(row[column.GetDataColumnKey()]));
                }
            }

            return (double[])values.ToArray(typeof(double));
        }
    
        /// <summary>
        /// Axe sur un seul niveau : un entête par valeur du niveau 2, puis les calculs du rapport
        /// </summary>
        private bool build_engineOneLevel(ref vswCubeAxis oAxis, vswCubeAxisLevel[] oLevels, bool bDeleteTopRows)
        {
            var Engines = new VSCubeEngineController[3];
            bool bFirst = true;
            bool bHeaderLimitControl = true;
            int AddRowCount = 0;
            int AddToAxis;
            int MaxRows;
            vswCubeHeader oHeader;

            for (int iEngine = 0; iEngine <= 2; iEngine++)
                Engines[iEngine] = new VSCubeEngineController();
            if (this._RowLevels[2].TopRows > 0)
                bHeaderLimitControl = false;
            AddToAxis = (oAxis.Dimension == eCubeDimension.Dimension2) ? this._AxisColumn.Count : 1;
            MaxRows = (oAxis.Dimension == eCubeDimension.Dimension2) ? 65 : 55;
            if (bDeleteTopRows && oLevels[2].TopRows > 0)
                Engines[2].HeaderMax = oLevels[2].TopRows;

            foreach (DataRow r in this._CubeRawTable.Select(this._DataFilter, this._SortString))
            {
                if (!bFirst && SameValue(Engines[2].Last_CodeValue, r[oLevels[2].FieldName]))
                    continue;
                if (!Engines[2].CanAddHeader())
                    break;
                if (!_limit_control(ref oAxis, ref AddRowCount, ref bHeaderLimitControl, MaxRows))
                    return false;
                oHeader = init_header(ref oAxis, oLevels, r);
                oAxis.AddHeader_Measure(oHeader, -1, -1);
                if (oHeader.Visible)
                    Engines[2].HeaderCount += 1;
                AddRowCount += AddToAxis;
                Engines[2].Last_CodeValue = r[oLevels[2].FieldName];
                bFirst = false;
            }

            if (!bFirst)
                get_rupture_rows_count(ref oAxis, oAxis.ReportFieldName, Engines, bDeleteTopRows);

            return true;
        }

        /// <summary>
        /// Tri du niveau 0 de l'axe des lignes : trié sur une colonne de données, chaque groupe se
        /// trie par la valeur de son sous-total, reportée sur ses lignes dans la colonne de tri.
        /// </summary>
        private void RefreshTopLevelFilter()
        {
            vswCubeAxisLevel level = this._RowLevels[0];
            if (level.SortDataColumnKey.Length == 0)
            {
                level.AppendSortString(ref this._SortString);
                return;
            }

            object sortValue = 0m;
            for (int index = this._CubeRawTable.Rows.Count - 1; index >= 0; index--)
            {
                DataRow row = this._CubeRawTable.Rows[index];
                if ((bool)row["FZ.TOTAUX"] && (string)row[1] == level.PerformanceKey.Code)
                {
                    sortValue = row[level.SortDataColumnKey];
                    continue;
                }
                row[9] = sortValue;
            }
            if (this._SortString.Length > 0)
                this._SortString += ", ";
            this._SortString += this._CubeRawTable.Columns[9].ColumnName;
            if (level.DescendingSort)
                this._SortString += " DESC";
            this._SortString += ", " + level.FieldName;
        }

        /// <summary>Palettes de la mise en évidence par couleur, du blanc au plus foncé par dizaine de pour cent.</summary>
        private void Initialize()
        {
            string[] negatives = { "#FFFFFFFF", "#FFFFF6ED", "#FFFFEDDB", "#FFFFE4C9", "#FFFFDBB7", "#FFFFD2A5", "#FFFFC993", "#FFFFC082", "#FFFFB770", "#FFFFAE5E", "#FFFFA74C" };
            string[] positives = { "#FFFFFFFF", "#FFEDFFED", "#FFDBFFDB", "#FFC9FFC9", "#FFB7FFB7", "#FFA5FFA5", "#FF93FF93", "#FF82FF82", "#FF70FF70", "#FF5EFF5E", "#FF4CFF4C" };
            for (int i = 0; i <= 10; i++)
            {
                this._NegativeColors[i] = (System.Windows.Media.Color)System.Windows.Media.ColorConverter.ConvertFromString(negatives[i]);
                this._PositiveColors[i] = (System.Windows.Media.Color)System.Windows.Media.ColorConverter.ConvertFromString(positives[i]);
            }
        }

        /// <summary>
        /// Couleur de mise en évidence d'une cellule selon sa valeur (p_BarValue en pour cent) : un
        /// carré pour une ligne ou une colonne calculée, le fond sinon ; la colorisation inverse
        /// échange les palettes des valeurs négatives et positives.
        /// </summary>
        public void Set_Colorisation_Cell(ref vswCubeCell p_Cell, int p_idx_row, int p_idx_Column, int p_BarValue)
        {
            DataRow row = this._ReportTable.Rows[p_idx_row];
            vswCubeHeader rowHeader = this._AxisRow[p_idx_row];
            vswCubeHeader columnHeader = this._AxisColumn[p_idx_Column - 12];
            if (columnHeader.SourceIndex > -1)
                columnHeader = this._AxisColumn[columnHeader.SourceIndex];

            bool negative = Microsoft.VisualBasic.Conversion.Val(row[p_idx_Column]) < 0;
            System.Windows.Media.Color color;
            if (p_Cell.Colorization == -1)
                color = negative ? this._PositiveColors[p_BarValue / 10] : this._NegativeColors[p_BarValue / 10];
            else if (p_Cell.Colorization == 1)
                color = negative ? this._NegativeColors[p_BarValue / 10] : this._PositiveColors[p_BarValue / 10];
            else
                return;

            if (rowHeader.IsLevelCalc || columnHeader.IsLevelCalc)
            {
                p_Cell.SquareColor = color;
                p_Cell.SquareVisible = true;
            }
            else
            {
                p_Cell.BackColor = color;
            }
        }

        /// <summary>
        /// Le niveau qui porte les mesures : une colonne de ce niveau dans la table du cube, à la clé
        /// de la mesure donnée, et une clé obligatoire par mesure.
        /// </summary>
        private void mfln_Cube_AddMeasure(ref vswCubeAxisLevel p_Level, vswCubeMeasure p_Measure)
        {
            p_Level.DisplayFieldName = "";
            DataColumn column = new DataColumn(p_Level.FieldName, typeof(string));
            this._CubeRawTable.Columns.Add(column);
            foreach (DataRow row in this._CubeRawTable.Rows)
                row[column] = p_Measure.Key.Code;
            foreach (vswCubeMeasure measure in this._MeasureList)
                p_Level.RequiredKeys.Add((vswCubeKey)measure.Key.Clone());
        }

        /// <summary>
        /// Colonne calculée cumulée (ou en part du total, p_Percent) d'un opérande : pour chaque ligne,
        /// le cumul des lignes de données de la mesure de la ligne. Les textes des expressions sont
        /// cachés dans les sources (ar.a).
        /// </summary>
        private bool FillMeasureColumns(vswCubeHeader p_Header, bool p_Percent)
        {
            Dictionary<string, double> cumuls = new Dictionary<string, double>();
            Dictionary<string, double> totals = new Dictionary<string, double>();
            string columnName = p_Header.Calc.OperandA.ExtraCode;
            string expression = ar.a("", 62619) + CalreVo.Kernel.DatasetTools.PrepareColumnName(columnName) + ar.a("", 58988);

            if (!this._AxisColumn.Exists_DataColumnKey(p_Header.Calc.OperandA.OperandCodeArray))
            {
                MessageBox.Show(ar.a("Niveau inconnu:", 61215) + columnName);
                return false;
            }

            DataColumn calcColumn = this._ReportTable.Columns[p_Header.GetDataColumnKey()];
            if (this._MeasureDimension == eCubeDimension.Column)
            {
                foreach (vswCubeMeasure measure in this._MeasureList)
                {
                    if (measure.IsCalc)
                        continue;
                    cumuls.Add(measure.CubeName, 0);
                    if (p_Percent)
                        totals.Add(measure.CubeName, System.Convert.ToDouble(this._CubeTable.Compute(expression, ar.a("", 63707) + QuoteText(measure.CubeName))));
                }
            }
            else
            {
                cumuls.Add(ar.a("", 63239), 0);
                if (p_Percent)
                    totals.Add(ar.a("", 63239), System.Convert.ToDouble(this._CubeTable.Compute(expression, ar.a("", 57704))));
            }

            for (int r = 0; r < this._AxisRow.Count; r++)
            {
                DataRow row = this._ReportTable.Rows.Find(this._AxisRow[r].GetDataRowKey());
                if (row == null)
                {
                    MessageBox.Show(ar.a("", 60225) + this._AxisRow[r].GetDataColumnKey());
                    return false;
                }

                string cubeName = this._MeasureDimension == eCubeDimension.Column ? this._AxisRow[r].MeasureCubeName : ar.a("", 63239);
                if ((!this._AxisRow[r].IsCalc || this._AxisRow[r].Calc.Operat == ar.a("", 62525)) && !System.Convert.IsDBNull(row[columnName]))
                    cumuls[cubeName] += System.Convert.ToDouble(row[columnName]);

                if (!p_Percent)
                    row[calcColumn] = cumuls[cubeName];
                else if (totals[cubeName] == 0)
                    row[calcColumn] = 0;
                else
                    row[calcColumn] = cumuls[cubeName] / totals[cubeName] * 100;
            }
            return true;
        }

        /// <summary>
        /// Ligne de sous-total : chaque colonne de données (et calculée de somme) reçoit la somme des
        /// lignes de son groupe.
        /// </summary>
        private bool FillCalculatedColumns(vswCubeHeader p_Header)
        {
            string filter = "";
            if (!this.GetCalcLevelFilter(p_Header.Index, ref filter))
                return false;

            DataRow row = this._ReportTable.Rows.Find(p_Header.GetDataRowKey());
            if (row == null)
            {
                MessageBox.Show(ar.a("Erreur de positionnement de la calculée lors du calcul de sous-total", 62534));
                return false;
            }

            for (int c = 0; c < this._AxisColumn.Count; c++)
            {
                vswCubeHeader column = this._AxisColumn[c];
                if (column.IsCalc && column.Calc.Operat != ar.a("", 61473))
                    continue;
                string expression = ar.a("", 59161) + column.GetDataColumnKey_ForExpression() + ar.a("", 63553);
                row[column.GetDataColumnKey()] = this._ReportTable.Compute(expression, filter);
            }
            return true;
        }

        /// <summary>
        /// Ligne de part : chaque colonne reçoit la part des lignes de son groupe dans la ligne de
        /// total du niveau au-dessus (ou du rapport).
        /// </summary>
        private bool FillCalculatedRows(vswCubeHeader p_Header)
        {
            string filter = "";
            DataRow totalRow;
            if (!this.GetCalcLevelFilter(p_Header.Index, ref filter))
                return false;

            DataRow row = this._ReportTable.Rows.Find(p_Header.GetDataRowKey());
            if (row == null)
            {
                MessageBox.Show(ar.a("Identificateur de ligne inconnue", 62893));
                return false;
            }

            if (p_Header.Calc.Level == p_Header.Axis.FirstLevelndex)
            {
                totalRow = this._ReportTable.Rows.Find(this._AxisRow[this._AxisRow.ReportSumFirstIndex].GetDataRowKey());
            }
            else
            {
                string[] keys = p_Header.GetDataRowKey();
                keys[p_Header.Calc.Level] = this._AxisRow.GetNumerateur(p_Header.Calc.Level - 1, p_Header.Calc.MeasureCubeName);
                totalRow = this._ReportTable.Rows.Find(keys);
            }
            if (totalRow == null)
            {
                MessageBox.Show(ar.a("", 61211));
                return false;
            }

            for (int c = 0; c < this._AxisColumn.Count; c++)
            {
                vswCubeHeader column = this._AxisColumn[c];
                if (column.IsCalc && column.Calc.Operat != ar.a("", 59603))
                    continue;
                string expression = DecimalToText(System.Convert.ToDecimal(totalRow[column.GetDataColumnKey()])) + ar.a("", 59550) + column.GetDataColumnKey_ForExpression() + ar.a("", 61700);
                row[column.GetDataColumnKey()] = this._ReportTable.Compute(expression, filter);
            }
            return true;
        }

        /// <summary>
        /// Filtre des lignes du groupe d'une ligne calculée : ses clés des niveaux au-dessus de son
        /// niveau de calcul, et sa mesure quand les mesures sont en lignes.
        /// </summary>
        private bool GetCalcLevelFilter(int p_Index, ref string p_Filter)
        {
            vswCubeHeader header = this._AxisRow[p_Index];
            switch (header.Calc.Level)
            {
                case 1:
                    p_Filter = this._RowLevels[0].FieldName.Length == 0 ? "(1=1)"
                        : "([" + this._RowLevels[0].FieldName + "]=" + QuoteText(header.Group[0].Key.Code) + ")";
                    break;
                case 2:
                    if (this._RowLevels[1].FieldName.Length == 0)
                        p_Filter = "(1=1)";
                    else if (this._RowLevels[0].FieldName.Length == 0)
                        p_Filter = "([" + this._RowLevels[1].FieldName + "]=" + QuoteText(header.Group[1].Key.Code) + ")";
                    else
                        p_Filter = "([" + this._RowLevels[0].FieldName + "]=" + QuoteText(header.Group[0].Key.Code) + ") AND (["
                            + this._RowLevels[1].FieldName + "]=" + QuoteText(header.Group[1].Key.Code) + ")";
                    break;
                default:
                    p_Filter = "(1=1)";
                    break;
            }

            if (this._MeasureDimension == eCubeDimension.C1F0M1)
            {
                if (string.IsNullOrEmpty(header.Calc.MeasureCubeName))
                {
                    MessageBox.Show(ar.a("", 58269) + header.Calc.CalcName);
                    return false;
                }
                p_Filter += " AND ([CubeName]=" + QuoteText(header.Calc.MeasureCubeName) + ")";
            }
            return true;
        }
}
}
