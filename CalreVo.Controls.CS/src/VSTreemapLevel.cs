/*
 * Holds the display settings for one depth of the treemap: font, border width, header sizes,
 * label, value and proportion flags, and a color table. The constructor sets the defaults. Each
 * level gets its own new VSTreemapColorTable, so levels can use different rules and palettes
 * without sharing a palette or enumeration cursor.
 */
using System;

namespace CalreVo.Controls
{
	public class VSTreemapLevel
	{
		//------------------------------------------------------------
		#region "Variables"
    
    
		private System.Drawing.Font _Font;
		private float _BorderWidth;
		private int _RegularHeaderHeight;
		private int _FlatHeaderHeight;
		private int _HeaderMinWidth;
		private bool _ShowValues;
		private bool _ShowProportions;
		private string _Label;
		private VSTreemapColorTable _ColorTable;
    
    
		#endregion
    
		//------------------------------------------------------------
		#region "Constructors"
    
		public VSTreemapLevel()
		{
			// Each level creates its own Font instance at 8.25 points; the Font setter only
			// replaces the reference and does not dispose the previous font.
			_Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, System.Convert.ToByte(0));
			// A fresh table starts with the Single rule and an empty palette, so its
			// InitializeColors must run before slices are colored.
			_ColorTable = new VSTreemapColorTable();
			_BorderWidth = 1;
			_RegularHeaderHeight = 15;
			_FlatHeaderHeight = 6;
			_HeaderMinWidth = 50;
			_ShowValues = true;
			_ShowProportions = true;
			_Label = "";
		}
    
		#endregion

		//------------------------------------------------------------
		#region "Properties"

		public System.Drawing.Font Font
		{
			get { return _Font; }
			set { _Font = value; }
		}
    
		public VSTreemapColorTable ColorTable
		{
			get { return _ColorTable; }
			set { _ColorTable = value; }
		}

		public float BorderWidth
		{
			get { return _BorderWidth; }
			set { _BorderWidth = value; }
		}

		public int RegularHeaderHeight
		{
			get { return _RegularHeaderHeight; }
			set { _RegularHeaderHeight = value; }
		}

		public int FlatHeaderHeight
		{
			get { return _FlatHeaderHeight; }
			set { _FlatHeaderHeight = value; }
		}

		public int HeaderMinWidth
		{
			get { return _HeaderMinWidth; }
			set { _HeaderMinWidth = value; }
		}

		public string Label
		{
			get { return _Label; }
			set { _Label = value; }
		}
    
		public bool ShowValues
		{
			get { return _ShowValues; }
			set { this._ShowValues = value; }
		}
    
		public bool ShowProportions
		{
			get { return _ShowProportions; }
			set { this._ShowProportions = value; }
		}
    
    
		#endregion
	}
}
