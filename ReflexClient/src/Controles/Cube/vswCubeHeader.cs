/*
 * Represents one header of a cube axis, a row or a column, and holds three level groups, indexed 0
 * to 2, each with its own key, text and box. Set_MeasureProperties and the Set_CalcProperties_*
 * methods assign the measure, style and calc. Build_TextToWrite then turns the group keys into
 * label text. Initilize_Bounds sets the header's offset and size from the axis, and Set_BoxesToFit
 * builds one box per spanning group through Resize_Group, which copies the group's current Text,
 * so text has to be built first. Colouring reads the axis levels and toggles a flag on axis level
 * 2, so box colours depend on the order in which groups are resized.
 */
using System;
using System.Windows;
using System.Windows.Media;
using ReflexClient.Common;
using System.Xml.Serialization;
using System.Windows.Controls;
using System.Windows.Markup;
using System.Collections.Generic;
using System.Collections;


namespace ReflexClient.Controles.Cube
{
	public partial class vswCubeHeader
	{

		//---------
		// MEMBERS 
		//---------
		private vswCubeAxis m_Axis;
		/// <summary>
		/// Position of this header in the axis list; -1 until f_SetVisibleIndex runs.
		/// GetFirstHeaderOfBox walks backward from it, and the hit tests return it.
		/// </summary>
		private int m_Index;
		/// <summary>
		/// Resize_Group adds 1, 2, … to this value to fetch the following visible headers that a
		/// spanning box covers.
		/// </summary>
		private int m_VisibleIndex;
		private bool m_Visible;
		/// <summary>
		/// Index into m_Axis.Headers of a header whose style and colours this one borrows; -1 means
		/// it uses its own.
		/// </summary>
		private int m_SourceIndex;
		/// <summary>
		/// Always three groups, one per level, created in the constructor; many loops here index
		/// 0..2 directly.
		/// </summary>
		private List<vswCubeHeaderGroup> m_Groups;
		/// <summary>
		/// The box most recently built by Resize_Group; the horizontal and vertical hit tests use
		/// only its rectangle.
		/// </summary>
		private vswCubeHeaderBox m_LastBox;
		private bool m_IsCalc;
		private vswCubeCalc m_Calc;
		/// <summary>
		/// Set to true only when the calc must be duplicated, and never reset to false in this
		/// class.
		/// </summary>
		private bool m_IsLevelCalc;
		private string m_MeasureCubeName;
		/// <summary>
		/// -1 means not yet set; Initilize_Bounds sets both to 0 for hidden headers.
		/// </summary>
		private int m_CellHeight;
		private int m_CellWidth;
		/// <summary>
		/// Offset relative to the axis origin; SetBoxBounds adds m_Axis.X or m_Axis.Y to it.
		/// </summary>
		private int m_X;
		private int m_Y;
		private int m_Height;
		private int m_Width;
		private string m_Expression;
		private vswCubeStyle m_Style;
		private vswCubeScore m_Score;
		/// <summary>
		/// Per-header highlight tables, emptied together by f_AppendHighlightToCache.
		/// </summary>
		private Hashtable m_Highlight_NegativeMin = new Hashtable();
		private Hashtable m_Highlight_NegativeMax = new Hashtable();
		private Hashtable m_Highlight_PositiveMin = new Hashtable();
		private Hashtable m_Highlight_PositiveMax = new Hashtable();
		private bool m_Highlight_IsEqualized;
		private int m_ScoreProgressionIndex;
		private bool m_ScoreVisible;

		//--------
		// Method 
		//--------
		public vswCubeHeader(vswCubeAxis p_Axis)
		{
			this.m_Axis = p_Axis;
			this.m_Groups = new List<vswCubeHeaderGroup>();
			// Group i is created with level index i, so group indices and axis level indices match
			// one to one.
			for (int i = 0; i <= 2; i++)
			{
				m_Groups.Add(new vswCubeHeaderGroup(this, i));
			}

			m_Index = -1;
			m_VisibleIndex = -1;
			m_Visible = true;
			m_SourceIndex = -1;
			m_LastBox = null;
			m_IsCalc = false;
			m_IsLevelCalc = false;
			m_MeasureCubeName = "";
			m_CellHeight = -1;
			m_CellWidth = -1;
			m_X = 0;
			m_Y = 0;
			m_Height = 0;
			m_Width = 0;
			m_Calc = null;
			m_Expression = "";
			m_Style = null;
			m_Score = new vswCubeScore();
			m_ScoreProgressionIndex = -1;
			m_ScoreVisible = false;
			m_Highlight_IsEqualized = false;
		}

		~vswCubeHeader()
		{
		}


		//‚îÄ‚îÄ‚îÄ PROPERTIES  ‚îÄ‚îÄ‚îÄ

		public int Index
		{
			get { return m_Index; }
		}


		/// <summary>
		/// Only 0, 1 and 2 are valid; List indexing throws ArgumentOutOfRangeException outside that
		/// range.
		/// </summary>
		public vswCubeHeaderGroup this[int i]
		{
			get { return m_Groups[i]; }
		}


		public List<vswCubeHeaderGroup> Group
		{
			get { return m_Groups; }
		}


		public string __Key
		{
			// Recomputed on every read from the current key codes, so it follows any later
			// SetNewKey.
			get { return GetDataColumnKey(); }
		}


		public string Expression
		{
			get { return this.m_Expression; }
			set { this.m_Expression = value; }
		}


		public vswCubeHeaderBox LastBox
		{
			get { return m_LastBox; }
			set { m_LastBox = value; }
		}


		public vswCubeAxis Axis
		{
			get { return m_Axis; }
		}


		public int VisibleIndex
		{
			get { return m_VisibleIndex; }
		}


		public bool Visible
		{
			get { return m_Visible; }
			set { m_Visible = value; }
		}


		public int SourceIndex
		{
			get { return m_SourceIndex; }
			set { m_SourceIndex = value; }
		}


