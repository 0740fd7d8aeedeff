/*
 * Draws a pivot-style cube grid into a WPF DrawingContext: the white corner with per-level sort
 * arrows, the header boxes of each axis, and the data cells read from the cube's ReportTable.
 * Every drawing path ends in Draw_Box, which fills a rectangle and strokes all, some or none of
 * its sides, and the header and data methods add text, images or arrows on top. Data cells are
 * drawn through one reusable cell object, created at construction with the cube's default size,
 * font and alignment and refilled for each value. Callers pass an origin point, and axis offsets
 * and sizes come from the cube's RowAxis and ColumnAxis.
 */
using System;
using System.Windows;
using System.Windows.Media;
using System.Data;
using ReflexClient.Common;
using System.Linq;

namespace ReflexClient.Controles.Cube {
    /// <summary>
    /// Fonctions de dessin du cube, organisés autour d'une classe principale: vswCubeRenderer qui exploite les méthodes de ses composants
    /// </summary>
    public class vswCubeRenderer {
        #region  Variables locales 

        /// <summary>
        /// Objet vswCube, cube affiché
        /// </summary>
        private vswCube m_Cube;
        /// <summary>
        /// Objet vswCubeCell correspondant à la cellule courante du cube
        /// </summary>
        private vswCubeCell m_Cell;

        #endregion

        #region  Constructeur de la classe 

        /// <summary>
        /// Constructeur de la classe
        /// </summary>
        /// <param name="p_Cube">Le cube auquel ce renderer est applqué</param>
        public vswCubeRenderer(vswCube p_Cube) {
            m_Cube = p_Cube;
            // Created once here so the data drawing reuses a single cell for every value; m_Cube
            // must already be set because the cell's defaults are read from it.
            m_Cell = GetNewCell();
        }
        #endregion

        #region Fonctions Publiques

        /// <summary>
        /// Builds a cell with the cube's current cell size, typeface and font size, text
        /// right-aligned and vertically centred, at position 0,0 and with no border sides; callers
        /// then move and fill it.
        /// </summary>
        public vswCubeCell GetNewCell() {
            return new vswCubeCell {
                Width = m_Cube.CellWidth,
                Height = m_Cube.CellHeight,
                X = 0,
                Y = 0,
                AlignmentX = AlignmentX.Right,
                AlignmentY = AlignmentY.Center,
                Typeface = m_Cube.Typeface,
                FontSize = m_Cube.FontSize,
                BorderVisible = ReflexClient.Common.eCubeSide.None
            };
        }

        /// <summary>
        /// Dessine le coin et les fleches de tri du Header du cube
        /// </summary>
        /// <param name="dc">Le drawingContext d'affichage</param>
        /// <param name="p_Origin">La position d'origine des headers</param>
        public void Draw_Corner(DrawingContext dc, Point p_Origin) {
            // The corner box spans the row headers' total width and the column headers' total
            // height, so it fills the top-left area where the two axes meet.
            vswCubeBox vl_CornerBox = new vswCubeBox();
            vl_CornerBox.BackColor = Colors.White;
            vl_CornerBox.BorderColor = Colors.Black;
            vl_CornerBox.Rect = new Rect(p_Origin.X, p_Origin.Y, m_Cube.RowAxis.Width, m_Cube.ColumnAxis.Height);
            Draw_Box(dc, vl_CornerBox);
            // Arrow positions start at the origin shifted by the axis offsets and move right one
            // row level at a time.
            int y = (int)p_Origin.Y + m_Cube.ColumnAxis.Y;
            int x = (int)p_Origin.X + m_Cube.RowAxis.X;
            int vl_Offset = 0;
            // Row levels occupy the last NbLevels of three slots, so with two levels the loop
            // visits slots 1 and 2 only.
            for(int i = 3 - m_Cube.RowAxis.NbLevels; i < 3; i++) {
                var sortArrows = default(vswCubeSortArrows);
                // An arrow is drawn over a level only when all three of its SortValue entries are
                // null or empty; otherwise nothing is drawn but the level's width is still added
                // to x.
                if(String.IsNullOrEmpty(m_Cube.RowAxisLevel[i].SortValue[0]) && String.IsNullOrEmpty(m_Cube.RowAxisLevel[i].SortValue[1]) && String.IsNullOrEmpty(m_Cube.RowAxisLevel[i].SortValue[2])) {
                    sortArrows = new vswCubeSortArrows();
                    // Only slot i of LevelSort is set, to -1 for a descending sort or 1 otherwise,
                    // and NbLevels is 1, so Draw_SortArrow draws one unlabelled arrow centred over
                    // this level.
                    sortArrows.LevelSort[i] = (sbyte)(m_Cube.RowAxisLevel[i].DescendingSort ? -1 : 1);
                    sortArrows.Rect = new Rect(x, y, m_Cube.RowAxis.Level[i].Width + vl_Offset, m_Cube.ColumnAxis.Height);
                    sortArrows.NbLevels = 1;
                    Draw_SortArrow(dc, sortArrows);
                }
                x += m_Cube.RowAxis.Level[i].Width + vl_Offset;
            }
        }

