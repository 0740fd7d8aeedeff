/*
 * Picks the format or style for a cube cell from either its row header or its column header. When
 * mfln_CheckSpecificDate holds for the cell, the row entry is used; otherwise the column entry is
 * used. GetCellStyle first maps visible positions to headers, while GetCellFormat indexes the axes
 * directly.
 */
using ReflexCube;
using System;
using System.Windows;
using System.Windows.Controls;

namespace ReflexClient.Controles.Cube
{
    public partial class vswCube
    {
		#region Raffraichissement

        /// <summary>
        /// Returns null when the chosen axis entry has no style. A matching row without a style
        /// does not fall back to the column.
        /// </summary>
        public VSCubeFormat GetCellFormat(int p_idx_row, int p_idx_Column)
        {
            VSCubeFormat cf = null;
            if (mfln_CheckSpecificDate(p_idx_row, p_idx_Column))
            {
                if (_AxisRow[p_idx_row].Style != null)
                {
                    return _AxisRow[p_idx_row].Style.Format;
                }
            }
            else if (_AxisColumn[p_idx_Column].Style != null)
            {
                return _AxisColumn[p_idx_Column].Style.Format;
            }
            return cf;
        }

        public vswCubeStyle GetCellStyle(int p_idx_row, int p_idx_Column)
        {
            vswCubeHeader l_HY = null;
            vswCubeHeader l_HX = null;
            l_HX = _AxisColumn.GetHeaderFromVisibleIndex(p_idx_Column);
            l_HY = _AxisRow.GetHeaderFromVisibleIndex(p_idx_row);
            // The check receives each header's own Index, not the visible positions passed in.
            if (mfln_CheckSpecificDate(l_HY.Index, l_HX.Index))
            {
                return l_HY.Style;
            }
            else
            {
                return l_HX.Style;
            }
        }

        #endregion
    }
}
