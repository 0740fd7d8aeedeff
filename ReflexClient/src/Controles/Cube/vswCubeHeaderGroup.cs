using System.Collections.Generic;
using System.Windows;

namespace ReflexClient.Controles.Cube
{
	public class vswCubeHeaderGroup
	{
		private vswCubeHeader akg;
		private vswCubeHeaderGroup b;
		private int c;
		private int d;
		private bool e;
		private vswCubeKey f;
		private vswCubeHeaderBox g;
		private int h;
		private int i;
		private int j;
		private int k;
		private string l;
		private string m;
		private int n;
		private vswCubeHeaderBox o;
		private List<vswCubeHeaderGroup> p;

		public vswCubeHeaderGroup(vswCubeHeader p_Header, int p_Index)
		{
			this.akg = p_Header;
			this.b = null;
			this.d = p_Index;
			this.c = p_Index;
			this.e = false;
			this.f = new vswCubeKey(this);
			this.h = 0;
			this.i = 0;
			this.j = -1;
			this.k = -1;
			this.l = "";
			this.m = "";
			this.n = 0;
			this.o = null;
			this.p = new List<vswCubeHeaderGroup>();
		}

		public vswCubeHeaderGroup(vswCubeHeaderGroup p_GroupParent, int p_Index)
		{
			this.akg = p_GroupParent.Header;
			this.b = p_GroupParent;
			this.d = p_GroupParent.LevelIndex;
			this.c = p_Index;
			this.e = true;
			this.f = new vswCubeKey(this);
			this.h = 0;
			this.i = 0;
			this.j = -1;
			this.k = -1;
			this.l = "";
			this.m = "";
			this.n = 0;
			this.o = null;
			this.p = new List<vswCubeHeaderGroup>();
		}

		public vswCubeHeader Header
		{
			get
			{
				return this.akg;
			}
			set
			{
				this.akg = value;
			}
		}

		public int Index
		{
			get
			{
				return this.c;
			}
		}

		public int LevelIndex
		{
			get
			{
				return this.d;
			}
		}

		public bool IsSubGroup
		{
			get
			{
				return this.e;
			}
		}

		public vswCubeHeaderGroup GroupParent
		{
			get
			{
				return this.b;
			}
		}

		public vswCubeKey Key
		{
			get
			{
				return this.f;
			}
			set
			{
				this.f = value;
			}
		}

		public int Span
		{
			get
			{
				return this.h;
			}
			set
			{
				this.h = value;
			}
		}

		public int Span_AcrossLevels
		{
			get
			{
				return this.i;
			}
			set
			{
				this.i = value;
			}
		}

		public int SplitLevelIndex
		{
			get
			{
				return this.j;
			}
			set
			{
				this.j = value;
			}
		}

		public int StyleLevelIndex
		{
			get
			{
				return this.k;
			}
			set
			{
				this.k = value;
			}
		}

		public vswCubeHeaderBox Box
		{
			get
			{
				return this.g;
			}
			set
			{
				this.g = value;
			}
		}

		public string Text
		{
			get
			{
				return this.l;
			}
			set
			{
				this.l = value;
			}
		}

		public string ToolTipText
		{
			get
			{
				return this.m;
			}
			set
			{
				this.m = value;
			}
		}

		public int NbLines
		{
			get
			{
				return this.n;
			}
			set
			{
				this.n = value;
			}
		}

		public vswCubeHeaderBox LastSubGroupBox
		{
			get
			{
				return this.o;
			}
			set
			{
				this.o = value;
			}
		}

		public List<vswCubeHeaderGroup> SubGroup
		{
			get
			{
				return this.p;
			}
			set
			{
				this.p = value;
			}
		}

		public void SetNewKey(vswCubeKey p_Key)
		{
			this.f = (vswCubeKey)p_Key.Clone();
			this.f.Group = this;
		}

		public void CreateSubGroups()
		{
			int lastIndex = this.akg.Axis.Level[this.d].SubLevel.Count - 1;
			for (int index = 0; index <= lastIndex; index++)
			{
				this.p.Add(new vswCubeHeaderGroup(this, index));
			}

			if (this.akg.IsCalc && this.akg.Calc.IsRanking && this.akg.Axis.NbLevels > 1)
			{
				return;
			}

			this.p[0].SetNewKey(this.f);
			if (this.akg.Visible)
			{
				this.p[0].Span = 1;
				this.p[0].Span_AcrossLevels = this.akg.Axis.Level[this.d].SubLevel.Count;
			}
		}

		/// <summary>
		/// Nombre de lignes du texte ; sur l'axe des colonnes, un texte trop large pour ses colonnes
		/// est coupé aux espaces sur plusieurs lignes.
		/// </summary>
		public void Calculate_NbLines()
		{
			string text = this.l;
			if (this.akg.Axis.Dimension == ReflexClient.Common.eCubeDimension.Column
				&& this.WrapText(ref text, this.akg.CellWidth * System.Math.Max(1, this.h)))
			{
				this.l = text;
			}
			this.n = text.Split(new string[] { System.Environment.NewLine, "\n" }, System.StringSplitOptions.None).Length;
		}

