using ReflexClient.Properties;
using CalreVo.Wpf;

namespace ReflexClient.Classes
{
    /// <summary>
    /// Sélecteur de template des icones de ligne de Donnees
    /// <para>Création:01/01/2018</para>
    /// <para>Modification:01/01/2018</para>
    /// <para>Addition:01/01/2018</para>
    /// </summary>
    public class TemplateSelector_Datagrid_Icone_ligne_Donnees : System.Windows.Controls.DataTemplateSelector
    {
        public TemplateSelector_Datagrid_Icone_ligne_Donnees()
        {
            //Vide
        }

        /// <summary>
        /// Sélectionne la Template à appliquer à une icône de ligne de Donnees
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

            //----------- Selon le type -----------
            if (oDR.Table.Columns.Contains("TYPE_DEF"))
            {
                if ((int)oDR["TYPE_DEF"] == -2)
                {
                    sTemplateName = "Template_Ligne_Fournitures_24";
                }
                else if ((int)oDR["TYPE_DEF"] == -3)
                {
                    sTemplateName = "Template_Ligne_Fournitures_18";
                }
                else if ((int)oDR["TYPE_DEF"] == -1)
                {
                    sTemplateName = "Template_Ligne_Tache_24";
                }
            }
            if (oDR.Table.Columns.Contains("A_DOC"))
            {
                if ((oDR["A_DOC"] is bool) && ((bool)oDR["A_DOC"]))
                {
                    sTemplateName = "Template_Ligne_Add_Doc";
                }
            }

            return (System.Windows.DataTemplate)oDataGrid.TryFindResource(sTemplateName);
        }
    }
}