		public int CellHeight
		{
			get { return m_CellHeight; }
			set { m_CellHeight = value; }
		}


		public int CellWidth
		{
			get { return m_CellWidth; }
			set { m_CellWidth = value; }
		}


		public int X
		{
			get { return m_X; }
			set { m_X = value; }
		}


		public int Y
		{
			get { return m_Y; }
			set { m_Y = value; }
		}


		public int Height
		{
			get { return m_Height; }
			set { m_Height = value; }
		}


		public int Width
		{
			get { return m_Width; }
			set { m_Width = value; }
		}


		public bool IsCalc
		{
			get { return m_IsCalc; }
		}


		public bool IsLevelCalc
		{
			get { return m_IsLevelCalc; }
		}


		public bool IsMeasureCalc
		{
			// True for a calc that is not a level calc; it is always false when the header holds
			// no calc.
			get { return (m_IsCalc && !(m_IsLevelCalc)); }
		}


		public bool IsRanking
		{
			// && stops early when there is no calc, so m_Calc, which is null until
			// Set_CalcProperties runs, is not read.
			get { return (m_IsCalc && m_Calc.IsRanking); }
		}


		public vswCubeCalc Calc
		{
			get { return m_Calc; }
		}


		public string MeasureCubeName
		{
			get { return m_MeasureCubeName; }
		}


		public vswCubeStyle Style
		{
			get { return m_Style; }
			set { m_Style = value; }
		}


		public vswCubeScore Score
		{
			get { return m_Score; }
			set { m_Score = value; }
		}


		public int ScoreProgressionIndex
		{
			get { return m_ScoreProgressionIndex; }
			set { m_ScoreProgressionIndex = value; }
		}


		public bool ScoreVisible
		{
			get { return m_ScoreVisible; }
			set { m_ScoreVisible = value; }
		}


		public Hashtable Highlight_NegativeMin
		{
			get { return m_Highlight_NegativeMin; }
			set { m_Highlight_NegativeMin = value; }
		}


		public Hashtable Highlight_NegativeMax
		{
			get { return m_Highlight_NegativeMax; }
			set { m_Highlight_NegativeMax = value; }
		}


		public Hashtable Highlight_PositiveMin
		{
			get { return m_Highlight_PositiveMin; }
			set { m_Highlight_PositiveMin = value; }
		}


		public Hashtable Highlight_PositiveMax
		{
			get { return m_Highlight_PositiveMax; }
			set { m_Highlight_PositiveMax = value; }
		}


		public bool Highlight_IsEqualized
		{
			get { return m_Highlight_IsEqualized; }
			set { m_Highlight_IsEqualized = value; }
		}


		//‚îÄ‚îÄ‚îÄ METHODS  ‚îÄ‚îÄ‚îÄ
		private string Get_DateLabel(string p_Text)
		{
			// Only a leading minus sign marks a month number. For example, "-3" becomes March
			// written out in the current culture's full month name ("MMMM"). Any other text yields
			// "". A non-numeric suffix throws FormatException, and a number outside 1–12 throws
			// ArgumentOutOfRangeException.
			if (p_Text.StartsWith("-"))
			{
				return Convert.ToDateTime(new DateTime(2005, Convert.ToInt32(p_Text.Substring(1)), 1)).ToString("MMMM");
			}
			return "";
		}


		private void Set_CalcProperties(vswCubeCalc p_Calc, int p_Level)
		{
			m_IsCalc = true;
			// Level and the operand codes are then written into the object returned by Clone(),
			// not into p_Calc.
			this.m_Calc = (vswCubeCalc)p_Calc.Clone();
			this.m_Calc.Level = p_Level;
			this.m_MeasureCubeName = m_Calc.MeasureCubeName;
			this.m_CellWidth = m_Calc.CellWidth;
			this.m_ScoreVisible = m_Calc.ScoreVisible;
			this.m_Style = m_Calc.Style;
			// NumberLine calcs stop here, so their operands are not completed and the calc's
			// Visible flag is not applied.
			if (m_Calc.Operat == "NumberLine")
			{
				return;
			}
			// Each operand is read into a local so it can be passed by ref, then assigned back to
			// the calc.
			vswCubeOperand operand = m_Calc.OperandA;
			Convert_OperandGroup_To_OperandKey(ref operand);
			m_Calc.OperandA = operand;
			operand = m_Calc.OperandB;
			Convert_OperandGroup_To_OperandKey(ref operand);
			m_Calc.OperandB = operand;
			// Hiding works one way only: a visible calc never sets m_Visible back to true.
			if (!(m_Calc.Visible))
			{
				m_Visible = false;
			}
		}


		private void Ini_Groups(List<vswCubeHeaderGroup> p_Groups, int p_LevelIndex, eCubeTitleDisplay p_Display, bool p_IsLabelTree)
		{
			int t_LevelIndex;
			int t_Index;
			string v_CharacterTree = default(string);

			// The separator passed to the label builder is " ... " on a LINE axis and a line break
			// on every other axis.
			switch (m_Axis.Dimension)
			{
				case eCubeDimension.LINE:
					v_CharacterTree = " ... ";
					break;
				default:
					v_CharacterTree = Environment.NewLine;
					break;
			}
			t_LevelIndex = p_Groups[p_LevelIndex].SplitLevelIndex;
			// -1 means the group owns a whole label. Otherwise its text is a segment of the label
			// belonging to the group at SplitLevelIndex.
			if (t_LevelIndex == -1)
			{
				p_Groups[p_LevelIndex].Text = p_Groups[p_LevelIndex].Key.GetLabel(p_Display, p_IsLabelTree, v_CharacterTree);
			}
			else
			{
				// Offset of this group within the split run. For example, SplitLevelIndex 0 with
				// p_LevelIndex 2 takes segment 2 of group 0's key label.
				t_Index = p_LevelIndex - t_LevelIndex;
				// pour ne mettre le fieldname que sur la derni√®re colonne de la 1/2/3√®me ligne concat√©n√©e
				bool t_NextSplit;
				// t_NextSplit is true for the last piece of a split run, meaning the list ends
				// here or the next group is not split.
				if (p_LevelIndex != (p_Groups.Count - 1))
				{
					t_NextSplit = (p_Groups[p_LevelIndex + 1].SplitLevelIndex == -1);
				}
				else
				{
					t_NextSplit = true;
				}
				p_Groups[p_LevelIndex].Text = p_Groups[t_LevelIndex].Key.GetLabelSegment(p_Display, p_IsLabelTree, v_CharacterTree, t_Index, t_NextSplit);
			}
			return;
		}


