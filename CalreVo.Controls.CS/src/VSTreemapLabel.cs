/*
 * Holds one text label's content, font, color and top padding, and caches its measured size.
 * CalculateSize must be called with a Graphics before Width and Height mean anything. It resets
 * both to zero first, so an empty text or a null font leaves a zero size. Clear drops the text and
 * the cached size but keeps the font, color and padding.
 */
using System.Drawing;

namespace CalreVo.Controls
{
    public class VSTreemapLabel
    {
        #region Variables

        string _Text;
        Font _Font;
        Color _ForeColor;
        float _Width;
        float _Height;
        int _TopPadding;

        /// <summary>
        /// Fixed margins that CalculateSize adds to the measured text: 4 to the height and 20 to
        /// the width.
        /// </summary>
        float _Height_Increasing = 4;
        float _Width_Increasing = 20;

        #endregion

        #region Properties

        public string Text
        {
            get
            {
                return _Text;
            }

            set
            {
                _Text = value;
            }
        }

        public Font Font
        {
            get
            {
                return _Font;
            }

            set
            {
                _Font = value;
            }
        }

        public Color ForeColor
        {
            get
            {
                return _ForeColor;
            }

            set
            {
                _ForeColor = value;
            }
        }

        public float Width
        { 
            get
            {
                return _Width;
            }

            set
            {
                _Width = value;
            }
        }

        public float Height
        { 
            get
            {
                return _Height;
            }

            set
            {
                _Height = value;
            }
        }

        public int TopPadding
        {
            get
            {
                return _TopPadding;
            }

            set
            {
                _TopPadding = value;
            }
        }

        #endregion

        #region Constructor

        public VSTreemapLabel() 
        {
            _Text = "";
            _Font = null;
            _ForeColor = Color.Black;
            _Width = 0;
            _Height = 0;
            _TopPadding = 0; 
        }

        #endregion

        #region Functions

        public void Clear()
        {
            _Text = "";
            _Width = 0;
            _Height = 0;
        }

        // CalculateSize
        public void CalculateSize(Graphics g)
        {
            _Width = 0;
            _Height = 0;

            // Text is empty
            if (this._Text.Length == 0)
            {
                return;
            }

            // Font empty
            if (_Font == null)
            {
                return;
            }

            // Measure
            SizeF p_Size;
            // The text is measured with one trailing space, so the width includes that space.
            // Example: a measured size of 100 by 15 with TopPadding 6 gives Width 120 and Height
            // 25.
            p_Size = g.MeasureString(_Text + " ", _Font);
            _Width = p_Size.Width + _Width_Increasing;
            _Height = p_Size.Height + _Height_Increasing + _TopPadding;
        }

        #endregion
    }
}