		/// <summary>Nombre de lignes du sous-niveau auquel appartient ce sous-groupe.</summary>
		public void Calculate_NbLines_Level_SubGroup()
		{
			vswCubeAxisLevel level = this.akg.Axis.Level[this.d];
			if (!(this.c == level.NbSubLevels - 1 || (this.c < level.NbSubLevels - 1 && this.b.SubGroup[this.c + 1].Span > 0)))
			{
				return;
			}
			if (this.h > 0)
			{
				if (this.n > level.SubLevel[this.c].NbLines)
				{
					level.SubLevel[this.c].NbLines = this.n;
				}
				return;
			}
			int accumulated = 0;
			for (int index = this.c - 1; index >= 0; index--)
			{
				accumulated += this.b.SubGroup[index].NbLines - level.SubLevel[index].NbLines;
				if (this.akg.Group[this.d].SubGroup[index].Span_AcrossLevels > 0)
				{
					if (accumulated > level.SubLevel[this.c].NbLines)
					{
						level.SubLevel[this.c].NbLines = accumulated;
					}
					return;
				}
			}
		}

		public void Calculate_NbLines_Level_Group()
		{
			vswCubeAxisLevel level = this.akg.Axis.Level[this.d];
			if (this.d != 2)
			{
				if (this.d >= 2)
				{
					return;
				}
				if (this.akg.Group[this.d + 1].Span <= 0)
				{
					return;
				}
			}

			if (this.h > 0)
			{
				if (this.n > level.NbLines)
				{
					level.NbLines = this.n;
				}
				return;
			}

			for (int index = this.c - 1; index >= 0; index--)
			{
				int nbLines = this.akg.Group[index].NbLines - this.akg.Axis.Level[index].NbLines;
				if (this.akg.Group[index].Span_AcrossLevels > 0)
				{
					if (nbLines > level.NbLines)
					{
						level.NbLines = nbLines;
					}
					return;
				}
			}
		}

		public vswCubeHeaderBox FindBox(int X, int Y)
		{
			if (this.p.Count > 0)
			{
				foreach (vswCubeHeaderGroup subGroup in this.p)
				{
					vswCubeHeaderBox box = subGroup.FindBox(X, Y);
					if (box != null)
					{
						return box;
					}
				}
				return null;
			}

			if (this.g == null)
			{
				return null;
			}

			Rect rect = this.g.Rect;
			if (rect.Contains((double)X, (double)Y))
			{
				return this.g;
			}
			return null;
		}

		public vswCubeHeaderGroup GetFirstGroupOfBox()
		{
			if (this.e)
			{
				for (int headerIndex = this.akg.Index; headerIndex >= 0; headerIndex--)
				{
					if (this.akg.Axis[headerIndex].Group[this.b.Index].SubGroup[this.c].Span > 0)
					{
						return this.akg.Axis[headerIndex].Group[this.b.Index].SubGroup[this.c];
					}
				}
				return null;
			}

			if (this.akg.IsCalc && this.akg.Calc.Level == 0 && this.d == 1)
			{
				return null;
			}

			for (int headerIndex = this.akg.Index; headerIndex >= 0; headerIndex--)
			{
				if (this.akg.Axis[headerIndex].Group[this.c].Span > 0)
				{
					return this.akg.Axis[headerIndex].Group[this.c];
				}
			}
			return null;
		}

		private bool WrapText(ref string p_Text, int p_MaxWidth)
		{
			string text = p_Text.Trim();
			string result = text;
			int width = int.MaxValue;
			bool wrapped = false;
			int splitIndex = text.IndexOf(' ');

			while (splitIndex > -1 && width > p_MaxWidth)
			{
				int tailWidth = int.MaxValue;
				for (int spaceIndex = splitIndex; spaceIndex > -1 && tailWidth > p_MaxWidth; spaceIndex = text.IndexOf(' ', spaceIndex + 1))
				{
					tailWidth = vswCube.GetTextWidth(text.Substring(spaceIndex + 1), this.akg.Axis.Level[this.d].Style.Typeface, this.akg.Axis.Level[this.d].Style.FontSize);
					tailWidth += this.akg.Axis.Cube.LevelMargin;
					splitIndex = spaceIndex;
				}

				text = text.Substring(0, splitIndex);
				result = text + System.Environment.NewLine + result.Substring(splitIndex + 1);
				wrapped = true;
				width = vswCube.GetTextWidth(text, this.akg.Axis.Level[this.d].Style.Typeface, this.akg.Axis.Level[this.d].Style.FontSize);
				width += this.akg.Axis.Cube.LevelMargin;
				splitIndex = text.IndexOf(' ');
			}

			p_Text = result;
			return wrapped;
		}
	}
}
