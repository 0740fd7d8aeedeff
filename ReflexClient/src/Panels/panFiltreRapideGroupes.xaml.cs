/*
 * Quick filter panel for groups: Localiser sets the localised text of one toggle switch, and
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
    /// Logique d'interaction pour panFiltreRapideGroupes.xaml
    /// </summary>
    public partial class panFiltreRapideGroupes : PanelBase
    {
        #region Constructeur

        public panFiltreRapideGroupes()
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
            tsw_annules.OnLabel = _oLocal.GetText(448700, 453520);

            // The off-state reuses the on-label, so the text stays the same when the switch
            // toggles.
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