        /// <summary>
        /// Trace un Axe
        /// </summary>
        /// <param name="dc">Drawing Context</param>
        /// <param name="p_Axis">Axe à tracer</param>
        public void Draw_Axis(DrawingContext dc, vswCubeAxis p_Axis) {
            // Headers are drawn in list order; Draw_Header itself skips invisible ones.
            for(int i = 0; i < p_Axis.Headers.Count; i++) {
                Draw_Header(dc, p_Axis.Headers[i]);
            }
        }

        /// <summary>
        /// Trace un Header
        /// </summary>
        /// <param name="dc">Drawing context</param>
        /// <param name="p_Header">Header à tracer</param>
        private void Draw_Header(DrawingContext dc, vswCubeHeader p_Header) {
            // An invisible header draws nothing at all.
            if(p_Header.Visible) {
                // vl_Index counts levels from the axis' first used level, so it is 0 at
                // FirstLevelndex and is passed to the bounds setters as the relative position,
                // while j stays the absolute level slot.
                int vl_Index = -1;
                for(int j = p_Header.Axis.FirstLevelndex; j <= 2; j++) {
                    vl_Index++;
                    // A level with sub-levels draws one box per sub-group instead of the group's
                    // own box.
                    if(p_Header.Axis.Level[j].NbSubLevels > 0) {
                        for(int vl_SubLevelIndex = 0; vl_SubLevelIndex < p_Header.Axis.Level[j].NbSubLevels; vl_SubLevelIndex++) {
                            // A span of zero means the sub-group is not drawn for this header, so
                            // no bounds or borders are set for it.
                            if(p_Header.Group[j].SubGroup[vl_SubLevelIndex].Span > 0) {
                                p_Header.SetBoxBounds_SubLevel(p_Header.Group[j].SubGroup[vl_SubLevelIndex].Box, j, vl_Index, vl_SubLevelIndex);
                                // Every sub-level but the last leaves out its bottom edge so
                                // stacked sub-levels read as one block; the last one closes it.
                                if(vl_SubLevelIndex != p_Header.Axis.Level[j].NbSubLevels - 1) {
                                    p_Header.Group[j].SubGroup[vl_SubLevelIndex].Box.BorderVisible = eCubeSide.All ^ eCubeSide.Bottom;
                                }
                                else {
                                    p_Header.Group[j].SubGroup[vl_SubLevelIndex].Box.BorderVisible = eCubeSide.All;
                                }
                                // Selection is cleared before drawing, so header boxes from this
                                // path never get the thick selected outline.
                                p_Header.Group[j].SubGroup[vl_SubLevelIndex].Box.Selected = false;
                                // Past the first sub-level, a blank label also removes the top
                                // edge, merging the box with the one above; XOR clears Top here
                                // because both values set above include it.
                                if(vl_SubLevelIndex > 0) {
                                    if(string.IsNullOrWhiteSpace(p_Header.Group[j].SubGroup[vl_SubLevelIndex].Text)) {
                                        p_Header.Group[j].SubGroup[vl_SubLevelIndex].Box.BorderVisible = p_Header.Group[j].SubGroup[vl_SubLevelIndex].Box.BorderVisible ^ eCubeSide.Top;
                                    }
                                }
                                Draw_HeaderBox(dc, p_Header.Group[j].SubGroup[vl_SubLevelIndex].Box);
                            }
                        }
                    }
                    else if(p_Header.Group[j].Span > 0) {
                        // Without sub-levels the group's own box is drawn, and only when its span
                        // is positive.
                        p_Header.SetBoxBounds(p_Header.Group[j].Box, j, vl_Index);
                        // Only row headers adjust borders here; column header boxes keep whatever
                        // BorderVisible they already have.
                        if(p_Header.Axis.Dimension == eCubeDimension.Row) {
                            // Slot 2 is the innermost row level and closes its bottom edge; outer
                            // levels leave it open so a group spanning several rows shows no inner
                            // lines.
                            if(j == 2) {
                                p_Header.Group[j].Box.BorderVisible = eCubeSide.All;
                            }
                            else {
                                p_Header.Group[j].Box.BorderVisible = eCubeSide.All ^ eCubeSide.Bottom;
                            }
                            // For a calculated header whose Calc.Level is j and j is past the
                            // first level, the top edge is removed. Example: FirstLevelndex 0 and
                            // Calc.Level 1 drop Top at j = 1 and keep it at j = 0.
                            if(j > p_Header.Axis.FirstLevelndex) {
                                if(p_Header.IsLevelCalc && p_Header.Calc.Level == j) {
                                    p_Header.Group[j].Box.BorderVisible = p_Header.Group[j].Box.BorderVisible ^ eCubeSide.Top;
                                }
                            }
                        }
                        p_Header.Group[j].Box.Selected = false;
                        Draw_HeaderBox(dc, p_Header.Group[j].Box);
                    }
                }
            }
        }

