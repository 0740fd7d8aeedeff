/*
 * A quick-filter panel for the opportunities list. It attaches to the parent view's config view
 * model and sizes the horizon slider from that model's horizon table. It localizes labels and
 * toggle switches, and rewrites the summary label beside each range slider as the user moves it.
 * Initialiser must run before the slider handlers do any work: it stores the model and raises
 * _Panel_est_Initialise, and each handler returns early until that flag is set.
 */
using System;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using CalreVo.Kernel;
using CalreVo.Wpf;

namespace ReflexClient.Panels
{
    /// <summary>
    /// Logique d'interaction pour panFiltreRapideOpportunites.xaml
    /// </summary>
    public partial class panFiltreRapideOpportunites : PanelBase
    {
        //================================================================ Référence sur le modèle
        private ViewModels.VM_ListeOpportunitesConfig _oModele;
        //================================================================ Initialisation


        public panFiltreRapideOpportunites()
        {
            // A RangeSelectionChanged raised before Initialiser finishes is ignored by the
            // handlers' flag check, since _oModele is still null at that point.
            InitializeComponent();
        }

        public override void Initialiser(Views.viewBase p_ParentView)
        {
            base.Initialiser(p_ParentView);

            // The direct cast throws if the parent view is another view type, while the as-cast
            // yields null for a mismatched SubVM_Config, which then fails on the next line.
            _oModele = ((Views.viewListeOpportunitesConfig)p_ParentView).SubVM_Config as ViewModels.VM_ListeOpportunitesConfig;

            // The horizon slider moves over indices into tab_Slider_Horizon, not over month
            // values; a table of 5 entries gives positions 0 to 4, and the handler maps each index
            // back to its table value for display.
            sld_horizon_sign.Maximum = _oModele.tab_Slider_Horizon.Count() - 1;

            // Set last, so the handlers only run once _oModele and the slider Maximum are both in
            // place.
            _Panel_est_Initialise = true;
        }


        public override void Localiser()
        {
            lbl_user_resp.Content = _oLocal.GetText(Asy.IdRes, "ID_VENDEUR_RESPONSABLE", "PR_LBL_USER_RESP", new string[] { });
            lbl_etape_vente.Content = _oLocal.GetText(Asy.IdRes, "ID_ETAPE_VENTE", "PR_LBL_ETAPE_VENTE", new string[] { });
            lbl_priorite.Content = _oLocal.GetText(Asy.IdRes, "ID_PRIORITE", "PR_LBL_PRIORITE", new string[] { });
            tsw_priorite_basse.OnLabel = _oLocal.GetText(Asy.IdRes, "ID_PRIORITE_BASSE", "PR_TSW_PRIORITE_BASSE", new string[] { });
            // OffLabel reuses OnLabel, so each switch shows the same caption whether it is on or
            // off.
            tsw_priorite_basse.OffLabel = tsw_priorite_basse.OnLabel;
            tsw_priorite_normale.OnLabel = _oLocal.GetText(Asy.IdRes, "ID_PRIORITE_NORMALE", "PR_TSW_PRIORITE_NORMALE", new string[] { });
            tsw_priorite_normale.OffLabel = tsw_priorite_normale.OnLabel;
            tsw_priorite_haute.OnLabel = _oLocal.GetText(Asy.IdRes, "ID_PRIORITE_HAUTE", "PR_TSW_PRIORITE_HAUTE", new string[] { });
            tsw_priorite_haute.OffLabel = tsw_priorite_haute.OnLabel;
            tsw_annules.OnLabel = _oLocal.GetText(Asy.IdRes, "ID_VENTES_ANNULEES", "PR_TSW_VENTES_ANNULEES", new string[] { });
            tsw_annules.OffLabel = tsw_annules.OnLabel;
            tsw_clotures.OnLabel = _oLocal.GetText(Asy.IdRes, "ID_VENTES_CLOTUREES", "PR_TSW_VENTES_CLOTUREES", new string[] { });
            tsw_clotures.OffLabel = tsw_clotures.OnLabel;
            // The first label gets a " :" suffix to act as a caption; the second holds the
            // selected-range summary and starts as the "all" text.
            lbl_probabilite1.Content = _oLocal.GetText(Asy.IdRes, "ID_PROBABILITE", "PR_LBL_PROBABILITE", new string[] { }) + " :";
            lbl_probabilite2.Content = _oLocal.GetText(Asy.IdRes, "ID_TOUTES", "PR_LBL_TOUTES", new string[] { });
            lbl_horizon_sign1.Content = _oLocal.GetText(Asy.IdRes, "ID_HORIZON_SIGNATURE", "PR_LBL_HORIZON_SIGNATURE", new string[] { }) + " :";
            lbl_horizon_sign2.Content = _oLocal.GetText(Asy.IdRes, "ID_TOUTES", "PR_LBL_TOUTES", new string[] { });
        }


