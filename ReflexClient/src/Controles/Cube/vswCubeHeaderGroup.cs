/*
 * Holds one header's grouping on a cube axis: one group per axis level, each with one subgroup per
 * sublevel, and works out their spans, wrapped text, line counts and hit tests. A group with Span
 * above zero is where a box starts. Span zero means a box started on an earlier header covers it,
 * and GetFirstGroupOfBox walks back to find that header. Calculate_NbLines sets a group's own
 * count from its text and Span. The two Calculate_NbLines_Level methods then raise the shared
 * count on the axis level or sublevel, so own counts and spans must be set first.
 */
using System.Collections.Generic;
using System.Windows;

namespace ReflexClient.Controles.Cube
{
	public class vswCubeHeaderGroup
	{
		private vswCubeHeader m_Header;
		private vswCubeHeaderGroup m_GroupParent;
		private int m_Index;
		private int m_LevelIndex;
		private bool m_IsSubGroup;
		private vswCubeKey m_Key;
		private vswCubeHeaderBox m_Box;
		private int m_Span;
		private int m_Span_AcrossLevels;
		private int m_SplitLevelIndex;
		private int m_StyleLevelIndex;
		private string m_Text;
		private string m_ToolTipText;
		private int m_NbLines;
		private vswCubeHeaderBox m_LastSubGroupBox;
		private List<vswCubeHeaderGroup> m_SubGroup;

		public vswCubeHeaderGroup(vswCubeHeader p_Header, int p_Index)
		{
			this.m_Header = p_Header;
			this.m_GroupParent = null;
			this.m_LevelIndex = p_Index;
			this.m_Index = p_Index;
			this.m_IsSubGroup = false;
			this.m_Key = new vswCubeKey(this);
			this.m_Span = 0;
			this.m_Span_AcrossLevels = 0;
			this.m_SplitLevelIndex = -1;
			this.m_StyleLevelIndex = -1;
			this.m_Text = "";
			this.m_ToolTipText = "";
			this.m_NbLines = 0;
			this.m_LastSubGroupBox = null;
			this.m_SubGroup = new List<vswCubeHeaderGroup>();
		}

		/// <summary>
		/// A subgroup takes its parent's header and level, and p_Index is its position among the
		/// parent's sublevels.
		/// </summary>
		public vswCubeHeaderGroup(vswCubeHeaderGroup p_GroupParent, int p_Index)
		{
			this.m_Header = p_GroupParent.Header;
			this.m_GroupParent = p_GroupParent;
			this.m_LevelIndex = p_GroupParent.LevelIndex;
			this.m_Index = p_Index;
			this.m_IsSubGroup = true;
			this.m_Key = new vswCubeKey(this);
			this.m_Span = 0;
			this.m_Span_AcrossLevels = 0;
			this.m_SplitLevelIndex = -1;
			this.m_StyleLevelIndex = -1;
			this.m_Text = "";
			this.m_ToolTipText = "";
			this.m_NbLines = 0;
			this.m_LastSubGroupBox = null;
			this.m_SubGroup = new List<vswCubeHeaderGroup>();
		}

		public vswCubeHeader Header
		{
			get
			{
				return this.m_Header;
			}
			set
			{
				this.m_Header = value;
			}
		}

		public int Index
		{
			get
			{
				return this.m_Index;
			}
		}

		public int LevelIndex
		{
			get
			{
				return this.m_LevelIndex;
			}
		}

		public bool IsSubGroup
		{
			get
			{
				return this.m_IsSubGroup;
			}
		}

		public vswCubeHeaderGroup GroupParent
		{
			get
			{
				return this.m_GroupParent;
			}
		}

		public vswCubeKey Key
		{
			get
			{
				return this.m_Key;
			}
			set
			{
				this.m_Key = value;
			}
		}

		public int Span
		{
			get
			{
				return this.m_Span;
			}
			set
			{
				this.m_Span = value;
			}
		}

		public int Span_AcrossLevels
		{
			get
			{
				return this.m_Span_AcrossLevels;
			}
			set
			{
				this.m_Span_AcrossLevels = value;
			}
		}

		public int SplitLevelIndex
		{
			get
			{
				return this.m_SplitLevelIndex;
			}
			set
			{
				this.m_SplitLevelIndex = value;
			}
		}

		public int StyleLevelIndex
		{
			get
			{
				return this.m_StyleLevelIndex;
			}
			set
			{
				this.m_StyleLevelIndex = value;
			}
		}

