/*
 * Two helpers of the cube view model: one renders a table's selected measures as a readable text
 * block, and the other stops a document below version 4 from loading and shows an error box.
 */
using System;
using System.Data;
using System.Linq;
using System.Windows;

using CalreVo.Kernel;
using ReflexClient.Fenetres;
using ReflexClient.AppLayer;
using ReflexClient.Common;

using ICSharpCode.AvalonEdit.Document;
using LiveCharts.Wpf;
using System.Printing;
using System.Data.SqlClient;
using Microsoft.Win32;
using System.Data.Common;

namespace ReflexClient.ViewModels
{
    /// <summary>
    ///  VueModele du cube
    /// </summary>
    public partial class VM_Cube : ViewModelBase
    {
        /// <summary>
        /// Rows are walked in Position order, using Select with an empty filter and the position
        /// column as the sort. Each row writes its names and visibility, and its operands when
        /// OperandA is not empty. It then writes the reference measures from FindSelectedMeasures:
        /// m1 with its operator and expression when Operat is set, and m2 only when one is found.
        /// </summary>
        private string GetMeasureDetails(dsCubeConfig.dtCubeMesureSelectDataTable dt)
        {
            string sDetails = "";
            int i = 0;
            dsCubeConfig.dtCubeMesureRow m1 = null;
            dsCubeConfig.dtCubeMesureRow m2 = null;
            sDetails += Environment.NewLine + "*****" + Environment.NewLine;
            DataRow[] rows = dt.Select("", dt.PositionColumn.ColumnName);
            while (i < rows.Length)
            {
                dsCubeConfig.dtCubeMesureSelectRow r = (dsCubeConfig.dtCubeMesureSelectRow)rows[i];

                sDetails += Environment.NewLine + new string('-', 30) + Environment.NewLine;
                sDetails += "CubeName : " + r.CubeName + Environment.NewLine;
                sDetails += "Visible : " + r.Visible.ToString() + Environment.NewLine;
                sDetails += "FieldName_Gen : " + r.FieldName_Gen + Environment.NewLine;
                sDetails += "FieldName_Typ : " + r.FieldName_Typ + Environment.NewLine;
                if (r.CubeName_OperandA.Length > 0)
                {
                    sDetails += "CubeName_OperandA : " + r.CubeName_OperandA;
                    sDetails += "CubeName_OperandB : " + r.CubeName_OperandB + Environment.NewLine;
                }
                _dt_MesureRef.FindSelectedMeasures(r, out m1, out m2);
                sDetails += Environment.NewLine + "measureRef : " + m1.LongName;
                if (m1.Operat.Length > 0)
                    sDetails += " ; " + m1.Operat + " ; " + m1.Expression;
                sDetails += Environment.NewLine;
                if (m2 != null)
                {
                    sDetails += "measureRef sup : " + m2.LongName;
                    if (m2.Operat.Length > 0)
                        sDetails += " ; " + m2.Operat + " ; " + m2.Expression;
                }
                i++;
            }
            return sDetails;
        }

        /// <summary>
        /// vérification de la version du document : si elle est inférieure à 4, un message d'erreur est affiché
        /// et le document n'est pas chargé
        /// </summary>
        /// <returns>false si la version du document n'est pas prise en charge</returns>
        private bool ControlLayoutAndOrChargerMoCube()
        {
            string sMessage = null;
            if (row_DetailDoc.version < 4)
            {
                // The message joins two localized texts on separate lines, the second formatted
                // with the document version. Returning false tells the caller not to load the
                // document.
                sMessage = _oLocal.GetText(Asy.IdRes, ar.a("", 59811), ar.a("", 62721), new string[] { })
                + System.Environment.NewLine + _oLocal.GetText(Asy.IdRes, ar.a("", 61626), ar.a("", 61580), new string[] { row_DetailDoc.version.ToString() });
                MessageBox_Show(sMessage, _App_Cube.Info.TitreCube, MessageBoxImage.Error, MessageBoxButton.OK, MessageBoxResult.None, MessageBoxOptions.None);
                return false;
            }
            return true;
        }
    }
}