		public void SetBoxBounds(vswCubeBox p_Box, int p_LevelIndex, int p_BoxIndex)
		{
			// Boxes after the first on a level are shifted past the levels before them. For
			// example, on a LINE axis with X 10 and row level widths 80 and 60, level 2 box 2
			// lands at X 150, while level 2 box 1 adds only level 1's width and lands at 70.
			// Dimensions other than LINE and COLUMN leave the box untouched.
			switch (m_Axis.Dimension)
			{
				case eCubeDimension.LINE:
					p_Box.X = m_Axis.X;
					if (p_LevelIndex == 2)
					{
						if (p_BoxIndex == 1)
						{
							p_Box.X = p_Box.X + m_Axis.Cube.RowAxisLevel[1].Width;
						}
						else if (p_BoxIndex == 2)
						{
							p_Box.X = p_Box.X + m_Axis.Cube.RowAxisLevel[0].Width;
							p_Box.X = p_Box.X + m_Axis.Cube.RowAxisLevel[1].Width;
						}
					}
					else if (p_LevelIndex == 1)
					{
						if (p_BoxIndex == 1)
						{
							p_Box.X = p_Box.X + m_Axis.Cube.RowAxisLevel[0].Width;
						}
					}
					// On a LINE axis, the vertical position comes from the header and the
					// horizontal position from the levels; on a COLUMN axis it is the other way
					// round.
					p_Box.Y = m_Axis.Y + m_Y;
					break;
				case eCubeDimension.COLUMN:
					p_Box.X = m_Axis.X + m_X;
					p_Box.Y = m_Axis.Y;
					if (p_LevelIndex == 1)
					{
						if (p_BoxIndex == 1)
						{
							p_Box.Y = p_Box.Y + m_Axis.Cube.ColumnAxisLevel[0].Height;
						}
					}
					else if (p_LevelIndex == 2)
					{
						if (p_BoxIndex == 1)
						{
							p_Box.Y = p_Box.Y + m_Axis.Cube.ColumnAxisLevel[1].Height;
						}
						else if (p_BoxIndex == 2)
						{
							p_Box.Y = p_Box.Y + m_Axis.Cube.ColumnAxisLevel[0].Height;
							p_Box.Y = p_Box.Y + m_Axis.Cube.ColumnAxisLevel[1].Height;
						}
					}
					break;
			}

		}


		public void Set_Color_Box(ref vswCubeHeaderBox p_Box, ref vswCubeHeaderGroup p_Group)
		{
			vswCubeStyle t_Style = default(vswCubeStyle);
			// In a level calc, groups at or below the calc's level take the header's own style
			// colours, which Initilize_Bounds prepared. m_Style must be non-null here.
			if (m_IsLevelCalc && (m_Calc.Level <= p_Group.LevelIndex))
			{
				p_Box.BackColor = m_Style.BackColor;
				p_Box.ForeColor = m_Style.ForeColor;
				p_Box.BorderColor = Colors.Black;
				return;
			}

			// With at most two levels, Set_BorderGroup picks the style level for a subgroup and
			// changes shared axis state as it does so.
			if ((p_Group.IsSubGroup) && (m_Axis.NbLevels <= 2))
			{
				Set_BorderGroup(ref p_Group);
				t_Style = m_Axis.Level[p_Group.StyleLevelIndex].Style;
			}
			else
			{
				// On a two-level column axis whose level 2 is a measure, level 1 groups reuse the
				// colours of level 0.
				if ((p_Group.LevelIndex == 1) && (m_Axis.Dimension == eCubeDimension.COLUMN) && (m_Axis.NbLevels == 2) && m_Axis.Level[2].IsMeasure)
				{
					t_Style = m_Axis.Level[0].Style;
				}
				else
				{
					t_Style = m_Axis.Level[p_Group.LevelIndex].Style;
				}
			}

			p_Box.BackColor = t_Style.BackColor;
			// The foreground of a filtered level is always blue, whatever the style says. The
			// border is always black.
			if (m_Axis.Level[p_Group.LevelIndex].IsFiltered)
			{
				p_Box.ForeColor = Colors.Blue;
			}
			else
			{
				p_Box.ForeColor = t_Style.ForeColor;

			}
			p_Box.BorderColor = Colors.Black;
			return;
		}


