/*
 * Quick-filter panel for companies, made of eight toggle switches. Both Initialiser overloads
 * forward their argument to the base and then set _Panel_est_Initialise. Localiser gives each
 * switch one caption from _oLocal, used for both states. Charger is empty.
 */
using ReflexClient.AppLayer;
using ReflexClient.Views;
using System.Windows.Controls;

namespace ReflexClient.Panels
{
  public partial class panFiltreRapideSocietes : PanelBase {
    public panFiltreRapideSocietes() {
      InitializeComponent();
    }

    public override void Initialiser(viewBase p_ParentView) {

      base.Initialiser(p_ParentView);
      _Panel_est_Initialise = true;
    }

    /// <summary>
    /// The application-layer argument defaults to null and goes to the base unchanged. The flag is
    /// set in either case.
    /// </summary>
    public override void Initialiser(ClaAppLayer p_oBaseCliente = null) {

      base.Initialiser(p_oBaseCliente);
      _Panel_est_Initialise = true;
    }

    public override void Localiser() {

      // OffLabel copies OnLabel, so each switch keeps one caption whether on or off.
      tsw_suspects.OnLabel = _oLocal.GetText(Asy.IdRes, 20, 1);
      tsw_suspects.OffLabel = tsw_suspects.OnLabel;
      tsw_prospects.OnLabel = _oLocal.GetText(Asy.IdRes, 21, 1);
      tsw_prospects.OffLabel = tsw_prospects.OnLabel;
      tsw_clients.OnLabel = _oLocal.GetText(Asy.IdRes, 22, 1);
      tsw_clients.OffLabel = tsw_clients.OnLabel;
      tsw_fournisseurs.OnLabel = _oLocal.GetText(Asy.IdRes, 23, 1);
      tsw_fournisseurs.OffLabel = tsw_fournisseurs.OnLabel;
      tsw_partenaires.OnLabel = _oLocal.GetText(Asy.IdRes, 24, 1);
      tsw_partenaires.OffLabel = tsw_partenaires.OnLabel;
      tsw_concurrents.OnLabel = _oLocal.GetText(Asy.IdRes, 25, 1);
      tsw_concurrents.OffLabel = tsw_concurrents.OnLabel;
      tsw_sans_societe.OnLabel = _oLocal.GetText(Asy.IdRes, 26, 1);
      tsw_sans_societe.OffLabel = tsw_sans_societe.OnLabel;
      tsw_annules.OnLabel = _oLocal.GetText(Asy.IdRes, 27, 1);
      tsw_annules.OffLabel = tsw_annules.OnLabel;
    }

    public override void Charger() {
      //Separe le cote charger de la partie Localiser
    }
  }
}
