/*
 * Builds a tooltip panel describing one group, hosted either in a window or in a view. Each
 * constructor runs the base setup for its host, then creates the view model and loads the group
 * whose id came with the tooltip request. It then copies the favourite flag, binds the view model
 * as DataContext and sets the count labels. The labels depend on the loaded counts, so loading
 * must come before localisation. Hyperlinks open their address through the dialog service.
 */
using System.Windows;
using System.Windows.Navigation;

using ReflexClient.AppLayer;
using ReflexClient.Common;
using ReflexClient.Views;

namespace ReflexClient.Panels
{
    /// <summary>
    /// Logique d'interaction pour panToolTipGroupe.xaml
    /// </summary>
    public partial class panToolTipGroupe : PanelBase
    {
        private ViewModelPopupInfoGroupe _vm;

        /// <summary>
        /// In the window-hosted variant the host is kept in ParentWindow before the shared setup
        /// runs.
        /// </summary>
        public panToolTipGroupe(WindowBase p_parentWindow, ClaAppLayer p_baseCliente, ToolTipRequestEventArgs p_args)
        {
            InitializeComponent();


            ParentWindow = p_parentWindow;

            Initialiser(p_baseCliente);
            Initialiser(p_baseCliente, p_args);
        }

        /// <summary>
        /// In the view-hosted variant no parent window is set, and the base setup receives the view
        /// instead.
        /// </summary>
        public panToolTipGroupe(viewBase p_viewBase, ClaAppLayer p_baseCliente, ToolTipRequestEventArgs p_args)
        {
            InitializeComponent();


            ParentWindow = null;

            Initialiser(p_viewBase, p_baseCliente);
            Initialiser(p_baseCliente, p_args);
        }


        ~panToolTipGroupe()
        {
            _vm = null;
        }

        /// <summary>
        /// Fill_Contact must run after Init_DataSet and before the favourite flag is read and
        /// Localiser runs, since both read _vm.Model.
        /// </summary>
        private void Initialiser(ClaAppLayer p_baseCliente, ToolTipRequestEventArgs p_args)
        {
            _vm = new ViewModelPopupInfoGroupe(_oBag, p_baseCliente);

            //
            // "activer" le panel : lire le groupe avant d'afficher ses textes
            _vm.Init_DataSet();
            _vm.Fill_Contact(p_args.Id_Selected);

            // The flag is copied once here, so later changes to the model's est_favoris are not
            // reflected.
            GroupeEstFavoris = _vm.Model.est_favoris;

            //
            // init binding source
            this.DataContext = _vm;

            //
            // iniitaliser wpf
            Charger();
            Localiser();
        }


        /// <summary>
        /// Get if the current group is in the favorite list.
        /// </summary>
        public bool GroupeEstFavoris { get; private set; }


        public override void Initialiser(viewBase p_ParentView)
        {
            base.Initialiser(p_ParentView);

            _Panel_est_Initialise = true;
        }

        public override void Localiser()
        {
            // Exactly one site gives the singular wording and more than one gives the plural; zero
            // sites leaves the label's existing text. For example, nb_sites 3 gives "• " followed
            // by the plural resource.
            if (_vm.Model.nb_sites == 1)
            {
                txt_lib_nb_sites.Text = "• " + _oLocal.GetText(Asy.IdRes, CST_ID_RES__SITE_RATTACHE_SINGULIER, CST_ID_SCREEN__POLICE_POPUP, new string[0]); ;
            }
            else if (_vm.Model.nb_sites > 1)
            {
                txt_lib_nb_sites.Text = "• " + _oLocal.GetText(Asy.IdRes, CST_ID_RES__SITE_RATTACHE_PLURIEL, CST_ID_SCREEN__POLICE_POPUP, new string[0]);
            }


            // Employees follow the same rule, so a count of 0 leaves txt_lib_nb_salaries
            // unchanged.
            if (_vm.Model.nb_salaries == 1)
            {
                txt_lib_nb_salaries.Text = "• " + _oLocal.GetText(Asy.IdRes, CST_ID_RES__SALARIE_RATTACHE_SINGULIER, CST_ID_SCREEN__POLICE_POPUP, new string[0]); ;
            }
            else if (_vm.Model.nb_salaries > 1)
            {
                txt_lib_nb_salaries.Text = "• " + _oLocal.GetText(Asy.IdRes, CST_ID_RES__SALARIE_RATTACHE_PLURIEL, CST_ID_SCREEN__POLICE_POPUP, new string[0]);
            }
        }


        public override void Charger()
        {
        }


        private void RequestNavigateHandler(object sender, RequestNavigateEventArgs e)
        {
            // A blank address is ignored, and any other link is passed to
            // DialogService.Start_Process.
            if (!string.IsNullOrWhiteSpace(e.Uri.AbsoluteUri))
            {
                DialogService.Start_Process(e.Uri.AbsoluteUri);
            }
        }
    }
}
