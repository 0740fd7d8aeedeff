using System;
using System.Data;
using System.Windows;
using System.Windows.Media;
using ReflexClient.Common;

namespace ReflexClient.Controles.Cube
{
    public partial class vswCube
    {
        /// <summary>
        /// Vérifie les niveaux de tri et réinitialise ceux dont la colonne de tri n'existe plus
        /// </summary>
        private bool CheckSortLevels()
        {
            if (this.afk[0].FieldName.Length > 0 && this.afk[0].SortDataColumnKey.Length > 0)
            {
                if (this.afk[0].z.Code.Length == 0)
                {
                    MessageBox.Show(ar.a("", 62019));
                    return false;
                }
                if (!this.afg.Columns.Contains(this.afk[0].SortDataColumnKey))
                {
                    this.afk[0].b();
                }
            }
            bool flag3 = this.afk[1].FieldName.Length <= 0 || this.afk[1].SortDataColumnKey.Length <= 0;
            if (!flag3)
            {
                bool flag4 = this.afk[1].z.Code.Length == 0;
                if (flag4)
                {
                    MessageBox.Show(ar.a("", 62271));
                    return false;
                }
                bool flag5 = !this.afg.Columns.Contains(this.afk[1].SortDataColumnKey);
                if (flag5)
                {
                    this.afk[1].b();
                }
            }
            bool flag6 = this.afk[2].SortDataColumnKey.Length <= 0;
            if (!flag6)
            {
                bool flag7 = !this.afg.Columns.Contains(this.afk[2].SortDataColumnKey);
                if (flag7)
                {
                    this.afk[2].b();
                }
            }
            return true;
        }

