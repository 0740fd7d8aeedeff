/*
 * A Windows Forms user control that lays out hierarchical items as nested rectangles and handles
 * painting, hit testing, selection and tooltips for them. Levels must be filled before BuildNodes,
 * which drops negative and zero values, rolls sums up from the deepest level and builds a root
 * VSTreemapNode; BuildSlices then computes header, map and footer bounds and asks that root for
 * the slices to draw, colouring them per level. Painting goes through VSTreemapRendererClassic,
 * which draws into its own bitmap that OnPaint copies to the screen. The _IsCalculated flag is set
 * only when BuildSlices finishes and gates both mouse handlers, while Refresh and resizing rebuild
 * the slices.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace CalreVo.Controls
{
    using System.Collections;
    using System.ComponentModel;
    using System.Drawing;
    using System.Windows.Forms;

    public class VSTreemap : System.Windows.Forms.UserControl
    {
        /// <summary>
        /// Sets defaults matching the DefaultValue attributes below, creates the renderer, tooltip
        /// and labels, and calls Clear last because Clear empties the status message label, which
        /// must already exist by then.
        /// </summary>
        public VSTreemap()
        {
            this.InitializeComponent();
            // The control paints everything itself in OnPaint, double buffered, with background
            // erasing folded into WM_PAINT.
            this.SetStyle(
                 ControlStyles.AllPaintingInWmPaint |
                 ControlStyles.UserPaint |
                 ControlStyles.DoubleBuffer, true);

            // Constants
            this._Ratio = 0.35;
            this._MapPadding = 10;
            this._MinRectSize = 5;
            this._MapBorderColor = System.Drawing.Color.White;

            // Renderer + ToolTip
            this._Renderer = new VSTreemapRendererClassic(this);
            this._ToolTip = new VSTreemapToolTip();

            // Title
            this._Title = new VSTreemapLabel();
            this._Title.Font = new System.Drawing.Font("Arial", 12, System.Drawing.FontStyle.Bold);

            // SubTitle
            this._SubTitle = new VSTreemapLabel();
            this._SubTitle.Font = new System.Drawing.Font("Arial", 10, System.Drawing.FontStyle.Italic);
            this._SubTitle.TopPadding = 7;

            //Map
            this._MapPadding = 10;
            this._HeaderPadding = 7;
            this._FooterPadding = 7;

            // StatusMessage
            this._StatusMessage = new VSTreemapLabel();
            this._StatusMessage.Font = new System.Drawing.Font("Arial", 10, System.Drawing.FontStyle.Italic);
            this._StatusMessage.ForeColor = System.Drawing.Color.Red;

            this._AllowSliceSelection = false;

            this._ValueFormat = string.Empty;
            this._ValueDivisor = 1;

            this.Clear();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                // Failures while disposing the tooltip are swallowed so the components container
                // and base disposal below still run.
                try
                {
                    if (this._ToolTip != null) this._ToolTip.Dispose();
                }
                catch
                {
                    //ignore error
                }
                if (disposing && (components != null))
                    components.Dispose();
            }

            base.Dispose(disposing);
        }

        #region PUBLIC

        [DefaultValue(0.35)]
        public double Ratio
        {
            get { return _Ratio; }
            set { _Ratio = value; }
        }
        [DefaultValue(10)]
        public int MapPadding
        {
            get { return _MapPadding; }
            set { _MapPadding = value; }
        }
        [DefaultValue(7)]
        public int HeaderPadding
        {
            get { return _HeaderPadding; }
            set { _HeaderPadding = value; }
        }
        [DefaultValue(7)]
        public int FooterPadding
        {
            get { return _FooterPadding; }
            set { _FooterPadding = value; }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public Rectangle MapBounds
        {
            get { return _MapBounds; }
            set { _MapBounds = value; }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public Rectangle HeaderBounds
        {
            get { return _HeaderBounds; }
            set { _HeaderBounds = value; }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public Rectangle FooterBounds
        {
            get { return _FooterBounds; }
            set { _FooterBounds = value; }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public Size HeaderTextSize
        {
            get { return _HeaderTextSize; }
            set { _HeaderTextSize = value; }
        }

        [DefaultValue(typeof(Color), "White")]
        public Color MapBorderColor
        {
            get { return _MapBorderColor; }
            set { _MapBorderColor = value; }
        }
        [DefaultValue(5)]
        public int MinRectSize
        {
            get { return _MinRectSize; }
            set { _MinRectSize = value; }
        }

        [DefaultValue("")]
        public string ValueFormat
        {
            get { return _ValueFormat; }
            set { _ValueFormat = value; }
        }

        [DefaultValue(1)]
        public int ValueDivisor
        {
            get { return _ValueDivisor; }
            // Values of zero or below are ignored and the previous divisor is kept, e.g. setting 0
            // or -3 leaves 1 in place, so the divisor can never become zero.
            set
            {
                if (value > 0) _ValueDivisor = value;
            }
        }

        [DefaultValue("false")]
        public bool AllowSliceSelection
        {
            get { return _AllowSliceSelection; }
            set { _AllowSliceSelection = value; }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public VSTreemapLabel Title
        {
            get { return _Title; }
            set { _Title = value; }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public VSTreemapLabel SubTitle
        {
            get { return _SubTitle; }
            set { _SubTitle = value; }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public VSTreemapLabel StatusMessage
        {
            get { return _StatusMessage; }
            set { _StatusMessage = value; }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public VSTreemapToolTip Tooltip
        {
            get { return _ToolTip; }
            set { _ToolTip = value; }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public decimal TotalValue
        {
            get { return _TotalValue; }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public bool ExistsNegativeValue
        {
            get { return _ExistsNegativeValue; }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public List<VSTreemapSlice> Slices
        {
            get { return _Slices; }
            set { _Slices = value; }
        }

        /// <summary>
        /// Assigning here stores the slice without setting its Selected flag or repainting, unlike
        /// a click, which goes through f_Select_Slice.
        /// </summary>
        public VSTreemapSlice SelectedSlice
        {
            get { return _SelectedSlice; }
            set { _SelectedSlice = value; }
        }

        public enum eTreemapColorRule
        {
            Single,

            /// <summary>
            /// Slice Color is same as Parent Color
            /// </summary>
            Parent,

            /// <summary>
            /// Enumerate all Available Colors
            /// </summary>
            Enumeration,

            /// <summary>
            /// Select Color by Value
            /// </summary>
            ByValue
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public List<VSTreemapLevel> Levels
        {
            get { return _Levels; }
            set { _Levels = value; }
        }

        /// <summary>
        /// Raised on a single left click on a slice; the event args carry the current selection,
        /// which is null when AllowSliceSelection is false because f_Select_Slice leaves nothing
        /// selected then.
        /// </summary>
        public event VSTreemapSliceClicEventHandler SliceClick = null;
        protected void OnSliceClick(VSTreemapSliceClicEventArgs e)
        {
            if (this.SliceClick != null) { this.SliceClick(this, e); }
        }

        /// <summary>
        /// Raised on a left double click only while a slice is selected, so with
        /// AllowSliceSelection false it is never raised.
        /// </summary>
        public event VSTreemapSliceClicEventHandler SliceDoubleClick = null;
        protected void OnSliceDoubleClick(VSTreemapSliceClicEventArgs e)
        {
            if (this.SliceDoubleClick != null) { this.SliceDoubleClick(this, e); }
        }

        #endregion

        #region EVENTS
        /// <summary>
        /// The renderer redraws its whole buffer on every paint, then only the clip rectangle is
        /// copied, with identical source and destination rectangles so pixels land at the same
        /// place; only the copy is guarded, an exception from Draw is not caught here.
        /// </summary>
        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            this._Renderer.Draw();
            try
            {
                e.Graphics.DrawImage(_Renderer.BufferBitmap, e.ClipRectangle, e.ClipRectangle, GraphicsUnit.Pixel);
            }
            catch
            {
                //do nothing
            }
        }
        /// <summary>
        /// Resizing goes through the overridden Refresh, so the layout is rebuilt for the new size.
        /// </summary>
        protected override void OnResize(EventArgs e)
        {
            base.OnResize(e);
            this.Refresh();
        }
        protected override void OnMouseDown(System.Windows.Forms.MouseEventArgs e)
        {
            base.OnMouseDown(e);

            // Don't select if the Treemap is not yet calculated
            if (
                this.DesignMode || this._IsCalculated == false
                )
            {
                // Without a calculated layout the slice list may be null, so hit testing must not
                // run.
                this._SelectedSlice = null;
                return;
            }

            // Any shown tooltip is removed on every press over a calculated map, even when the
            // press misses all slices.
            this._ToolTip.RemoveAll();

            // Get hitted Slice
            VSTreemapSlice w_Hitted_Slice = this.f_Get_Hitted_Slice(e.Location);
            if (w_Hitted_Slice == null) return;

            // Selected by Left Button Click
            if (e.Button == System.Windows.Forms.MouseButtons.Left && e.Clicks == 1)
            {
                // Windows Forms reports a double click as a press with Clicks 1 followed by one
                // with Clicks 2, so this first press selects the slice that the double-click
                // branch then reports.
                this.f_Select_Slice(w_Hitted_Slice);
                this.OnSliceClick(new VSTreemapSliceClicEventArgs(_SelectedSlice, e.Button, e.X, e.Y));
            }

            // Double Click when a Slice is Selected
            if (e.Button == System.Windows.Forms.MouseButtons.Left && e.Clicks == 2)
            {
                if (_SelectedSlice != null) this.OnSliceDoubleClick(new VSTreemapSliceClicEventArgs(_SelectedSlice, e.Button, e.X, e.Y));
            }
        }
        protected override void OnMouseMove(System.Windows.Forms.MouseEventArgs e)
        {
            base.OnMouseMove(e);

            // DoNothing (ToolTip are cleared) if the Treemap is in DesignMode or is not yet calculated
            if (
                this.DesignMode || this._IsCalculated == false
                )
            {
                this._ToolTip.RemoveAll();
                this._HittedSlice = null;
                return;
            }

            // The tooltip is only reshown when the pointer enters a different slice; moving over
            // empty space returns without clearing _HittedSlice, so re-entering that same slice
            // does not show it again.
            VSTreemapSlice w_Hitted_Slice = this.f_Get_Hitted_Slice(e.Location);

            // Nothing Hitted
            if (w_Hitted_Slice == null) return;

            // Same Hitted
            if (w_Hitted_Slice.Equals(this._HittedSlice)) { return; }

            // New Hitted
            this._HittedSlice = w_Hitted_Slice;

            //ToolTip is not visible
            if (!this._ToolTip.Visible) { return; }

            // The level supplies the border width so the tooltip sits just inside the slice's
            // top-left corner, e.g. a slice at (40,60) with border 2 puts it at (42,62);
            // AutoPopDelay is used as the display duration.
            VSTreemapLevel w_Level = this.GetLevelFromSlice(this._HittedSlice);
            if (!String.IsNullOrWhiteSpace(this._HittedSlice.ToolTipText))
            {
                Point w_Location = new Point();
                w_Location.X = w_Hitted_Slice.X + (int)w_Level.BorderWidth;
                w_Location.Y = w_Hitted_Slice.Y + (int)w_Level.BorderWidth;

                this._ToolTip.Show(w_Hitted_Slice.ToolTipText, this, w_Location.X, w_Location.Y, this._ToolTip.AutoPopDelay);
            }
            else
            {
                // A slice without tooltip text closes any tooltip left from the previous slice.
                this._ToolTip.RemoveAll();
            }
        }
        #endregion

        #region PUBLIC_METHODES

        /// <summary>
        /// Resets data and layout to the empty state; Levels is replaced by a new empty list, so
        /// levels must be added again after Clear, and _IsCalculated false disables mouse handling
        /// until BuildSlices succeeds. Selection is dropped through f_UnSelectAll so the old
        /// selected area is repainted.
        /// </summary>
        public void Clear()
        {
            this.f_UnSelectAll();
            this._Levels = new List<VSTreemapLevel>();
            this._FirstNode = null;
            this._Slices = null;
            this._HittedSlice = null;
            this._ExistsNegativeValue = false;
            this._TotalValue = 0;
            this._StatusMessage.Clear();
            this._HeaderBounds = Rectangle.Empty;
            this._MapBounds = Rectangle.Empty;
            this._FooterBounds = Rectangle.Empty;
            this._HeaderTextSize = Size.Empty;
            this.i_IsFlatHeader = false;
            this.i_IsHiddenBody = false;
            this._IsCalculated = false;
        }
        /// <summary>
        /// Builds the node tree only and computes no rectangles, so BuildSlices or Refresh must
        /// follow before anything is drawn or clickable. The passed list and its sub-item lists are
        /// changed in place by the negative and zero removal.
        /// </summary>
        public void BuildNodes(List<VSTreemapItem> p_items)
        {
            // Reset Abnormal message
            this._ExistsNegativeValue = false;
            // Zero values only disappear after roll-up, so a parent whose sub-items sum to 0 is
            // dropped by the sort step, and when every top-level item ends at 0 the method returns
            // without building a new root.
            this._StatusMessage.Clear();

            // clear existing Selection
            this.f_UnSelectAll();

            // remove Negative
            this._Items = this.f_Remove_Negative_Items(p_items);

            // exit if there is no level or no item
            if (this._Levels.Count == 0 || this._Items.Count == 0) { return; }

            // RollUp : calculate sum of Items based on TotalIndex
            this.f_Total_Items();

            // Sort : TotalValue DESC
            this._Items = this.f_Sort_Items(this._Items);

            // All values are null
            if (this._Items.Count == 0) { return; }

            // Calculate Nodes
            VSTreemapNode.s_cpt_IdNode = -1;
            // The static id counter is reset just above so node ids restart for each build; the
            // root holds all top-level items and gets proportion 1, the whole map.
            this._FirstNode = new VSTreemapNode(this, null, this._Items);
            this._FirstNode.SetProportion(1);

            // 1 single Item
            if (this._Items.Count == 1) this._FirstNode.CreateSingleItem(this._Items.First());
            // several items
            else this._FirstNode.Split();

        }
        public void BuildSlices()
        {
            VSTreemapNode w_ReselectNode = null;
            if (this._SelectedSlice != null) w_ReselectNode = this._SelectedSlice.Node;

            this._IsCalculated = false;
            this.f_UnSelectAll();

            //Determinate Header,Footer and Map Bounds
            int w_Width = this.Width - (this._MapPadding + 1) * 2;
            this._HeaderTextSize = this._Renderer.CalculateHeaderSize();
            // Width leaves MapPadding plus one pixel on each side, e.g. a 400-pixel control with
            // padding 10 gives 400 - 22 = 378; the map top follows the header, so a 20-pixel
            // header text gives 10 + 20 + 7 = 37.
            this._HeaderBounds = new Rectangle(this._MapPadding, this._MapPadding, w_Width, this._HeaderTextSize.Height);
            int w_Top = this._MapPadding + this._HeaderBounds.Height + this._HeaderPadding;

            int w_Bottom;
            if (this._StatusMessage.Text.Length == 0)
            {
                this._FooterBounds = new Rectangle(0, 0, 0, 0);
                w_Bottom = this._MapPadding;
            }
            else
            {
                // The footer is a fixed 24 pixels tall and sits MapPadding above the bottom edge;
                // with defaults the map loses 10 + 24 + 7 = 41 pixels at the bottom instead of 10.
                this._FooterBounds = new Rectangle(this._MapPadding, this.Height - 24 - this.MapPadding, w_Width, 24);
                w_Bottom = this._MapPadding + this._FooterBounds.Height + this._FooterPadding;
            }

            // E.g. a 300-pixel-high control with top 37 and no status message gives a map height
            // of 300 - 37 - 10 = 253; a very small control yields a negative height.
            this._MapBounds = new Rectangle(this._MapPadding, w_Top, w_Width, this.Height - w_Top - w_Bottom);

            // Bounds are set before this exit so the header can be laid out even with no data;
            // leaving here keeps _IsCalculated false, which keeps mouse handling off.
            if (this._Levels.Count == 0 || this._FirstNode == null) { return; }

            this.i_IsFlatHeader = false;
            // i_IsFlatHeader and the node tree are reset before slices are collected so state from
            // the previous layout does not carry into this one.
            this._FirstNode.Initialize_Before_SlicesCollect();

            IEnumerable<VSTreemapSlice> w_Slices = this._FirstNode.GetSlices(null, this._MapBounds);
            this._Slices = w_Slices.ToList();
            // Colouring needs the complete slice list, so it runs only after the list is
            // materialised.
            this.f_Set_Color_Slices();

            // reactivate Selected Slice
            if (w_ReselectNode != null)
            {
                // Slices are rebuilt objects, so the old selection is found again by its node;
                // this only succeeds if a slice with that node exists and AllowSliceSelection is
                // true, otherwise nothing stays selected.
                this.f_Select_Slice(w_ReselectNode);
            }

            this._IsCalculated = true;
            // Schedules a repaint with the new layout.
            this.Invalidate();
        }
        /// <summary>
        /// Resets per-draw state: clears i_IsHiddenBody and lets the root node reset its tree; with
        /// no root only the flag is cleared.
        /// </summary>
        public void Initialize_Before_Drawing()
        {
            this.i_IsHiddenBody = false;
            if (this._FirstNode != null) this._FirstNode.Initialize_Before_Drawing();
        }
        /// <summary>
        /// base.Refresh repaints synchronously with the previous layout, then BuildSlices
        /// recomputes it and invalidates for a second paint; an exception from the rebuild is
        /// swallowed, which can leave _IsCalculated false and mouse input ignored.
        /// </summary>
        public override void Refresh()
        {
            base.Refresh();
            try
            {
                this.BuildSlices();
            }
            catch
            {
                //ignore error
            }
        }
        #endregion

        #region INTERNAL

        /// <summary>
        /// Get Level Definition for the Slice
        /// </summary>
        /// <param name="p_slice"></param>
        /// <returns></returns>
        public VSTreemapLevel GetLevelFromSlice(VSTreemapSlice p_slice)
        {
            // A node deeper than the defined levels falls back to the first level, e.g. with 2
            // levels a slice at level index 3 uses Levels[0]; at least one level must exist or the
            // indexer throws.
            if (p_slice.Node.LevelIndex <= this._Levels.Count - 1)
            { 
                return this._Levels[p_slice.Node.LevelIndex];
            }
            else
            {
                // a slice of highter level is displayed as flat slice
                return this._Levels[0];
            }
        }

        /// <summary>
        /// Return p_level if last level (infinite recursion)
        /// </summary>
        /// <param name="p_level"></param>
        /// <returns></returns>
        public VSTreemapLevel GetNextLevel(VSTreemapLevel p_level)
        {
            // IndexOf searches Levels for the given level: with levels A, B, C the next of A is B
            // and the next of C is C. A level not in the list gives index -1, so the result is
            // Levels[0] when any level exists.
            if (this._Levels.IndexOf(p_level) + 1 < this._Levels.Count) { return this._Levels[this._Levels.IndexOf(p_level) + 1]; }
            else return p_level;
        }

        #endregion

        #region PRIVATE_METHODES

        /// <summary>
        /// Rolls values up bottom-up: each pass sets the items at one depth to the sum of their
        /// sub-items, starting at the second-deepest level, so every pass uses sums the previous
        /// pass just wrote. With 3 levels, pass 1 fills depth-1 items from their leaves, then pass
        /// 0 fills top items from those; with one level the given values are used as they are.
        /// </summary>
        private void f_Total_Items()
        {
            if (this._Levels.Count > 1)
            {
                //Roll up sub Items (N-2 => H2,H1,H0 & Master Item : Highter level items are determined by recursion)  
                for (int i = this._Levels.Count - 2; i >= 0; i--)
                {
                    this.f_Total_Items_Level(this._Items, i, 0);
                }
            }
            // Set Master Item Value (H1 + H2 + H3 + ...)
            this._TotalValue = this._Items.Sum(x => x.Value);
        }
        /// <summary>
        /// Walks down to depth p_TotalIndex and overwrites each item's Value there with the sum of
        /// its sub-items; an item at that depth with no sub-items gets 0 and is later dropped by
        /// f_Sort_Items. Branches without sub-items stop the descent.
        /// </summary>
        private void f_Total_Items_Level(List<VSTreemapItem> p_items, int p_TotalIndex, int p_LevelIndex)
        {
            // Sum subs Items
            foreach (VSTreemapItem w_item in p_items)
            {
                if (p_LevelIndex == p_TotalIndex)
                {
                    w_item.Value = w_item.SubItems.Sum(x => x.Value);
                }
                else if (w_item.SubItems.Count > 0)
                {
                    this.f_Total_Items_Level(w_item.SubItems, p_TotalIndex, p_LevelIndex + 1);
                }
            }
        }

        /// <summary>
        /// return reset Node list without Negative
        /// </summary>
        /// <param name="p_items"></param>
        /// <returns></returns>
        private List<VSTreemapItem> f_Remove_Negative_Items(List<VSTreemapItem> p_items)
        {
            // Exists Negative
            if (p_items.Exists(a => a.Value < 0)) this._ExistsNegativeValue = true;

            // Remove Negative
            p_items.RemoveAll(a => a.Value < 0);

            // The list itself is changed by RemoveAll and returned, and each sub-list it descends
            // into is cleaned the same way and set back on its item.
            foreach (VSTreemapItem w_item in p_items)
            {
                if (w_item.SubItems.Count > 1)
                {
                    w_item.SubItems = this.f_Remove_Negative_Items(w_item.SubItems);
                }
            }

            return p_items;
        }

        /// <summary>
        /// return reset Node list without Zero
        /// </summary>
        /// <param name="p_items"></param>
        /// <returns></returns>
        private List<VSTreemapItem> f_Sort_Items(List<VSTreemapItem> p_items)
        {
            // Remove Zero
            p_items.RemoveAll(a => a.Value == 0);
            // Returning the empty list here lets BuildNodes detect that every top-level value was
            // zero.
            if (p_items.Count == 0) return p_items;

            // List.Sort uses VSTreemapItem's own comparison, so the order applied here, and in
            // every sub-list recursed into, is defined by that type.
            p_items.Sort();

            foreach (VSTreemapItem w_item in p_items)
            {
                if (w_item.SubItems.Count > 1)
                {
                    w_item.SubItems = this.f_Sort_Items(w_item.SubItems);
                }
            }

            return p_items;
        }

        /// <summary>
        /// Every level's colour table is initialised before any slice is coloured, then each slice
        /// is coloured by the table of its own level index; slices deeper than the defined levels
        /// are not coloured here. The slice list is scanned once per level.
        /// </summary>
        private void f_Set_Color_Slices()
        {
            // BuildColors
            foreach (VSTreemapLevel w_level in this._Levels)
            {
                w_level.ColorTable.InitializeColors();
            }

            // Set Colors
            for (int w_LevelIndex = 0; w_LevelIndex < this._Levels.Count; w_LevelIndex++)
            {
                foreach (VSTreemapSlice w_slice in this._Slices.Where(a => a.Node.LevelIndex == w_LevelIndex))
                {
                    this._Levels[w_LevelIndex].ColorTable.SetColor(w_slice);
                }
            }
        }

        /// <summary>
        /// Builds a plain-text dump of the slices: one line each, indented four spaces per level,
        /// showing the header label for groups and the body label otherwise, the rounded total and
        /// the group and map proportions as percentages, with rules after level-0 and level-1
        /// entries. E.g. a GroupProportion of 0.125 prints as group=12.50%.
        /// </summary>
        private string f_Trace_Slices()
        {
            string w_trace = "Total=" + String.Format("{0:0}$", this._TotalValue);
            w_trace = w_trace + System.Environment.NewLine + new String('=', 40);
            foreach (VSTreemapSlice w_slice in this._Slices)
            {
                w_trace = w_trace + System.Environment.NewLine;
                w_trace = w_trace + new String(' ', w_slice.Node.LevelIndex * 4);

                if (w_slice.Node.IsGroup)
                { w_trace = w_trace + "[" + w_slice.Header.Label + "]"; }
                else
                { w_trace = w_trace + "[" + w_slice.Body.Label + "]"; }

                w_trace = w_trace + " val= " + String.Format("{0:0} $", w_slice.Node.TotalValue);
                w_trace = w_trace + " group=" + String.Format("{0:0.00}%", w_slice.Node.GroupProportion * 100);
                w_trace = w_trace + " map=" + String.Format("{0:0.00}%", w_slice.Node.MapProportion * 100);

                if (w_slice.Node.LevelIndex == 0) w_trace = w_trace + System.Environment.NewLine + new String('=', 40);
                else if (w_slice.Node.LevelIndex == 1) w_trace = w_trace + System.Environment.NewLine + new String(' ', 4) + new String('-', 36);
            }
            return w_trace;
        }

        /// <summary>
        /// Returns the first slice in list order that contains the point, or null. A group slice
        /// that is not ending only matches on its header, so a point in its body falls through to
        /// later slices such as its children; other slices match anywhere in their rectangle.
        /// _Slices is non-null whenever _IsCalculated is true, which both callers check first.
        /// </summary>
        private VSTreemapSlice f_Get_Hitted_Slice(Point p_Point)
        {
            VSTreemapSlice w_LastMatchSlice = null;

            foreach (VSTreemapSlice w_slice in this._Slices)
            {
                if (w_slice.Node.IsGroup && !w_slice.Node.IsEnding)
                {
                    // Header is clicked
                    if (w_slice.Header.Rect.Contains(p_Point))
                    {
                        return w_slice;
                    }
                }
                // Body is clicked
                else if (w_slice.Rect.Contains(p_Point))
                {
                    return w_slice;
                }
            }

            return w_LastMatchSlice;
        }

        /// <summary>
        /// Finds the rebuilt slice that belongs to the given node; if none does, the selection
        /// stays empty because BuildSlices already cleared it.
        /// </summary>
        private void f_Select_Slice(VSTreemapNode p_Node)
        {
            foreach (VSTreemapSlice w_Slice in this._Slices)
            {
                if (w_Slice.Node == p_Node)
                {
                    this.f_Select_Slice(w_Slice);
                    return;
                }
            }
        }
        /// <summary>
        /// The old selection is always cleared first, so with AllowSliceSelection off a click
        /// leaves nothing selected; only the old and new slice rectangles are invalidated, not the
        /// whole control.
        /// </summary>
        private void f_Select_Slice(VSTreemapSlice p_Slice)
        {
            this.f_UnSelectAll();

            if (!this._AllowSliceSelection) { return; }

            this._SelectedSlice = p_Slice;
            this._SelectedSlice.Selected = true;
            // Repaint selected Slice
            this.Invalidate(this._SelectedSlice.Rect);
        }
        /// <summary>
        /// Invalidating before the field is nulled lets the old slice's area repaint without its
        /// selected look.
        /// </summary>
        private void f_UnSelectAll()
        {
            if (this._SelectedSlice != null)
            {
                this._SelectedSlice.Selected = false;
                this.Invalidate(this._SelectedSlice.Rect);
                this._SelectedSlice = null;
            }
        }

        /// <summary>
        /// Both sides must reach MinRectSize; with the default 5 a 5 x 40 rectangle passes and a 4
        /// x 40 one fails.
        /// </summary>
        internal bool RectangleIsLargeEnough(Rectangle p_Rect)
        {
            if (p_Rect.Width >= this._MinRectSize && p_Rect.Height >= this._MinRectSize) { return true; }
            else { return false; }
        }
        #endregion

        #region Private_Fields

        // Ratio=Width/Height of Rectangle (must be < 1)
        private double _Ratio;
        // Minimum size of a rectangle
        private int _MinRectSize;
        // Colors
        private Color _MapBorderColor;
        // Title
        private VSTreemapLabel _Title;
        // SubTitle
        private VSTreemapLabel _SubTitle;
        // Abnormal message (-$ Values, ...)
        private VSTreemapLabel _StatusMessage;
        // Sizes
        private Rectangle _HeaderBounds;
        /// <summary>
        /// Area inside which the root node lays out slices; set by BuildSlices and emptied by
        /// Clear.
        /// </summary>
        private Rectangle _MapBounds;
        private Rectangle _FooterBounds;
        private Size _HeaderTextSize;
        private int _HeaderPadding;
        private int _MapPadding;
        private int _FooterPadding;
        // Drawing Rules
        private bool _AllowSliceSelection;
        // Values
        private string _ValueFormat;
        /// <summary>
        /// Kept above zero by the ValueDivisor setter.
        /// </summary>
        private int _ValueDivisor;
        private bool _ExistsNegativeValue;
        private decimal _TotalValue;
        // Slices
        private List<VSTreemapSlice> _Slices;
        // Levels
        private List<VSTreemapLevel> _Levels;
        // Selected Slice
        private VSTreemapSlice _SelectedSlice;

        internal bool i_IsFlatHeader; //Flat all Level 1 Headers by Calculated Slices
        /// <summary>
        /// Cleared by Clear and Initialize_Before_Drawing.
        /// </summary>
        internal bool i_IsHiddenBody;

        /// <summary>
        /// Root of the node tree built by BuildNodes; null until then and after Clear, which makes
        /// BuildSlices stop once the bounds are computed.
        /// </summary>
        private VSTreemapNode _FirstNode;
        /// <summary>
        /// Items after negative removal, roll-up and zero removal; the same list object the caller
        /// passed to BuildNodes.
        /// </summary>
        private List<VSTreemapItem> _Items;
        private VSTreemapRendererClassic _Renderer;
        /// <summary>
        /// Last slice the pointer hovered; compared in OnMouseMove so the tooltip is shown once per
        /// slice entered.
        /// </summary>
        private VSTreemapSlice _HittedSlice;
        private VSTreemapToolTip _ToolTip;
        /// <summary>
        /// True only after a BuildSlices call that completed; both mouse handlers ignore input
        /// while it is false.
        /// </summary>
        private bool _IsCalculated;
        /// <summary>
        /// Container created by InitializeComponent and disposed in Dispose.
        /// </summary>
        private System.ComponentModel.IContainer components;


        #endregion

        /// <summary>
        /// Creates the components container and sets font-based automatic scaling for the control.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
        }
    }
}
