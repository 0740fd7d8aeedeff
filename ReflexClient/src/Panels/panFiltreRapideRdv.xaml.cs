/*
 * Quick-filter panel for appointments (Rdv) that takes all its captions from _oLocal.GetText under
 * Asy.IdRes. Initialiser runs the base setup and then raises _Panel_est_Initialise. The two slider
 * handlers check that flag before they rewrite the caption beside each slider. Localiser sets the
 * fixed captions, and Charger does nothing.
 */
using ReflexClient.Views;
using System.Windows;
using System.Windows.Controls;

namespace ReflexClient.Panels
{
  public partial class panFiltreRapideRdv : PanelBase {
    public panFiltreRapideRdv() {
      InitializeComponent();
    }

    public override void Initialiser(viewBase p_ParentView) {

      base.Initialiser(p_ParentView);
      // The flag is set only after the base setup has finished. Until then both slider handlers
      // return at once, so any ValueChanged raised earlier leaves the captions as they are.
      _Panel_est_Initialise = true;
    }

    public override void Localiser() {

      lbl_user_agenda.Content = _oLocal.GetText(Asy.IdRes, 35, 1);
      tsw_previsionnel.OnLabel = _oLocal.GetText(Asy.IdRes, 36, 1);
      // The switch shows the same caption whether it is on or off.
      tsw_previsionnel.OffLabel = tsw_previsionnel.OnLabel;
      lbl_horizon_passe_1.Content = _oLocal.GetText(Asy.IdRes, 39, 1) + " : ";
      lbl_horizon_passe_2.Content = _oLocal.GetText(Asy.IdRes, 40, 1);
      lbl_horizon_futur_1.Content = _oLocal.GetText(Asy.IdRes, 41, 1) + " : ";
      lbl_horizon_futur_2.Content = _oLocal.GetText(Asy.IdRes, 42, 1);
      tsw_annules.OnLabel = _oLocal.GetText(Asy.IdRes, 43, 1);
      tsw_annules.OffLabel = tsw_annules.OnLabel;
      lbl_fam_rdv.Content = _oLocal.GetText(Asy.IdRes, 44, 1);
    }

    public override void Charger() {
      //Separe le cote charger de la partie Localiser
    }

    private void sld_horizon_passe_ValueChanged(object sender, RoutedPropertyChangedEventArgs<double> e) {

      if (!_Panel_est_Initialise) {
        return;
      }

      // The cases are tested in order: 0, then the slider's Maximum, then 1, then a general text
      // that is given the value. If Maximum were 1, the Maximum text would win. A value of 3
      // passes "3" to GetText. Because this is an exact double comparison, fractional values fall
      // to the general text.
      if (e.NewValue == 0)
        lbl_horizon_passe_2.Content = _oLocal.GetText(Asy.IdRes, 199, 3);
      else if (e.NewValue == sld_horizon_passe.Maximum)
        lbl_horizon_passe_2.Content = _oLocal.GetText(Asy.IdRes, 196, 5);
      else if (e.NewValue == 1)
        lbl_horizon_passe_2.Content = _oLocal.GetText(Asy.IdRes, 201, 4);
      else
        lbl_horizon_passe_2.Content = _oLocal.GetText(Asy.IdRes, 202, 5, e.NewValue.ToString());
    }

    private void sld_horizon_futur_ValueChanged(object sender, RoutedPropertyChangedEventArgs<double> e)
    {

      if (!_Panel_est_Initialise) {
        return;
      }

      // Same order of cases as the past slider, with its own text ids. A value of 0 wins even if
      // Maximum is 0.
      if (e.NewValue == 0)
        lbl_horizon_futur_2.Content = _oLocal.GetText(Asy.IdRes, 198, 1);
      else if (e.NewValue == sld_horizon_futur.Maximum)
        lbl_horizon_futur_2.Content = _oLocal.GetText(Asy.IdRes, 195, 1);
      else if (e.NewValue == 1)
        lbl_horizon_futur_2.Content = _oLocal.GetText(Asy.IdRes, 200, 10);
      else
        lbl_horizon_futur_2.Content = _oLocal.GetText(Asy.IdRes, 202, 5, e.NewValue.ToString());
    }
  }
}
