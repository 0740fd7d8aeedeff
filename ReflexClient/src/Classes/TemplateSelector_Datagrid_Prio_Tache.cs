/*
 * Chooses a DataGrid cell template for DataRowView rows by looking up a fixed resource key from
 * the hosting grid, but only when the row's table has an "avct" column.
 */
using System.Data;
using System.Windows;
using System.Windows.Controls;
using CalreVo.Wpf;

namespace ReflexClient.Classes
{
    public class TemplateSelector_Datagrid_Prio_Tache : DataTemplateSelector
    {
        public TemplateSelector_Datagrid_Prio_Tache() { }

        public override DataTemplate SelectTemplate(object item, DependencyObject container)
        {
            var _dg = WpfHelper.FindParent<DataGrid>(container);

            if (_dg == null) return null;

            var _test_avct = "";

            if (!(item is DataRowView rowView)) return null;

            var row = rowView.Row;

            if (row.Table.Columns.Contains("avct"))
            {
                _test_avct = "*DATATEMPLATE_DATAGRID-PRIORITE_TACHE_AVCT*";
            }

            // The resource found under this key must be a DataTemplate, or the cast throws.
            return (DataTemplate)_dg.TryFindResource(_test_avct);
        }
    }
}