		private void Set_BorderGroup(ref vswCubeHeaderGroup p_Group)
		{
			bool v_IsFirstGroup = false, v_IsBottomLabel = false, v_StyleIsSet = false;
			vswCubeHeaderGroup v_MeasurelabelGroup = null;

			// When level 2 has a single sublevel, every group counts as a bottom label and
			// alternates colour.
			if (m_Axis.Level[2].NbSubLevels == 1)
			{
				v_IsBottomLabel = true;
			}
			else if (p_Group.Index == 0)
			{
				v_IsFirstGroup = true;
			}
			else if (p_Group.Index == 1)
			{
				// A blank subgroup 1 copies the style level of the first group in subgroup 0's
				// box, or takes 1 if there is none. It then pushes that style to subgroups 2 and
				// above and resets the switch, so the next bottom label flips it to true and uses
				// style 2.
				if (string.IsNullOrWhiteSpace(p_Group.Text))
				{
					v_StyleIsSet = true;
					v_MeasurelabelGroup = p_Group.GroupParent.SubGroup[0].GetFirstGroupOfBox();
					if (v_MeasurelabelGroup != null && v_MeasurelabelGroup.StyleLevelIndex != -1)
					{
						p_Group.StyleLevelIndex = v_MeasurelabelGroup.StyleLevelIndex;
					}
					else
					{
						p_Group.StyleLevelIndex = 1;
					}

					for (int i = 2; i < p_Group.GroupParent.SubGroup.Count; i++)
						p_Group.GroupParent.SubGroup[i].StyleLevelIndex = p_Group.StyleLevelIndex;
					m_Axis.Level[2].AlternateColorSwitch = false;
				}
				else
				{
					v_IsBottomLabel = true;
				}
			}
			else if (p_Group.StyleLevelIndex > -1)
			{
				v_StyleIsSet = true;
			}

			if (v_IsBottomLabel == true)
			{
				// Each bottom label flips the shared switch before choosing. For example, starting
				// from false, the first label gets style 2 and the next gets style 1.
				m_Axis.Level[2].AlternateColorSwitch = !(m_Axis.Level[2].AlternateColorSwitch);
			}
			if (v_StyleIsSet)
			{
				return;
			}

			if (v_IsFirstGroup) // Tous les labels de l'axe dans la meme couleur
			{
				if (m_Axis.NbLevels == 1)
				{
					p_Group.StyleLevelIndex = 0;
				}
				else
				{
					p_Group.StyleLevelIndex = 1;
				}
			}
			else
			{
				p_Group.StyleLevelIndex = m_Axis.Level[2].AlternateColorSwitch ? 2 : 1;
			}
			return;
		}


		public void Build_TextToWrite()
		{
			bool v_IsLabelTree = false;
			eCubeTitleDisplay t_Display = default(eCubeTitleDisplay);
			int t_GroupCount = default;
			int t_SubGroupIndex = default;
			for (int LevelIndex = 0; LevelIndex <= 2; LevelIndex++)
			{
				// Label trees apply only to non-calc headers on levels that have a
				// DisplayFieldName.
				v_IsLabelTree = (!m_IsCalc && m_Axis.Level[LevelIndex].DisplayFieldName.Length > 0);

				t_Display = m_Axis.Level[LevelIndex].TitleDisplay;

				if (m_Groups[LevelIndex].SubGroup.Count > 0)
				{
					t_GroupCount = m_Groups[LevelIndex].SubGroup.Count;
					for (t_SubGroupIndex = 0; t_SubGroupIndex < t_GroupCount; t_SubGroupIndex++)
					{
						Ini_Groups(m_Groups[LevelIndex].SubGroup, t_SubGroupIndex, t_Display, v_IsLabelTree);
						// The parent's Text is not cleared here, so whatever it holds on entry
						// stays ahead of the subgroup lines, which are separated by line breaks.
						if (m_Groups[LevelIndex].Text.Length > 0)
						{
							m_Groups[LevelIndex].Text += Environment.NewLine;
						}
						m_Groups[LevelIndex].Text += m_Groups[LevelIndex].SubGroup[t_SubGroupIndex].Text;
					}
				}
				else
				{
					Ini_Groups(m_Groups, LevelIndex, t_Display, v_IsLabelTree);
				}
			}
			return;
		}


		internal void f_SetVisibleIndex(int p_Index, int p_VisibleIndex)
		{
			m_Index = p_Index;
			m_VisibleIndex = p_VisibleIndex;
		}


		internal void f_SetIndex(int p_Index)
		{
			// Despite the name, this updates only m_VisibleIndex; m_Index keeps its value.
			m_VisibleIndex = p_Index;
		}


		private void Convert_OperandGroup_To_OperandKey(ref vswCubeOperand p_Operand)
		{
			// Fills in the empty codes for the levels other than the calc's level from this
			// header's keys, so the operand names a full three-level coordinate. For example, for
			// a level 1 non-level calc with an empty OperandCode0, code 0 takes
			// m_Groups[0].Key.Code and code 1 stays as it is. Levels outside 0..2 change nothing.
			int t_Level = m_Calc.Level;

			switch (t_Level)
			{
				case 0:
					// A level calc at level 0 overwrites codes 1 and 2 with the ar.a value, even
					// when they were filled.
					if (m_IsLevelCalc)
					{
						p_Operand.OperandCode1 = global::ar.a("", 60041);
						p_Operand.OperandCode2 = global::ar.a("", 60041);
					}
					else
					{
						if (p_Operand.OperandCode1.Length == 0)
						{
							p_Operand.OperandCode1 = m_Groups[1].Key.Code;
						}
						if (p_Operand.OperandCode2.Length == 0)
						{
							p_Operand.OperandCode2 = m_Groups[2].Key.Code;
						}
					}
					break;
				case 1:
					if (p_Operand.OperandCode0.Length == 0)
					{
						p_Operand.OperandCode0 = m_Groups[0].Key.Code;
					}
					if (m_IsLevelCalc)
					{
						p_Operand.OperandCode2 = global::ar.a("", 60041);
					}
					else
					{
						if (p_Operand.OperandCode2.Length == 0)
						{
							p_Operand.OperandCode2 = m_Groups[2].Key.Code;
						}
					}
					break;
				case 2:
					if (p_Operand.OperandCode0.Length == 0)
					{
						p_Operand.OperandCode0 = m_Groups[0].Key.Code;
					}
					if (p_Operand.OperandCode1.Length == 0)
					{
						p_Operand.OperandCode1 = m_Groups[1].Key.Code;
					}
					break;
			}
			return;
		}


