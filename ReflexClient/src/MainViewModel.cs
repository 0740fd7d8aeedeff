/*
 * Acts as the WPF main view model: it holds the shared bag, the localisation object and the client
 * application layer, exposes the synchronisation, page and file commands, and drives start-up.
 * Demarrer has to run first. It shows a splash screen, sets the culture, loads resources, hooks
 * the global error handlers, builds the application layer and the three synchronisers, and
 * initialises the application and the session. It ends with input locked. Application_Init_User
 * then builds the user's cache, menus and pages and picks the starting page. The synchronisers
 * report back through events that lock input, stop the application or show a busy message.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Reflection;
using System.Threading;
using System.Windows;
using System.Windows.Input;
using System.Windows.Markup;
using ReflexClient.AppLayer;
using ReflexClient.Classes;
using ReflexClient.Common;
using ReflexClient.Fenetres;
using ReflexClient.ViewModels;
using ReflexClient.WinForm;
using CalreVo.Wpf;
using System.Windows.Controls;
using System.Threading.Tasks;
using CalreVo.Kernel;
using System.Windows.Threading;

namespace ReflexClient
{
    public partial class MainViewModel : ViewModelBase
    {
        #region Propriétés
        /// <summary>
        /// Assigned in Demarrer after application init succeeds; the CRM synchroniser and the
        /// WinForm layer are built from it.
        /// </summary>
        private claWinUser _winUser;
        public claWinUser WinUser
        {
            get { return _winUser; }
            set { _winUser = value; }
        }
        private claAppSociete _appSociete;
        private claAppContact _appContact;
        private claAppGroupe _appGroupe;
        private claAppOpport _appOpport;
        private claAppGenerique _appGenerique;

        private claRfxSession _session;
        private claRfxTimer _timer;
        private claSoundex _soundex1;
        private claSoundex _soundex2;
        private ClaWin1Layer _win1Layer;
        /// <summary>
        /// Created in Demarrer; the CRM synchroniser also raises lock and stop requests, while the
        /// agenda and contact synchronisers only ask for busy messages.
        /// </summary>
        private ReflexClient.Classes.claRfxSynchroCRM _synchroCRM;
        private ReflexClient.Classes.claRfxSynchroAgenda _synchroAgenda;
        private ReflexClient.Classes.claRfxSynchroContact _synchroContact;
        private bool _indicateur1;
        private bool _indicateur2;
        private bool _indicateur3;
        /// <summary>
        /// Created empty in Demarrer.
        /// </summary>
        private Dictionary<ePage, IViewModelPage> _pages;
        /// <summary>
        /// Chosen by Application_Init_User from the user's CRM and Cubes access.
        /// </summary>
        private ePage _pageCourante;
        private frmProgression _progression;
        private SplashScreen _splash;
        public dsSociete1 ds_ListeSociete = new dsSociete1();
        public dsContact1 ds_ListeContact = new dsContact1();
        public ReflexClient.Classes.claRfxSynchroCRM SynchroCRM
        {
            get { return _synchroCRM; }
        }
        /// <summary>
        /// Set in the constructor, so it always refers to the most recently constructed instance.
        /// </summary>
        public static MainViewModel DefInstance;

        //#####################################################################

        private bool _appIsBusy;
        private string _appBusyMessage = "";

        public bool AppIsBusy
        {
            get { return _appIsBusy; }
            set { SetProperty(ref _appIsBusy, value); }
        }
        public string AppBusyMessage
        {
            get { return _appBusyMessage; }
            set { SetProperty(ref _appBusyMessage, value); }
        }
        #endregion
        #region Constructeur
        /// <summary>
        /// The bag is created first, because the localisation object comes from it and the session
        /// is built right after.
        /// </summary>
        public MainViewModel()
            : base(null, null)
        {
            MainViewModel.DefInstance = this;
            this._oBag = new claBag(false);
            this._oLocal = _oBag.Local;
            this._oBag.AddTrace("", 0);
            this._session = new claRfxSession(this);
        }
        #endregion
        #region "Change Page"

        public IViewModelPage CurrentPageViewModel
        {
            get
            {
                return _currentPageViewModel;
            }
            set
            {
                SetProperty(ref _currentPageViewModel, value);
            }
        }
        #endregion
        #region "Commande Changer la page courante"
        private ICommand _cmdSynchroniserCRM;
        private ICommand _cmdSynchroniserAgenda;
        private ICommand _cmdSynchroniserContact;
        private ICommand _cmdSynchroniserCubes;
        private ICommand _cmdChangerPage;
        private IViewModelPage _currentPageViewModel;
        private MainModel _model;

        public MainModel Model
        {
            get { return _model; }
            set { SetProperty(ref _model, value); }
        }

        public ICommand cmd_Synchroniser_CRM
        {
            get
            {
                // Each command is created on its first read and cached, so every binding gets the
                // same instance.
                if (_cmdSynchroniserCRM == null)
                {
                    _cmdSynchroniserCRM = new RelayCommand(par => this.Synchroniser_CRM());
                }
                return _cmdSynchroniserCRM;
            }
        }
        public ICommand cmd_Synchroniser_Agenda
        {
            get
            {
                if (_cmdSynchroniserAgenda == null)
                {
                    _cmdSynchroniserAgenda = new RelayCommand(par => this.Synchroniser_Agenda());
                }
                return _cmdSynchroniserAgenda;
            }
        }
        public ICommand cmd_Synchroniser_Contact
        {
            get
            {
                if (_cmdSynchroniserContact == null)
                {
                    _cmdSynchroniserContact = new RelayCommand(par => this.Synchroniser_Contact());
                }
                return _cmdSynchroniserContact;
            }
        }
        public ICommand cmd_Synchroniser_Cubes
        {
            get
            {
                if (_cmdSynchroniserCubes == null)
                {
                    _cmdSynchroniserCubes = new RelayCommand(par => this.Synchroniser_Cube());
                }
                return _cmdSynchroniserCubes;
            }
        }
        public ICommand cmd_ChangerPage
        {
            get
            {
                if (_cmdChangerPage == null)
                {
                    // The only command with a can-execute delegate; both delegates receive the
                    // command parameter.
                    _cmdChangerPage = new RelayCommand(par => this.ChangeViewModelPage(par), par => this.CanChangeViewModelPage(par));
                }
                return _cmdChangerPage;
            }
        }

        #endregion
        #region "Commande Sur les fichiers"
        private ICommand _cmdApropos;
        private ICommand _cmdDeconnecter;
        public ICommand cmd_Apropos
        {
            get
            {
                if (_cmdApropos == null)
                {
                    _cmdApropos = new RelayCommand(par => this.Afficher_Apropos());
                }
                return _cmdApropos;
            }
        }
        public ICommand cmd_Deconnecter
        {
            get
            {
                if (_cmdDeconnecter == null)
                {
                    _cmdDeconnecter = new RelayCommand(par => this.Afficher_Deconnexion());
                }
                return _cmdDeconnecter;
            }
        }

        #endregion
        #region Gestion de départ de l'application
        public bool Demarrer()
        {
            this._oBag.AddTraceIn("ReflexClientWPF.WPF.MainWindowViewModel.Demarrer()");
            SplashScreen splash;
            // The splash is shown and laid out straight away so it is visible during the long
            // start-up work below.
            this._splash = new SplashScreen();
            splash = this._splash;
            splash.Show();
            splash.UpdateLayout();
            // A failed language read only writes a trace; Language is still used to build the UI
            // culture.
            if (!this._oLocal.ReadLanguage())
                this._oBag.AddTrace("Local Language n'a pas pu être résolu", 0);
            Thread.CurrentThread.CurrentUICulture = new CultureInfo(this._oLocal.Language);

            // OverrideMetadata can be applied only once per type in a process, and a second call
            // throws, so Demarrer must run only once; it uses CurrentCulture, not the UI culture
            // set above.
            FrameworkElement.LanguageProperty.OverrideMetadata(typeof(FrameworkElement), new FrameworkPropertyMetadata(XmlLanguage.GetLanguage(CultureInfo.CurrentCulture.Name)));

            frmPopUp popUp = new frmPopUp();
            Assembly[] assemblies = AppDomain.CurrentDomain.GetAssemblies();
            // Resources are registered for three assemblies' IdRes against the list of currently
            // loaded assemblies.
            this._oLocal.AddRessource(Asy.IdRes, "", "", ref assemblies);
            this._oLocal.AddRessource(ReflexClient.AppLayer.Asy.IdRes, "", "", ref assemblies);
            this._oLocal.AddRessource(ReflexClient.WinForm.Asy.IdRes, "", "", ref assemblies);
            popUp.Dispose();

            this._oBag.AddTrace("", 1);
            System.Windows.Forms.Application.EnableVisualStyles();
            // The dispatcher, AppDomain and unobserved-task handlers are hooked before the layer
            // and synchronisers are built, so failures from them reach these handlers.
            System.Windows.Application.Current.DispatcherUnhandledException += new DispatcherUnhandledExceptionEventHandler(OnApplicationDispatcherError);
            AppDomain.CurrentDomain.UnhandledException += new UnhandledExceptionEventHandler(OnApplicationError);
            TaskScheduler.UnobservedTaskException += new EventHandler<UnobservedTaskExceptionEventArgs>(OnTaskError);

            // Model is created here, and Application_Init_User reads it, so that call must come
            // after Demarrer.
            Model = new MainModel();
            this._soundex1 = new claSoundex();
            this._soundex2 = new claSoundex();
            this._pages = new Dictionary<ePage, IViewModelPage>();
            this._oBaseCliente = new ReflexClient.AppLayer.ClaAppLayer(this._oBag);

            // If application init fails, the application shuts down and false is returned before
            // any synchroniser exists.
            if (!_session.Initialiser_Application(_oBag, _oBaseCliente))
            {
                System.Windows.Application.Current.Shutdown();
                return false;
            }
            this.WinUser = new claWinUser(this._oBag, this._oBaseCliente);

            // Built after WinUser because the CRM synchroniser takes it.
            _synchroCRM = new ReflexClient.Classes.claRfxSynchroCRM(_oBag, WinUser, _oBaseCliente);
            _synchroCRM.Demande_Verrouillage_Application += new RequestEventHandler(SynchroCRM_Demande_Verrouillage_Application);
            _synchroCRM.Demande_Arret_Application += new RequestEventHandler(SynchroCRM_Demande_Arret_Application);
            _synchroCRM.Demande_Affichage_BusyMessage += new RequestEventHandler(SynchroCRM_Demande_Affichage_BusyMessage);

            _synchroAgenda = new ReflexClient.Classes.claRfxSynchroAgenda(_oBag, _oBaseCliente);
            _synchroAgenda.Demande_Affichage_BusyMessage += new RequestEventHandler(SynchroCRM_Demande_Affichage_BusyMessage);

            _synchroContact = new ReflexClient.Classes.claRfxSynchroContact(_oBag, _oBaseCliente);
            _synchroContact.Demande_Affichage_BusyMessage += new RequestEventHandler(SynchroCRM_Demande_Affichage_BusyMessage);

            // With the no-sync argument the flash sync is skipped, and the connection-failure flag
            // is read without a sync having run.
            if (!_session.Argument_SansSynchro)
                _synchroCRM.Synchroniser_Flash();

            Model.Echec_Connexion_Serveur = _synchroCRM.Retour_Echec_Connexion_Serveur;
            // A failed server connection turns off automatic CRM sync for the whole session.
            if (_synchroCRM.Retour_Echec_Connexion_Serveur) Model.Synchronisation_Auto_CRM_Active_SESSION = false;

            if (!_session.Initialiser_Session())
            {
                // On session init failure the client layer is terminated before shutdown.
                this._oBaseCliente.Terminer();
                System.Windows.Application.Current.Shutdown();
                return false;
            }
            this._win1Layer = new ReflexClient.WinForm.ClaWin1Layer(this._oBag.Local, this.WinUser, this._oBaseCliente);

            this.Application_Afficher_Connexion();
            this.Application_Actualiser_Interface();
            this.Application_Fermer_SplashScreen();

            string strMessage = this._oLocal.GetText(Asy.IdRes, "Chargement des projets en cours...", "Message barre d'etat", new string[0]);
            // Start-up ends with input locked and the loading message shown; the false second
            // argument differs from the true used by the lock requests.
            this.Application_Verrouiller_Saisie(strMessage + "", false);

            this._oBag.AddTraceOut("ReflexClientWPF.WPF.MainWindowViewModel.Demarrer()");
            this._oBag.AddTraceSeparator();
            return true;
        }

        #region Gestion des évènements de synchronisation

        private void SynchroCRM_Demande_Verrouillage_Application(object sender, RequestEventArgs e)
        {
            this._oBag.AddTraceIn("RequestHandler_1");

            // If the lock fails, e.Completed stays as the sender set it and the trace-out is
            // skipped; it is set to true only on success.
            if (!this.Application_Verrouiller_Saisie(e.Message, true))
                return;
            this._oBag.AddTraceOut("RequestHandler_1");
            e.Completed = true;

        }
        private void SynchroCRM_Demande_Arret_Application(object sender, RequestEventArgs e)
        {
            // Shows the layer's ErrorMsg, then closes the main window.
            this.MessageBox_Show_Error(this._oBaseCliente.ErrorMsg, this._oLocal.GetText(Asy.IdRes, "Erreur grave de l'application", "Titre Erreur", new string[0]));
            System.Windows.Application.Current.MainWindow.Close();
        }
        private void SynchroCRM_Demande_Affichage_BusyMessage(object sender, RequestEventArgs e)
        {
            // Shared by all three synchronisers for their busy messages.
            this.Application_Afficher_BusyMessage(e.Message);
        }
        #endregion

        //---------------------------------------------------

        public void Application_Init_User(bool p_restaurer_frmMain, bool p_ouvrir_fenetre_progression)
        {
            this._oBaseCliente.Cache = new claAppCache(Convert.ToInt32(this._oBag.UserInfo.Id_Env), this._oBag.UserInfo, true);

            // The front lists are filled only for users with CRM access; the generic layer is
            // built either way.
            if (this._oBag.UserInfo.Profil_CRM_Acceder)
            {
                this._oBaseCliente.Cache.Fill_Listes_frontales();
            }
            this._appGenerique = new claAppGenerique(Convert.ToInt32(this._oBag.UserInfo.Id_Env), Convert.ToInt32(this._oBag.UserInfo.Id_User));
            if (this._oBag.UserInfo.Profil_CRM_Acceder)
            {
                this.Application_Init_User_CRM();
            }

            this.Application_Actualiser_Interface();
            this.Application_Init_User_Menus();
            this.Application_Init_User_Pages();

            // With neither CRM nor Cubes access the home page is enabled and chosen; CRM wins when
            // both are allowed, e.g. CRM and Cubes give pageSociete, Cubes alone gives pageCube.
            if (!this.Model.Acces_CRM && !this.Model.Acces_Cubes)
            {
                this.Model.Acces_Accueil = true;
                this._pageCourante = ePage.pageAccueil;
            }
            else if (this.Model.Acces_CRM)
            {
                this._pageCourante = ePage.pageSociete;
            }
            else
            {
                this._pageCourante = ePage.pageCube;
            }

            this.Model.Lib_Base = this._oBaseCliente.Nom_BaseClient;
        }
        #endregion
    }
}
