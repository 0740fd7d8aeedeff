/*
 * Builds the quick-filter panel for the notes list. Localiser fills the static labels, the
 * toggle-switch captions and the two search watermarks from localized resources. The range-slider
 * handler rewrites lbl_horizon_creation2 to describe the chosen creation-date horizon. It picks
 * one of four resource texts depending on whether each thumb sits on its slider bound, and turns
 * inner thumb positions into day counts through the tab_Slider_Horizon table of _ListeNotesConfig.
 */
using MahApps.Metro.Controls;
using ReflexClient.ViewModels;
using System.Windows;
using System.Windows.Controls;
using CalreVo.Wpf;

namespace ReflexClient.Panels
{
    /// <summary>
    /// Logique d'interaction pour panFiltreRapideNotes.xaml
    /// </summary>
    public partial class panFiltreRapideNotes : PanelBase
    {
        /// <summary>
        /// Supplies the tab_Slider_Horizon table through which the slider handler converts thumb
        /// positions into day values.
        /// </summary>
        private VM_ListeNotesConfig _ListeNotesConfig;

        public panFiltreRapideNotes()
        {
            InitializeComponent();
        }

        public override void Localiser()
        {
            this.lbl_rechercher_notes.Content = this._oLocal.GetText(Asy.IdRes, VM_ListeNotesConfig.IDR_PANEL_FILTRE_RAPIDE_CHAMP_RECHERCH_NOTE);
            this.lbl_user.Content = this._oLocal.GetText(Asy.IdRes, VM_ListeNotesConfig.IDR_PANEL_FILTRE_RAPIDE_TSW_USER);
            this.lbl_categorie_memo.Content = this._oLocal.GetText(Asy.IdRes, VM_ListeNotesConfig.IDR_PANEL_FILTRE_RAPIDE_CATEGORIE_MEMO);
            this.tsw_fiche_societe.OnLabel = this._oLocal.GetText(Asy.IdRes, VM_ListeNotesConfig.IDR_PANEL_FILTRE_RAPIDE_TSW_FICHE_SOCIETE);
            // Each toggle switch gets the same text for both states, so its caption stays the same
            // whether the filter is on or off.
            this.tsw_fiche_societe.OffLabel = this.tsw_fiche_societe.OnLabel;
            this.lbl_tsw_fiche.Content = this._oLocal.GetText(Asy.IdRes, VM_ListeNotesConfig.IDR_PANEL_FILTRE_RAPIDE_TSW_FICHE);
            this.tsw_fiche_contact.OnLabel = this._oLocal.GetText(Asy.IdRes, VM_ListeNotesConfig.IDR_PANEL_FILTRE_RAPIDE_TSW_FICHE_CONTACT);
            this.tsw_fiche_contact.OffLabel = this.tsw_fiche_contact.OnLabel;
            this.tsw_fiche_groupe.OnLabel = this._oLocal.GetText(Asy.IdRes, VM_ListeNotesConfig.IDR_PANEL_FILTRE_RAPIDE_TSW_FICHE_SED);
            this.tsw_fiche_groupe.OffLabel = this.tsw_fiche_groupe.OnLabel;
            this.lbl_horizon_creation1.Content = this._oLocal.GetText(Asy.IdRes, VM_ListeNotesConfig.IDR_PANEL_FILTRE_RAPIDE_ACTIVITE_DATE_CREA1);
            this.tsw_pj_uniquement.OnLabel = this._oLocal.GetText(Asy.IdRes, VM_ListeNotesConfig.IDR_PANEL_FILTRE_RAPIDE_PJ_ONLY);
            this.tsw_pj_uniquement.OffLabel = this.tsw_pj_uniquement.OnLabel;
            this.tsw_fiche_opport.OnLabel = this._oLocal.GetText(Asy.IdRes, VM_ListeNotesConfig.IDR_PANEL_FILTRE_RAPIDE_TSW_FICHE_OPPORT);
            this.tsw_fiche_opport.OffLabel = this.tsw_fiche_opport.OnLabel;
            this.tsw_fiche_activite.OnLabel = this._oLocal.GetText(Asy.IdRes, VM_ListeNotesConfig.IDR_PANEL_FILTRE_RAPIDE_TSW_FICHE_ACTIVITE);
            this.tsw_fiche_activite.OffLabel = this.tsw_fiche_activite.OnLabel;
            // The watermark joins two resource strings with no separator. The notes search uses
            // its own first part, while the record search at the end of the method shares only the
            // second part.
            TextBoxHelper.SetWatermark(this.txt_rechercher_notes, this._oLocal.GetText(Asy.IdRes, VM_ListeNotesConfig.IDR_WATERMARK_RECHERCHER_NOTE_HDR1) + this._oLocal.GetText(Asy.IdRes, VM_ListeNotesConfig.IDR_WATERMARK_RECHERCHER_HDR2));
            this.lbl_rechercher_fiches.Content = this._oLocal.GetText(Asy.IdRes, VM_ListeNotesConfig.IDR_PANEL_FILTRE_RAPIDE_CHAMP_RECHERCH_FICHE);
            TextBoxHelper.SetWatermark(this.txt_rechercher_fiches, this._oLocal.GetText(Asy.IdRes, VM_ListeNotesConfig.IDR_WATERMARK_RECHERCHER_HDR1) + this._oLocal.GetText(Asy.IdRes, VM_ListeNotesConfig.IDR_WATERMARK_RECHERCHER_HDR2));
        }