		internal void f_SetAttributeWithAxisLookupRules()
		{
			// Scans every header of the axis. When a header's three key codes equal an operand's
			// three codes, the operand's ExtraCode becomes that header's column key. If several
			// match, the last one wins; if none match, ExtraCode is left unchanged. It does
			// nothing before a calc is set.
			vswCubeCalc t_Calc = m_Calc;
			if (t_Calc == null)
			{
				return;
			}
			for (int i = 0; i <= m_Axis.Count - 1; i++)
			{
				if ((m_Axis[i].Group[0].Key.Code == t_Calc.OperandA.OperandCode0) && (m_Axis[i].Group[1].Key.Code == t_Calc.OperandA.OperandCode1) && (m_Axis[i].Group[2].Key.Code == t_Calc.OperandA.OperandCode2))
				{
					t_Calc.OperandA.ExtraCode = m_Axis[i].GetDataColumnKey();
				}
				if ((m_Axis[i].Group[0].Key.Code == t_Calc.OperandB.OperandCode0) && (m_Axis[i].Group[1].Key.Code == t_Calc.OperandB.OperandCode1) && (m_Axis[i].Group[2].Key.Code == t_Calc.OperandB.OperandCode2))
				{
					t_Calc.OperandB.ExtraCode = m_Axis[i].GetDataColumnKey();
				}
			}
		}
		internal void Set_CalcProperties_DuplicatingColumns(vswCubeCalc p_Calc, int p_Level)
		{
			// The level-calc flag must be set before Set_CalcProperties, because
			// Convert_OperandGroup_To_OperandKey branches on it.
			if (p_Calc.MustBeDuplicated)
			{
				m_IsLevelCalc = true;
			}
			Set_CalcProperties(p_Calc, p_Level);
		}


		internal void Set_CalcProperties_NotDuplicatingColumns(vswCubeCalc p_Calc, int p_Level)
		{
			Set_CalcProperties(p_Calc, p_Level);
		}


		internal void Set_MeasureProperties(vswCubeMeasure p_Measure, int p_Level)
		{
			// A null measure changes nothing. Otherwise the measure key replaces the key of the
			// group at p_Level, and the style and score are taken from the measure's clones.
			if (p_Measure == null)
			{
				return;
			}
			m_MeasureCubeName = p_Measure.Key.Code;
			this.m_Groups[p_Level].SetNewKey(p_Measure.Key);
			this.m_Groups[p_Level].ToolTipText = p_Measure.LongName;
			m_Style = (vswCubeStyle)p_Measure.Style.Clone();
			m_Score = (vswCubeScore)p_Measure.Score.Clone();
			this.m_CellWidth = p_Measure.CellWidth;
			if (!(p_Measure.Visible))
			{
				m_Visible = false;
			}
		}


		internal void Set_MeasureProperties(vswCubeMeasure p_Measure, int p_Level, bool p_SetCellProperies)
		{
			if (p_Measure == null)
			{
				return;
			}
			m_MeasureCubeName = p_Measure.Key.Code;
			m_Groups[p_Level].SetNewKey(p_Measure.Key);
			// This overload sets neither the tooltip, the score nor the cell width. The style is
			// copied only on request, and from the calc's style when the measure is a calc.
			if (p_SetCellProperies)
			{
				if (p_Measure.IsCalc)
				{
					m_Style = (vswCubeStyle)p_Measure.Calc.Style.Clone();
				}
				else
				{
					m_Style = (vswCubeStyle)p_Measure.Style.Clone();
				}
			}
			if (!(p_Measure.Visible)) 
			{
				m_Visible = false;
			}
		}


		internal void Set_MeasureProperties(vswCubeMeasure p_Measure)
		{
			// Unlike the other overloads, this one has no null check and touches only the style
			// and score.
			m_Style = (vswCubeStyle)p_Measure.Style.Clone();
			m_Score = (vswCubeScore)p_Measure.Score.Clone();
		}


		public string GetDataColumnKey()
		{
			// For example, codes "A", "B" and "C" give "A", the ar.a value, "B", the same value,
			// and then "C". f_SetAttributeWithAxisLookupRules matches operands against this key.
			return m_Groups[0].Key.Code + global::ar.a("", 57683) + m_Groups[1].Key.Code + global::ar.a("", 57683) + m_Groups[2].Key.Code;
		}


		public string GetDataColumnKey_ForExpression()
		{
			return CalreVo.Kernel.DatasetTools.PrepareColumnName(GetDataColumnKey());
		}

		public string[] GetDataRowKey()
		{
			return new string[] { m_Groups[0].Key.Code, m_Groups[1].Key.Code, m_Groups[2].Key.Code };
		}


		public string GetDataColumnKey_WithoutMeasure()
		{
			// Measure levels contribute an empty code but keep their ar.a value, so positions stay
			// aligned. For example, if level 1 is a measure, the result is "A", the value, the
			// value again, then "C". The value differs from the one GetDataColumnKey uses.
			string v_Key = "";
			for (int i = 0; i <= 2; i++)
			{
				if (i > 0)
				{
					v_Key += global::ar.a("", 61222);
				}
				if (m_Axis.Level[i].IsMeasure == false)
				{
					v_Key += m_Groups[i].Key.Code;
				}
			}
			return v_Key;
		}


		public vswCubeHeader GetFirstHeaderOfBox(int p_LevelIndex)
		{
			// A level 0 calc returns no header for level 1.
			if (m_IsCalc && m_Calc.Level == 0)
			{
				if (p_LevelIndex == 1)
				{
					return null;
				}
			}
			vswCubeHeader v_FirstHeaderOfBox = null;
			// Walks back from this header to index 0 and returns the first header whose group at
			// the level has a Span above 0, which is the header that starts the merged box. It
			// returns null if there is none, or when m_Index is -1.
			for (int t_HeaderIndex = m_Index; t_HeaderIndex >= 0; t_HeaderIndex += -1)
			{
				if ((m_Axis[t_HeaderIndex].Group[p_LevelIndex].Span > 0))
				{
					v_FirstHeaderOfBox = m_Axis[t_HeaderIndex];
					break;
				}
			}
			return v_FirstHeaderOfBox;
		}


