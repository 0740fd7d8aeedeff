/*
 * Builds the tooltip panel for one company: either constructor prepares the base panel and then
 * calls InitSocie, which creates the view model, loads it for the requested id and binds it as
 * DataContext. Charger then formats a short address and sets the web site and email hyperlinks
 * from the model, each only when its value passes validation. Clicking a hyperlink sends its
 * absolute URI to DialogService.Start_Process, and the favourite flag is copied from the model
 * once at construction.
 */
using System;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Navigation;
using ReflexClient.AppLayer;
using ReflexClient.Common;
using ReflexClient.Fenetres;
using ReflexClient.Views;
using CalreVo.Kernel;
using System.Data.SqlClient;


namespace ReflexClient.Panels
{
    public partial class panToolTipSociete : PanelBase
    {
        private ReflexClient.ViewModels.VM_ToolTipSocie m_oVM;

        public panToolTipSociete(WindowBase p_parentWindow, ClaAppLayer p_baseCliente, ToolTipRequestEventArgs p_args)
        {
            InitializeComponent();
            Initialiser(p_baseCliente);
            ParentWindow = p_parentWindow;
            InitSocie(p_baseCliente, p_args);

        }
        
        public panToolTipSociete(viewBase p_viewBase, ClaAppLayer p_baseCliente, ToolTipRequestEventArgs p_args)
        {
            InitializeComponent();
            Initialiser(p_viewBase, p_baseCliente);
            ParentWindow = null;
            InitSocie(p_baseCliente, p_args);
        }

        /// <summary>
        /// PostChargement runs before Charger(Id_Selected), and this panel's own Charger runs after
        /// both, because Address and GestLiens read m_oVM.Model.
        /// </summary>
        private void InitSocie(ClaAppLayer p_oBag, ToolTipRequestEventArgs p_args)
        {
            m_oVM = new ReflexClient.ViewModels.VM_ToolTipSocie(_oBag, p_oBag);
            m_oVM.PostChargement();

          m_oVM.Charger(p_args.Id_Selected);

            SocieteEstFavoris = m_oVM.Model.est_favoris;
            DataContext = m_oVM;

            Charger();
            Localiser();
        }

        private bool _SocieteEstFavoris;
        public bool SocieteEstFavoris
        {
            get
            {
                return _SocieteEstFavoris;
            }
            private set
            {
                _SocieteEstFavoris = value;
            }
        }        

        public override void Initialiser(viewBase p_ParentView)
        {
            base.Initialiser(p_ParentView);

            _Panel_est_Initialise = true;
        }

        public override void Localiser()
        {

            this.txt_lib_groupe.Text = "" + _oLocal.GetText(Asy.IdRes, "", AsyLib.ConstRes.Txt_Groupe) + " :";
            
        }

        public override void Charger()
        {
            txt_adr_soc.Text = Address();
            GestLiens();
        }

        /// <summary>Adresse courte de la société : département et ville, puis pays.</summary>
        private string Address()
        {
            var model = m_oVM.Model;
            string ligne = ((model.code_departem_fr ?? "") + " " + (model.ville ?? "")).Trim();
            if (!string.IsNullOrEmpty(model.lib_pays))
                ligne = ligne.Length > 0 ? ligne + Environment.NewLine + model.lib_pays : model.lib_pays;
            return ligne;
        }

        /// <summary>
        /// When a value is empty or fails validation, the hyperlink's NavigateUri is left as it
        /// was. It is set to null only when building the Uri throws.
        /// </summary>
        private void GestLiens()
        {
            
            if (!string.IsNullOrEmpty(m_oVM.Model.site_web))
            {
                String Url_site_web;

                if ((m_oVM.Model.site_web.Contains("http://")) || (m_oVM.Model.site_web.Contains("https://")))
                    Url_site_web = m_oVM.Model.site_web;
                else
                    Url_site_web = "http://"+m_oVM.Model.site_web;

                if (StringTools.Est_URL(Url_site_web, true))
                {
                    try
                    {
                        url_site_web.NavigateUri = new Uri(Url_site_web);
                    }
                    catch
                    {
                        url_site_web.NavigateUri = null;
                    }
                }

            }

            
            if (!string.IsNullOrEmpty(m_oVM.Model.email))
            {
                if (StringTools.Est_Adresse_Email(m_oVM.Model.email))
                {
                    try
                    {
                        url_email.NavigateUri = GetMail(m_oVM.Model.email);
                    }
                    catch
                    {
                        url_email.NavigateUri = null;
                    }
                }  
            }

            
        }

        /// <summary>
        /// Opens the clicked link, whether web page or mailto, through DialogService, but only when
        /// its absolute URI is not blank.
        /// </summary>
        private void Hyperlink_RequestNavigate(object sender, RequestNavigateEventArgs e)
        {
            if (!(string.IsNullOrWhiteSpace(e.Uri.AbsoluteUri)))
                DialogService.Start_Process(e.Uri.AbsoluteUri);
        }

        /// <summary>
        /// Returns null for an empty address; otherwise it prefixes "mailto:" without further
        /// checks.
        /// </summary>
        private Uri GetMail(String p_Email)
        {
            Uri uri = null;
 
            if (!string.IsNullOrEmpty(p_Email))
                uri = new Uri("mailto:" + p_Email);

            return uri;
        }

    }
}
