/*
 * Adapts the shared list view to groups by setting up its two filter checkboxes when the base
 * control runs its inherited initialization step.
 */
using ReflexClient.Common;
using ReflexClient.Panels;
using ReflexClient.ViewModels;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Markup.Localizer;
using CalreVo.Wpf;

namespace ReflexClient.Views
{
    /// <summary>
    /// Logique d'interaction pour viewListeGroupes.xaml
    /// </summary>
    public class viewListeGroupes : viewListeDonnees
    {
        #region protected override void Controle_Initialiser_Heritage()
        /// <summary>
        /// initialise les éléments du contrôle (redéfinition)
        /// </summary>
		protected override void Controle_Initialiser_Heritage()
        {
            // The first checkbox is set up through the base helper as the personal filter, with
            // its label read from the localized resources under the key lbl_mes_groupes.
            fa_Initialiser_filtre_Mes_societes(chk_filtre1, _oLocal.GetText(Asy.IdRes, "lbl_mes_groupes", "mes groupes"), true);
            // The group list uses only one filter, so the second checkbox is collapsed and takes
            // no layout space.
            chk_filtre2.Visibility = Visibility.Collapsed;
        }
        #endregion protected override void Controle_Initialiser_Heritage()
    }
}