		internal vswCubeHeaderBox f_FindBoxInGroups(int X, int Y)
		{
			vswCubeHeaderBox v_FindBoxInGroups = null;
			// Levels are searched in order from 0 to 2, and the first box found wins.
			foreach (vswCubeHeaderGroup F_Group in this.m_Groups)
			{
				v_FindBoxInGroups = F_Group.FindBox(X, Y);
				if (v_FindBoxInGroups != null)
				{
					return v_FindBoxInGroups;
				}
			}
			return null;
		}


		internal int f_IsPointHorizontallyInThisHeader(int X)
		{
			if (m_LastBox != null)
			{
				// The bounds are inclusive. The result is -1 when X falls outside them or when no
				// box has been built yet.
				if (X >= m_LastBox.Rect.Left && X <= m_LastBox.Rect.Right)
				{
					return m_Index;
				}
			}

			return -1;
		}


		internal int f_IsPointVerticallyInThisHeader(int Y)
		{
			if (m_LastBox != null)
			{
				if (Y >= m_LastBox.Rect.Top && Y <= m_LastBox.Rect.Bottom)
				{
					return m_Index;
				}
			}
			return -1;
		}


		internal void Initilize_Bounds()
		{
			// A hidden header collapses to zero size and keeps no offset.
			if (!m_Visible)
			{
				m_X = 0;
				m_CellHeight = 0;
				m_Y = 0;
				m_CellWidth = 0;
				m_Width = 0;
				m_Height = 0;
				return;
			}

			bool v_StyleFromSource = false;
			if (m_SourceIndex > -1)
			{
				// A source header's colours and typeface are written into this header's own
				// m_Style, which must therefore be non-null.
				if (m_Axis.Headers[m_SourceIndex].Style != null)
				{
					m_Style.BackColor = m_Axis.Headers[m_SourceIndex].Style.BackColor;
					m_Style.Typeface = m_Axis.Headers[m_SourceIndex].Style.Typeface;
					m_Style.ForeColor = m_Axis.Headers[m_SourceIndex].Style.ForeColor;
					v_StyleFromSource = true;
				}
			}
			if (!v_StyleFromSource)
			{
				if (m_IsLevelCalc)
				{
					if (m_Calc.Style.IsColorSet == false) // Style du label, pas encore mis
					{
						// A level calc with no colours of its own uses the cube's sum colours when
						// it sits on the axis's topmost level, which is 3 - NbLevels. Otherwise it
						// uses the colours of the level above. For example, with NbLevels 2, a
						// level 1 calc gets the sum colours and a level 2 calc gets level 1's
						// colours.
						if (m_Calc.Level == (3 - m_Axis.NbLevels))
						{
							m_Style.BackColor = m_Axis.Cube.SumBackColor;
							m_Style.ForeColor = m_Axis.Cube.SumForeColor;
						}
						else
						{
							m_Style.BackColor = m_Axis.Level[m_Calc.Level - 1].Style.BackColor;
							m_Style.ForeColor = m_Axis.Level[m_Calc.Level - 1].Style.ForeColor;
						}
					}
				}
				if (m_IsCalc)
				{
					if (m_Calc.Style.IsFontSet == false) // Style du label
					{
						m_Style.Typeface = m_Axis.Level[m_Calc.Level].Style.Typeface;
					}
				}
			}
			if (m_Style != null)
			{
				m_Style.Format.Set_FormatString();
			}
			// m_X, m_Y, m_Width, m_Height
			if (m_Axis.Dimension == eCubeDimension.LINE)
			{
				m_X = 0;
				m_Y = m_Axis.Height;
				m_Width = m_Axis.Width;
				m_Height = m_CellHeight;
			}
			else
			{
				m_X = m_Axis.Width;
				m_Y = 0;
				m_Width = m_CellWidth;
				m_Height = m_Axis.Height;
			}
			return;
		}


		internal void Set_BoxesToFit()
		{
			for (int g = 0; g <= 2; g++)
			{
				vswCubeHeaderGroup t_Group = m_Groups[g];
				if (t_Group.SubGroup.Count > 0)
				{
					for (int sg = 0; sg <= (t_Group.SubGroup.Count - 1); sg++)
					{
						vswCubeHeaderGroup t_SubGroup = t_Group.SubGroup[sg];
						// A Span of 0 means an earlier header's box already covers this group, so
						// no box is built for it.
						if (t_SubGroup.Span > 0)
						{
							Resize_Group(t_SubGroup);
						}
					}
					// LastSubGroupBox is set by Resize_Group and may still hold a box from an
					// earlier call.
					if (t_Group.LastSubGroupBox != null)
					{
						t_Group.LastSubGroupBox.ToolTipText = t_Group.ToolTipText;
					}
				}
				else if (t_Group.Span > 0)
				{
					Resize_Group(t_Group);
					t_Group.Box.ToolTipText = t_Group.ToolTipText;
				}
			}
		}


		/// <summary>
		/// Largeur d'un entête calculé qui s'étend sur plusieurs niveaux : son libellé doit tenir dans
		/// la somme des largeurs des niveaux couverts ; sinon le dernier niveau couvert s'élargit.
		/// </summary>
		internal void UpdateCalcLevelWidth(ref vswCubeAxisLevel[] p_Levels, int p_LevelIndex)
		{
			// A Span_AcrossLevels of 0 counts as 1, and the last level is capped at 2. For
			// example, a label 90 wide plus a margin of 10 gives 100; against levels 30 and 40
			// wide, the last covered level grows by 30.
			int t_LastLevelIndex = Math.Min(2, p_LevelIndex + Math.Max(1, m_Groups[p_LevelIndex].Span_AcrossLevels) - 1);
			string t_Label = m_Groups[p_LevelIndex].Key.GetLabel(p_Levels[p_LevelIndex].TitleDisplay, false, "");
			int t_Width = vswCube.GetTextWidth(t_Label, p_Levels[p_LevelIndex].Style.Typeface, p_Levels[p_LevelIndex].Style.FontSize) + m_Axis.Cube.LevelMargin;
			int t_Available = 0;
			for (int i = p_LevelIndex; i <= t_LastLevelIndex; i++)
				t_Available += p_Levels[i].Width;
			if (t_Width > t_Available)
				p_Levels[t_LastLevelIndex].Width += t_Width - t_Available;
		}

