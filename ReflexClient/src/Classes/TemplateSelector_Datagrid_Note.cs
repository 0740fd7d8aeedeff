using ReflexClient.Properties;
using CalreVo.Wpf;

namespace ReflexClient.Classes
{
    /// <summary>
    /// Sélecteur de template des Notes
    /// Modification le 12/06/2017 - Ligne haute
    /// <para>Création:01/01/2018</para>
    /// <para>Modification:12/06/2017</para>
    /// <para>Addition:01/01/2018</para>
    /// </summary>
    public class TemplateSelector_Datagrid_Note : System.Windows.Controls.DataTemplateSelector
    {
        public TemplateSelector_Datagrid_Note()
        {
            //Vide
        }

        /// <summary>
        /// Sélectionne la Template à appliquer à une ligne de Note
        /// <para>Création:01/01/2018</para>
        /// <para>Modification:12/06/2017</para>
        /// <para>Addition:01/01/2018</para>
        /// </summary>
        /// <param name="item">Data de la cellule traitée</param>
        /// <param name="container">Container de la cellule</param>
        /// <returns>Template pour la cellule</returns>
        public override System.Windows.DataTemplate SelectTemplate(object item, System.Windows.DependencyObject container)
        {
            System.Windows.Controls.DataGrid oDataGrid = null;
            string sTemplateName = "Template_Ligne_NOTES";

            System.Data.DataRowView oDRV = item as System.Data.DataRowView;
            if (oDRV == null)
            {
                return null;
            }
            System.Data.DataRow oDR = oDRV.Row;

            oDataGrid = WpfHelper.FindParent<System.Windows.Controls.DataGrid>(container);
            if (oDataGrid == null)
            {
                return null;
            }

            //----------- Selon le type de Note -----------
            if (oDR.Table.Columns.Contains("IS_LIGNE_HAUTE"))
            {
                if (System.Convert.ToInt32(oDR["IS_LIGNE_HAUTE"]) == -1)
                {
                    sTemplateName = "Template_Ligne_Haute_NOTES";
                }
            }

            return (System.Windows.DataTemplate)oDataGrid.TryFindResource(sTemplateName);
        }
    }
}
