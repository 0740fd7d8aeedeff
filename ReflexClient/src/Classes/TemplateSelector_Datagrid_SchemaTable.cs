/*
 * Chooses a DataGrid cell template whose resource key embeds the row's "nb_avct" count, so each
 * positive count maps to its own template. Rows without that column, or with a count of zero or
 * less, leave the key empty.
 */
using System.Data;
using System.Windows;
using System.Windows.Controls;
using CalreVo.Wpf;

namespace ReflexClient.Classes
{
    public class TemplateSelector_Datagrid_SchemaTable : DataTemplateSelector
    {
        public TemplateSelector_Datagrid_SchemaTable() { }

        public override DataTemplate SelectTemplate(object item, DependencyObject container)
        {
            var _dg = WpfHelper.FindParent<DataGrid>(container);

            if (_dg == null) return null;

            var _test_avct = "";

            if (!(item is DataRowView rowView)) return null;

            var row = rowView.Row;

            if (row.Table.Columns.Contains("nb_avct"))
            {
                if (System.Convert.ToInt32(row["nb_avct"]) > 0)
                {
                    // For example, nb_avct = 3 gives the key
                    // "*DATATEMPLATE_DATAGRID-SCHEMAPARTAGE_3E_TACHE_AVCT*".
                    _test_avct = string.Format("*DATATEMPLATE_DATAGRID-SCHEMAPARTAGE_{0}E_TACHE_AVCT*", System.Convert.ToInt32(row["nb_avct"]));
                }
            }

            return (DataTemplate)_dg.TryFindResource(_test_avct);
        }
    }
}
