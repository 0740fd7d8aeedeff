/*
 * Maps a row and column position to the style settings of the header that governs it, finds which
 * header or data cell lies under a point, passes build-confirmation and progress events to
 * subscribers, and checks the raw data table against the configured levels and measures before a
 * build. Set_Format_Cell and Set_Style_Cell write into the cell passed by reference. HitTest
 * returns a new info object whose Area keeps its default when the point hits nothing. ConfirmBuild
 * and CheckRawTable share _NoDraw, and CheckRawTable also sets the report state flags that the
 * rest of the class reads.
 */
using System;
using ReflexCube;
using System.Data;
using System.Windows.Media;
using ReflexClient.Common;
using System.Windows;


namespace ReflexClient.Controles.Cube
{
    public partial class vswCube
    {
        // format écran
        public void Set_Format_Cell(ref vswCubeCell p_Cell, int p_idx_row, int p_idx_Column)
        {
            // The row header takes precedence when mfln_CheckSpecificDate holds for this pair;
            // otherwise the column header supplies the format, whatever the row style is.
            vswCubeHeader header = null;
            if (mfln_CheckSpecificDate(p_idx_row, p_idx_Column)) // ligne le plus précis
            {
                header = _AxisRow[p_idx_row];
            }
            else // sinon colonne
            {
                header = _AxisColumn[p_idx_Column];
            }

            // A header without a style leaves the cell's colorization and format as they were.
            if (header.Style == null) return;

            p_Cell.Colorization = header.Style.Colorization;
            // The cell receives the result of Clone, not the header's format object itself.
            p_Cell.Format = (VSCubeFormat)header.Style.Format.Clone();
        }


        // attribution des réglages distinctifs par ligne / colonne
        public void Set_Style_Cell(ref vswCubeCell p_Cell, int p_idx_row, int p_idx_ColumnAxis)
        {
            // The row header wins when the row is calculated and either the column is not or
            // _ColorOrderDimension is X, or when neither is calculated and _MeasureDimension is X;
            // e.g. a calculated row and a calculated column with _ColorOrderDimension on Y fall to
            // the column branch.
            if ((_AxisRow[p_idx_row].IsCalc == true && (_AxisColumn[p_idx_ColumnAxis].IsCalc == false || _ColorOrderDimension == eCubeDimension.X)) || (_AxisRow[p_idx_row].IsCalc == false && _AxisColumn[p_idx_ColumnAxis].IsCalc == false && _MeasureDimension == eCubeDimension.X))
            {
                p_Cell.ForeColor = _AxisRow[p_idx_row].Style.ForeColor;
                p_Cell.Typeface = _AxisRow[p_idx_row].Style.Typeface;
                p_Cell.FontSize = _AxisRow[p_idx_row].Style.FontSize;
                p_Cell.BarLightColor = _AxisRow[p_idx_row].Style.BarLightColor;
                p_Cell.BarDarkColor = _AxisRow[p_idx_row].Style.BarDarkColor;
                p_Cell.BackColor = _AxisRow[p_idx_row].Style.BackColor;
            }
            else
            {
                p_Cell.ForeColor = _AxisColumn[p_idx_ColumnAxis].Style.ForeColor;
                p_Cell.BarDarkColor = _AxisColumn[p_idx_ColumnAxis].Style.BarDarkColor;
                p_Cell.BarLightColor = _AxisColumn[p_idx_ColumnAxis].Style.BarLightColor;
                p_Cell.BackColor = _AxisColumn[p_idx_ColumnAxis].Style.BackColor;
                p_Cell.Typeface = _AxisColumn[p_idx_ColumnAxis].Style.Typeface;
                p_Cell.FontSize = _AxisColumn[p_idx_ColumnAxis].Style.FontSize;
            }

            // Every call resets the bar value to -1 and hides the square, whichever header
            // supplied the style.
            p_Cell.BarValue = -1;
            p_Cell.SquareVisible = false;
        }


