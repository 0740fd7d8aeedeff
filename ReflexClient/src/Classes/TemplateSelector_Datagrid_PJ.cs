using ReflexClient.Properties;
using CalreVo.Wpf;

namespace ReflexClient.Classes
{
    /// <summary>
    /// Sélecteur de template des Pièces Jointes
    /// <para>Création:01/01/2018</para>
    /// <para>Modification:01/01/2018</para>
    /// <para>Addition:01/01/2018</para>
    /// </summary>
    public class TemplateSelector_Datagrid_PJ : System.Windows.Controls.DataTemplateSelector
    {
        public TemplateSelector_Datagrid_PJ()
        {
            //Vide
        }

        /// <summary>
        /// Sélectionne la Template à appliquer à une pièce jointe
        /// <para>Création:01/01/2018</para>
        /// <para>Modification:01/01/2018</para>
        /// <para>Addition:01/01/2018</para>
        /// </summary>
        /// <param name="item">Data de la cellule traitée</param>
        /// <param name="container">Container de la cellule</param>
        /// <returns>Template pour la cellule</returns>
        public override System.Windows.DataTemplate SelectTemplate(object item, System.Windows.DependencyObject container)
        {
            System.Windows.Controls.DataGrid oDataGrid = null;
            string sTemplateName = "";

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

            //----------- Selon le type de doc -----------
            if (oDR.Table.Columns.Contains("REF_ID_DEF"))
            {
                if (System.Convert.ToInt32(oDR["REF_ID_DEF"]) == -1)
                {
                    sTemplateName = "Template_Ligne_Detail_PJ";
                }
            }

            return (System.Windows.DataTemplate)oDataGrid.TryFindResource(sTemplateName);
        }
    }
}
