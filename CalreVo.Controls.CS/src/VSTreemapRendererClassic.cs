/*
 * Paints a VSTreemap into an off-screen bitmap sized to the control's client area, which callers
 * read through BufferBitmap after Draw. Draw rebuilds the bitmap and its Graphics on each call and
 * clears them to white. It then paints the header titles, asks the treemap to prepare its slices,
 * and draws group slices and ending slices, followed by the map border and the status message.
 * Label text is black or white depending on the background brightness. A body label that does not
 * fit sets a hide flag on its group, or on the treemap at top level, so sibling slices drawn after
 * it skip their labels. CalculateHeaderSize measures the title and subtitle on a scratch bitmap.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Linq;

namespace CalreVo.Controls
{
    public class VSTreemapRendererClassic
    {
        #region Variables

        private VSTreemap _oTreemap;
        /// <summary>
        /// Graphics bound to _BufferBitmap. Draw replaces both together, so this Graphics never
        /// outlives its bitmap.
        /// </summary>
        private Graphics _BufferGraphics;
        private Bitmap _BufferBitmap;

        /// <summary>
        /// Header labels stay on one line and are centred vertically. Body labels start at the top
        /// left and may wrap, but with LineLimit only whole lines are laid out.
        /// </summary>
        private StringFormat _Header_StringFormat;
        private StringFormat _Body_StringFormat;

        #endregion

        #region Properties

        public Bitmap BufferBitmap
        {
            get
            {
                return _BufferBitmap;
            }
        }

        #endregion

        #region Constructor / Destructor

        /// <summary>
        /// The first buffer uses the client size at construction time, and Draw rebuilds it so
        /// later resizes are picked up. new Bitmap throws if either dimension is zero.
        /// </summary>
        public VSTreemapRendererClassic(VSTreemap p_oTreemap)
        {
            _oTreemap = p_oTreemap;

            // Buffer
            _BufferBitmap = new Bitmap(_oTreemap.ClientRectangle.Width, _oTreemap.ClientRectangle.Height);
            _BufferGraphics = Graphics.FromImage(_BufferBitmap);

            // Space between letters
            _Header_StringFormat = new StringFormat();
            _Header_StringFormat.Trimming = StringTrimming.Character;
            _Header_StringFormat.FormatFlags = StringFormatFlags.NoWrap;
            _Header_StringFormat.Alignment = StringAlignment.Near;
            _Header_StringFormat.LineAlignment = StringAlignment.Center;

            _Body_StringFormat = new StringFormat();
            _Body_StringFormat.Trimming = StringTrimming.Character;
            _Body_StringFormat.FormatFlags = StringFormatFlags.LineLimit;
            _Body_StringFormat.Alignment = StringAlignment.Near;
            _Body_StringFormat.LineAlignment = StringAlignment.Near;
        }

        ~VSTreemapRendererClassic()
        {
            _BufferGraphics.Dispose();
            _BufferBitmap.Dispose();
        }

        #endregion

        #region Proc

        public void Draw()
        {
            // Buffer
            _BufferGraphics.Dispose();
            _BufferBitmap.Dispose();
            _BufferBitmap = new Bitmap(_oTreemap.ClientRectangle.Width, _oTreemap.ClientRectangle.Height);
            _BufferGraphics = Graphics.FromImage(_BufferBitmap);

            // Clear background
            _BufferGraphics.Clear(System.Drawing.Color.White);

            // Draw the map
            f_Draw_Control(_BufferGraphics);
        }

        /// <summary>
        /// The width is the wider of title and subtitle, and the height is their sum, both rounded
        /// up. Example: a title of 120.4 by 25.2 and a subtitle of 90 by 20 give 121 by 46. As a
        /// side effect, this updates the Width and Height cached on both labels.
        /// </summary>
        public Size CalculateHeaderSize()
        {
            float p_Width = 0;
            float p_Height = 0;

            Bitmap p_BufferBitmap = new Bitmap(_oTreemap.ClientRectangle.Width, _oTreemap.ClientRectangle.Height);
            Graphics p_BufferGraphics = Graphics.FromImage(p_BufferBitmap);
            Size r_Result = new Size();

            _oTreemap.Title.CalculateSize(p_BufferGraphics);
            _oTreemap.SubTitle.CalculateSize(p_BufferGraphics);
            p_Width = _oTreemap.Title.Width;
            p_Height = _oTreemap.Title.Height;

            p_Width = Math.Max(p_Width, _oTreemap.SubTitle.Width);
            p_Height += _oTreemap.SubTitle.Height;

            r_Result.Width = Convert.ToInt32(Math.Ceiling(p_Width));
            r_Result.Height = Convert.ToInt32(Math.Ceiling(p_Height));

            p_BufferGraphics.Dispose();
            p_BufferBitmap.Dispose();

            return r_Result;
        }

        #endregion

        #region Function

        /// <summary>
        /// The order of steps matters. The title is painted first, and Initialize_Before_Drawing
        /// runs before Slices is read. The border and the status message come last so they sit on
        /// top of the slices. Any exception stops the remaining steps and is swallowed, which
        /// leaves a partly drawn image.
        /// </summary>
        private void f_Draw_Control(Graphics g)
        {
            try
            {
                // Draw the Header
                f_Draw_Title(g);

                // Initialize_Before_Drawing
                _oTreemap.Initialize_Before_Drawing();

                if (_oTreemap.Slices != null)
                {
                    foreach (VSTreemapSlice p_Slice in _oTreemap.Slices)
                    {
                        // Slices whose node is neither a group nor an ending node are skipped.
                        if (p_Slice.Node.IsGroup)
                        {
                            // Draw the group Slices
                            f_Draw_Group(g, p_Slice);
                        }
                        else if (p_Slice.Node.IsEnding)
                        {
                            // Draw the ending Slices
                            f_Draw_Slice(g, p_Slice);
                        }
                    }
                }

                // Draw border
                f_Draw_MapBorder(g);

                // Draw the StatusMessage
                f_Draw_MessageStatus(g);
            }
            catch (Exception)
            {
                // catch silently, don't care if something goes wrong while we are drawing
            }
        }

        /// <summary>
        /// The title rectangle has the measured HeaderTextSize and is centred horizontally in
        /// HeaderBounds. It is aligned to the left of HeaderBounds when the control is narrower
        /// than the text. Example: HeaderBounds with X 0 and width 400 and a text width of 200 give
        /// X 100.
        /// </summary>
        private void f_Draw_Title(Graphics g)
        {
            StringFormat p_Format = new StringFormat();
            Rectangle p_Rect = new Rectangle(0, 0, _oTreemap.HeaderTextSize.Width, _oTreemap.HeaderTextSize.Height);

            if (_oTreemap.Width < _oTreemap.HeaderTextSize.Width)
            {
                p_Rect.X = _oTreemap.HeaderBounds.X;
            }
            else
            {
                p_Rect.X = _oTreemap.HeaderBounds.X + (_oTreemap.HeaderBounds.Width - _oTreemap.HeaderTextSize.Width) / 2;
            }
            p_Rect.Y = _oTreemap.HeaderBounds.Y;

            p_Format.Alignment = StringAlignment.Center;
            p_Format.LineAlignment = StringAlignment.Near;
            p_Format.Trimming = StringTrimming.EllipsisCharacter;
            p_Format.FormatFlags = StringFormatFlags.NoWrap;

            g.DrawString(_oTreemap.Title.Text, _oTreemap.Title.Font, new SolidBrush(_oTreemap.Title.ForeColor), p_Rect, p_Format);
            if (_oTreemap.SubTitle.Text.Length > 0)
            {
                // The subtitle reuses the title rectangle, moved down by the title height plus the
                // subtitle's TopPadding, with its height reduced by the same amount.
                p_Rect.Y += (int)(_oTreemap.Title.Height + _oTreemap.SubTitle.TopPadding);
                p_Rect.Height -= (int)(_oTreemap.Title.Height + _oTreemap.SubTitle.TopPadding);
                g.DrawString(_oTreemap.SubTitle.Text, _oTreemap.SubTitle.Font, new SolidBrush(_oTreemap.SubTitle.ForeColor), p_Rect, p_Format);
            }
        }

        private void f_Draw_MessageStatus(Graphics g)
        {
            // Nothing is drawn for null, empty or whitespace-only text. Otherwise the text is
            // drawn as one line in FooterBounds, with an ellipsis if it is cut.
            if (string.IsNullOrWhiteSpace(_oTreemap.StatusMessage.Text)) { return; };

            StringFormat p_Format = new StringFormat();

            p_Format.Alignment = StringAlignment.Near;
            p_Format.LineAlignment = StringAlignment.Near;
            p_Format.Trimming = StringTrimming.EllipsisCharacter;
            p_Format.FormatFlags = StringFormatFlags.NoWrap;

            g.DrawString(_oTreemap.StatusMessage.Text, _oTreemap.StatusMessage.Font, new SolidBrush(_oTreemap.StatusMessage.ForeColor), _oTreemap.FooterBounds, p_Format);
        }

        private void f_Draw_MapBorder(Graphics g)
        {
            // The 2-pixel pen is centred on the edge of MapBounds.
            using (Pen p_Pen = new Pen(_oTreemap.MapBorderColor, 2))
            {
                g.DrawRectangle(p_Pen, _oTreemap.MapBounds);
            }
        }

        /// <summary>
        /// The two size checks are independent. The header band and its label need a large enough
        /// header rectangle, while the outer border needs a large enough whole slice.
        /// </summary>
        private void f_Draw_Group(Graphics g, VSTreemapSlice p_Slice)
        {
            // Get associated Level
            VSTreemapLevel p_Level = _oTreemap.GetLevelFromSlice(p_Slice);

            // Get next Level
            VSTreemapLevel p_NextLevel = _oTreemap.GetNextLevel(p_Level);

            // Do not draw if too small
            if (_oTreemap.RectangleIsLargeEnough(p_Slice.Header.Rect))
            {
                // Header

                Color p_HeaderColor;
                // A selected group uses the level's SelectedBackColor for its header instead of
                // HeaderBackColor.
                if (p_Slice.Selected)
                {
                    p_HeaderColor = p_Level.ColorTable.SelectedBackColor;
                }
                else
                {
                    p_HeaderColor = p_Level.ColorTable.HeaderBackColor;
                }

                // Background
                using (SolidBrush p_Brush = new SolidBrush(p_HeaderColor))
                {
                    g.FillRectangle(p_Brush, p_Slice.Header.Rect);
                }

                // Separator line
                using (Pen p_Pen = new Pen(p_NextLevel.ColorTable.BorderColor, 1))
                {
                    g.DrawLine(p_Pen, p_Slice.Body.TopLeft, p_Slice.Body.TopRight);
                }

                // true selects the header rule for the text color in f_Draw_Label.
                f_Draw_Label(g, p_Slice.Header, p_Level.Font, true, p_HeaderColor, _Header_StringFormat);
            }

            // Do not draw if too small
            if (_oTreemap.RectangleIsLargeEnough(p_Slice.Rect))
            {
                // Slice border
                using (Pen p_Pen = new Pen(p_Level.ColorTable.BorderColor, p_Level.BorderWidth))
                {
                    g.DrawRectangle(p_Pen, p_Slice.Rect);
                }
            }
        }

        private void f_Draw_Slice(Graphics g, VSTreemapSlice p_Slice)
        {
            // Get associated Level
            VSTreemapLevel p_Level = _oTreemap.GetLevelFromSlice(p_Slice);

            // Ending slices that fail this check get no fill, border or label at all.
            if (!_oTreemap.RectangleIsLargeEnough(p_Slice.Rect))
            {
                return;
            }

            bool p_IsHiddenBody = false;

            Color p_BackColor;
            if (p_Slice.Selected)
            {
                p_BackColor = p_Level.ColorTable.SelectedBackColor;
            }
            else
            {
                // Unselected ending slices use their own BackColor.
                p_BackColor = p_Slice.BackColor;
            }

            // Background
            using (SolidBrush p_Brush = new SolidBrush(p_BackColor))
            {
                g.FillRectangle(p_Brush, p_Slice.Rect);
            }

            // Slice border
            using (Pen p_Pen = new Pen(p_Level.ColorTable.BorderColor, p_Level.BorderWidth))
            {
                g.DrawRectangle(p_Pen, p_Slice.Rect);
            }

            // See if we have to hide its content because other Slices include information that take up more space than the rectangle
            if (p_Slice.Node.GroupNode == null)
            {
                p_IsHiddenBody = p_Slice.Node.Treemap.i_IsHiddenBody;
            }
            else
            {
                p_IsHiddenBody = p_Slice.Node.GroupNode.IsHiddenBody;
            }

            // Draw the item if it can fit
            if (!p_IsHiddenBody)
            {
                // Once one label in the group fails to fit, the shared flag is set. Slices drawn
                // later in the same group then show no label, even if theirs would fit, while
                // slices drawn earlier keep theirs.
                if (!f_Draw_Label(g, p_Slice.Body, p_Level.Font, false, p_BackColor, _Body_StringFormat))
                {
                    if (p_Slice.Node.GroupNode == null)
                    {
                        p_Slice.Node.Treemap.i_IsHiddenBody = true;
                    }
                    else
                    {
                        p_Slice.Node.GroupNode.IsHiddenBody = true;
                    }
                }
            }
        }

        /// <summary>
        /// Returns false only when the box is too short for one line, or when the first three
        /// characters of the chosen text do not fit. An empty label counts as drawn and returns
        /// true.
        /// </summary>
        private bool f_Draw_Label(Graphics g, VSTreemapBox p_Box, Font p_Font, bool p_PaintItBlack, Color p_BackColor, StringFormat p_Format)
        {
            int f_BRIGHT_THRESHOLD = 127;

            if (p_Box.Label.Length == 0)
            {
                return true;
            }

            // Height too small
            if (p_Box.Height - 2 < p_Font.Height)
            {
                return false;
            }

            string p_Txt = p_Box.Label;

            // Some item have lite text, try to use it if we can't draw the text
            if (p_Box.LabelLite.Count > 0)
            {
                if (!p_Box.CanDrawText(g, p_Font, p_Txt))
                {
                    // Variants are tried from longest to shortest. If none fits, p_Txt keeps the
                    // last one tried, which is the shortest.
                    foreach (string w_LabelLite in p_Box.LabelLite.OrderByDescending(w_LabelLite => w_LabelLite.Length))
                    {
                        p_Txt = w_LabelLite;

                        if (p_Box.CanDrawText(g, p_Font, w_LabelLite))
                        {
                            break;
                        }
                    }
                }
            }

            // Use as many lines as possible
            if (p_Txt.Contains(Environment.NewLine))
            {
                // The first line is always kept. Later lines are appended only up to the first one
                // that does not fit, so any lines after it are dropped even if they would fit.
                string[] p_Tab = p_Txt.Split(new string[] { Environment.NewLine }, StringSplitOptions.None);
                p_Txt = p_Tab[0];

                for (int i = 1; i < p_Tab.Length; i++)
                {
                    if (!p_Box.CanDrawText(g, p_Font, p_Tab[i]))
                    {
                        break;
                    }

                    p_Txt = p_Txt + Environment.NewLine + p_Tab[i];
                }
            }

            // Width too small :
            //-at first only testing this to see if the rectangle size is too small.  Then, once this failure was added in the chain of tests, 
            //it was discovered that a degradation in drawing was happening on items with very short names, like "Y", while the text would still overflow.  
            //This is because sometimes it reaches this part of the method without lite labels
            string p_TxtTest;
            // Only the first three characters, or the whole text if it is shorter, must fit. The
            // rest is cut by the format's character trimming.
            if (p_Txt.Length < 3)
            {
                p_TxtTest = p_Txt;
            }
            else
            {
                p_TxtTest = p_Txt.Substring(0, 3);
            }
            if (!p_Box.CanDrawText(g, p_Font, p_TxtTest))
            {
                return false;
            }

            Color p_ForeColor;
            // With a threshold of 127, headers get white text only below 127, and body labels get
            // black text only above 127. So a brightness of exactly 127 gives black header text
            // but white body text.
            if (p_PaintItBlack == true)
            {
                if (f_GetBrightness(p_BackColor) < f_BRIGHT_THRESHOLD)
                {
                    p_ForeColor = Color.White;
                }
                else
                {
                    p_ForeColor = Color.Black;
                }
            }
            else
            {
                if (f_GetBrightness(p_BackColor) > f_BRIGHT_THRESHOLD)
                {
                    p_ForeColor = Color.Black;
                }
                else
                {
                    p_ForeColor = Color.White;
                }
            }

            // Label text
            using (SolidBrush p_Brush = new SolidBrush(p_ForeColor))
            {
                // The text is drawn one pixel inside each edge of the box.
                g.DrawString(p_Txt, p_Font, p_Brush, Rectangle.Inflate(p_Box.Rect, -1, -1), p_Format);
            }

            return true;
        }

        /// <summary>
        /// Brightness is the square root of the weighted squares of R, G and B, using weights
        /// 0.299, 0.587 and 0.114, truncated to an int from 0 to 255. Example: pure red gives about
        /// 139, which counts as bright.
        /// </summary>
        int f_GetBrightness(Color p_Color)
        {
            return (int)Math.Sqrt(p_Color.R * p_Color.R * 0.299 + p_Color.G * p_Color.G * 0.587 + p_Color.B * p_Color.B * 0.114);
        }

        #endregion
    }
}