        // permettre de retrouver une zone en bidirectionnel
        public vswCubeHitTestInfo HitTest(int X, int Y)
        {
            // Area and the header fields keep their defaults unless a branch below fills them, so
            // a point left of the column headers and above the row headers comes back with nothing
            // set.
            vswCubeHitTestInfo info = new vswCubeHitTestInfo();

            // _AxisColumn.X and _AxisRow.Y split the control into the left row-header band, the
            // top column-header band and the data area below and to the right of both.
            if (X < _AxisColumn.X)
            {
                if (Y >= _AxisRow.Y)
                {
                    // Gauche
                    info.HeaderBox = _AxisRow.GetHeaderBox(X, Y);
                    // When GetHeaderBox finds no box under the point, only the null HeaderBox is
                    // stored.
                    if (info.HeaderBox != null)
                    {
                        info.Area = eCubeArea.RowHeader;
                        info.RowHeader = info.HeaderBox.Header;
                        info.Rect = info.HeaderBox.Rect;
                    }
                }
            }
            else
            {
                // Haut
                if (Y < _AxisRow.Y)
                {
                    info.HeaderBox = _AxisColumn.GetHeaderBox(X, Y);
                    if (info.HeaderBox != null)
                    {
                        info.Area = eCubeArea.ColumnHeader;
                        info.ColumnHeader = info.HeaderBox.Header;
                        info.Rect = info.HeaderBox.Rect;
                    }
                }
                else
                {
                    // Données

                    info.ColumnHeader = _AxisColumn.GetHeaderOnVisibleIndex(X);
                    // In the data area the two header lookups receive the raw X and Y, and a data
                    // cell is reported only when both return a header.
                    info.RowHeader = _AxisRow.GetHeaderOnVisibleIndex(Y);

                    if (info.ColumnHeader != null)
                    {
                        if (info.RowHeader != null)
                        {
                            info.Area = eCubeArea.Datacell;
                            // The rectangle starts where the row-header band ends (X plus width)
                            // and where the column-header band ends (Y plus height), then adds the
                            // headers' own offsets; e.g. a row axis at 0 with width 200 and a
                            // column header at 80 give a left edge of 280.
                            info.Rect = new Rect(_AxisRow.X + _AxisRow.Width + info.ColumnHeader.X, _AxisColumn.Y + _AxisColumn.Height + info.RowHeader.Y, info.ColumnHeader.Width, info.RowHeader.Height);
                        }
                    }
                }
            }

            return info;
        }

        private bool ConfirmBuild(int p_ErrorNumber)
        {
            // No confirmation is asked when top rows exist or when drawing is already off, so a
            // user who chose not to draw is not asked again.
            if (_AxisRow.ExistTopRows()) return true;

            if (_NoDraw) return true;

            // The handler gets the error number and the total cell count, e.g. 400 rows by 90
            // columns gives 36000. It can set NoDrawing, which is kept in _NoDraw for later calls,
            // and Cancel, which makes this method return false.
            vswCubeBuildConfirmEventArgs args = new vswCubeBuildConfirmEventArgs(p_ErrorNumber, _AxisRow.Count * _AxisColumn.Count);
            if (BuildConfirm != null) BuildConfirm(this, ref args);
            _NoDraw = args.NoDrawing;
            return !args.Cancel;
        }

        private bool RaiseProcessingStep(int p_StepPourcent, string p_StepText = "", bool c = false)
        {
            // An empty text keeps the previous label, so a step that reports only a percentage
            // repeats the last text shown.
            if (p_StepText.Length > 0) _LastStepText = p_StepText;

            vswCubeProcessingStepEventArgs args = new vswCubeProcessingStepEventArgs(p_StepPourcent, _LastStepText);
            if (ProcessingStep != null) ProcessingStep(this, ref args);
            // A subscriber stops the processing by setting Cancel, which turns the result to
            // false.
            return !args.Cancel;
        }

        // comparer les valeurs, null ne vaut pas 0
        private bool SameValue(object p_Value1, object p_Value2)
        {
            // DBNull matches only DBNull, so a missing value never equals 0. Other values go
            // through Equals, which for boxed numbers also compares the type, e.g. int 1 and
            // decimal 1 are unequal.
            if (Convert.IsDBNull(p_Value1) && Convert.IsDBNull(p_Value2)) return true;
            if (Convert.IsDBNull(p_Value1) || Convert.IsDBNull(p_Value2)) return false;
            return p_Value1.Equals(p_Value2);
        }

