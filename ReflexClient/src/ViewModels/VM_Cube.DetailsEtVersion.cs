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
        private string GetMeasureDetails(dsCubeConfig.dtCubeMesureSelectDataTable dt)
        {
            string v = "";
            int i = 0;
            dsCubeConfig.dtCubeMesureRow m1 = null;
            dsCubeConfig.dtCubeMesureRow m2 = null;
            v += Environment.NewLine + "*****" + Environment.NewLine;
            DataRow[] rows = dt.Select("", dt.PositionColumn.ColumnName);
            while (i < rows.Length)
            {
                dsCubeConfig.dtCubeMesureSelectRow r = (dsCubeConfig.dtCubeMesureSelectRow)rows[i];

                v += Environment.NewLine + new string('-', 30) + Environment.NewLine;
                v += "CubeName : " + r.CubeName + Environment.NewLine;
                v += "Visible : " + r.Visible.ToString() + Environment.NewLine;
                v += "FieldName_Gen : " + r.FieldName_Gen + Environment.NewLine;
                v += "FieldName_Typ : " + r.FieldName_Typ + Environment.NewLine;
                if (r.CubeName_OperandA.Length > 0)
                {
                    v += "CubeName_OperandA : " + r.CubeName_OperandA;
                    v += "CubeName_OperandB : " + r.CubeName_OperandB + Environment.NewLine;
                }
                _dt_MesureRef.FindSelectedMeasures(r, out m1, out m2);
                v += Environment.NewLine + "measureRef : " + m1.LongName;
                if (m1.Operat.Length > 0)
                    v += " ; " + m1.Operat + " ; " + m1.Expression;
                v += Environment.NewLine;
                if (m2 != null)
                {
                    v += "measureRef sup : " + m2.LongName;
                    if (m2.Operat.Length > 0)
                        v += " ; " + m2.Operat + " ; " + m2.Expression;
                }
                i++;
            }
            return v;
        }

        /// <summary>
        /// vérification de la version du document : si elle est inférieure à 4, un message d'erreur est affiché
        /// et le document n'est pas chargé
        /// </summary>
        /// <returns>false si la version du document n'est pas prise en charge</returns>
        private bool ControlLayoutAndOrChargerMoCube()
        {
            string w = null;
            if (row_DetailDoc.version < 4)
            {
                w = _oLocal.GetText(Asy.IdRes, ar.a("", 59811), ar.a("", 62721), new string[] { })
                + System.Environment.NewLine + _oLocal.GetText(Asy.IdRes, ar.a("", 61626), ar.a("", 61580), new string[] { row_DetailDoc.version.ToString() });
                MessageBox_Show(w, _App_Cube.Info.TitreCube, MessageBoxImage.Error, MessageBoxButton.OK, MessageBoxResult.None, MessageBoxOptions.None);
                return false;
            }
            return true;
        }
    }
}