		public vswCubeHeaderBox Box
		{
			get
			{
				return this.m_Box;
			}
			set
			{
				this.m_Box = value;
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

		public int NbLines
		{
			get
			{
				return this.m_NbLines;
			}
			set
			{
				this.m_NbLines = value;
			}
		}

		public vswCubeHeaderBox LastSubGroupBox
		{
			get
			{
				return this.m_LastSubGroupBox;
			}
			set
			{
				this.m_LastSubGroupBox = value;
			}
		}

		public List<vswCubeHeaderGroup> SubGroup
		{
			get
			{
				return this.m_SubGroup;
			}
			set
			{
				this.m_SubGroup = value;
			}
		}

		public void SetNewKey(vswCubeKey p_Key)
		{
			// The clone is repointed at this group so that it does not refer back to the group it
			// was copied from.
			this.m_Key = (vswCubeKey)p_Key.Clone();
			this.m_Key.Group = this;
		}

		public void CreateSubGroups()
		{
			// Creates one subgroup per sublevel. The level needs at least one sublevel, because
			// m_SubGroup[0] is read below unless the ranking case returns first.
			int lastIndex = this.m_Header.Axis.Level[this.m_LevelIndex].SubLevel.Count - 1;
			for (int index = 0; index <= lastIndex; index++)
			{
				this.m_SubGroup.Add(new vswCubeHeaderGroup(this, index));
			}

			// For a ranking calculation on an axis with more than one level, subgroups keep their
			// own keys and zero spans.
			if (this.m_Header.IsCalc && this.m_Header.Calc.IsRanking && this.m_Header.Axis.NbLevels > 1)
			{
				return;
			}

			this.m_SubGroup[0].SetNewKey(this.m_Key);
			if (this.m_Header.Visible)
			{
				this.m_SubGroup[0].Span = 1;
				// The first subgroup starts a box over all sublevels. For example, three sublevels
				// give Span 1 and Span_AcrossLevels 3.
				this.m_SubGroup[0].Span_AcrossLevels = this.m_Header.Axis.Level[this.m_LevelIndex].SubLevel.Count;
			}
		}

		/// <summary>
		/// Nombre de lignes du texte ; sur l'axe des colonnes, un texte trop large pour ses colonnes
		/// est coupé aux espaces sur plusieurs lignes.
		/// </summary>
		public void Calculate_NbLines()
		{
			string text = this.m_Text;
			// Only column text is wrapped, against the width of the columns it spans. Span 0
			// counts as one cell, so CellWidth 80 with Span 3 gives 240.
			if (this.m_Header.Axis.Dimension == ReflexClient.Common.eCubeDimension.Column
				&& this.WrapText(ref text, this.m_Header.CellWidth * System.Math.Max(1, this.m_Span)))
			{
				this.m_Text = text;
			}
			// Lines are split on both separators, so "a\nb" counts 2, and text with no break, even
			// empty text, counts 1.
			this.m_NbLines = text.Split(new string[] { System.Environment.NewLine, "\n" }, System.StringSplitOptions.None).Length;
		}

		/// <summary>Nombre de lignes du sous-niveau auquel appartient ce sous-groupe.</summary>
		public void Calculate_NbLines_Level_SubGroup()
		{
			vswCubeAxisLevel level = this.m_Header.Axis.Level[this.m_LevelIndex];
			// Only a subgroup that closes a run does the work: the last sublevel, or one whose
			// next sibling starts a box.
			if (!(this.m_Index == level.NbSubLevels - 1 || (this.m_Index < level.NbSubLevels - 1 && this.m_GroupParent.SubGroup[this.m_Index + 1].Span > 0)))
			{
				return;
			}
			if (this.m_Span > 0)
			{
				if (this.m_NbLines > level.SubLevel[this.m_Index].NbLines)
				{
					level.SubLevel[this.m_Index].NbLines = this.m_NbLines;
				}
				return;
			}
			// Walks back over earlier siblings, adding each one's lines beyond its sublevel's
			// count, until one spans across sublevels. That surplus must fit in this sublevel. For
			// example, sibling 0 has 5 lines, sublevel 0 holds 2 and sibling 0 spans across, so
			// sublevel 1 rises to 3 if it is lower.
			int accumulated = 0;
			for (int index = this.m_Index - 1; index >= 0; index--)
			{
				accumulated += this.m_GroupParent.SubGroup[index].NbLines - level.SubLevel[index].NbLines;
				if (this.m_Header.Group[this.m_LevelIndex].SubGroup[index].Span_AcrossLevels > 0)
				{
					if (accumulated > level.SubLevel[this.m_Index].NbLines)
					{
						level.SubLevel[this.m_Index].NbLines = accumulated;
					}
					return;
				}
			}
		}

		public void Calculate_NbLines_Level_Group()
		{
			vswCubeAxisLevel level = this.m_Header.Axis.Level[this.m_LevelIndex];
			// Levels 0 and 1 proceed only when the header's next-level group starts a box. Level 2
			// always proceeds, and deeper levels never do.
			if (this.m_LevelIndex != 2)
			{
				if (this.m_LevelIndex >= 2)
				{
					return;
				}
				if (this.m_Header.Group[this.m_LevelIndex + 1].Span <= 0)
				{
					return;
				}
			}

			if (this.m_Span > 0)
			{
				if (this.m_NbLines > level.NbLines)
				{
					level.NbLines = this.m_NbLines;
				}
				return;
			}

			// Takes the surplus of the first earlier group that spans across levels, not a running
			// sum. For example, a level-0 group of 4 lines on a level holding 1 raises this level
			// to 3.
			for (int index = this.m_Index - 1; index >= 0; index--)
			{
				int nbLines = this.m_Header.Group[index].NbLines - this.m_Header.Axis.Level[index].NbLines;
				if (this.m_Header.Group[index].Span_AcrossLevels > 0)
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
			// A group with subgroups is searched only through them, depth first, and its own box
			// is not tested. The first hit wins.
			if (this.m_SubGroup.Count > 0)
			{
				foreach (vswCubeHeaderGroup subGroup in this.m_SubGroup)
				{
					vswCubeHeaderBox box = subGroup.FindBox(X, Y);
					if (box != null)
					{
						return box;
					}
				}
				return null;
			}

			if (this.m_Box == null)
			{
				return null;
			}

			Rect rect = this.m_Box.Rect;
			if (rect.Contains((double)X, (double)Y))
			{
				return this.m_Box;
			}
			return null;
		}

		public vswCubeHeaderGroup GetFirstGroupOfBox()
		{
			if (this.m_IsSubGroup)
			{
				// Walks back from this header to the nearest header, this one included, whose
				// matching subgroup starts a box, and returns null if none does.
				for (int headerIndex = this.m_Header.Index; headerIndex >= 0; headerIndex--)
				{
					if (this.m_Header.Axis[headerIndex].Group[this.m_GroupParent.Index].SubGroup[this.m_Index].Span > 0)
					{
						return this.m_Header.Axis[headerIndex].Group[this.m_GroupParent.Index].SubGroup[this.m_Index];
					}
				}
				return null;
			}

			if (this.m_Header.IsCalc && this.m_Header.Calc.Level == 0 && this.m_LevelIndex == 1)
			{
				return null;
			}

			for (int headerIndex = this.m_Header.Index; headerIndex >= 0; headerIndex--)
			{
				if (this.m_Header.Axis[headerIndex].Group[this.m_Index].Span > 0)
				{
					return this.m_Header.Axis[headerIndex].Group[this.m_Index];
				}
			}
			return null;
		}

		private bool WrapText(ref string p_Text, int p_MaxWidth)
		{
			string text = p_Text.Trim();
			string result = text;
			// Each pass splits the current first line at the earliest space after which the rest
			// fits p_MaxWidth, margin included, or at the last space if none fits. It repeats on
			// the new first line while that line is too wide.
			int width = int.MaxValue;
			bool wrapped = false;
			int splitIndex = text.IndexOf(' ');

			while (splitIndex > -1 && width > p_MaxWidth)
			{
				int tailWidth = int.MaxValue;
				// For example, with a limit of 100, if "sales amount" is too wide but "amount"
				// fits, "Total sales amount" becomes "Total sales" and "amount".
				for (int spaceIndex = splitIndex; spaceIndex > -1 && tailWidth > p_MaxWidth; spaceIndex = text.IndexOf(' ', spaceIndex + 1))
				{
					tailWidth = vswCube.GetTextWidth(text.Substring(spaceIndex + 1), this.m_Header.Axis.Level[this.m_LevelIndex].Style.Typeface, this.m_Header.Axis.Level[this.m_LevelIndex].Style.FontSize);
					tailWidth += this.m_Header.Axis.Cube.LevelMargin;
					splitIndex = spaceIndex;
				}

				text = text.Substring(0, splitIndex);
				// text is always the start of result, so splitIndex in text is also that space's
				// position in result.
				result = text + System.Environment.NewLine + result.Substring(splitIndex + 1);
				wrapped = true;
				width = vswCube.GetTextWidth(text, this.m_Header.Axis.Level[this.m_LevelIndex].Style.Typeface, this.m_Header.Axis.Level[this.m_LevelIndex].Style.FontSize);
				width += this.m_Header.Axis.Cube.LevelMargin;
				splitIndex = text.IndexOf(' ');
			}

			p_Text = result;
			return wrapped;
		}
	}
}
