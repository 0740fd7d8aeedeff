using ReflexClient.Properties;

namespace ReflexClient.Classes
{
    /// <summary>
    /// Sélecteur de template des icones de ligne de Doc ou ModeleDoc
    /// <para>Création:01/01/2018</para>
    /// <para>Modification:01/01/2018</para>
    /// <para>Addition:01/01/2018</para>
    /// </summary>
    public class TemplateSelector_Datagrid_Icone_ligne_Doc : System.Windows.Controls.DataTemplateSelector
    {
        private System.Windows.Controls.DataGrid _DataGrid;

        public TemplateSelector_Datagrid_Icone_ligne_Doc(System.Windows.Controls.DataGrid p_Grid)
        {
            this._DataGrid = p_Grid;
        }

        /// <summary>
        /// Sélectionne la Template à appliquer à une icône de ligne de Doc ou ModeleDoc
        /// <para>Création:01/01/2018</para>
        /// <para>Modification:01/01/2018</para>
        /// <para>Addition:01/01/2018</para>
        /// </summary>
        /// <param name="item">Data de la cellule traitée</param>
        /// <param name="container">Container de la cellule</param>
        /// <returns>Template pour la cellule</returns>
        public override System.Windows.DataTemplate SelectTemplate(object item, System.Windows.DependencyObject container)
        {
            System.Data.DataRowView oDRV = item as System.Data.DataRowView;
            if (oDRV == null)
            {
                return null;
            }
            System.Data.DataRow oDR = oDRV.Row;

            string sTemplateName = "Template_Ligne_Doc_Other";

            if (this._DataGrid == null)
            {
                return null;
            }

            //----------- Selon le type de doc -----------
            if (oDR.Table.Columns.Contains("REF_ID_DEF"))
            {
                if ((int)oDR["REF_ID_DEF"] == -4)
                {
                    sTemplateName = "Template_Ligne_Doc_Pdf";
                }
                else if ((int)oDR["REF_ID_DEF"] == -3)
                {
                    sTemplateName = "Template_Ligne_Doc_Word";
                }
                else if ((int)oDR["REF_ID_DEF"] == -2)
                {
                    sTemplateName = "Template_Ligne_Doc_Excel";
                }
                else if ((int)oDR["REF_ID_DEF"] == -1)
                {
                    sTemplateName = "Template_Ligne_Doc_Image";
                }
            }

            return (System.Windows.DataTemplate)this._DataGrid.TryFindResource(sTemplateName);
        }
    }
}