        public override void Charger()
        {

        }



        //================================================================ Evènements

        //-------------------------------------------------------------------
        private void sld_probabilite___RangeSelectionChanged(object sender, MahApps.Metro.Controls.RangeSelectionChangedEventArgs e)
        {
            if(_Panel_est_Initialise == false)  return;

            // Four cases are tested in order: full range, lower bound at Minimum (less than
            // upper), upper bound at Maximum (more than lower), otherwise between. With Minimum 0
            // and Maximum 100, a selection of 0–40 gives the less-than text with argument "40".
            // Bounds are printed as raw doubles.
            if(e.NewLowerValue == sld_probabilite.Minimum && e.NewUpperValue == sld_probabilite.Maximum) { lbl_probabilite2.Content = _oLocal.GetText(Asy.IdRes, "ID_TOUTES_PROBABILITES", "PR_LBL_TOUTES_PROBABILITES", new string[] { }); return; }
            if(e.NewLowerValue == sld_probabilite.Minimum)                  { lbl_probabilite2.Content = _oLocal.GetText(Asy.IdRes, "ID_MOINS_DE_X", "PR_LBL_MOINS_DE_X", new string[] { e.NewUpperValue.ToString() });       return; }
            if(e.NewUpperValue == sld_probabilite.Maximum)                  { lbl_probabilite2.Content = _oLocal.GetText(Asy.IdRes, "ID_PLUS_DE_X", "PR_LBL_PLUS_DE_X", new string[] { e.NewLowerValue.ToString() });            return; }
            lbl_probabilite2.Content = _oLocal.GetText(Asy.IdRes, "ID_ENTRE_X_ET_Y", "PR_LBL_ENTRE_X_ET_Y", new string[] { e.NewLowerValue.ToString(), e.NewUpperValue.ToString() });
        }


        //-------------------------------------------------------------------
        private void sld_horizon_date___RangeSelectionChanged(object sender, MahApps.Metro.Controls.RangeSelectionChangedEventArgs e)
        {
            if (_Panel_est_Initialise == false) return;

            // Same four-case order as the probability slider, but the bounds are slider indices,
            // so they are converted to table values before being shown.
            if (e.NewLowerValue == sld_horizon_sign.Minimum && e.NewUpperValue == sld_horizon_sign.Maximum)
            {
                lbl_horizon_sign2.Content = _oLocal.GetText(Asy.IdRes, "ID_TOUS_HORIZONS", "PR_LBL_TOUS_HORIZONS", new string[] { });
                return;
            }
            if (e.NewLowerValue == sld_horizon_sign.Minimum) 
            { 
                // The (int) cast truncates the double slider position before it is used as an
                // index into tab_Slider_Horizon.
                lbl_horizon_sign2.Content = _oLocal.GetText(Asy.IdRes, "ID_MOINS_DE_X_MOIS", "PR_LBL_MOINS_DE_X_MOIS", new string[] { WpfHelper.Convert_Slider_Index_To_Value((int)e.NewUpperValue, _oModele.tab_Slider_Horizon).ToString() });        
                return; 
            }
            if (e.NewUpperValue == sld_horizon_sign.Maximum) 
            { 
                lbl_horizon_sign2.Content = _oLocal.GetText(Asy.IdRes, "ID_PLUS_DE_X_MOIS", "PR_LBL_PLUS_DE_X_MOIS", new string[] { WpfHelper.Convert_Slider_Index_To_Value((int)e.NewLowerValue, _oModele.tab_Slider_Horizon).ToString() });            
                return; 
            }
            // Both bounds are converted separately, lower first, to match the two placeholders of
            // the between text.
            lbl_horizon_sign2.Content = _oLocal.GetText(Asy.IdRes, "ID_ENTRE_X_MOIS_ET_Y_MOIS", "PR_LBL_ENTRE_X_ET_Y_MOIS", new string[] 
            { 
                WpfHelper.Convert_Slider_Index_To_Value((int)e.NewLowerValue, _oModele.tab_Slider_Horizon).ToString(), 
                WpfHelper.Convert_Slider_Index_To_Value((int)e.NewUpperValue, _oModele.tab_Slider_Horizon).ToString()
            });
        }

    }
}
