/*
 * Lays out tooltip text for a control as rows: OnPopup splits the text at newlines, measures each
 * row and sets the popup size. OnDraw then paints rows from the fields OnPopup filled: the row
 * list, the widest first and second columns, and the widest title and tallest row. OnPopup
 * therefore has to run before OnDraw each time the tip is shown, because OnDraw reads only what
 * the last popup stored.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace CalreVo.Controls
{
    /// <summary>
    /// Owner-drawn tooltip. Lines with a colon become two aligned columns; lines without one are
    /// drawn as titles.
    /// </summary>
    public class VSTreemapToolTip : ToolTip
    {
        #region Variables

        /// <summary>
        /// Each entry holds two strings. Title rows get an empty second string, which OnDraw checks
        /// to skip the second column.
        /// </summary>
        List<string[]> _Tab_Lines;

        /// <summary>
        /// Width is the widest title row only, while Height is the tallest first-column text, used
        /// as the one row height for every row.
        /// </summary>
        SizeF _SizeMax;
        /// <summary>
        /// Widest measured text per column, taken from colon rows only.
        /// </summary>
        float[] _WidthMax_Col;
        Font[] _Font;
        int _Margin;

        bool _Visible;

        #endregion

        #region Properties

        public bool Visible
        {
            get
            {
                return _Visible;
            }

            set
            {
                _Visible = value;
            }
        }

        /// <summary>
        /// The code uses index 0 for first columns and titles and index 1 for second columns, so
        /// the array needs at least two entries.
        /// </summary>
        public Font[] Font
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

        #endregion

        #region Constructor / Destructor

        public VSTreemapToolTip()
        {
            // Config
            this.OwnerDraw = true;
            // The delays are in milliseconds.
            this.AutoPopDelay = 8000;
            this.InitialDelay = 2000;
            this.ReshowDelay = 1000;
            this.ShowAlways = false;

            this.BackColor = System.Drawing.Color.Yellow;

            // Events
            this.Popup += new PopupEventHandler(OnPopup);
            this.Draw += new DrawToolTipEventHandler(OnDraw);

            _Font = new Font[2];
            _Font[0] = new Font("Arial", 9, FontStyle.Regular);
            _Font[1] = new Font("Arial", 9, FontStyle.Regular);

            _Margin = 3;

            _Visible = true;
        }

        #endregion

        #region Function - Event

        // OnPopup
        public void OnPopup(object sender, PopupEventArgs e)
        {
            _Tab_Lines = new List<string[]>();
            _SizeMax = new SizeF();
            _WidthMax_Col = new float[2];

            // Empty lines are kept by the split and still take up one row each.
            string[] p_Lines = GetToolTip(e.AssociatedControl).Split(new string[] { Environment.NewLine }, StringSplitOptions.None);

            string[] p_Cols;
            SizeF[] p_Size = new SizeF[2];
            foreach (string p_Line in p_Lines)
            {
                if (p_Line.Contains(":"))
                {
                    // Commandes
                    p_Cols = p_Line.Split(new string[] { ":" }, 2, StringSplitOptions.None);
                    p_Cols[0] = p_Cols[0].Trim() + " :";
                    p_Cols[1] = p_Cols[1].Trim();

                    for (int i = 0; i < 2; i++)
                    {
                        p_Size[i] = TextRenderer.MeasureText(p_Cols[i], _Font[i]);

                        // Find the maxima
                        if (p_Size[i].Width > _WidthMax_Col[i])
                        {
                            _WidthMax_Col[i] = p_Size[i].Width;
                        }
                    }
                }
                else
                {
                    // Title
                    p_Cols = new string[] { p_Line.Trim(), "" };

                    p_Size[0] = TextRenderer.MeasureText(p_Cols[0], _Font[0]);

                    // Find the maxima
                    if (p_Size[0].Width > _SizeMax.Width)
                    {
                        _SizeMax.Width = p_Size[0].Width;
                    }
                }

                // Find the maxima
                if (p_Size[0].Height > _SizeMax.Height)
                {
                    _SizeMax.Height = p_Size[0].Height;
                }

                // Add the line
                _Tab_Lines.Add(p_Cols);
            }


            SizeF r_Size = new SizeF();

            // The width of the colum must fit.  The width of the title must also fit.
            r_Size.Width = _WidthMax_Col[0] + _WidthMax_Col[1] + 10;
            r_Size.Width = Math.Max(r_Size.Width, _SizeMax.Width + 24);

            // The height of row must fit
            r_Size.Height = _SizeMax.Height * _Tab_Lines.Count + 10;

            // Set the value of e.ToolTipSize
            e.ToolTipSize = r_Size.ToSize();
        }

        // OnDraw
        public void OnDraw(object sender, DrawToolTipEventArgs e)
        {
            // Fill the background
            using (System.Drawing.SolidBrush p_Brush = new System.Drawing.SolidBrush(this.BackColor))
            {
                e.Graphics.FillRectangle(p_Brush, e.Bounds);
            }

            // Draw the border
            e.DrawBorder();

            // Draw text
            Point p_Point;
            int i = 0;
            foreach (string[] s in _Tab_Lines)
            {
                // Rows are spaced by the single tallest row height and start at _Margin from the
                // top-left.
                p_Point = new Point(_Margin, _Margin + (int)_SizeMax.Height * i);
                e.Graphics.DrawString(s[0], _Font[0], Brushes.Black, p_Point);

                // Title rows draw only their first column.
                if (!string.IsNullOrEmpty(s[1]))
                {
                    // The second column starts 4 px after the widest first column, so values line
                    // up across rows.
                    p_Point = new Point(_Margin + (int)_WidthMax_Col[0] + 4, _Margin + (int)_SizeMax.Height * i);
                    e.Graphics.DrawString(s[1], _Font[1], Brushes.Black, p_Point);
                }

                i++;
            }
        }

        #endregion
    }
}