        // convertir en texte affichable sans risque
        private string DecimalToText(Decimal p_Value)
        {
            // ToString follows the current culture, so a comma decimal separator is turned into a
            // dot, e.g. 12,5 becomes 12.5.
            return p_Value.ToString().Replace(",", ".");
        }
        
        // idem pour les textes, on peut avoir des simples quotes
        private string QuoteText(string p_Text)
        {
            // Embedded single quotes are doubled before the text is wrapped, e.g. l'an becomes
            // 'l''an'; this is how string literals are escaped in DataColumn expressions.
            return "'" + p_Text.Replace("'", "''") + "'";
        }

        private bool CheckRawTable()
        {
            if (_CubeRawTable == null)
            {
                System.Windows.MessageBox.Show("No data");
                return false;
            }

            if (_CubeRawTable.Rows.Count == 0)
            {
                // An empty table shows no message. The report is marked OK and empty, drawing and
                // the options are reset, and _ErrorNumber 2 records the case, but the false result
                // still stops the build.
                _ReportOK = true;

                // relancer des variables
                _ReportEmpty = true;
                _NoDraw = false;
                _Option1 = false;
                _Option2 = false;
                _ErrorNumber = 2;
                return false;
            }

            // Level 2 of each axis is mandatory. Levels 0 and 1 are optional, but a level 0
            // requires a level 1.
            if (_ColLevels[2].FieldName.Length == 0)
            {
                System.Windows.MessageBox.Show("No column X");
                return false;
            }

            if (_RowLevels[2].FieldName.Length == 0)
            {
                System.Windows.MessageBox.Show("No column Y");
                return false;
            }

            if (_ColLevels[0].FieldName.Length > 0)
            {
                if (_ColLevels[1].FieldName.Length == 0)
                {
                    System.Windows.MessageBox.Show("One level of X given only. We need 2 levels to have passage from a level to another one");
                    return false;
                }
            }

            if (_RowLevels[0].FieldName.Length > 0)
            {
                if (_RowLevels[1].FieldName.Length == 0)
                {
                    System.Windows.MessageBox.Show("One level of Y given only. We need 2 levels to have passage from a level to another one");
                    return false;
                }
            }

            // Every non-empty key or display field name on the three levels of both axes must
            // exist as a raw column.
            for (int i = 0; i <= 2; i++)
            {
                if (_ColLevels[i].FieldName.Length > 0)
                {
                    if (_CubeRawTable.Columns.Contains(_ColLevels[i].FieldName) == false)
                    {
                        System.Windows.MessageBox.Show("X column " + _ColLevels[i].FieldName + " not found");
                        return false;
                    }
                }

                if (_ColLevels[i].DisplayFieldName.Length > 0)
                {
                    if (_CubeRawTable.Columns.Contains(_ColLevels[i].DisplayFieldName) == false)
                    {
                        System.Windows.MessageBox.Show("X column " + _ColLevels[i].DisplayFieldName + " not found");
                        return false;
                    }
                }

                if (_RowLevels[i].FieldName.Length > 0)
                {
                    if (_CubeRawTable.Columns.Contains(_RowLevels[i].FieldName) == false)
                    {
                        System.Windows.MessageBox.Show("Y column " + _RowLevels[i].FieldName + " not found");
                        return false;
                    }
                }

                if (_RowLevels[i].DisplayFieldName.Length > 0)
                {
                    if (_CubeRawTable.Columns.Contains(_RowLevels[i].DisplayFieldName) == false)
                    {
                        System.Windows.MessageBox.Show("Y column " + _RowLevels[i].DisplayFieldName + " not found");
                        return false;
                    }
                }
            }

            for (int i = 0; i < _MeasureList.Count; i++)
            {
                // Calculated measures have no raw column, so only the others are looked up, by
                // their key code.
                if (_MeasureList[i].IsCalc == false && _CubeRawTable.Columns.Contains(_MeasureList[i].Key.Code) == false)
                {
                    System.Windows.MessageBox.Show("Measure: column '" + _MeasureList[i].Key.Code + "' not found");
                    return false;
                }
            }

            return true;
        }
    }
}