        /// <summary>
        /// Dessine l'intérieur du Cube
        /// </summary>
        /// <param name="dc">Drawing Context</param>
        /// <param name="p_Origin">Position d'origine des données</param>
        public void Draw_DataCells(DrawingContext dc, Point p_Origin) {
            // Draws every row of ReportTable; with an empty table the end index is -1, the row
            // loop does not run and only the closing lines are drawn.
            Draw_DataCells(dc, p_Origin, 0, m_Cube.ReportTable.Rows.Count - 1);

        }

        /// <summary>
        /// Dessine l'intérieur du Cube
        /// </summary>
        /// <param name="dc">Drawing Context</param>
        /// <param name="p_Origin">Position d'origine des données</param>
        /// <param name="p_StartIndex">1ère ligne des Headers de ligne à dessiner</param>
        /// <param name="p_EndIndex">Dernière ligne des Headers de ligne à dessiner</param>
        private void Draw_DataCells(DrawingContext dc, Point p_Origin, int p_StartIndex, int p_EndIndex) {
            int i = 0;
            int vl_LastRowIndex = -1;
            System.Data.DataRow l_DataRow = null;
            String vl_Images = null;
            string[] vl_ImagesList = new string[] {};
            int vl_LastImageIndex;
            int col, rowindex, valindex = -1;
            // vl_X and vl_Y are the top-left of the data area, and vl_MaxX is its right edge,
            // where every horizontal separator ends.
            int vl_X = (int)p_Origin.X + m_Cube.ColumnAxis.X;
            int vl_Y = (int)p_Origin.Y + m_Cube.RowAxis.Y, vl_MaxX = vl_X + m_Cube.ColumnAxis.Width, vl_MaxY;
            int vl_Value;
            string[] l_Tab2;

            // One 1-pixel black pen is shared by all separator lines.
            Pen vl_BlackPen = new Pen(new SolidColorBrush(Colors.Black), 1);

            // The end index is clamped to the last table row, so an end index past the table stops
            // at its last row.
            for(rowindex = p_StartIndex; rowindex <= Math.Min(p_EndIndex, m_Cube.ReportTable.Rows.Count - 1); rowindex++){
                // Hidden rows neither draw nor advance vl_Y, so visible rows stack without gaps.
                if(m_Cube.RowAxis[rowindex].Visible) {
                    // Counts visible rows drawn so far; it is 0 for the first one.
                    vl_LastRowIndex++;

                    /* récupération des images pour les données de la ligne */
                    l_DataRow = m_Cube.ReportTable.Rows[rowindex];
                    // Only Y and Height change per row; X, Width, text, format and images are set
                    // for each value below.
                    m_Cell.Y = vl_Y;
                    m_Cell.Height = m_Cube.RowAxis[rowindex].Height;
                    // The Graph column holds one entry per value column, separated by '!', each as
                    // 'imageIndex:value'; a DBNull gives null through 'as string', so it is
                    // treated like an empty string and the row has no images.
                    vl_Images = l_DataRow["Graph"] as string;
                    if(vl_Images == null || vl_Images.Length == 0) {
                        vl_ImagesList = new string[] { }; ;
                        vl_LastImageIndex = -1;
                    }
                    else {
                        vl_ImagesList = vl_Images.Split('!');
                        // Example: '2:40!-1:-1' splits into two entries and gives
                        // vl_LastImageIndex 1, so value columns 0 and 1 read an entry and later
                        // ones get none.
                        vl_LastImageIndex = vl_ImagesList.GetUpperBound(0);
                    }
                    /* Affichage des données d'une ligne sauf Graph */
                    for(col = 12; col < m_Cube.ReportTable.Columns.Count; col++) {
                        valindex = col - 12;
                        if(m_Cube.ColumnAxis[valindex].Visible) {
                            // The cell's X is the data area's left edge plus the column's own
                            // offset.
                            m_Cell.X = vl_X + m_Cube.ColumnAxis[valindex].X;
                            m_Cell.Width = m_Cube.ColumnAxis[valindex].Width;
                            if(Convert.IsDBNull(l_DataRow[col])) {
                                m_Cell.Text = "";
                            }
                            else {
                                m_Cell.Text = l_DataRow[col].ToString();
                            }
                            // Format runs before style, and both before the image step below, so
                            // that step works on the formatted and styled cell.
                            m_Cube.Set_Format_Cell(ref m_Cell, rowindex, valindex);
                            m_Cube.Set_Style_Cell(ref m_Cell, rowindex, valindex);
                            /* Gestion des Images et barres de progression */
                            if(valindex <= vl_LastImageIndex) {
                                // Example: entry '2:40' sets LeftImageIndex 2 and value 40; with
                                // Progression highlighting BarValue becomes 40, with Colorisation
                                // the value goes to Set_Colorisation_Cell, which is given the
                                // table column col rather than valindex. An entry that is not two
                                // integers makes int.Parse throw.
                                l_Tab2 = vl_ImagesList[valindex].Split(':');
                                m_Cell.LeftImageIndex = int.Parse(l_Tab2[0]);
                                vl_Value = int.Parse(l_Tab2[1]);
                                // A value of -1 or below means no bar or colour step for this
                                // cell, while the image index set above still applies.
                                if(vl_Value > -1) {
                                    switch(m_Cube.HighlightType) {
                                        case eCubeHighlightType.Progression:
                                            m_Cell.BarValue = vl_Value;
                                            break;
                                        case eCubeHighlightType.Colorisation:
                                            m_Cube.Set_Colorisation_Cell(ref m_Cell, rowindex, col, vl_Value);
                                            break;
                                    }
                                }
                            }
                            else {
                                // Columns beyond the Graph entries get no image and no bar.
                                m_Cell.LeftImageIndex = -1;
                                m_Cell.BarValue = -1;
                            }
                            Draw_Cell(dc, m_Cell);
                        }
                    }
                    // A separator goes along the top edge of each visible row except the first.
                    if(vl_LastRowIndex > 0) {
                        dc.DrawLine(vl_BlackPen, new Point(vl_X, vl_Y), new Point(vl_MaxX, vl_Y));
                    }
                    vl_Y += m_Cube.RowAxis[rowindex].Height;
                }
            }
            // Closing line under the last visible row; vl_Y is now the bottom of the drawn rows.
            dc.DrawLine(vl_BlackPen, new Point(vl_X, vl_Y), new Point(vl_MaxX, vl_Y));
            /* Affichage des dernières lignes verticales clôture à droite */
            vl_X = (int)p_Origin.X + m_Cube.ColumnAxis.X;
            vl_Y = (int)p_Origin.Y + m_Cube.RowAxis.Y;
            vl_MaxY = vl_Y + m_Cube.RowAxis.Height;
            // vl_LastImageIndex is reused from here on as a counter of visible value columns.
            vl_LastImageIndex = -1;
            for(col = 12; col < m_Cube.ReportTable.Columns.Count; col++) {
                valindex = col - 12;
                if(m_Cube.ColumnAxis[valindex].Visible) {
                    vl_LastImageIndex++;
                    // As with rows, a vertical line goes on the left edge of each visible column
                    // except the first, and one more after the loop closes the right edge; the
                    // lines span RowAxis.Height.
                    if(vl_LastImageIndex > 0) {
                        dc.DrawLine(vl_BlackPen, new Point(vl_X, vl_Y), new Point(vl_X, vl_MaxY));
                    }
                    vl_X += m_Cube.ColumnAxis[valindex].Width;
                }
            }
            dc.DrawLine(vl_BlackPen, new Point(vl_X, vl_Y), new Point(vl_X, vl_MaxY));
        }

