/*
 * Localises the quick filter panel for the task list and keeps two descriptive labels in step with
 * two horizon sliders. Localiser fills every label and toggle switch from the localisation object.
 * Initialiser runs the base setup, then sets _Panel_est_Initialise. Both slider handlers do
 * nothing until that flag is set, so they only react once the panel has been initialised
 * explicitly.
 */
using System;
using System.Windows;
using System.Windows.Controls;

using ReflexClient.Views;


namespace ReflexClient.Panels
{
    /// <summary> Panel pour filtrage rapide de la liste des tâches
    /// </summary> 
    public partial class panFiltreRapideTaches : PanelBase
    {
        /// <summary> Constructeur. </summary> 
        public panFiltreRapideTaches() : base()
        {
            // This builds the named controls from the XAML that Localiser and the slider handlers
            // use, so it must run before either of them.
            this.InitializeComponent();
        }

        /// <summary> Traitement explicite référencé dans <see cref="PanelBase.Initialiser"/> </summary> 
        public override void Initialiser(viewBase p_ParentView) 
        {
            // traitement de la classe de base
            base.Initialiser(p_ParentView);
            // le panel a été initialisé explicitement
            this._Panel_est_Initialise = true;
        }

        /// <summary> 
        /// Traitement de localisation du panel
        /// </summary> 
        public override void Localiser()
        {
            // localiser les libellés de chacun des champs...
            this.lbl_mes_taches.Content = this._oLocal.GetText(Asy.IdRes, "btn_TachUserRadicupio", "radicupio") + " :";
            this.lbl_taches_des_autres.Content = this._oLocal.GetText(Asy.IdRes, "btn_TachAllRadicupio", "radicupio") + " :";
            this.lbl_user_agenda.Content = this._oLocal.GetText(Asy.IdRes, "lbl_UserAgenda", "Utilisateur concerné");
            this.lbl_user_creation.Content = this._oLocal.GetText(Asy.IdRes, "lbl_UserCreation", "Utilisateur créateur");
            this.lbl_type_tache.Content = this._oLocal.GetText(Asy.IdRes, "lbl_TypeTache", "Type de tâche");
            this.tsw_sans_echeance.OnLabel = this._oLocal.GetText(Asy.IdRes, "tsw_SansEcheance", "mod_NonDate");
            // Each toggle switch gets the same text for its on and off states, so its label stays
            // the same whichever way it is switched.
            this.tsw_sans_echeance.OffLabel = this.tsw_sans_echeance.OnLabel;
            this.tsw_non_planifie.OnLabel = this._oLocal.GetText(Asy.IdRes, "tsw_NonPlanif", "mod_NonDate");
            this.tsw_non_planifie.OffLabel = this.tsw_non_planifie.OnLabel;

            this.tsw_prop_moi_cree_moi.OnLabel = this._oLocal.GetText(Asy.IdRes, "tsw_monTache", "mon_hon");
            this.tsw_prop_moi_cree_moi.OffLabel = this.tsw_prop_moi_cree_moi.OnLabel;
            this.tsw_prop_moi_cree_autre.OnLabel = this._oLocal.GetText(Asy.IdRes, "tsw_CreaParMoi", "mod_CreaParMoi1");
            this.tsw_prop_moi_cree_autre.OffLabel = this.tsw_prop_moi_cree_autre.OnLabel;
            this.tsw_prop_autre_cree_moi.OnLabel = this.tsw_prop_moi_cree_moi.OnLabel;
            this.tsw_prop_autre_cree_moi.OffLabel = this.tsw_prop_moi_cree_moi.OnLabel;
            this.tsw_prop_autre_cree_autre.OnLabel = this.tsw_prop_moi_cree_autre.OnLabel;
            this.tsw_prop_autre_cree_autre.OffLabel = this.tsw_prop_moi_cree_autre.OnLabel;
            this.tsw_non_consulte.OnLabel = this._oLocal.GetText(Asy.IdRes, "cbo_Vues", "Non_lues");
            this.tsw_non_consulte.OffLabel = this.tsw_non_consulte.OnLabel;
            this.lbl_horizon_echeance1.Content = this._oLocal.GetText(Asy.IdRes, "lbl_HorizonSaisieEcheance", "echeance") + " :";
            // Both second horizon labels start with the same generic text and only show a value
            // once their slider's handler runs.
            this.lbl_horizon_echeance2.Content = this._oLocal.GetText(Asy.IdRes, "detail", "detail");
            this.lbl_horizon_planif1.Content = this._oLocal.GetText(Asy.IdRes, "mod_Planif", "mod_NonDate") + " :";
            this.lbl_horizon_planif2.Content = this._oLocal.GetText(Asy.IdRes, "detail", "detail");

            this.tsw_annules.OnLabel = this._oLocal.GetText(Asy.IdRes, "tsw_TacheAnnulee", "annule");
            this.tsw_annules.OffLabel = this.tsw_annules.OnLabel;
        }

        /// <summary> Traitement de chargement des données du panel </summary> 
        public override void Charger() {
        }

        /// <summary> Traitement de modification de la valeur de l'horizon d'échéance </summary> 
        private void sld_horizon_echeance_ValueChanged(object sender, RoutedPropertyChangedEventArgs<double> e)
        {
            // Value changes raised before Initialiser has set the flag are ignored, so no label
            // text is looked up for them.
            if (!this._Panel_est_Initialise)
                return;
            // The maximum is tested first and wins over every other value. A value of 1 gets its
            // own text. Any other value, for example 5, is passed to the lookup as the string "5".
            if (e.NewValue == sld_horizon_echeance.Maximum)
            {
                lbl_horizon_echeance2.Content = this._oLocal.GetText(Asy.IdRes, "mod_NonEcheance", "mod_NonDate");
                return;
            }
            else
                if (e.NewValue == 1)
                    lbl_horizon_echeance2.Content = this._oLocal.GetText(Asy.IdRes, "mod_Aujourd'hui", "mod_NonDate");
                else
                    lbl_horizon_echeance2.Content = this._oLocal.GetText(Asy.IdRes, "mod_RedPlanning", "mod_RedJours", e.NewValue.ToString());
        }

        /// <summary> Traitement de modification de la valeur de l'horizon de planification </summary> 
        private void sld_horizon_planif_ValueChanged(object sender, RoutedPropertyChangedEventArgs<double> e)
        {
            if (!this._Panel_est_Initialise)
                return;
            // This follows the same order as the due date handler: the maximum first, then 1, then
            // any other value passed as text. Here the value 1 uses a different key, "mod_Demain",
            // from the due date handler's.
            if (e.NewValue == sld_horizon_planif.Maximum)
            {
                lbl_horizon_planif2.Content = this._oLocal.GetText(Asy.IdRes, "grp_PomPaul", "mod_NonDate");
                return;
            }
            else
            if (e.NewValue == 1)
                lbl_horizon_planif2.Content = this._oLocal.GetText(Asy.IdRes, "mod_Demain", "mod_NonDate");
            else
                lbl_horizon_planif2.Content = this._oLocal.GetText(Asy.IdRes, "grp_PlanificationDans", "pan_PlanificationJour", e.NewValue.ToString());

        }
    }
}
