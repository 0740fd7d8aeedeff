/*
 * Builds a binary layout tree for a treemap and turns it into rectangles. A node sums its items'
 * values when built. Split then walks the items in order, filling a first child until the running
 * share of the node's total passes the map's Ratio and putting the rest in a second child. It
 * recurses until nodes hold one item or none. A single item with sub-items at a level below the
 * last becomes a group node: its children move down one level and refer back to it as their group.
 * GetSlices later walks the finished tree, cutting the parent rectangle along its longer side and
 * yielding slices for group and ending nodes.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;

namespace CalreVo.Controls
{
    public class VSTreemapNode
    {
        private VSTreemap _oTreemap;
        private VSTreemapNode _ParentNode;   // natural node from split of previous level 
        private VSTreemapNode _GroupNode;   // group node if exists, i.e. parentnode at level - 1 

        /// <summary>
        /// Holds the list given to the constructor; splitting reads it but builds new lists for the
        /// children.
        /// </summary>
        private List<VSTreemapItem> _Items;
        /// <summary>
        /// Stays empty for leaves, gets one child from CreateSingleItem or two from f_Split_Items.
        /// </summary>
        private List<VSTreemapNode> _SubNodes;

        /// <summary>
        /// Group children get this value plus one, plain split children inherit it; Split compares
        /// it with the treemap's Levels count.
        /// </summary>
        private int _LevelIndex;

        /// <summary>
        /// Shared counter starting at -1, so the first node built gets id 0; each constructor call
        /// raises it by one.
        /// </summary>
        internal static int s_cpt_IdNode = -1;   
        private int _Id;

        // Proportion: proportion in relation to the *parent* node
        // MapProportion: proportion in relation to the *map*
        // GroupProportion: proportion in relation to the *group* node
        private double _Proportion;
        private double _MapProportion;
        private double _GroupProportion;

        /// <summary>
        /// Starts as the sum of the items' values; SetProportion and f_Split_Items divide by
        /// whatever it holds at that time.
        /// </summary>
        private decimal _TotalValue;

        /// <summary>
        /// A group node stands for one item whose sub-items are laid out inside it; an ending node
        /// is a leaf that yields its own slice.
        /// </summary>
        private bool _IsGroup;
        private bool _IsEnding;

        /// <summary>
        /// Reset to false over the subtree by Initialize_Before_SlicesCollect.
        /// </summary>
        private bool _IsFlatHeader; // used for VSTreemap
        /// <summary>
        /// Reset to false over the subtree by Initialize_Before_Drawing.
        /// </summary>
        private bool _IsHiddenBody; // used for VSTreemap

        /// <summary>
        /// An empty list gives a total of 0. The proportions stay at 0 until the parent calls
        /// SetProportion.
        /// </summary>
        public VSTreemapNode(VSTreemap p_Treemap, VSTreemapNode p_ParentNode, List<VSTreemapItem> p_items)
        {
            _oTreemap = p_Treemap;
            _ParentNode = p_ParentNode;
            _GroupNode = null;

            _Items = p_items;
            _SubNodes = new List<VSTreemapNode>();

            _Proportion = 0;
            _LevelIndex = 0;
            _IsGroup = false;
            _IsEnding = false;

            _IsFlatHeader = false;
            _IsHiddenBody = false;

            s_cpt_IdNode++;
            _Id = s_cpt_IdNode;   // unique id for node

            // TotalValue: sum of all items
            _TotalValue = p_items.Sum(x => x.Value);
        }

        public List<VSTreemapItem> Items
        {
            get
            {
                return _Items;
            }
        }

        public VSTreemapItem Item
        {
            get
            {
                // Returns the single item only for an ending or group node holding exactly one
                // item; intermediate split nodes give null.
                if (_IsEnding || _IsGroup)
                {
                    if (_Items.Count == 1)
                        return _Items.First<VSTreemapItem>();
                }
                return null;
            }
        }

        public List<VSTreemapNode> SubNodes
        {
            get
            {
                return _SubNodes;
            }
            set
            {
                _SubNodes = value;
            }
        }

        public VSTreemap Treemap
        {
            get
            {
                return _oTreemap;
            }
        }

        public VSTreemapNode ParentNode
        {
            get
            {
                return _ParentNode;
            }
        }

        public VSTreemapNode GroupNode
        {
            get
            {
                return _GroupNode;
            }
            set
            {
                _GroupNode = value;
            }
        }

        public int LevelIndex
        {
            get
            {
                return _LevelIndex;
            }
            set
            {
                _LevelIndex = value;
            }
        }

        public int Id
        {
            get
            {
                return _Id;
            }
        }

        public double Proportion
        {
            get
            {
                return _Proportion;
            }
        }

        public double GroupProportion
        {
            get
            {
                return _GroupProportion;
            }
        }

        public double MapProportion
        {
            get
            {
                return _MapProportion;
            }
        }

        public decimal TotalValue
        {
            get
            {
                return _TotalValue;
            }
            set
            {
                _TotalValue = value;
            }
        }

        public bool IsGroup
        {
            get
            {
                return _IsGroup;
            }
            set
            {
                _IsGroup = value;
            }
        }

        public bool IsEnding
        {
            get
            {
                return _IsEnding;
            }
            set
            {
                _IsEnding = value;
            }
        }

        public bool IsFlatHeader
        {
            get
            {
                return _IsFlatHeader;
            }
            set
            {
                _IsFlatHeader = value;
            }
        }

        public bool IsHiddenBody
        {
            get
            {
                return _IsHiddenBody;
            }
            set
            {
                _IsHiddenBody = value;
            }
        }

        /// <summary>
        /// Equality rests only on Id, which matches GetHashCode, so two nodes with the same items
        /// are still different keys.
        /// </summary>
        public bool Equals(VSTreemapNode other)
        {
            if ((object)other == null)
                return false;

            return (this.Id.Equals(other.Id));
        }
        // Implement GetHashCode/Equals since we have overriden Equals method
        public override bool Equals(object obj)
        {
            // A non-node object becomes null through the cast and then compares as unequal.
            if (obj == null)
                return false;

            VSTreemapNode objAsPart = obj as VSTreemapNode;
            return Equals(objAsPart);
        }

        public override int GetHashCode()
        {
            return _Id;
        }

        public static bool operator ==(VSTreemapNode left, VSTreemapNode right)
        {
            // Object.Equals handles null on either side before calling the overridden Equals, so
            // two nulls are equal.
            return Object.Equals(left, right);
        }

        public static bool operator !=(VSTreemapNode left, VSTreemapNode right)
        {
            return !Object.Equals(left, right);
        }


        /// <summary>
        /// GroupNode must be set before this call, because the group proportion reads its total.
        /// </summary>
        public void SetProportion(double p_proportion)
        {
            _Proportion = p_proportion;
            // MapProportion: proportion in relation to the map
            _MapProportion = (double)(_TotalValue / _oTreemap.TotalValue);

            if (_GroupNode == null)
            {
                _GroupProportion = _MapProportion;
                return;
            }
            // GroupProportion: proportion in relation to the *group* node
            if (_GroupNode.TotalValue == 0)
            {
                _GroupProportion = 0;
                return;
            }
            _GroupProportion = (double)(_TotalValue / _GroupNode.TotalValue);
        }

        /// <summary>
        /// Decides whether this node is a leaf, a group or a plain split, then recurses through the
        /// children.
        /// </summary>
        public void Split()
        {
            // no items, nothing to split
            if (_Items.Count() == 0)
            {
                _IsEnding = true;
                return;
            }

            // only one item
            if (_Items.Count() == 1)
            {
                // Only a node at a level below the last can be a group; at the last level, a
                // single item always ends the branch.
                if (_LevelIndex < _oTreemap.Levels.Count - 1)
                {
                    _IsGroup = true;
                }

                VSTreemapItem item = _Items.First<VSTreemapItem>();
                if (_IsGroup && item.SubItems.Count > 0)
                {
                    if (item.SubItems.Count == 1)
                    {
                        CreateSingleItem(item.SubItems.First());
                        return;
                    }
                    // The ratios for these sub-items are taken against this node's _TotalValue,
                    // the value of the one group item, not the sum of the sub-items.
                    f_Split_Items(item.SubItems);
                    return;
                }
                _IsEnding = true;
                return;
            }

            f_Split_Items(_Items);
        }

        /// <summary>
        /// The item that pushes the running share past Ratio still goes to the first list. With
        /// Ratio 0.5 and values 40, 30, 20 and 10 (total 100), 40 gives 0.4, then 30 is added since
        /// 0.4 is not above 0.5, giving 0.7. Then 20 and 10 go to the second list, so the
        /// proportions are 0.7 and 0.3.
        /// </summary>
        private void f_Split_Items(List<VSTreemapItem> p_items)
        {
            List<VSTreemapItem> items1 = new List<VSTreemapItem>();
            List<VSTreemapItem> items2 = new List<VSTreemapItem>();

            double v_Rat = 0.0;
            foreach (VSTreemapItem item in p_items)
            {
                if (v_Rat > _oTreemap.Ratio)
                {
                    items2.Add(item);
                    continue;
                }
                else
                {
                    items1.Add(item);
                    // With a zero total the share stays 0, so every item lands in the first list
                    // and the first child gets proportion 0.
                    if (_TotalValue > 0)
                    {
                        v_Rat += (double)(item.Value / _TotalValue);
                    }
                }
            }
            // nothing in second part -> take last from first to add to second
            if (items2.Count == 0)
            {
                int last = items1.Count - 1;
                if (_TotalValue > 0)
                {
                    v_Rat -= (double)(items1[last].Value / _TotalValue);
                }
                items2.Add(items1[last]);
                items1.RemoveAt(last);
            }


            _SubNodes.Add(new VSTreemapNode(_oTreemap, this, items1));
            _SubNodes.Add(new VSTreemapNode(_oTreemap, this, items2));

            // Children of a group start its inner level and point to it; children of a plain split
            // stay on the same level and carry the inherited group.
            if (_IsGroup)
            {
                _SubNodes[0].GroupNode = this;
                _SubNodes[1].GroupNode = this;
                _SubNodes[0].LevelIndex = _LevelIndex + 1;
                _SubNodes[1].LevelIndex = _LevelIndex + 1;
            }
            else
            {
                _SubNodes[0].GroupNode = _GroupNode;
                _SubNodes[1].GroupNode = _GroupNode;
                _SubNodes[0].LevelIndex = _LevelIndex;
                _SubNodes[1].LevelIndex = _LevelIndex;
            }

            // The two proportions always add up to 1, relative to this node.
            _SubNodes[0].SetProportion(v_Rat);
            _SubNodes[1].SetProportion(1 - v_Rat);

            // Recursion is depth first, so the whole first child subtree is built before the
            // second.
            _SubNodes[0].Split();
            _SubNodes[1].Split();
        }

        /// <summary>
        /// Wraps a lone sub-item in one child with proportion 1 so that it fills the whole group
        /// area.
        /// </summary>
        public void CreateSingleItem(VSTreemapItem p_item)
        {
            _SubNodes.Add(new VSTreemapNode(_oTreemap, this, new List<VSTreemapItem>() { p_item }));
            if (_IsGroup)
            {
                _SubNodes[0].GroupNode = this;
                _SubNodes[0].LevelIndex = _LevelIndex + 1;
            }
            else
            {
                _SubNodes[0].GroupNode = _GroupNode;
                _SubNodes[0].LevelIndex = _LevelIndex;
            }

            _SubNodes[0].SetProportion(1);
            // Split on the child may still turn it into a group if its item has sub-items and
            // levels remain.
            _SubNodes[0].IsEnding = true;
            _SubNodes[0].Split();
        }

        /// <summary>
        /// Clears IsFlatHeader on this node and all descendants.
        /// </summary>
        public void Initialize_Before_SlicesCollect()
        {
            _IsFlatHeader = false;
            foreach (VSTreemapNode node in _SubNodes)
            {
                node.Initialize_Before_SlicesCollect();
            }
        }

        /// <summary>
        /// Clears IsHiddenBody on this node and all descendants.
        /// </summary>
        public void Initialize_Before_Drawing()
        {
            _IsHiddenBody = false;
            foreach (VSTreemapNode node in _SubNodes)
            {
                node.Initialize_Before_Drawing();
            }
        }

        /// <summary>
        /// Lazy iterator: nodes are visited only as the caller enumerates. Intermediate split nodes
        /// yield nothing themselves and only pass their rectangle down.
        /// </summary>
        public IEnumerable<VSTreemapSlice> GetSlices(VSTreemapSlice p_GroupSlice, Rectangle p_parentRect)
        {
            int size_Rect_1 = 0;

            // Cuts across the longer side, so a square rectangle is cut side by side.
            bool v_Horizontal = p_parentRect.Width >= p_parentRect.Height;
            foreach (VSTreemapNode node in _SubNodes)
            {
                Rectangle v_Rect;
                // The first child is sized from its proportion and records the width or height
                // used; later children take the remainder. If the first rectangle came back empty,
                // the size stays 0 and the next child is sized the same way.
                if (size_Rect_1 == 0)
                    v_Rect = f_Calculate_Rect_1(p_parentRect, node, v_Horizontal, ref size_Rect_1);
                else
                    v_Rect = f_Calculate_Rect_2(p_parentRect, v_Horizontal, size_Rect_1);

                if (node.IsGroup)
                {
                    VSTreemapSlice groupSlice = new VSTreemapSlice(node, p_GroupSlice, v_Rect);
                    // Inner slices are laid out in the group slice's body and yielded before the
                    // group slice itself.
                    foreach (var slice in node.GetSlices(groupSlice, groupSlice.Body.Rect))
                    {
                        yield return slice;
                    }
                    yield return groupSlice;
                    continue;
                }

                // only for a single item ending node
                if (node.IsEnding)
                {
                    VSTreemapSlice slice = new VSTreemapSlice(node, p_GroupSlice, v_Rect);
                    yield return slice;
                    continue;
                }

                // A plain split node keeps the same group slice and splits its rectangle further.
                foreach (var slice in node.GetSlices(p_GroupSlice, v_Rect))
                {
                    yield return slice;
                }
            }
        }

        /// <summary>
        /// With width 200, height 100 and proportion 0.7 the cut is side by side, giving a size of
        /// 140 and a rectangle 140 wide. A size below MinRectSize is raised to it.
        /// </summary>
        private Rectangle f_Calculate_Rect_1(Rectangle p_parentRect, VSTreemapNode p_node, bool p_isHorizontalSplit, ref int p_size_Rect_1)
        {
            if (!_oTreemap.RectangleIsLargeEnough(p_parentRect))
                return Rectangle.Empty;

            if (p_isHorizontalSplit)
            {
                p_size_Rect_1 = (int)Math.Round(p_parentRect.Width * p_node.Proportion);
                if (p_size_Rect_1 < _oTreemap.MinRectSize)
                    p_size_Rect_1 = _oTreemap.MinRectSize;

                return new Rectangle(p_parentRect.X, p_parentRect.Y,
                                       p_size_Rect_1, p_parentRect.Height);
            }
            p_size_Rect_1 = (int)Math.Round(p_parentRect.Height * p_node.Proportion);
            if (p_size_Rect_1 < _oTreemap.MinRectSize)
                p_size_Rect_1 = _oTreemap.MinRectSize;

            return new Rectangle(p_parentRect.X, p_parentRect.Y,
                                  p_parentRect.Width, p_size_Rect_1);
        }

        /// <summary>
        /// Continuing that example, the second rectangle starts at X plus 140 and is 60 wide; a
        /// remainder below MinRectSize gives an empty rectangle.
        /// </summary>
        private Rectangle f_Calculate_Rect_2(Rectangle p_parentRect, bool p_isHorizontalSplit, int p_size_Rect_1)
        {
            if (!_oTreemap.RectangleIsLargeEnough(p_parentRect))
                return Rectangle.Empty;
            int size_Rect_2;
            if (p_isHorizontalSplit)
            {
                size_Rect_2 = p_parentRect.Width - p_size_Rect_1;
                if (size_Rect_2 < _oTreemap.MinRectSize)
                    return Rectangle.Empty;

                return new Rectangle(p_parentRect.X + p_size_Rect_1, p_parentRect.Y,
                                    size_Rect_2, p_parentRect.Height);
            }

            size_Rect_2 = p_parentRect.Height - p_size_Rect_1;
            if (size_Rect_2 < _oTreemap.MinRectSize)
                return Rectangle.Empty;

            return new Rectangle(p_parentRect.X, p_parentRect.Y + p_size_Rect_1,
                                p_parentRect.Width, size_Rect_2);
        }
    }
}
