/*
 * Describes one drawn cell of a cube header: its text, tooltip, font, colour, alignment, bottom
 * padding, level span and, on the column axis, sort arrows. Each box belongs to one
 * vswCubeHeaderGroup, and it reads Header and LevelIndex through that group instead of storing
 * them. Text colour is held in two brushes. Setting ForeColor rebuilds the fore brush, and
 * FormatText copies that brush into TextBrush, so a colour change reaches TextBrush only when
 * FormatText next runs.
 */
namespace ReflexClient.Controles.Cube
{
	public class vswCubeHeaderBox : vswCubeBox
	{
		private string m_Text;
		private string m_ToolTipText;
		private System.Windows.Media.Typeface m_Typeface;
		private double m_FontSize;
		private System.Windows.Media.Color m_ForeColor;
		private System.Windows.Media.AlignmentX m_AlignmentX;
		private System.Windows.Media.AlignmentY m_AlignmentY;
		private System.Windows.Media.SolidColorBrush m_TextBrush;
		private int m_Padding_Bottom;
		/// <summary>
		/// Owning group. Header and LevelIndex are read through it on every call, so it must be
		/// non-null before either is used.
		/// </summary>
		private vswCubeHeaderGroup m_Group;
		private vswCubeSortArrows m_SortArrows;
		private int m_AcrossLevels_Span;
		private System.Windows.Media.SolidColorBrush m_ForeBrush;

		public vswCubeHeaderBox(vswCubeHeaderGroup p_HeaderGroup)
		{
			this.m_Group = p_HeaderGroup;
			this.m_Text = "";
			this.m_ToolTipText = "";
			this.m_ForeColor = System.Windows.Media.Colors.Black;
			this.m_Typeface = new System.Windows.Media.Typeface(new System.Windows.Media.FontFamily(""), System.Windows.FontStyles.Normal, System.Windows.FontWeights.Regular, System.Windows.FontStretches.Normal);
			this.m_FontSize = 11;
			this.m_ForeBrush = new System.Windows.Media.SolidColorBrush(System.Windows.Media.Colors.Black);
			// Starts as the same brush object as m_ForeBrush. Later ForeColor changes replace
			// m_ForeBrush and leave this brush in place until FormatText runs.
			this.m_TextBrush = this.m_ForeBrush;
			this.m_Padding_Bottom = 0;
			this.m_AcrossLevels_Span = 1;
			this.m_AlignmentX = System.Windows.Media.AlignmentX.Left;
			this.m_AlignmentY = System.Windows.Media.AlignmentY.Top;
		}

		public override object Clone()
		{
			// The copy is built on the same group object, not a copy of it, and Copy is then
			// applied with this box as the source.
			vswCubeHeaderBox vswCubeHeaderBox = new vswCubeHeaderBox(this.m_Group);
			vswCubeHeaderBox.Copy(this);
			return vswCubeHeaderBox;
		}

		public vswCubeHeader Header
		{
			get
			{
				return this.m_Group.Header;
			}
		}

		public vswCubeHeaderGroup Group
		{
			get
			{
				return this.m_Group;
			}
		}

		public int LevelIndex
		{
			get
			{
				return this.m_Group.LevelIndex;
			}
		}

		public string Text
		{
			get
			{
				return this.m_Text;
			}
			set
			{
				this.m_Text = value;
			}
		}

		public string ToolTipText
		{
			get
			{
				return this.m_ToolTipText;
			}
			set
			{
				this.m_ToolTipText = value;
			}
		}

		public System.Windows.Media.Typeface Typeface
		{
			get
			{
				return this.m_Typeface;
			}
			set
			{
				this.m_Typeface = value;
			}
		}

		public double FontSize
		{
			get
			{
				return this.m_FontSize;
			}
			set
			{
				this.m_FontSize = value;
			}
		}

		public System.Windows.Media.AlignmentX AlignmentX
		{
			get
			{
				return this.m_AlignmentX;
			}
			set
			{
				this.m_AlignmentX = value;
			}
		}

		public System.Windows.Media.AlignmentY AlignmentY
		{
			get
			{
				return this.m_AlignmentY;
			}
			set
			{
				this.m_AlignmentY = value;
			}
		}

		public virtual System.Windows.Media.Color ForeColor
		{
			get
			{
				return this.m_ForeColor;
			}
			set
			{
				this.m_ForeColor = value;
				// Each set makes a new brush, and TextBrush keeps the previous one until
				// FormatText runs.
				this.m_ForeBrush = new System.Windows.Media.SolidColorBrush(value);
			}
		}

		public System.Windows.Media.SolidColorBrush TextBrush
		{
			get
			{
				return this.m_TextBrush;
			}
			set
			{
				this.m_TextBrush = value;
			}
		}

		public int Padding_Bottom
		{
			get
			{
				return this.m_Padding_Bottom;
			}
			set
			{
				this.m_Padding_Bottom = value;
			}
		}

		public vswCubeSortArrows SortArrows
		{
			get
			{
				return this.m_SortArrows;
			}
			set
			{
				this.m_SortArrows = value;
			}
		}

		public int AcrossLevels_Span
		{
			get
			{
				return this.m_AcrossLevels_Span;
			}
			set
			{
				this.m_AcrossLevels_Span = value;
			}
		}

		private void DebugMessage(string p_Message)
		{
		}

		public void Init_SortArrows()
		{
			// Only column-axis headers get arrows. Elsewhere m_SortArrows is left as it was, which
			// is null unless it was set through SortArrows.
			if (this.m_Group.Header.Axis.Dimension == ReflexClient.Common.eCubeDimension.Column)
			{
				this.m_SortArrows = new vswCubeSortArrows();
				// Arrows on a column header are sized by the number of row-axis levels.
				this.m_SortArrows.NbLevels = this.m_Group.Header.Axis.Cube.RowAxis.NbLevels;
			}
		}

		public string FormatText(string p_Text)
		{
			// Sets TextBrush back to the current fore brush and returns the text unchanged.
			this.m_TextBrush = this.m_ForeBrush;
			return p_Text;
		}
	}
}
