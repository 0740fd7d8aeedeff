/*
 * Builds the drawing geometry and the text for one treemap node inside a given rectangle. The
 * constructor looks up the node's level, then splits the rectangle. A group node gets a header box
 * and a body box below it, and an ending node gets an empty header and a body covering the whole
 * rectangle. Labels come from the node's item and the level's ShowValues and ShowProportions
 * settings. The tooltip puts one line per ancestor group above the node's own lines. Construction
 * also adds the node's TotalValue to the level's color range and may set the shared flat-header
 * flag.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Linq;

namespace CalreVo.Controls
{
    public class VSTreemapSlice : VSTreemapBox
    {
        #region Variables

        private VSTreemapSlice _GroupSlice;
        private VSTreemapNode _Node;

        // Associated elements
        private VSTreemapLevel _Level;

        // Header
        private VSTreemapBox _Header;
        private VSTreemapBox _Body;

        private string _ToolTipText;

        #endregion

        #region Properties

        public VSTreemapNode Node
        {
            get
            {
                return _Node;
            }
        }

        public VSTreemapSlice GroupSlice
        {
            get
            {
                return _GroupSlice;
            }
        }

        public VSTreemapBox Header
        {
            get
            {
                return _Header;
            }

            set
            {
                _Header = value;
            }
        }

        public VSTreemapBox Body
        {
            get
            {
                return _Body;
            }

            set
            {
                _Body = value;
            }
        }

        // Label of the slice
        public string Label
        {
            get
            {
                if (_Node.IsGroup)
                {
                    return _Header.Label;
                }
                else
                {
                    return _Body.Label;
                }
            }

            set
            {
                if (_Node.IsGroup)
                {
                    _Header.Label = value;
                }
                else
                {
                    _Body.Label = value;
                }
            }
        }

        // Tooltip
        public string ToolTipText
        {
            get
            {
                return _ToolTipText;
            }

            set
            {
                _ToolTipText = value;
            }
        }

        #endregion

        #region Constructor

        public VSTreemapSlice(VSTreemapNode p_node, VSTreemapSlice p_groupSlice, Rectangle p_rect)
        {
            _Node = p_node;
            _GroupSlice = p_groupSlice;
            _Rect = p_rect;

            // Associate this Slice with a Level
            _Level = _Node.Treemap.Levels[_Node.LevelIndex];

            // Construct the Slice
            if (_Node.IsGroup)
            {
                f_Initialize_Group();
            }
            else
            {
                f_Initialize_EndSlice();
            }

            // Add a value to the range of this level.  Will be used to determine the colors used in this level.
            _Level.ColorTable.AddRangeValue(_Node.TotalValue);
        }

        #endregion

        #region Function

        private void f_Initialize_Group()
        {
            Rectangle p_HeaderRect;
            Rectangle p_BodyRect;

            // The flat-header choice is read from the parent group node, or from the treemap for
            // top-level groups. Once set, it applies to every sibling group built after this one.
            bool p_IsFlatHeader = true;
            if (_Node.GroupNode == null)
            {
                p_IsFlatHeader = _Node.Treemap.i_IsFlatHeader;
            }
            else
            {
                p_IsFlatHeader = _Node.GroupNode.IsFlatHeader;
            }

            if (!p_IsFlatHeader)
            {
                // The group must fit at least three regular headers, plus one more for each level
                // beyond the next one. Example: with 4 levels and LevelIndex 0, that is 3 + 2 = 5
                // headers, so a RegularHeaderHeight of 20 needs a height of at least 100.
                int p_MinNumberOfRegularLabelFit = 3 + Math.Max(0, _Node.Treemap.Levels.Count - this._Node.LevelIndex - 2);

                if (_Rect.Width < _Level.HeaderMinWidth || _Rect.Height < _Level.RegularHeaderHeight * p_MinNumberOfRegularLabelFit)
                {
                    // Start using flatHeader from now on
                    p_IsFlatHeader = true;
                    if (_Node.GroupNode == null)
                    {
                        _Node.Treemap.i_IsFlatHeader = true;
                    }
                    else
                    {
                        _Node.GroupNode.IsFlatHeader = true;
                    }
                }
            }

            if (p_IsFlatHeader)
            {
                // Only draw a border
                p_HeaderRect = new Rectangle(_Rect.X, _Rect.Y, _Rect.Width, Math.Min(_Level.FlatHeaderHeight, _Rect.Height));
            }
            else
            {
                p_HeaderRect = new Rectangle(_Rect.X, _Rect.Y, _Rect.Width, _Level.RegularHeaderHeight);
            }

            p_BodyRect = new Rectangle(_Rect.X, _Rect.Y + p_HeaderRect.Height, _Rect.Width, _Rect.Height - p_HeaderRect.Height);

            _Header = new VSTreemapBox(p_HeaderRect);
            _Body = new VSTreemapBox(p_BodyRect);

            // Header captions
            f_Set_Text_Group();

            // Tooltip
            f_Set_Text_Tooltip();
        }

        private void f_Initialize_EndSlice()
        {
            // An ending slice gets a header box from the parameterless constructor, and its body
            // covers the whole slice rectangle.
            _Header = new VSTreemapBox();
            _Body = new VSTreemapBox(_Rect);

            // Body captions
            f_Set_Text_EndSlice();

            // Tooltip
            f_Set_Text_Tooltip();
        }

        private void f_Set_Text_Group()
        {
            // Each step saves the label built so far in LabelLite before extending it, which gives
            // shorter fallbacks. Example: label "A" with value 10 and both options on gives
            // LabelLite entries "A" and "A = 10", and the Label "A = 10 (5.00%)".
            if (_Node.Item != null)
            {
                _Header.Label = _Node.Item.Label;
                if (_Level.ShowValues)
                {
                    _Header.LabelLite.Add(_Header.Label);
                    _Header.Label += " = " + f_Format_Item_Value(_Node);
                }

                if (_Level.ShowProportions)
                {
                    _Header.LabelLite.Add(_Header.Label);
                    _Header.Label += " (" + f_Format_Item_Proportion(_Node) + ")";
                }
            }
        }

        /// <summary>
        /// The value and the proportion each go on their own line. f_Draw_Label drops every line
        /// from the first one that does not fit.
        /// </summary>
        private void f_Set_Text_EndSlice()
        {
            if (_Node.Item != null)
            {
                _Body.Label = _Node.Item.Label;
                if (_Level.ShowValues)
                {
                    _Body.Label += Environment.NewLine + f_Format_Item_Value(_Node);
                }
                if (_Level.ShowProportions)
                {
                    _Body.Label += Environment.NewLine + f_Format_Item_Proportion(_Node);
                }
            }
        }

        /// <summary>
        /// The item label, value and proportion come first, each on its own line. The loop then
        /// walks up GroupNode and prepends one line per ancestor, so the outermost group ends up on
        /// the first line.
        /// </summary>
        private void f_Set_Text_Tooltip()
        {
            _ToolTipText = "";
            if (_Node.Item != null)
            {
                _ToolTipText = _Node.Item.Label;
                _ToolTipText = _ToolTipText + Environment.NewLine + f_Format_Item_Value(_Node);
                _ToolTipText = _ToolTipText + Environment.NewLine + f_Format_Item_Proportion(_Node);
            }

            VSTreemapNode Node = _Node.GroupNode;
            while (Node != null)
            {
                _ToolTipText = f_Format_Level_Text(Node) + Environment.NewLine + _ToolTipText;
                Node = Node.GroupNode;
            }
        }

        private string f_Format_Item_Value(VSTreemapNode p_node)
        {
            decimal p_Value;
            string p_Format;

            if (p_node.Item == null)
            {
                return string.Empty;
            }
            // Divisors above 1 divide the value and round it down. Example: 12345 with a divisor
            // of 1000 gives 12. ValueFormat is inserted as a format specifier, so "N0" becomes
            // "{0:N0}".
            if (p_node.Treemap.ValueDivisor > 1)
            {
                p_Value = Math.Floor(p_node.Item.Value / p_node.Treemap.ValueDivisor);
            }
            else
            {
                p_Value = p_node.Item.Value;
            }
            p_Format = p_node.Treemap.ValueFormat;

            if (string.IsNullOrEmpty(p_Format))
            {
                return p_Value.ToString();
            }
            else
            {
                return string.Format("{0:" + p_Format + "}", p_Value);
            }
        }

        private string f_Format_Item_Proportion(VSTreemapNode p_node)
        {
            // MapProportion is treated as a fraction. Example: 0.1234 is shown as 12.34%.
            return string.Format("{0:0.00}%", p_node.MapProportion * 100d);
        }

        private string f_Format_Level_Text(VSTreemapNode p_node)
        {
            // Returns an empty string for a node without an item.
            if (p_node.Item == null)
            {
                return string.Empty;
            }
            if (string.IsNullOrEmpty(p_node.Treemap.Levels[p_node.LevelIndex].Label))
            {
                // Of gives : Tree
                return p_node.Item.Label;
            }
            else
            {
                // Of gives : Country Tree : Apple Tree
                return p_node.Treemap.Levels[p_node.LevelIndex].Label + " : " + p_node.Item.Label;
            }
        }

        #endregion
    }
}
