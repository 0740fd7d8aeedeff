using ReflexClient.Properties;
using CalreVo.Wpf;

namespace ReflexClient.Classes
{
    /// <summary>
    /// Sélecteur de template des Couleur Categorie Memo
    /// <para>Création:01/01/2018</para>
    /// <para>Modification:01/01/2018</para>
    /// <para>Addition:01/01/2018</para>
    /// </summary>
    public class TemplateSelector_Datagrid_Couleur_Categorie_Memo : System.Windows.Controls.DataTemplateSelector
    {
        public TemplateSelector_Datagrid_Couleur_Categorie_Memo()
        {
            //Vide
        }

        /// <summary>
        /// Sélectionne la Template à appliquer à une couleur de catégorie de memo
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
            string sTemplateName = "Template_Couleur_Cat_Clear";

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
            if (oDR.Table.Columns.Contains("COULEUR"))
            {
                sTemplateName = "Template_Couleur_Cat";
            }

            return (System.Windows.DataTemplate)oDataGrid.TryFindResource(sTemplateName);
        }
    }
}
