/*
 * Holds one node of a treemap input tree: a code, display label, numeric value and child items,
 * with the level index fixed at construction. Items sort largest value first, and children are
 * looked up by code.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace CalreVo.Controls
{
	public class VSTreemapItem : IComparable<VSTreemapItem>
	{
		//------------------------------------------------------------
		#region "Variables"
    
		private int _LevelIndex;
		private string _Code;
		private string _Label;
		private Decimal _Value;
		private List<VSTreemapItem> _SubItems;
    
		#endregion
    
		//------------------------------------------------------------
		#region "Constructors"

		public VSTreemapItem(int p_LevelIndex)
		{
			_LevelIndex = p_LevelIndex;
			_Code = "";
			_Label = "";
			_Value = 0;
			_SubItems = new List<VSTreemapItem>();
		}

		#endregion

		//------------------------------------------------------------
		#region "Properties"
    
    
		public int LevelIndex
		{
			get { return _LevelIndex; }
		}
    
    
		public string Code
		{
			get { return this._Code; }
			set { this._Code = value; }
		}
    
		public string Label
		{
			get { return this._Label; }
			set { this._Label = value; }
		}
    
		public Decimal Value
		{
			get { return this._Value; }
			set { this._Value = value; }
		}
    
		public List<VSTreemapItem> SubItems
		{
			get { return this._SubItems; }
			set { this._SubItems = value; }
		}

		#endregion

		//------------------------------------------------------------
		#region "Public Methods"
    
		public int CompareTo(VSTreemapItem compareItem)
		{
			if (this.Value == compareItem.Value)
			{
				return 0;
			}
			else if (this.Value > compareItem.Value)
			{
				return -1;
			}
			return 1;
		}
    
		public VSTreemapItem FindSubItem(string p_Code)
		{
			// Searches direct children only and returns the first one whose code is equal by
			// ordinal string comparison, or null when none matches.
			return _SubItems.FirstOrDefault(a => a.Code == p_Code);
		}
    
		#endregion
	}
}