        /// <summary>
        /// Dessine une cellule du cube
        /// </summary>
        /// <param name="dc">Drawing Context</param>
        /// <param name="p_Cell">Cellule à afficher</param>
        public void Draw_Cell(DrawingContext dc, vswCubeCell p_Cell) {
            // Background and borders come first, then the cell draws its own content on top.
            Draw_Box(dc, p_Cell);
            p_Cell.Draw(dc);
        }

        /// <summary>
        /// Dessine une boite du cube
        /// </summary>
        /// <param name="dc">Drawing Context</param>
        /// <param name="p_Box">Boite à afficher</param>
        public void Draw_Box(DrawingContext dc, vswCubeBox p_Box) {
            // A selected box ignores BorderVisible: it is inset by 1 on each side and outlined
            // with a 3-pixel pen in SelectedBorderColor, filled with BackColor unless that is
            // transparent. Example: a 100x20 box at 0,0 is drawn as 98x18 at 1,1.
            if(p_Box.Selected) {
                Pen pen = new Pen(new SolidColorBrush(p_Box.SelectedBorderColor), 3);
                Rect rect;
                if(p_Box.BackColor.Equals(System.Windows.Media.Colors.Transparent)) {
                    rect = new Rect(p_Box.Rect.X + 1, p_Box.Rect.Y + 1, p_Box.Rect.Width - 2, p_Box.Rect.Height - 2);
                    dc.DrawRectangle(null, pen, rect);
                }
                else {
                    rect = new Rect(p_Box.Rect.X + 1, p_Box.Rect.Y + 1, p_Box.Rect.Width - 2, p_Box.Rect.Height - 2);
                    dc.DrawRectangle(new SolidColorBrush(p_Box.BackColor), pen, rect);
                }
            }
            else {
                // With all sides visible and a border colour that differs from the fill, one
                // stroked rectangle does the job and the method returns; if the two colours match,
                // it falls through to the fill-only branch below.
                if(p_Box.BorderVisible == eCubeSide.All) {
                    /* Affichage box avec Rect seul */
                    if(!p_Box.BorderColor.Equals(p_Box.BackColor)) {
                        Pen vl_Pen = new Pen(new SolidColorBrush(p_Box.BorderColor), 1);
                        if(!p_Box.BackColor.Equals(System.Windows.Media.Colors.Transparent)) {
                            dc.DrawRectangle(new SolidColorBrush(p_Box.BackColor), vl_Pen, p_Box.Rect);
                        }
                        else {
                            dc.DrawRectangle(null, vl_Pen, p_Box.Rect);
                        }
                        return;
                    }
                }

                // Partial borders: the fill is drawn first, then only the flagged sides as 1-pixel
                // lines, so the lines stay on top of the fill.
                if(p_Box.BorderVisible != eCubeSide.None) {
                    if(!p_Box.BorderColor.Equals(p_Box.BackColor)) {
                        if(!p_Box.BackColor.Equals(System.Windows.Media.Colors.Transparent)) {
                            dc.DrawRectangle(new SolidColorBrush(p_Box.BackColor), null, p_Box.Rect);
                        }
                        Pen vl_Pen = new Pen(new SolidColorBrush(p_Box.BorderColor), 1);
                        if(p_Box.BorderVisible.HasFlag(eCubeSide.Left))
                            dc.DrawLine(vl_Pen, new Point(p_Box.Rect.Left, p_Box.Rect.Top), new Point(p_Box.Rect.Left, p_Box.Rect.Bottom));
                        if(p_Box.BorderVisible.HasFlag(eCubeSide.Top))
                            dc.DrawLine(vl_Pen, new Point(p_Box.Rect.Left, p_Box.Rect.Top), new Point(p_Box.Rect.Right, p_Box.Rect.Top));
                        if(p_Box.BorderVisible.HasFlag(eCubeSide.Right))
                            dc.DrawLine(vl_Pen, new Point(p_Box.Rect.Right, p_Box.Rect.Top), new Point(p_Box.Rect.Right, p_Box.Rect.Bottom));
                        if(p_Box.BorderVisible.HasFlag(eCubeSide.Bottom))
                            dc.DrawLine(vl_Pen, new Point(p_Box.Rect.Left, p_Box.Rect.Bottom), new Point(p_Box.Rect.Right, p_Box.Rect.Bottom));
                    }
                    else {
                        // When the border colour equals the background, only the fill is drawn.
                        if(p_Box.BackColor != System.Windows.Media.Colors.Transparent) {
                            dc.DrawRectangle(new SolidColorBrush(p_Box.BackColor), null, p_Box.Rect);
                        }
                    }
                }
                else {
                    // No sides: fill only, and a transparent box draws nothing.
                    if(!p_Box.BackColor.Equals(System.Windows.Media.Colors.Transparent)) {
                        dc.DrawRectangle(new SolidColorBrush(p_Box.BackColor), null, p_Box.Rect);
                    }
                }
            }
        }

