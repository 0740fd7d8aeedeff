/*
 * Adapts the shared list view to opportunities, where both filter checkboxes stay visible: one
 * relabelled as the personal filter, the other set up as the company filter.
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
    /// Logique d'interaction pour viewListeOpportunites.xaml
    /// </summary>
    public class viewListeOpportunites : viewListeDonnees
    {
        #region protected override void Controle_Initialiser_Heritage()
        /// <summary>
        /// initialise les éléments du contrôle (redéfinition)
        /// </summary>
		protected override void Controle_Initialiser_Heritage()
        {
            // The first checkbox only gets its localized label here. Its filtering behaviour is
            // left to the base view.
            chk_filtre1.Content = _oLocal.GetText(Asy.IdRes, "lbl_mes_opportunites", "Mes opportunités");
            // The second checkbox, not the first, goes through the base company-filter helper, so
            // its label and setup come from the key lbl_Mes_societes.
            fa_Initialiser_filtre_Mes_societes (chk_filtre2, _oLocal.GetText(Asy.IdRes, "lbl_Mes_societes", "Mes sociétés"), true);
        }
        #endregion protected override void Controle_Initialiser_Heritage()
    }
}
