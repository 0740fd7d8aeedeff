/*
 * Displays a cube report as stacked drawing layers on a canvas and keeps track of a single
 * selection within it. Build takes the cube from the view model, creates a renderer for it, clears
 * any selection and draws up to four layers: data cells, column axis, row axis and corner. Each
 * layer is a DrawingVisual wrapped in a vswVisualHost with its own z-index. MoveOffset moves only
 * the header layers, so they stay fixed while the data layer scrolls. Because the canvas ignores
 * hit testing, its owner forwards clicks to Click_At, which hit-tests the cube, rebuilds the
 * selection overlays and raises exactly one click event.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using CalreVo.Wpf;
using ReflexClient.Common;
using ReflexClient.ViewModels;
using ReflexClient.Controles.Cube;

namespace ReflexClient.Controles
{
    public class vswCubeSheetView : Canvas
    {
        /// <summary>
        /// Set by Build; the cube and renderer below come from it, and every drawing and hit-test
        /// method needs them, so Build must run before any click or draw call.
        /// </summary>
        VM_Cube m_ViewModel;
        vswCube m_Cube;
        vswCubeRenderer m_Renderer;

        /// <summary>
        /// Layer hosts added to Children. Their z-indexes set the stacking order: data cells 0,
        /// selected cell 1, axes 5, selected headers 8, corner 9. Headers therefore cover the
        /// scrolled body, and the corner covers both headers where they overlap.
        /// </summary>
        vswVisualHost m_DataCellVisualHost;
        vswVisualHost m_ColumnAxisVisualHost;
        vswVisualHost m_RowAxisVisualHost;
        vswVisualHost m_CornerVisualHost;
        vswVisualHost m_CellVisualHost;
        vswVisualHost m_SelectedRowHeaderVisualHost;
        vswVisualHost m_SelectedColumnHeaderVisualHost;
        vswVisualHost m_SelectedHeaderBoxVisualHost;
        /// <summary>
        /// Current selection. A click sets either the header box or the cell together with its row
        /// and column headers, never both groups at once.
        /// </summary>
        vswCubeCell m_SelectedCell;
        vswCubeHeaderBox m_SelectedHeaderBox;
        vswCubeHeader m_SelectedRowHeader;
        vswCubeHeader m_SelectedColumnHeader;

        /// <summary>
        /// Last offsets given to MoveOffset, kept so that selection overlays drawn later can be
        /// placed at the same positions as the header layers.
        /// </summary>
        double m_HorizontalOffset;
        double m_VerticalOffset;

        bool m_FillWidth = false;

        public vswCubeSheetView()
            : base()
        {
            // The canvas takes no mouse input or focus itself; clicks reach it only through
            // Click_At and Click_InBackground, with coordinates supplied by the caller.
            IsHitTestVisible = false;
            Focusable = false;
        }

        #region Events
        /// <summary>
        /// Each raiser below checks for subscribers before invoking, so raising an event with no
        /// handlers does nothing.
        /// </summary>
        public event vswCubeClicEventHandler CellClick;
        private void OnCellClick(vswCubeBox p_CubeBox, System.Windows.Point p_point)
        {
            if (CellClick != null)
                CellClick(this, new vswCubeClicEventArgs(p_CubeBox, p_point));
        }

        public event vswCubeClicEventHandler CellDoubleClick;
        private void OnCellDoubleClick(vswCubeBox p_CubeBox, System.Windows.Point p_point)
        {
            if (CellDoubleClick != null)
                CellDoubleClick(this, new vswCubeClicEventArgs(p_CubeBox, p_point));
        }

        public event vswCubeClicEventHandler RowHeaderClick;
        private void OnRowHeaderClick(vswCubeBox p_CubeBox, System.Windows.Point p_point)
        {
            if (RowHeaderClick != null)
                RowHeaderClick(this, new vswCubeClicEventArgs(p_CubeBox, p_point));
        }

        public event vswCubeClicEventHandler ColumnHeaderClick;
        private void OnColumnHeaderClick(vswCubeBox p_CubeBox, System.Windows.Point p_point)
        {
            if (ColumnHeaderClick != null)
                ColumnHeaderClick(this, new vswCubeClicEventArgs(p_CubeBox, p_point));
        }

        public event vswCubeClicEventHandler BackgroundClick;
        /// <summary>
        /// The background event carries a null box, so handlers must check the box before using it.
        /// </summary>
        private void OnBackgroundClick(System.Windows.Point p_point)
        {
            if (BackgroundClick != null)
                BackgroundClick(this, new vswCubeClicEventArgs(null, p_point));
        }
        #endregion

        /// <summary>
        /// Décaler la position du corps du tableau, sans changer la position des entêtes
        /// </summary>
        public void MoveOffset(double p_HorizontalOffset, double p_VerticalOffset)
        {
            // Stored before moving the layers so Draw_SelectedHeader, called at the end, places
            // the selection overlays with the new values.
            m_HorizontalOffset = p_HorizontalOffset;
            m_VerticalOffset = p_VerticalOffset;

            if (m_CornerVisualHost != null)
            {
                // The corner moves on both axes, the row axis only horizontally and the column
                // axis only vertically. Each header therefore stays at the edge given by the
                // offset, while the data layer, which is never moved, scrolls beneath them.
                Canvas.SetLeft(m_CornerVisualHost, p_HorizontalOffset);
                Canvas.SetTop(m_CornerVisualHost, p_VerticalOffset);
            }
            if (m_RowAxisVisualHost != null)
                Canvas.SetLeft(m_RowAxisVisualHost, p_HorizontalOffset);
            if (m_ColumnAxisVisualHost != null)
                Canvas.SetTop(m_ColumnAxisVisualHost, p_VerticalOffset);
            Draw_SelectedHeader();
        }

        /// <summary>
        /// Moves the selection overlays in the same way as their headers, so a highlighted header
        /// box stays on top of its header after scrolling.
        /// </summary>
        private void Draw_SelectedHeader()
        {
            if (m_SelectedColumnHeaderVisualHost != null)
                Canvas.SetTop(m_SelectedColumnHeaderVisualHost, m_VerticalOffset);
            if (m_SelectedRowHeaderVisualHost != null)
                Canvas.SetLeft(m_SelectedRowHeaderVisualHost, m_HorizontalOffset);
            if (m_SelectedHeaderBoxVisualHost != null)
            {
                // A selected header box follows its own axis: a row header box moves only left or
                // right, and a column header box moves only up or down.
                if (m_SelectedHeaderBox.Group.Header.Axis.Dimension == eCubeDimension.Row)
                {
                    Canvas.SetLeft(m_SelectedHeaderBoxVisualHost, m_HorizontalOffset);
                }
                else
                {
                    Canvas.SetTop(m_SelectedHeaderBoxVisualHost, m_VerticalOffset);
                }
            }
        }

        /// <summary>
        /// Afficher le cube construit par le modèle de vue : ses axes, son coin et ses cellules
        /// </summary>
        public void Build(VM_Cube p_ViewModel)
        {
            // The order matters: the renderer needs the new cube, the selection must be cleared
            // before the old layers are thrown away, and MoveOffset reapplies the previous offsets
            // to the freshly created header layers.
            m_ViewModel = p_ViewModel;
            m_Cube = p_ViewModel.Cube;
            m_Renderer = new vswCubeRenderer(m_Cube);
            Deselect_Cells();
            Draw_Cube();
            MoveOffset(m_HorizontalOffset, m_VerticalOffset);
        }

        public void Click_At(System.Windows.Point p_point)
        {
            // The selection is computed and its overlays redrawn before the event is raised, so
            // handlers see the new selection.
            Highlight_Cell(p_point);
            Draw_Selection();
            // Highlight_Cell fills either the header box or the cell, so at most one of these
            // branches runs; a click outside both raises the background event.
            if (m_SelectedHeaderBox != null)
            {
                if (m_SelectedHeaderBox.Header.Axis.Dimension == eCubeDimension.Column)
                {
                    OnColumnHeaderClick(m_SelectedHeaderBox, p_point);
                }
                else
                {
                    OnRowHeaderClick(m_SelectedHeaderBox, p_point);
                }
                return;
            }
            if (m_SelectedCell != null)
            {
                OnCellClick(m_SelectedCell, p_point);
                return;
            }
            OnBackgroundClick(p_point);
        }

        public void Click_InBackground()
        {
            // Does nothing until the cube reports it is ready. When it is, the selection is
            // cleared and the background event is raised with the point (0,0).
            if (m_Cube.ReportOK)
            {
                Deselect_Cells();
                Draw_Selection();
                OnBackgroundClick(new System.Windows.Point(0, 0));
            }
        }

        #region Cellule Brush
        /// <summary>
        /// Supprimer les cellules selectionnée
        /// </summary>
        private void Deselect_Cells()
        {
            // The Selected flags live on cube objects that outlast this view (for example the
            // LastBox of each header), so they are reset before the references are dropped.
            // Otherwise old boxes would still draw as selected.
            if (m_SelectedHeaderBox != null)
                m_SelectedHeaderBox.Selected = false;
            if (m_SelectedCell != null)
                m_SelectedCell.Selected = false;
            if (m_SelectedRowHeader != null)
                m_SelectedRowHeader.LastBox.Selected = false;
            if (m_SelectedColumnHeader != null)
                m_SelectedColumnHeader.LastBox.Selected = false;
            m_SelectedHeaderBox = null;
            m_SelectedCell = null;
            m_SelectedRowHeader = null;
            m_SelectedColumnHeader = null;
        }

        /// <summary>
        /// Surlignage de la cellule sur laquelle on vient de cliquer
        /// </summary>
        /// <param name="p_Point">coordonnée du point cliqué</param>
        private void Highlight_Cell(System.Windows.Point p_Point)
        {
            string l_ColumnKey;
            System.Data.DataRow l_Row;

            Deselect_Cells();
            // Coordinates are truncated to whole numbers for the hit test, e.g. (120.7, 45.9)
            // becomes (120, 45). Any area other than a header or a cell leaves the selection
            // empty.
            vswCubeHitTestInfo l_HitTestInfo = m_Cube.HitTest((int)p_Point.X, (int)p_Point.Y);

            eCubeArea l_nArea = l_HitTestInfo.Area;
            if (l_nArea == eCubeArea.COLUMN_HEADER || l_nArea == eCubeArea.ROW_HEADER)
            {
                m_SelectedHeaderBox = l_HitTestInfo.HeaderBox;
                m_SelectedHeaderBox.SelectedBorderColor = (Color)ColorConverter.ConvertFromString("#FFC62400");
            }
            else if (l_nArea == eCubeArea.CELL)
            {
                m_SelectedColumnHeader = l_HitTestInfo.ColumnHeader;
                m_SelectedRowHeader = l_HitTestInfo.RowHeader;
                // The row header index picks the report row and the column header's key picks the
                // field; a database null is shown as an empty string.
                l_Row = m_Cube.ReportTable.Rows[m_SelectedRowHeader.Index];
                // The selected cell is a new cell from the renderer, filled here with text,
                // format, style and rectangle so it can be drawn on its own as an overlay.
                m_SelectedCell = m_Renderer.GetNewCell();
                m_SelectedCell.ColumnHeader = m_SelectedColumnHeader;
                m_SelectedCell.RowHeader = m_SelectedRowHeader;
                m_SelectedCell.Rect = l_HitTestInfo.Rect;
                l_ColumnKey = m_SelectedColumnHeader.GetDataColumnKey();
                if (Convert.IsDBNull(l_Row[l_ColumnKey]))
                    m_SelectedCell.Text = "";
                else
                    m_SelectedCell.Text = l_Row[l_ColumnKey].ToString();

                m_Cube.Set_Format_Cell(ref m_SelectedCell, m_SelectedRowHeader.Index, m_SelectedColumnHeader.Index);
                m_Cube.Set_Style_Cell(ref m_SelectedCell, m_SelectedRowHeader.Index, m_SelectedColumnHeader.Index);
                // The row holds one '!'-separated entry per column, each made of 'image:value'.
                // For "2:5!-1:-1", column 0 gets image 2 and value 5, column 1 gets image -1 and
                // value -1, and column 2 is past upper bound 1 and gets -1 for both. An empty
                // string gives upper bound -1, so every column takes the -1 path.
                string l_sLeftImagesEtBarreValues = (string)l_Row["OLAP_leftImagesEtBarreValues"];
                string[] l_aLeftImagesEtBarreValues;
                int l_nMaxColIndex;
                if (l_sLeftImagesEtBarreValues.Length > 0)
                {
                    l_aLeftImagesEtBarreValues = l_sLeftImagesEtBarreValues.Split('!');
                    l_nMaxColIndex = l_aLeftImagesEtBarreValues.GetUpperBound(0);
                }
                else
                {
                    l_aLeftImagesEtBarreValues = new string[0];
                    l_nMaxColIndex = -1;
                }
                if (m_SelectedColumnHeader.Index > l_nMaxColIndex)
                {
                    m_SelectedCell.LeftImageIndex = -1;
                    m_SelectedCell.BarValue = -1;
                }
                else
                {
                    string[] l_aLeftImageEtBarreValues = l_aLeftImagesEtBarreValues[m_SelectedColumnHeader.Index].Split(':');
                    m_SelectedCell.LeftImageIndex = Convert.ToInt32(l_aLeftImageEtBarreValues[0]);

                    int l_Value = Convert.ToInt32(l_aLeftImageEtBarreValues[1]);
                    // A value of -1 leaves the cell without a bar or highlight. Otherwise the
                    // cube's highlight type decides whether the value becomes a bar length or a
                    // colouring applied through the cube, using the column index shifted by 12.
                    if (l_Value > -1)
                    {
                        switch (m_Cube.HighlightType)
                        {
                            case eCubeHighlightType.BAR:
                            {
                                m_SelectedCell.BarValue = l_Value;
                                break;
                            }
                            case eCubeHighlightType.HIGHLIGHT:
                            {
                                int l_ColorieColIndex = m_SelectedColumnHeader.Index + 12;
                                m_Cube.Set_Colorisation_Cell(ref m_SelectedCell, m_SelectedRowHeader.Index, l_ColorieColIndex, l_Value);
                                break;
                            }
                        }
                    }
                }

                // The last box of the cell's row header and of its column header is marked as
                // well, so the cross headers are drawn highlighted in a different border color
                // from the cell.
                m_SelectedRowHeader.LastBox.Selected = true;
                m_SelectedRowHeader.LastBox.SelectedBorderColor = (Color)ColorConverter.ConvertFromString("#FF0078D7");
                m_SelectedColumnHeader.LastBox.Selected = true;
                m_SelectedColumnHeader.LastBox.SelectedBorderColor = (Color)ColorConverter.ConvertFromString("#FF0078D7");
                m_SelectedCell.SelectedBorderColor = (Color)ColorConverter.ConvertFromString("#FFC62400");

            } // fin else if (l_nArea == eCubeArea.CELL)

            // The Selected flag is set last, after every other property of the box or cell has
            // been filled in.
            if (m_SelectedHeaderBox != null)
                m_SelectedHeaderBox.Selected = true;
            else
                if (m_SelectedCell != null)
                    m_SelectedCell.Selected = true;
        }
        #endregion

        #region Drawing
        private void Draw_Cube()
        {
            Children.Clear();
            // Fixes the layout: the row axis starts at the left edge under the column axis, and
            // the column axis starts at the top to the right of the row axis. For example, a row
            // axis 150 wide and 900 high with a column axis 600 wide and 40 high gives a canvas of
            // 750 by 940.
            m_Cube.RowAxis.X = 0;
            m_Cube.ColumnAxis.Y = 0;
            m_Cube.ColumnAxis.X = m_Cube.RowAxis.Width;
            m_Cube.RowAxis.Y = m_Cube.ColumnAxis.Height;

            // An empty report sizes the canvas to zero and draws no layers, so the layer host
            // fields keep their previous values.
            if (m_Cube.CubeTable.Rows.Count == 0 || m_Cube.ReportEmpty == true)
            {
                Width = 0;
                Height = 0;
                m_FillWidth = true;
            }
            else
            {
                Width = m_Cube.ColumnAxis.X + m_Cube.ColumnAxis.Width;
                Height = m_Cube.RowAxis.Y + m_Cube.RowAxis.Height;

                Draw_ColumnAxis();
                Draw_RowAxis();
                Draw_Corner();
                Draw_Cells();
                m_FillWidth = true;
            }
        }

        private void Draw_Corner()
        {
            DrawingVisual l_Drawing = new DrawingVisual();
            // The visual is drawn once into its drawing context; the host added to Children is
            // what makes it appear on the canvas.
            using (DrawingContext dc = l_Drawing.RenderOpen())
            {
                m_Renderer.Draw_Corner(dc, new System.Windows.Point(0, 0));
                dc.Close();
            }
            m_CornerVisualHost = new vswVisualHost { Visual = l_Drawing };
            Children.Add(m_CornerVisualHost);
            Panel.SetZIndex(m_CornerVisualHost, 9);
        }

        private void Draw_ColumnAxis()
        {
            DrawingVisual l_Drawing = new DrawingVisual();
            using (DrawingContext dc = l_Drawing.RenderOpen())
            {
                m_Renderer.Draw_Axis(dc, m_Cube.ColumnAxis);
                dc.Close();
            }

            m_ColumnAxisVisualHost = new vswVisualHost { Visual = l_Drawing };
            Children.Add(m_ColumnAxisVisualHost);
            Panel.SetZIndex(m_ColumnAxisVisualHost, 5);
        }

        private void Draw_RowAxis()
        {
            DrawingVisual l_Drawing = new DrawingVisual();
            using (DrawingContext dc = l_Drawing.RenderOpen())
            {
                m_Renderer.Draw_Axis(dc, m_Cube.RowAxis);
                dc.Close();
            }

            m_RowAxisVisualHost = new vswVisualHost { Visual = l_Drawing };
            Children.Add(m_RowAxisVisualHost);
            Panel.SetZIndex(m_RowAxisVisualHost, 5);
        }

        private void Draw_Cells()
        {
            DrawingVisual l_Drawing = new DrawingVisual();
            using (DrawingContext dc = l_Drawing.RenderOpen())
            {
                m_Renderer.Draw_DataCells(dc, new System.Windows.Point(0, 0));
                dc.Close();
            }

            m_DataCellVisualHost = new vswVisualHost { Visual = l_Drawing };
            Children.Add(m_DataCellVisualHost);
            Panel.SetZIndex(m_DataCellVisualHost, 0);
        }
        #endregion

        #region Selection Drawing

        private void Draw_Selection()
        {
            // Old overlays are always removed first, so each click replaces the previous highlight
            // rather than adding to it.
            Clear_Selected_Cell_Highlight();
            Clear_Selected_Header_Box_Highlight();
            Clear_Selected_Column_Header_Highlight();
            Clear_Selected_Row_Header_Highlight();
            if (m_SelectedCell != null)
                Draw_Selected_Cell();
            if (m_SelectedHeaderBox != null)
                Draw_Selected_Header_Box();
            if (m_SelectedColumnHeader != null)
                Draw_Selected_Column_Header();
            if (m_SelectedRowHeader != null)
                Draw_Selected_Row_Header();
            // Runs last so the new header overlays take the current offsets; the selected cell
            // overlay is not moved, because it scrolls with the data layer.
            Draw_SelectedHeader();
        }

        private void Draw_Selected_Cell()
        {
            DrawingVisual l_Drawing = new DrawingVisual();
            using (DrawingContext dc = l_Drawing.RenderOpen())
            {
                m_Renderer.Draw_Cell(dc, m_SelectedCell);
                dc.Close();
            }

            // Z-index 1 places the cell overlay over the data layer but under the headers, so a
            // selected cell scrolled under a header is hidden like the rest of the body.
            m_CellVisualHost = new vswVisualHost { Visual = l_Drawing };
            Children.Add(m_CellVisualHost);
            Panel.SetZIndex(m_CellVisualHost, 1);
        }

        private void Clear_Selected_Cell_Highlight()
        {
            // The Contains check is needed because Draw_Cube's Children.Clear may already have
            // removed the host. Setting the field to null afterwards stops later code from
            // repositioning a host that is no longer shown.
            if (m_CellVisualHost != null && this.Children.Contains(m_CellVisualHost))
                this.Children.Remove(m_CellVisualHost);
            m_CellVisualHost = null;
        }

        private void Draw_Selected_Header_Box()
        {
            DrawingVisual l_Drawing = new DrawingVisual();
            using (DrawingContext dc = l_Drawing.RenderOpen())
            {
                m_Renderer.Draw_HeaderBox(dc, m_SelectedHeaderBox);
                dc.Close();
            }

            m_SelectedHeaderBoxVisualHost = new vswVisualHost { Visual = l_Drawing };
            Children.Add(m_SelectedHeaderBoxVisualHost);
            Panel.SetZIndex(m_SelectedHeaderBoxVisualHost, 8);
        }

        private void Clear_Selected_Header_Box_Highlight()
        {
            if (this.Children.Contains(m_SelectedHeaderBoxVisualHost))
            {
                this.Children.Remove(m_SelectedHeaderBoxVisualHost);
            }
            m_SelectedHeaderBoxVisualHost = null;
        }

        private void Draw_Selected_Column_Header()
        {
            DrawingVisual l_Drawing = new DrawingVisual();
            using (DrawingContext dc = l_Drawing.RenderOpen())
            {
                // Only the header's last box is redrawn; this is the box Highlight_Cell marks as
                // selected for the clicked cell's column.
                m_Renderer.Draw_HeaderBox(dc, m_SelectedColumnHeader.LastBox);
                dc.Close();
            }

            m_SelectedColumnHeaderVisualHost = new vswVisualHost { Visual = l_Drawing };
            Children.Add(m_SelectedColumnHeaderVisualHost);
            Panel.SetZIndex(m_SelectedColumnHeaderVisualHost, 8);
        }

        private void Draw_Selected_Row_Header()
        {
            DrawingVisual l_Drawing = new DrawingVisual();
            using (DrawingContext dc = l_Drawing.RenderOpen())
            {
                // Same as the column case: the row header's last box gets the overlay at z-index
                // 8, above the row axis layer.
                m_Renderer.Draw_HeaderBox(dc, m_SelectedRowHeader.LastBox);
                dc.Close();
            }

            m_SelectedRowHeaderVisualHost = new vswVisualHost { Visual = l_Drawing };
            Children.Add(m_SelectedRowHeaderVisualHost);
            Panel.SetZIndex(m_SelectedRowHeaderVisualHost, 8);
        }

        private void Clear_Selected_Column_Header_Highlight()
        {
            if (m_SelectedColumnHeaderVisualHost != null && this.Children.Contains(m_SelectedColumnHeaderVisualHost)) this.Children.Remove(m_SelectedColumnHeaderVisualHost);
            m_SelectedColumnHeaderVisualHost = null;
        }

        private void Clear_Selected_Row_Header_Highlight()
        {
            // Same rule as the other clear methods: remove the host only if it is still a child,
            // then forget it so Draw_SelectedHeader skips it.
            if (m_SelectedRowHeaderVisualHost != null && this.Children.Contains(m_SelectedRowHeaderVisualHost)) this.Children.Remove(m_SelectedRowHeaderVisualHost);
            m_SelectedRowHeaderVisualHost = null;
        }
        #endregion
    }
}
