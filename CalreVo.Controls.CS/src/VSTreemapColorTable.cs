/*
 * Assigns background colors to treemap slices under one of several rules. InitializeColors loads
 * the palette and resets the enumeration cursor. AddRangeValue widens the min/max range from
 * observed totals, and SetColor then writes a color onto each slice. The palette, range and cursor
 * are state shared by every SetColor call. So InitializeColors and all AddRangeValue calls must
 * come before coloring, and slices get colors in the order SetColor is called.
 */
using System;
using System.Collections.Generic;
using System.Linq;
//------
using System.Drawing;
using System.Windows.Forms;

namespace CalreVo.Controls
{
	public class VSTreemapColorTable
	{
		//------------------------------------------------------------
		#region "Variables"

		private VSTreemap.eTreemapColorRule _Rule;
		private List<Color> _Palette;
		private decimal _MinValue;
		private decimal _MaxValue;
		private Color _LowerColor;
		private Color _UpperColor;
		private bool _IsCustomRange;

		private Color _BorderColor;
		private Color _HeaderBackColor;
		private Color _SelectedBackColor;

		/// <summary>
		/// Position of the last palette entry handed out by the Enumeration rule; -1 means the next
		/// slice gets entry 0.
		/// </summary>
		private int _ColorIndex;
    
		#endregion
    
		//------------------------------------------------------------
		#region "Constructors"
    
		public VSTreemapColorTable()
		{
			_Rule = VSTreemap.eTreemapColorRule.Single;
			_Palette = new List<Color>();
			// The range starts inverted so the first added value becomes the minimum; the maximum
			// starts at 0, so an automatic range never has a maximum below 0.
			_MinValue = decimal.MaxValue;
			_MaxValue = 0;
			_LowerColor = Color.White;
			_UpperColor = Color.FromArgb(50, 50, 50);
			_IsCustomRange = false;

			_BorderColor = Color.White;
			_HeaderBackColor = Color.FromArgb(230, 230, 230);
			_SelectedBackColor = Color.Blue;

			_ColorIndex = -1;
		}
    
		#endregion

		//------------------------------------------------------------
		#region "Properties"

		public Color BorderColor
		{
			get { return _BorderColor; }
			set { _BorderColor = value; }
		}

		public Color HeaderBackColor
		{
			get { return _HeaderBackColor; }
			set { _HeaderBackColor = value; }
		}

		public VSTreemap.eTreemapColorRule Rule
		{
			get { return _Rule; }
			set { _Rule = value; }
		}

		public List<Color> Palette
		{
			get { return _Palette; }
			set { _Palette = value; }
		}

		public Color UpperColor
		{
			get { return _UpperColor; }
			set { _UpperColor = value; }
		}
		public Color LowerColor
		{
			get { return _LowerColor; }
			set { _LowerColor = value; }
		}

		public Color SelectedBackColor
		{
			get { return _SelectedBackColor; }
			set { _SelectedBackColor = value; }
		}

		public decimal MinValue
		{
			get { return _MinValue; }
			set { _MinValue = value; }
		}
		public decimal MaxValue
		{
			get { return _MaxValue; }
			set { _MaxValue = value; }
		}

		public bool IsCustomRange
		{
			get { return _IsCustomRange; }
			set { _IsCustomRange = value; }
		}

		#endregion

		//------------------------------------------------------------
		#region "Public Methods"
 	