        private void ShowStatus(string a)
        {
        }
        /// <summary>
        /// Vide le cube
        /// </summary>
        public void Clear()
        {
            this.agv = "";
            this.agw = "";
            this.agx = "";
            this.agy = "";
            this.ahe.BaseYearDate = DateTime.Today;
            this.afz = ar.a("", 59833);
            this.afw = (Color)ColorConverter.ConvertFromString(ar.a("", 59346));
            this.afv = System.Windows.Media.Colors.Black;
            this.aga = new vswCubeScore();
            this.agb = eCubeDimension.None;
            this.agc = false;
            this.agd = false;
            this.age = eCubeHighlightType.Background;
            this.ahb = eCubeDimension.None;
            this.afn = "";
            this.agf = eCubeDimension.None;
            this.afq = 0;
            this.afr = 0;
            this.agl = new vswCubeTitle();
            this.agm = new vswCubeTitle();
            this.agn = new vswCubeTitle();
            this.ago = new vswCubeTitle();
            this.ahy = new Typeface(new FontFamily(ar.a("", 60222)), FontStyles.Normal, FontWeights.Regular, FontStretches.Normal);
            this.ahz = 12.0;
            this.afo = 80;
            this.afs = 6;
            this.aft = 8;
            this.afu = 20000;
            this.ahe.Clear();
            this.afl.Clear();
            this.afm.Clear();
            this.afg = new DataTable();
            this.aff = new DataTable();
            this.afh = new vswCubeAxis(this, eCubeDimension.X);
            this.afi = new vswCubeAxis(this, eCubeDimension.Y);
            for (int i = 0; i <= 2; i++)
            {
                this.afj[i] = new vswCubeAxisLevel(this, eCubeDimension.Y, i);
                this.afk[i] = new vswCubeAxisLevel(this, eCubeDimension.X, i);
            }
            this.SetDefaultFont(this.Typeface, this.FontSize);
            this.afj[0].Style.BackColor = (Color)ColorConverter.ConvertFromString(ar.a("", 63164));
            this.afj[1].Style.BackColor = (Color)ColorConverter.ConvertFromString(ar.a("", 61720));
            this.afj[2].Style.BackColor = (Color)ColorConverter.ConvertFromString(ar.a("", 57760));
            this.afk[0].Style.BackColor = (Color)ColorConverter.ConvertFromString(ar.a("", 61958));
            this.afk[1].Style.BackColor = (Color)ColorConverter.ConvertFromString(ar.a("", 62799));
            this.afk[2].Style.BackColor = (Color)ColorConverter.ConvertFromString(ar.a("", 61283));
            this.afj[2].a(5);
            this.agq = false;
            this.agp = false;
            this.agr = false;
            this.ags = false;
            this.agt = false;
            this.agu = false;
        }
        /// <summary>
        /// Vide les tris des niveaux d'axe
        /// </summary>
        public void ClearSort()
        {
            for (int i = 0; i <= 2; i++)
            {
                this.afk[i].b();
            }
        }
        /// <summary>
        /// Met à jour la police et la taille de la police du texte des informations du Cube. Elles deviennent les informations par défaut des labels.
        /// </summary>
        public void SetDefaultFont(System.Windows.Media.Typeface p_Typeface, double p_FontSize)
        {
            this.Typeface = p_Typeface;
            this.FontSize = p_FontSize;
            this.agl.TextTypeface = p_Typeface;
            this.agl.TextFontSize = p_FontSize;
            this.agm.TextTypeface = p_Typeface;
            this.agm.TextFontSize = p_FontSize;
            for (int i = 0; i <= 2; i++)
            {
                this.afk[i].Style.Typeface = p_Typeface;
                this.afk[i].Style.FontSize = p_FontSize;
                this.afj[i].Style.Typeface = p_Typeface;
                this.afj[i].Style.FontSize = p_FontSize;
            }
            this.afp = this.GetTextHeight(1, this.ahy, this.ahz);
            this.afp += 6;
        }
        /// <summary>
        /// Construit le véritable "Cube".
        /// </summary>
        public bool Build()
        {
            this.agq = false;
            this.agp = false;
            this.agr = false;
            this.ags = false;
            this.agt = false;
            this.agu = false;
            this.ahf = 1;
            this.ShowStatus(ar.a("", 59991));
            this.ShowStatus(ar.a("", 57994));
            if (!this.bx(40, this.agg, false))
            {
                return false;
            }
            this.a();
            if (!this.bx(42, "", false))
            {
                return false;
            }
            if (!this.d())
            {
                return false;
            }
            if (!this.bx(45, "", false))
            {
                return false;
            }
            if (!this.g())
            {
                return false;
            }
            this.i();
            if (!this.cb())
            {
                return false;
            }
            this.c();
            if (!this.bx(50, this.agh, false))
            {
                return false;
            }
            if (!this.n())
            {
                return false;
            }
            if (!this.bw(0))
            {
                return false;
            }
            if (!this.am(false))
            {
                return false;
            }
            if (!this.ak())
            {
                return false;
            }
            if (!this.bx(70, this.agi, false))
            {
                return false;
            }
            if (!this.al())
            {
                return false;
            }
            if (!this.bx(75, "", false))
            {
                return false;
            }
            if (!this.ao())
            {
                return false;
            }
            this.ap();
            if (!this.p())
            {
                return false;
            }
            if (!this.bx(77, this.agj, false))
            {
                return false;
            }
            if (!this.au())
            {
                return false;
            }
            if (!this.bx(80, "", false))
            {
                return false;
            }
            if (!this.bj())
            {
                return false;
            }
            this.afg = this.aff.Copy();
            this.agq = true;
            this.ShowStatus(ar.a("", 62205));
            if (!this.Sort())
            {
                return false;
            }
            if (this.agu)
            {
                if (!this.Sort())
                {
                    return false;
                }
            }
            return true;
        }
        /// <summary>
        /// Applique les tris sur les axes.
        /// </summary>
        public bool Sort()
        {
            this.ahf = 1;
            if (!this.agq)
            {
                MessageBox.Show(ar.a("", 62232));
                return false;
            }
            if (this.agp)
            {
                this.ShowStatus(ar.a("", 63252));
                this.ahf = 0;
                return true;
            }
            this.ShowStatus(ar.a("", 58262));
            if (!this.bx(82, this.agk, false))
            {
                return false;
            }
            this.agq = false;
            this.ags = false;
            this.agt = false;
            this.ai();
            if (!this.CheckSortLevels())
            {
                return false;
            }
            if (!this.bx(85, "", false))
            {
                return false;
            }
            this.afe = this.aff.Copy();
            if (!this.o())
            {
                return false;
            }
            if (!this.q())
            {
                return false;
            }
            if (!this.am(true))
            {
                return false;
            }
            this.aj();
            if (!this.ak())
            {
                return false;
            }
            if (!this.an())
            {
                return false;
            }
            if (!this.bx(90, "", false))
            {
                return false;
            }
            if (!this.av())
            {
                return false;
            }
            if (!this.agu)
            {
                if (this.ahb == eCubeDimension.X)
                {
                    this.ar();
                }
                else
                {
                    this.aq();
                }
            }
            if (!this.bk())
            {
                return false;
            }
            this.bg();
            this.agq = true;
            this.ShowStatus(ar.a("", 62712));
            this.ahf = 0;
            return true;
        }
        /// <summary>
        /// Réinitialise les indicateurs de tri lorsque le cube est construit.
        /// </summary>
        public void Refresh()
        {
            bool flag = this.agq;
            if (!flag)
            {
                return;
            }
            this.ags = false;
            this.agt = false;
        }

		public void AddCalc(vswCubeCalc CubeCalc)
		{
			if (CubeCalc.Style.Typeface is null)
			{
				CubeCalc.Style.Typeface = Typeface;
			}
			afl.Add(CubeCalc);
		}
        public bool ExistsCalc(string p_CalcCode)
        {
            foreach (vswCubeCalc CubeCalc in afl)
            {
                if (CubeCalc.CalcCode == p_CalcCode)
                {
                    return true;
                }
            }
            return false;
        }
        /// <summary>
        /// Ajoute une mesure.
        /// </summary>
        public void AddMeasure(vswCubeMeasure p_Measure)
        {
            if (p_Measure.IsCalc)
            {
                if (p_Measure.Calc.Style.Typeface is null)
                {
                    p_Measure.Calc.Style.Typeface = Typeface;
                    p_Measure.Calc.Style.FontSize = FontSize;
                }
            }
            if (p_Measure.Style.Typeface is null)
            {
                p_Measure.Style.Typeface = Typeface;
                p_Measure.Style.FontSize = FontSize;
            }
            afm.Add(p_Measure);
        }
    }
}