        /// <summary>
        /// Empty override: this panel loads nothing when Charger is called.
        /// </summary>
        public override void Charger()
        {
        }

        /// <summary>
        /// Chooses the horizon text from the thumb positions. Both thumbs on their bounds means no
        /// horizon, only the upper thumb moved gives an end value, only the lower thumb moved gives
        /// a start value, and both moved gives a period.
        /// </summary>
        private void sld_horizon_creation_RangeSelectionChanged(object sender, RangeSelectionChangedEventArgs e)
        {
            // Events raised before the base panel's initialised flag is set are ignored, leaving
            // the label unchanged.
            if (this._Panel_est_Initialise)
            {
                double vdNewStartValue = e.NewLowerValue;
                double vdMinimum = sld_horizon_creation.Minimum;
                // Exact double comparison: the start counts as open only when the lower thumb sits
                // exactly on Minimum.
                if (vdNewStartValue == vdMinimum)
                {
                    double vdNewEndValue = e.NewUpperValue;
                    double vdMaximum = sld_horizon_creation.Maximum;
                    if (vdNewEndValue == vdMaximum)
                    {

                        // For example, with Minimum 0 and Maximum 10, a selected range of 0–10
                        // produces the no-horizon text.
                        this.lbl_horizon_creation2.Content = this._oLocal.GetText(Asy.IdRes, VM_ListeNotesConfig.IDR_PANEL_FILTRE_RAPIDE_AUCUN_HORIZON);

                    }
                    else
                    {
                        // The upper thumb position is truncated to int, converted through
                        // tab_Slider_Horizon, and passed as the single format argument.
                        int PARAM_JOUR_FIN = WpfHelper.Convert_Slider_Index_To_Value((int)e.NewUpperValue, this._ListeNotesConfig.tab_Slider_Horizon);
                        this.lbl_horizon_creation2.Content = this._oLocal.GetText(Asy.IdRes, VM_ListeNotesConfig.IDR_PANEL_FILTRE_RAPIDE_NOTES_JOURS, PARAM_JOUR_FIN.ToString());
                    }
                }
                else
                {
                    // The lower thumb is off the minimum, so its converted day value is needed in
                    // both remaining branches.
                    int PARAM_JOUR_DEBUT = WpfHelper.Convert_Slider_Index_To_Value((int)e.NewLowerValue, this._ListeNotesConfig.tab_Slider_Horizon);
                    if (e.NewUpperValue == this.sld_horizon_creation.Maximum)
                    {
                        // Upper thumb on Maximum: the text takes only the start value, giving an
                        // open-ended range.
                        this.lbl_horizon_creation2.Content = this._oLocal.GetText(Asy.IdRes, VM_ListeNotesConfig.IDR_PANEL_FILTRE_RAPIDE_NOTES_DEPUIS, PARAM_JOUR_DEBUT.ToString());
                    }
                    else
                    {
                        int pARAM_JOUR_FIN = WpfHelper.Convert_Slider_Index_To_Value((int)e.NewUpperValue, this._ListeNotesConfig.tab_Slider_Horizon);
                        // Both thumbs inside the bounds: positions such as 2 and 5 are each
                        // converted and fill the period text's two arguments, start first.
                        this.lbl_horizon_creation2.Content = this._oLocal.GetText(Asy.IdRes, VM_ListeNotesConfig.IDR_PANEL_FILTRE_RAPIDE_NOTES_UNE_PERIODE, PARAM_JOUR_DEBUT.ToString(), pARAM_JOUR_FIN.ToString());
                    }
                }
            }
        }
    }
}