		public void InitializeColors()
		{
			// The cursor is reset even when the palette is kept, so each coloring pass starts at
			// the first entry.
			_ColorIndex = -1;

			// A palette set by the caller is kept; built-in colors go only into an empty one.
			if (_Palette.Count > 0)
			{
				return;
			}

			switch (_Rule)
			{
				case VSTreemap.eTreemapColorRule.Enumeration:
					_Palette = new List<Color>() {
						Color.FromArgb(65 , 140 , 240) ,
						Color.FromArgb(252 , 180 , 65) ,
						Color.FromArgb(224 , 64 , 10) ,
						Color.LimeGreen ,
						Color.FromArgb(5 , 100 , 146) ,
						Color.FromArgb(194 , 191 , 191) ,
						Color.FromArgb(26 , 59 , 105) ,
						Color.FromArgb(255 , 227 , 130) ,
						Color.FromArgb(18 , 156 , 221) ,
						Color.FromArgb(202 , 107 , 75) ,
						Color.FromArgb(0 , 92 , 219) ,
						Color.FromArgb(243 , 210 , 136) ,
						Color.FromArgb(80 , 99 , 129) ,
						Color.FromArgb(241 , 185 , 168) ,
						Color.FromArgb(224 , 131 , 10) ,
						Color.FromArgb(120 , 147 , 190)
					};
					break;
				case VSTreemap.eTreemapColorRule.ByValue:
					_Palette = new List<Color>() {
						Color.FromArgb(0 , 255 , 255) ,
						Color.FromArgb(0 , 232 , 255) ,
						Color.FromArgb(0 , 209 , 255) , 
						Color.FromArgb(0 , 185 , 255) ,
						Color.FromArgb(0 , 162 , 255) ,
						Color.FromArgb(0 , 139 , 255) ,
						Color.FromArgb(0 , 116 , 255) ,
						Color.FromArgb(0 , 93 , 255) ,
						Color.FromArgb(0 , 70 , 255) ,
						Color.FromArgb(0 , 46 , 255) ,
						Color.FromArgb(0 , 23 , 255) ,
						Color.FromArgb(0 , 0 , 255)
					};
					break;
				// Single, Parent and other rules get one color, which keeps the palette non-empty
				// so SetColor does not fall back to white.
				default:
					_Palette = new List<Color>() {
						Color.FromArgb(65 , 140 , 240)
					};
					break;
			}
		}
    
		public void AddRangeValue(decimal p_value)
		{
			if (_IsCustomRange)
			{
				return;
			}

			if (p_value < _MinValue)
			{
				_MinValue = p_value;
			}
			if (p_value > _MaxValue)
			{
				_MaxValue = p_value;
			}
		}

		public void SetColor(VSTreemapSlice p_slice)
		{
			// Without InitializeColors or a caller palette, every slice comes out white whatever
			// the rule.
			if (_Palette.Count == 0)
			{
				p_slice.BackColor = Color.White;
				return;
			}
			Color col;
			switch (_Rule)
			{
				case VSTreemap.eTreemapColorRule.Parent:
					col = f_GetColor_Rule_Parent(p_slice);
					break;
				case VSTreemap.eTreemapColorRule.Enumeration:
					col = f_GetColor_Rule_Enumeration(p_slice);
					break;
				case VSTreemap.eTreemapColorRule.ByValue:
					col = f_GetColor_Rule_ByValue(p_slice);
					break;
				default:
					col = _Palette[0];
					break;
			}
			p_slice.BackColor = col;
		}

		#endregion
		//------------------------------------------------------------
		#region "Private Methods"

		private Color f_GetColor_Rule_Parent(VSTreemapSlice p_slice)
		{
			// The group slice's own color is read, so it must be colored before its children; a
			// slice with no group gets white.
			if (p_slice.GroupSlice == null)
			{
				return Color.White;
			}
			return p_slice.GroupSlice.BackColor;
		}
		private Color f_GetColor_Rule_Enumeration(VSTreemapSlice p_slice)
		{
			// The cursor advances on each call and wraps to 0 past the end, so with 16 colors the
			// 17th slice reuses the first.
			_ColorIndex += 1;
			if (_ColorIndex >= _Palette.Count())
			{
				_ColorIndex = 0;
			}
			return _Palette[_ColorIndex];
		}
		private Color f_GetColor_Rule_ByValue(VSTreemapSlice p_slice)
		{

			// If no value was added and no custom range was set, MinValue is still
			// decimal.MaxValue, so any smaller total lands here.
			if (p_slice.Node.TotalValue < _MinValue)
			{
				return _LowerColor;
			}
			if (p_slice.Node.TotalValue > _MaxValue)
			{
				return _UpperColor;
			}

			// A single-value range would divide by zero below, so it maps to the first entry.
			if (_MaxValue == _MinValue)
			{
				return _Palette[0];
			}

			// Scales the total's place in the range by Count + 1 and floors it. With min 0, max
			// 100 and 12 colors, a total of 50 gives 0.5 × 13 = 6.5, entry 6. A total of 100 gives
			// 13, which is clamped to entry 11.
			int colorIndex = (int)( Math.Floor(( (p_slice.Node.TotalValue - _MinValue) / (_MaxValue - _MinValue) ) * (_Palette.Count + 1) ));
			if (colorIndex < 0)
			{
				colorIndex = 0;
			}
			if (colorIndex > _Palette.Count - 1)
			{
				colorIndex = _Palette.Count - 1;
			}
			return _Palette[colorIndex];
		}

		#endregion


	}
}