        /// <summary>
        /// Dessine un Box de Header
        /// </summary>
        /// <param name="dc">Drawing Context</param>
        /// <param name="p_HeaderBox">Box de Header à tracer</param>
        public void Draw_HeaderBox(DrawingContext dc, vswCubeHeaderBox p_HeaderBox) {
            /* Affichage Box */
            Draw_Box(dc, p_HeaderBox);
            // Sort arrows are drawn only for row headers, and are given this box's rect so
            // Draw_SortArrow centres them along its bottom.
            if(p_HeaderBox.Group.Header.Axis.Dimension == eCubeDimension.Row) {
                /* Affichage Arrow */
                vswCubeSortArrows vl_SortArrows = p_HeaderBox.SortArrows;
                if(vl_SortArrows != null) {
                    p_HeaderBox.SortArrows.Rect = p_HeaderBox.Rect;
                    Draw_SortArrow(dc, p_HeaderBox.SortArrows);
                }
            }
            // Blank or whitespace text ends the drawing here.
            if(String.IsNullOrWhiteSpace(p_HeaderBox.Text)) return;
            /* Affichage Texte */
            FormattedText vl_Text = vswCube.GetFormattedText(p_HeaderBox.FormatText(p_HeaderBox.Text), p_HeaderBox.Typeface, p_HeaderBox.FontSize, p_HeaderBox.TextBrush);
            // GetTextPosition gives an offset inside the rect for the chosen alignment; the max
            // width and height are the room left from that offset, which keeps the text within the
            // box.
            Point vl_Position = vswCube.GetTextPosition(p_HeaderBox.Rect, vl_Text.Width, vl_Text.Height, p_HeaderBox.AlignmentX, p_HeaderBox.AlignmentY);
            vl_Text.MaxTextWidth = p_HeaderBox.Rect.Width - vl_Position.X;
            vl_Text.MaxTextHeight = p_HeaderBox.Rect.Height - vl_Position.Y;
            dc.DrawText(vl_Text, new Point(p_HeaderBox.Rect.X + vl_Position.X, p_HeaderBox.Rect.Y + vl_Position.Y));
        }

