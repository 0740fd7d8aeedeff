using System;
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
            vswCubeHeader header = null;
            if (f(p_idx_row, p_idx_Column)) // ligne le plus précis
            {
                header = afh[p_idx_row];
            }
            else // sinon colonne
            {
                header = afi[p_idx_Column];
            }

            if (header.Style == null) return;

            p_Cell.Colorization = header.Style.Colorization;
            p_Cell.Format = header.Style.Format.Clone();
        }


        // attribution des réglages distinctifs par ligne / colonne
        public void Set_Style_Cell(ref vswCubeCell p_Cell, int p_idx_row, int p_idx_ColumnAxis)
        {
            if ((afh[p_idx_row].IsCalc == true && (afi[p_idx_ColumnAxis].IsCalc == false || agf == eCubeDimension.X)) || (afh[p_idx_row].IsCalc == false && afi[p_idx_ColumnAxis].IsCalc == false && ahb == eCubeDimension.X))
            {
                p_Cell.ForeColor = afh[p_idx_row].Style.ForeColor;
                p_Cell.Typeface = afh[p_idx_row].Style.Typeface;
                p_Cell.FontSize = afh[p_idx_row].Style.FontSize;
                p_Cell.BarLightColor = afh[p_idx_row].Style.BarLightColor;
                p_Cell.BarDarkColor = afh[p_idx_row].Style.BarDarkColor;
                p_Cell.BackColor = afh[p_idx_row].Style.BackColor;
            }
            else
            {
                p_Cell.ForeColor = afi[p_idx_ColumnAxis].Style.ForeColor;
                p_Cell.BarDarkColor = afi[p_idx_ColumnAxis].Style.BarDarkColor;
                p_Cell.BarLightColor = afi[p_idx_ColumnAxis].Style.BarLightColor;
                p_Cell.BackColor = afi[p_idx_ColumnAxis].Style.BackColor;
                p_Cell.Typeface = afi[p_idx_ColumnAxis].Style.Typeface;
                p_Cell.FontSize = afi[p_idx_ColumnAxis].Style.FontSize;
            }

            p_Cell.BarValue = -1;
            p_Cell.SquareVisible = false;
        }


        // permettre de retrouver une zone en bidirectionnel
        public vswCubeHitTestInfo HitTest(int X, int Y)
        {
            vswCubeHitTestInfo info = new vswCubeHitTestInfo();

            if (X < afi.X)
            {
                if (Y >= afh.Y)
                {
                    // Gauche
                    info.HeaderBox = afh.h(X, Y);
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
                if (Y < afh.Y)
                {
                    info.HeaderBox = afi.h(X, Y);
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

                    info.ColumnHeader = afi.i(X);
                    info.RowHeader = afh.i(Y);

                    if (info.ColumnHeader != null)
                    {
                        if (info.RowHeader != null)
                        {
                            info.Area = eCubeArea.Datacell;
                            info.Rect = new Rect(afh.X + afh.Width + info.ColumnHeader.X, afi.Y + afi.Height + info.RowHeader.Y, info.ColumnHeader.Width, info.RowHeader.Height);
                        }
                    }
                }
            }

            return info;
        }

        private bool bw(int a)
        {
            if (afh.ExistTopRows()) return true;

            if (agr) return true;

            vswCubeBuildConfirmEventArgs args = new vswCubeBuildConfirmEventArgs(a, afh.Count * afi.Count);
            if (aia != null) aia(this, ref args);
            agr = args.NoDrawing;
            return !args.Cancel;
        }

        private bool bx(int a, string b = "", bool c = false)
        {
            if (b.Length > 0) ahv = b;

            vswCubeProcessingStepEventArgs args = new vswCubeProcessingStepEventArgs(a, ahv);
            if (aib != null) aib(this, ref args);
            return !args.Cancel;
        }

        // comparer les valeurs, null ne vaut pas 0
        private bool by(object a, object b)
        {
            if (Convert.IsDBNull(a) && Convert.IsDBNull(b)) return true;
            if (Convert.IsDBNull(a) || Convert.IsDBNull(b)) return false;
            return a.Equals(b);
        }

        // convertir en texte affichable sans risque
        private string bz(Decimal a)
        {
            return a.ToString().Replace(",", ".");
        }
        
        // idem pour les textes, on peut avoir des simples quotes
        private string ca(string a)
        {
            return "'" + a.Replace("'", "''") + "'";
        }

        private bool cb()
        {
            if (afe == null)
            {
                System.Windows.MessageBox.Show("No data");
                return false;
            }

            if (afe.Rows.Count == 0)
            {
                agq = true;

                // relancer des variables
                agp = true;
                agr = false;
                ags = false;
                agt = false;
                ahf = 2;
                return false;
            }

            if (afj[2].FieldName.Length == 0)
            {
                System.Windows.MessageBox.Show("No column X");
                return false;
            }

            if (afk[2].FieldName.Length == 0)
            {
                System.Windows.MessageBox.Show("No column Y");
                return false;
            }

            if (afj[0].FieldName.Length > 0)
            {
                if (afj[1].FieldName.Length == 0)
                {
                    System.Windows.MessageBox.Show("One level of X given only. We need 2 levels to have passage from a level to another one");
                    return false;
                }
            }

            if (afk[0].FieldName.Length > 0)
            {
                if (afk[1].FieldName.Length == 0)
                {
                    System.Windows.MessageBox.Show("One level of Y given only. We need 2 levels to have passage from a level to another one");
                    return false;
                }
            }

            for (int i = 0; i <= 2; i++)
            {
                if (afj[i].FieldName.Length > 0)
                {
                    if (afe.Columns.Contains(afj[i].FieldName) == false)
                    {
                        System.Windows.MessageBox.Show("X column " + afj[i].FieldName + " not found");
                        return false;
                    }
                }

                if (afj[i].DisplayFieldName.Length > 0)
                {
                    if (afe.Columns.Contains(afj[i].DisplayFieldName) == false)
                    {
                        System.Windows.MessageBox.Show("X column " + afj[i].DisplayFieldName + " not found");
                        return false;
                    }
                }

                if (afk[i].FieldName.Length > 0)
                {
                    if (afe.Columns.Contains(afk[i].FieldName) == false)
                    {
                        System.Windows.MessageBox.Show("Y column " + afk[i].FieldName + " not found");
                        return false;
                    }
                }

                if (afk[i].DisplayFieldName.Length > 0)
                {
                    if (afe.Columns.Contains(afk[i].DisplayFieldName) == false)
                    {
                        System.Windows.MessageBox.Show("Y column " + afk[i].DisplayFieldName + " not found");
                        return false;
                    }
                }
            }

            for (int i = 0; i < afm.Count; i++)
            {
                if (afm[i].IsCalc == false && afe.Columns.Contains(afm[i].Key.Code) == false)
                {
                    System.Windows.MessageBox.Show("Measure: column '" + afm[i].Key.Code + "' not found");
                    return false;
                }
            }

            return true;
        }
    }
}