		/// <summary>Place la boîte d'un sous-groupe : celle du niveau, décalée des sous-niveaux qui la précèdent.</summary>
		public void SetBoxBounds_SubLevel(vswCubeBox p_Box, int p_LevelIndex, int p_BoxIndex, int p_SubLevelIndex)
		{
			SetBoxBounds(p_Box, p_LevelIndex, p_BoxIndex);
			// Sublevel heights are added to Y on both dimensions. For example, sublevel 2 under
			// sublevels 15 and 20 high moves down by 35.
			for (int i = 0; i < p_SubLevelIndex; i++)
				p_Box.Y += m_Axis.Level[p_LevelIndex].SubLevel[i].Height;
		}

		/// <summary>
		/// La boîte d'un groupe (ou sous-groupe), à la taille des niveaux et des entêtes qu'il couvre,
		/// avec ses couleurs, sa police et son texte.
		/// </summary>
		private void Resize_Group(vswCubeHeaderGroup p_Group)
		{
			vswCubeHeaderBox t_Box = new vswCubeHeaderBox(p_Group);
			vswCubeHeader t_Header;
			vswCubeAxisLevel t_Level = m_Axis.Level[p_Group.LevelIndex];
			t_Box.AcrossLevels_Span = p_Group.Span_AcrossLevels;
			// On a Row axis the box width is the level width, plus the later levels from the
			// group's Index when it spans levels. Its height adds the heights of the next Span-1
			// visible headers. For example, Span 3 at visible index 4 adds headers 5 and 6, and
			// missing headers are skipped.
			if (m_Axis.Dimension == eCubeDimension.Row)
			{
				t_Box.AlignmentX = AlignmentX.Left;
				t_Box.AlignmentY = AlignmentY.Top;
				t_Box.Width = t_Level.Width;
				if (p_Group.Span_AcrossLevels > 1)
				{
					for (int i = p_Group.Index + 1; i <= 2; i++)
						t_Box.Width += m_Axis.Level[i].Width;
				}
				t_Box.Height = m_Height;
				for (int i = 2; i <= p_Group.Span; i++)
				{
					t_Header = m_Axis.GetHeaderFromVisibleIndex(m_VisibleIndex + i - 1);
					if (t_Header != null)
						t_Box.Height += t_Header.Height;
				}
			}
			else
			{
				t_Box.AlignmentX = AlignmentX.Center;
				t_Box.AlignmentY = AlignmentY.Center;
				// On other axes the heights of the covered levels (or sublevels) are summed, and
				// the widths of the following visible headers are added.
				t_Box.Height = p_Group.IsSubGroup ? t_Level.SubLevel[p_Group.Index].Height : t_Level.Height;
				for (int i = p_Group.Index + 1; i <= p_Group.Index + p_Group.Span_AcrossLevels - 1; i++)
					t_Box.Height += p_Group.IsSubGroup ? t_Level.SubLevel[i].Height : m_Axis.Level[i].Height;
				t_Box.Width = m_Width;
				for (int i = 2; i <= p_Group.Span; i++)
				{
					t_Header = m_Axis.GetHeaderFromVisibleIndex(m_VisibleIndex + i - 1);
					if (t_Header != null)
						t_Box.Width += t_Header.Width;
				}
			}
			// A borrowing header lets its source header colour the box, passing this header's
			// group.
			if (m_SourceIndex > -1)
				m_Axis[m_SourceIndex].Set_Color_Box(ref t_Box, ref p_Group);
			else
				Set_Color_Box(ref t_Box, ref p_Group);
			t_Box.Typeface = t_Level.Style.Typeface;
			t_Box.FontSize = t_Level.Style.FontSize;
			t_Box.Text = p_Group.Text;
			p_Group.Box = t_Box;
			// These writes make this box the target of later hit tests and of the tooltip set in
			// Set_BoxesToFit.
			m_LastBox = t_Box;
			if (p_Group.IsSubGroup)
				p_Group.GroupParent.LastSubGroupBox = t_Box;
		}

		internal void Fit_Headers(ref vswCubeAxisLevel p_Level)
		{
			int t_Width = 0;
			// The label uses the ar.a value as its tree separator and a label tree when
			// DisplayFieldName is non-empty. The level only ever widens, to the label width plus
			// the margin, and never shrinks.
			t_Width = vswCube.GetTextWidth(m_Groups[p_Level.Index].Key.GetLabel(p_Level.TitleDisplay, (p_Level.DisplayFieldName.Length > 0), global::ar.a("", 62319)), p_Level.Style.Typeface, p_Level.Style.FontSize);
			t_Width += m_Axis.Cube.LevelMargin;
			if (t_Width > p_Level.Width)
			{
				p_Level.Width = t_Width;
			}
			return;
		}


		internal void f_AppendHighlightToCache()
		{
			// Only clears the four tables; nothing is appended.
			this.m_Highlight_NegativeMin.Clear();
			this.m_Highlight_NegativeMax.Clear();
			this.m_Highlight_PositiveMin.Clear();
			this.m_Highlight_PositiveMax.Clear();
		}


		public System.Collections.Generic.List<string> GetLabelFromGroup(int p_FirstLevelIndex, int p_LastLevelIndex, bool p_flag_IgnorerMesures)
		{
			List<string> L = new List<string>();
			// A calc with this particular CalcCode yields just its name and ignores the level
			// range.
			if (m_IsCalc)
			{
				if (m_Calc.CalcCode == global::ar.a("", 62116))
				{
					L.Add(m_Calc.CalcName);
					return L;
				}
			}
			for (int v_Levelndex = p_FirstLevelIndex; v_Levelndex <= p_LastLevelIndex; v_Levelndex++)
			{
				// With the flag set, measure levels are skipped. For example, the range 0..2 with
				// level 1 as a measure yields two labels.
				if (!(p_flag_IgnorerMesures) || !(m_Axis.Level[v_Levelndex].IsMeasure))
				{
					L.Add(m_Groups[v_Levelndex].Key.GetLabel());
				}
			}
			return L;
		}


