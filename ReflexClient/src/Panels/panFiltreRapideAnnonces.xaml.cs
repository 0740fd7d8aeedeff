/*
 * Quick filter panel for announcements: Localiser puts localised text on two toggle switches, and
 * Charger does nothing.
 */
using ReflexClient.Common;
using ReflexClient.Classes;
using ReflexClient.Views;
using System.Windows;
using System.Windows.Controls;

namespace ReflexClient.Panels
{
    /// <summary>
    /// Logique d'interaction pour panFiltreRapideAnnonces.xaml
    /// </summary>
    public partial class panFiltreRapideAnnonces : PanelBase
    {
        #region Constructeur

        public panFiltreRapideAnnonces()
        {
            InitializeComponent();
        }

        #endregion

        #region Fonctions

        /// <summary>
        /// The flag is set only after the base call has stored the bag and localisation.
        /// </summary>
        public override void Initialiser(viewBase p_ParentView)
        {
            base.Initialiser(p_ParentView);
            _Panel_est_Initialise = true;
        }

        /// <summary>
        /// Relies on _oLocal, so it must run after Initialiser.
        /// </summary>
        public override void Localiser()
        {
            //Métiers//
            tsw_passe.OnLabel = _oLocal.GetText(450467, 447701);
            tsw_annules.OnLabel = _oLocal.GetText(449210, 453558);

            // Copying the on-label keeps each switch's text the same in both states.
            tsw_passe.OffLabel = tsw_passe.OnLabel;
            tsw_annules.OffLabel = tsw_annules.OnLabel;
        }

        /// <summary>
        /// Nothing to load for this panel.
        /// </summary>
        public override void Charger()
        {
        }

        #endregion
    }


}
