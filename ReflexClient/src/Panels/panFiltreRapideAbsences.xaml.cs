/*
 * Quick filter panel for absences: Localiser fills two labels and two toggle switches with
 * localised text, and Charger loads nothing.
 */
using ReflexClient.Classes;
using ReflexClient.Common;
using ReflexClient.Views;
using System.Windows;
using System.Windows.Controls;
using Control = System.Windows.Controls.UserControl;

namespace ReflexClient.Panels
{
    /// <summary>
    /// Logique d'interaction pour panFiltreRapideAbsences.xaml
    /// </summary>
    public partial class panFiltreRapideAbsences : PanelBase
    {
        #region Constructeur

        public panFiltreRapideAbsences()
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

            lbl_user_agenda.Content = _oLocal.GetText(448630, 454431);
            lbl_motif_absence.Content = _oLocal.GetText(450269, 448768);
            tsw_passe.OnLabel = _oLocal.GetText(450027, 452038);
            tsw_annules.OnLabel = _oLocal.GetText(449140, 453268);

            // Both states show the same text, so the switch label does not change when it is
            // toggled.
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
