/*
 * Base class for page view models. It keeps the page identifier given to the constructor, plus a
 * label, a refresh flag and an initialisation flag, all behind plain properties. Initialiser is
 * the entry point: it sets the initialisation flag and calls Activer, but only the first time.
 */
using CalreVo.Wpf;

namespace ReflexClient
{
    class ViewModelPageBase : ObservableObject, IViewModelPage
    {
        /// <summary>
        /// Protected, so derived pages can read or set it directly, while Id_Page exposes it
        /// read-only.
        /// </summary>
        protected ePage _idPage;
        private bool _pageDoitEtreRaffraichie;
        private string _libelle;
        private bool _estInitialisee;

        public ePage Id_Page
        {
            get
            {
                return _idPage;
            }
        }

        public bool Page_doit_etre_raffraichie
        {
            get
            {
                return _pageDoitEtreRaffraichie;
            }
            set
            {
                _pageDoitEtreRaffraichie = value;
            }
        }

        public string Libelle
        {
            get
            {
                return _libelle;
            }
            set
            {
                _libelle = value;
            }
        }

        public bool Est_initialisee
        {
            get
            {
                return _estInitialisee;
            }
            set
            {
                _estInitialisee = value;
            }
        }

        public ViewModelPageBase(ePage idPage)
         {
            _idPage = idPage;
        }

        /// <summary>
        /// The flag is set before Activer runs, so Activer, or a re-entrant call, already sees the
        /// page as initialised. Any later call returns without calling Activer again.
        /// </summary>
        public void Initialiser()
        {
            if (!Est_initialisee)
            {
                Est_initialisee = true;
                Activer();
            }
        }

        public void Activer()
        {
            _ = Est_initialisee;
        }

        public void Charger_vue()
        {
        }

        public void Reafficher_vue()
        {
        }

        public void Raffraichir_page_courante()
        {
        }

        public void Terminer()
        {
            
        }
    }
}