        /// <summary>
        /// Dessine les fleches de tri d'un Header\SousAxe
        /// </summary>
        /// <param name="dc">DrawingContext</param>
        /// <param name="p_Arrow">Objet vswCubeSortArrows contenant les informations de positionnement et les tris sur les sous axes d'un header</param>
        public void Draw_SortArrow(DrawingContext dc, vswCubeSortArrows p_Arrow) {
            // nCount is the number of levels with a sort direction; only those get an arrow.
            int nCount = 0;
            for(int i = 0; i < 3; i++)
                if(p_Arrow.LevelSort[i] != 0) nCount++;
            // Each arrow takes a 20x10 slot with 2 pixels between slots.
            int Arrow_Width = 20,Arrow_Height=10,Arrow_Spacing=2,Arrow_Offset=0,PosX=0,PosY=0;
            // The row of arrows is centred horizontally in Rect. Example: width 100 and two arrows
            // gives (100 - 40 - 2) / 2 = 29, so the first arrow starts 29 pixels from the left
            // edge.
            PosX = (int)(p_Arrow.Rect.Left + ((p_Arrow.Rect.Width) - (Arrow_Width * nCount) - (Arrow_Spacing * (nCount - 1))) / 2);
            // Arrows sit against the bottom of Rect.
            PosY = (int)(p_Arrow.Rect.Y + p_Arrow.Rect.Height - Arrow_Height);

            // Loop sort arrows
            for(int x = 0; x < 3; x++) {
                if(p_Arrow.LevelSort[x] != 0) {
                    string vl_Sort;
                    // With NbLevels 1 no label is drawn; with 2 or more each slot gets its own
                    // short label.
                    switch(p_Arrow.NbLevels) {
                        case 1:
                            vl_Sort = "";
                            break;
                        case 2:
                            vl_Sort = x == 1 ? global::ar.a("", 58679) : global::ar.a("", 58364);
                            break;
                        default:
                            if(x == 0)
                                vl_Sort = global::ar.a("", 58679);
                            else if(x == 1)
                                vl_Sort = global::ar.a("", 58364);
                            else
                                vl_Sort = global::ar.a("", 59573);
                            break;
                    }
                    // A label shifts the triangle 6 pixels right to leave room for the text drawn
                    // at PosX; Arrow_Offset is not reset, so it stays 6 for the later arrows of
                    // the same call.
                    if(!string.IsNullOrWhiteSpace(vl_Sort)) {
                        Arrow_Offset = 6;
                    }

                    // Create the arrow

                    // Is it an up or a down arrow?
                    PathGeometry path;
                    // LevelSort 1 draws an up triangle, any other non-zero value a down one.
                    if(p_Arrow.LevelSort[x] == 1) {
                        // Up Arrow
                        Point p1 = new Point(PosX + Arrow_Offset, PosY + (Arrow_Height - 2));
                        // Example for an up arrow at PosX 0 with no offset: base from 0,8 to 12,8
                        // and apex at 6,2, relative to PosY, a 12-pixel-wide triangle inside the
                        // 20x10 slot.
                        LineSegment[] points1 = { new LineSegment(new Point(PosX + (Arrow_Width - 8) + Arrow_Offset, PosY + (Arrow_Height - 2)), true), new LineSegment(new Point(PosX + ((Arrow_Width / 2) - 4) + Arrow_Offset, PosY + 2), true) };
                        PathFigure pathFigure1 = new PathFigure(p1, points1, true);
                        path = new PathGeometry(new PathFigure[] { pathFigure1 });
                    }
                    else {
                        // Down arrow
                        Point p1 = new Point(PosX + Arrow_Offset, PosY + 2);
                        // Down arrow: the same corners mirrored, base at PosY + 2 and apex at PosY
                        // + 8.
                        LineSegment[] points1 = { new LineSegment(new Point(PosX + (Arrow_Width - 8) + Arrow_Offset, PosY + 2), true),
                            new LineSegment(new Point(PosX + ((Arrow_Width / 2) - 4) + Arrow_Offset, PosY + (Arrow_Height - 2)), true) };
                        PathFigure pathFigure1 = new PathFigure(p1, points1, true);
                        path = new PathGeometry(new PathFigure[] { pathFigure1 });
                    }

                    // Draw the arrow
                    dc.DrawGeometry(Brushes.LightBlue, new Pen(Brushes.Black, .5), path);
                    // The label is drawn in black at the slot's top-left; PosX then moves by one
                    // slot plus spacing whether or not a label was drawn.
                    if(!string.IsNullOrWhiteSpace(vl_Sort)) {
                        // Create the text
                        FormattedText text = vswCube.GetFormattedText(vl_Sort, p_Arrow.Typeface, p_Arrow.FontSize, Brushes.Black);

                        // Draw the text
                        dc.DrawText(text, new Point(PosX, PosY));
                    }

                    // Position the next arrow
                    PosX += Arrow_Width + Arrow_Spacing;
                }
            }
        }

        #endregion
    }
}
