namespace ReflexClient.Controles.Cube
{
	public class vswCubeHeaderBox : vswCubeBox
	{
		private string c;
		private string ad;
		private System.Windows.Media.Typeface d;
		private double e;
		private System.Windows.Media.Color q;
		private System.Windows.Media.AlignmentX f;
		private System.Windows.Media.AlignmentY g;
		private System.Windows.Media.SolidColorBrush u;
		private int ae;
		private vswCubeHeaderGroup af;
		private vswCubeSortArrows ag;
		private int ah;
		private System.Windows.Media.SolidColorBrush p;

		public vswCubeHeaderBox(vswCubeHeaderGroup p_HeaderGroup)
		{
			this.af = p_HeaderGroup;
			this.c = "";
			this.ad = "";
			this.q = System.Windows.Media.Colors.Black;
			this.d = new System.Windows.Media.Typeface(new System.Windows.Media.FontFamily(""), System.Windows.FontStyles.Normal, System.Windows.FontWeights.Regular, System.Windows.FontStretches.Normal);
			this.e = 11;
			this.p = new System.Windows.Media.SolidColorBrush(System.Windows.Media.Colors.Black);
			this.u = this.p;
			this.ae = 0;
			this.ah = 1;
			this.f = System.Windows.Media.AlignmentX.Left;
			this.g = System.Windows.Media.AlignmentY.Top;
		}

		public override object Clone()
		{
			vswCubeHeaderBox vswCubeHeaderBox = new vswCubeHeaderBox(this.af);
			vswCubeHeaderBox.Copy(this);
			return vswCubeHeaderBox;
		}

		public vswCubeHeader Header
		{
			get
			{
				return this.af.Header;
			}
		}

		public vswCubeHeaderGroup Group
		{
			get
			{
				return this.af;
			}
		}

		public int LevelIndex
		{
			get
			{
				return this.af.LevelIndex;
			}
		}

		public string Text
		{
			get
			{
				return this.c;
			}
			set
			{
				this.c = value;
			}
		}

		public string ToolTipText
		{
			get
			{
				return this.ad;
			}
			set
			{
				this.ad = value;
			}
		}

		public System.Windows.Media.Typeface Typeface
		{
			get
			{
				return this.d;
			}
			set
			{
				this.d = value;
			}
		}

		public double FontSize
		{
			get
			{
				return this.e;
			}
			set
			{
				this.e = value;
			}
		}

		public System.Windows.Media.AlignmentX AlignmentX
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

		public System.Windows.Media.AlignmentY AlignmentY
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

		public virtual System.Windows.Media.Color ForeColor
		{
			get
			{
				return this.q;
			}
			set
			{
				this.q = value;
				this.p = new System.Windows.Media.SolidColorBrush(value);
			}
		}

		public System.Windows.Media.SolidColorBrush TextBrush
		{
			get
			{
				return this.u;
			}
			set
			{
				this.u = value;
			}
		}

		public int Padding_Bottom
		{
			get
			{
				return this.ae;
			}
			set
			{
				this.ae = value;
			}
		}

		public vswCubeSortArrows SortArrows
		{
			get
			{
				return this.ag;
			}
			set
			{
				this.ag = value;
			}
		}

		public int AcrossLevels_Span
		{
			get
			{
				return this.ah;
			}
			set
			{
				this.ah = value;
			}
		}

		private void DebugMessage(string p_Message)
		{
		}

		public void Init_SortArrows()
		{
			if (this.af.Header.Axis.Dimension == ReflexClient.Common.eCubeDimension.Column)
			{
				this.ag = new vswCubeSortArrows();
				this.ag.NbLevels = this.af.Header.Axis.Cube.RowAxis.NbLevels;
			}
		}

		public string FormatText(string p_Text)
		{
			this.u = this.p;
			return p_Text;
		}
	}
}
