/*
 * Holds the geometry, colors, selection flag and text of one rectangular box, and answers whether
 * a string fits inside its width. The rectangle is kept in a mutable struct field, so the X, Y,
 * Width and Height setters change it in place, while the corner points and selection rectangle are
 * worked out again on every read. Both constructors set the same defaults except for the
 * rectangle.
 */
using System.Drawing; // Used by Rectangle
using System.Collections.Generic; // Used by List

namespace CalreVo.Controls
{
    public class VSTreemapBox
    {
        /// <summary>
        /// Because this is a field and not a property, the coordinate setters below can assign its
        /// members directly; a property getter would hand back a copy and the change would be lost.
        /// </summary>
        protected System.Drawing.Rectangle _Rect;
        protected bool _Selected;
        protected System.Drawing.Color _BackColor;
        protected System.Drawing.Color _FontColor;
        protected string _Label;
        /// <summary>
        /// The getter returns this same list object, so callers who add to it change the box's
        /// contents; the setter stores whatever reference it is given.
        /// </summary>
        protected List<string> _LabelLite;

        public VSTreemapBox()
        {
            _Rect = System.Drawing.Rectangle.Empty;
            _Selected = false;
            _BackColor = Color.White;
            _FontColor = Color.Black;
            _Label = string.Empty;
            _LabelLite = new List<string>();
        }

        public VSTreemapBox(System.Drawing.Rectangle p_rect)
        {
            _Rect = p_rect;
            _Selected = false;
            _BackColor = Color.White;
            _FontColor = Color.Black;
            _Label = string.Empty;
            _LabelLite = new List<string>();
        }

        public System.Drawing.Rectangle Rect
        {
            get { return _Rect; }
            set { _Rect = value; }
        }
        public System.Drawing.Rectangle SelectionRect
        {
            // A negative inflate shrinks each side by 2 pixels, for example (10,10,100,50) becomes
            // (12,12,96,46).
            get { return Rectangle.Inflate(_Rect, -2, -2); }
        }

        public int X
        {
            get { return _Rect.X; }
            set { _Rect.X = value; }
        }

        public int Y
        {
            get { return _Rect.Y; }
            set { _Rect.Y = value; }
        }

        public int Width
        {
            get { return _Rect.Width; }
            set { _Rect.Width = value; }
        }

        public int Height
        {
            get { return _Rect.Height; }
            set { _Rect.Height = value; }
        }

        public System.Drawing.Point TopLeft
        {
            get { return _Rect.Location; }
        }

        public System.Drawing.Point TopRight
        {
            // X plus Width is the first column just outside the box, the same value
            // Rectangle.Right gives, and the other right and bottom corners follow this rule too.
            get { return new System.Drawing.Point(_Rect.X + _Rect.Width, _Rect.Y); }
        }

        public System.Drawing.Point BottomLeft
        {
            get { return new System.Drawing.Point(_Rect.X, _Rect.Y + _Rect.Height); }
        }

        public System.Drawing.Point BottomRight
        {
            get { return new System.Drawing.Point(_Rect.X + _Rect.Width, _Rect.Y + _Rect.Height); }
        }

        public System.Drawing.Color BackColor
        {
            get { return _BackColor; }
            set { _BackColor = value; }
        }

        public System.Drawing.Color FontColor
        {
            get { return _FontColor; }
            set { _FontColor = value; }
        }

        public bool Selected
        {
            get { return _Selected; }
            set { _Selected = value; }
        }

        public string Label
        {
            get { return _Label; }
            set { _Label = value; }
        }

        public List<string> LabelLite
        {
            get { return _LabelLite; }
            set { _LabelLite = value; }
        }

        public bool CanDrawText(System.Drawing.Graphics g, System.Drawing.Font p_Font, string p_Text)
        {
            // The measured width is rounded up before comparing with the width less a 2 pixel
            // margin, so in a box 100 wide, text measuring 97.3 becomes 98 and fits, but 98.1
            // becomes 99 and does not.
            return (int)System.Math.Ceiling(g.MeasureString(p_Text, p_Font).Width) <= _Rect.Width - 2;
        }
    }
}