		public string GetDebugInfos()
		{
			string v_DebugInfos = "";
			string[] v_Group0AndLabelLine1 = new string[3];
			string[] v_Group0AndSLabelLine1 = new string[3];
			v_DebugInfos += new string('-', 30) + "\r\n";
			v_DebugInfos += "Index=" + m_Index.ToString() + ", DataColumnKey=" + GetDataColumnKey() + "\r\n";
			// Only levels without subgroups are filled here. Slots for levels with subgroups stay
			// null and print as empty.
			for (int x = 0; x <= 2; x++)
			{
				if (m_Groups[x].SubGroup.Count == 0)
				{
					if (m_Groups[x].Span > 0 && m_Groups[x].Box != null)
					{
						// Line breaks in box text become "@" so each label fits on one debug line.
						v_Group0AndLabelLine1[x] = m_Groups[x].Box.Text.Replace("\r\n", "@");
					}
					else
					{
						v_Group0AndLabelLine1[x] = "";
					}
				}
			}
			v_DebugInfos += "Label1(line1)=" + v_Group0AndLabelLine1[0] + "@" + v_Group0AndLabelLine1[1] + "@" + v_Group0AndLabelLine1[2] + ", Visible=" + m_Visible + "\r\n";
			for (int x = 0; x <= 2; x++)
			{
				if (m_Groups[x].SubGroup.Count > 0)
				{
					// Reads subgroups 0 to 2, so a level with fewer than three subgroups throws
					// here.
					for (int v_SubGroupIndex = 0; v_SubGroupIndex <= 2; v_SubGroupIndex++)
					{
						if (m_Groups[x].SubGroup[v_SubGroupIndex].Span > 0 && m_Groups[x].SubGroup[v_SubGroupIndex].Box != null)
						{
							v_Group0AndSLabelLine1[v_SubGroupIndex] = m_Groups[x].SubGroup[v_SubGroupIndex].Box.Text.Replace("\r\n", "@");
						}
						else
						{
							v_Group0AndSLabelLine1[v_SubGroupIndex] = "";
						}
					}
					v_DebugInfos += "Label2(line1)[" + x.ToString() + "]=" + v_Group0AndSLabelLine1[0] + "@" + v_Group0AndSLabelLine1[1] + "@" + v_Group0AndSLabelLine1[2] + "\r\n";
				}
			}
			v_DebugInfos += "Span=" + m_Groups[0].Span.ToString() + "@" + m_Groups[1].Span.ToString() + "@" + m_Groups[2].Span.ToString() + "\r\n";
			v_DebugInfos += "Span_ALL=" + m_Groups[0].Span_AcrossLevels.ToString() + "@" + m_Groups[1].Span_AcrossLevels.ToString() + "@" + m_Groups[2].Span_AcrossLevels.ToString() + "\r\n";
			v_DebugInfos += "NbLines=" + m_Groups[0].NbLines.ToString() + "@" + m_Groups[1].NbLines.ToString() + "@" + m_Groups[2].NbLines.ToString() + "\r\n";
			for (int x = 0; x <= 2; x++)
			{
				if (m_Groups[x].SubGroup.Count > 0)
				{
					v_DebugInfos += "Span[" + x.ToString() + "]=";
					for (int ii1 = 0, loopTo2 = m_Axis.Level[x].NbSubLevels; ii1 < loopTo2; ii1++)
					{
						v_DebugInfos += m_Groups[x].SubGroup[ii1].Span.ToString() + "@";
					}
					v_DebugInfos += "\r\n";
					v_DebugInfos += "Span ALL[" + x.ToString() + "]=";
					for (int ii2 = 0, loopTo3 = m_Axis.Level[x].NbSubLevels; ii2 < loopTo3; ii2++)
					{
						v_DebugInfos += m_Groups[x].SubGroup[ii2].Span_AcrossLevels.ToString() + "@";
					}
					v_DebugInfos += "\r\n";
					v_DebugInfos += "NbLines[" + x.ToString() + "]=";
					for (int ii3 = 0, loopTo4 = m_Axis.Level[x].NbSubLevels; ii3 < loopTo4; ii3++)
					{
						v_DebugInfos += m_Groups[x].SubGroup[ii3].NbLines.ToString() + "@";
					}
					v_DebugInfos += "\r\n";
				}
			}
			for (int x = 0; x <= 2; x++)
			{
				if (m_Groups[x].SubGroup.Count > 0)
				{
					for (int v_SubGroupIndex = 0; v_SubGroupIndex <= 2; v_SubGroupIndex++)
					{
						if (m_Groups[x].SubGroup[v_SubGroupIndex].Span > 0 && m_Groups[x].SubGroup[v_SubGroupIndex].Box != null)
						{
							// Width/Height entries are appended with no separator between them;
							// one line break follows after the loop.
							v_DebugInfos += "Width/Height [" + x.ToString() + "," + v_SubGroupIndex.ToString() + "]=" + m_Groups[x].SubGroup[v_SubGroupIndex].Box.Width.ToString() + "x" + m_Groups[x].SubGroup[v_SubGroupIndex].Box.Height.ToString();
						}
					}
				}
				else if (m_Groups[x].Span > 0 && m_Groups[x].Box != null)
				{
					v_DebugInfos += "Width/Height [" + x.ToString() + "]=" + m_Groups[x].Box.Width.ToString() + "x" + m_Groups[x].Box.Height.ToString();
				}
			}
			v_DebugInfos += "\r\n";
			if (this.m_Expression.Length > 0)
			{
				v_DebugInfos += "Expression=" + m_Expression + "\r\n";
			}
			if (m_IsCalc)
			{
				v_DebugInfos += m_Calc.GetDebugInfos();
			}
			return v_DebugInfos;
		}


	}

}
