/*
 * Code-behind for the main window: it wires the shell's popups, app-bar navigation and dialogs to
 * a MainViewModel it takes from DataContext when the window loads. MainWindow_Loaded fills the
 * bag, localisation and client-base fields that every later handler reads, then subscribes to
 * messages, translates static labels and builds the app-bar buttons. Each page button carries an
 * ePage key; selecting one forwards the key to the view model's cmd_ChangerPage, while the single
 * right-hand button opens a quit menu. Closing the window is always cancelled here and handed to
 * the view model. Winbar toggle buttons open and close popups, and the two synchro toggles mirror
 * each other's IsChecked.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Reflection;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using System.Windows.Input;
using CalreVo.Wpf;
using ReflexClient.Common;
using ReflexClient.Fenetres;
using ReflexClient.WinForm;
using MahApps.Metro.IconPacks;
using System.Windows.Markup.Primitives;
using ReflexClient.AppLayer;
using System.Data;

namespace ReflexClient
{
    /// <summary>
    /// Logique d'interaction pour MainWindow.xaml
    /// </summary>
    public partial class MainWindow : WindowBase
    {
        #region Private Property
        
        /// <summary>
        /// Filled in MainWindow_Loaded from DataContext and used by nearly every handler
        /// afterwards; it stays null until the window has loaded.
        /// </summary>
        private MainViewModel _oMainViewModel = null;
        /// <summary>
        /// Guard flag set while the quit context menu is open and cleared by its Closed event, so a
        /// second click on the quit button does not reopen the menu.
        /// </summary>
        private bool _bLanceResize = false;
        /// <summary>
        /// Icon table keyed by byte, rebuilt by OPP_Data_Generer; it currently holds a single entry
        /// at key 0.
        /// </summary>
        private Dictionary<byte, UIElement> _dicOPP;
        /// <summary>
        /// Width and height, in device-independent pixels, given to every icon placed on the
        /// app-bar buttons.
        /// </summary>
        private const int _iSizeMini_OPP_Button = 32;
        /// <summary>
        /// MinWidth applied to every app-bar button so short captions still give buttons of equal
        /// minimum width.
        /// </summary>
        private const int _iSizeMini_Metro_Ligth_Button = 80;
        
        #endregion Private Property
        

        #region Constructeurs

        /// <summary>
        /// Passes null bag and application layer to the base; the real bag, localisation and client
        /// base are only assigned in MainWindow_Loaded.
        /// </summary>
        public MainWindow() : base((claBag)null, (ClaAppLayer)null)
        {
            this.InitializeComponent();
        }

        #endregion Constructeurs



        #region Gestion du clavier et de la souris

        private void BaseWindow_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            switch (e.Key)
            {
                case Key.Escape:
                    // Escape closes every popup. The synchro popup is bound to the On toggle, so
                    // the Off toggle is copied from it afterwards to keep both buttons in the same
                    // state.
                    _popup_profil.Fermer(this.btn_Winbar_Profil);
                    _popup_accentcolors.Fermer(this.btn_Winbar_AccentColors);
                    _popup_synchro.Fermer(this.btn_Winbar_Synchro_On); this.btn_Winbar_Synchro_Off.IsChecked = this.btn_Winbar_Synchro_On.IsChecked;
                    _popup_themes.Fermer(this.btn_Winbar_Themes);
                    _popup_doc.Fermer(this.btn_Winbar_Doc);
                    _popup_base.Fermer(this.btn_Statut_Base);
                    break;
                case Key.F1:
                    // Only Ctrl+F1 opens the login dialog; a plain F1 falls through to the break
                    // without doing anything.
                    if ((Keyboard.Modifiers & ModifierKeys.Control) == ModifierKeys.Control)
                    {
                        bool bResult = false;
                        WinDialogLogin oWinLogin = new WinDialogLogin(_oBag);
                        oWinLogin.Charger_Mode_VSW();
                        Nullable<bool> bLoginOK = oWinLogin.ShowDialog();
                        // A cancelled dialog (false) or one closed without a result (null) ends
                        // the handler silently, with no error message.
                        if (bLoginOK.HasValue == false || bLoginOK.Value == false) { return; }

                        int value;
                        bool isValid = false;
                        // The entered password is accepted only when it parses as an integer equal
                        // to a value computed from today's year, month and day; any text that does
                        // not parse fails.
                        if (int.TryParse(oWinLogin.Password, out value) && value == ((DateTime.Today.Year + DateTime.Today.Month + DateTime.Today.Day) * 77)) { isValid = true; };

                        if (isValid)
                        {
                            bResult = true;
                            // On success the global info and user info are both flagged, turning
                            // on ModeVSW and SuperUser for the rest of the session through the
                            // shared bag.
                            _oBag.GlobalInfo.ModeVSW = true;
                            _oBag.UserInfo.SuperUser = true;
                        }

                        if (bResult == false)
                        {
                            DialogService.MessageBox_Show("Wrong Password.", "", MessageBoxImage.Stop);
                            return;
                        }
                        else
                        {
                            DialogService.MessageBox_Show("Mode Admin Activated for 30 Minutes.", "", MessageBoxImage.Information);
                            // Broadcasts an empty two-element array on the colour-change context,
                            // so that subscribers refresh their display after the mode change.
                            CalreVo.Wpf.Messenger.Default.Send<string[]>(new string[2], eMessengerContext.MW_CouleursModifier);
                        }
                    }

                    break;
            }
        }

        private void BaseWindow_PreviewMouseDown(object sender, MouseButtonEventArgs e)
        {
            // The synchro popup closes only when the click lands outside the popup and outside
            // both synchro toggles; otherwise a click on a toggle would close it and then reopen
            // it. All other popups are closed on any mouse press.
            if (this.btn_Winbar_Synchro_On.IsChecked == true && _popup_synchro.IsMouseOver == false && btn_Winbar_Synchro_On.IsMouseOver == false && btn_Winbar_Synchro_Off.IsMouseOver==false) { _popup_synchro.Fermer(this.btn_Winbar_Synchro_On); this.btn_Winbar_Synchro_Off.IsChecked = this.btn_Winbar_Synchro_On.IsChecked; }
            _popup_profil.Fermer(this.btn_Winbar_Profil);
            _popup_themes.Fermer(this.btn_Winbar_Themes);
            _popup_accentcolors.Fermer(this.btn_Winbar_AccentColors);
            _popup_doc.Fermer(this.btn_Winbar_Doc);
            _popup_base.Fermer(this.btn_Statut_Base);
        }

        #endregion Gestion du clavier et de la souris



        #region Gestion du clic sur la croix

        private void MainWindow_Loaded(object sender, RoutedEventArgs e)
        {
            // Récupérer les argument
            if (DataContext == null)
            {
                // When the XAML has not set a DataContext, the shared default view model instance
                // is used, so the cast on the next line always finds a MainViewModel.
                DataContext = MainViewModel.DefInstance;
            }
            // These assignments must come first: the label translation, OPP_Generer and the popups
            // all read _oBag, _oLocal and _oBaseCliente.
            this._oMainViewModel = (MainViewModel)DataContext;
            _oBag = _oMainViewModel.Bag;
            _oLocal = _oBag.Local;
            _oBaseCliente = _oMainViewModel.BaseCliente;
            _oDialogService.Bag = _oBag;

            // Tracker ouverture
            _oBag.AddTraceIn("MainWindow_Loaded");

            // Verrouillage si nécessaire
            _oMainViewModel.Application_Verrouiller_Saisie("", false);

            // Masquer le choix des thèmes
            this.btn_Winbar_Themes.Visibility = Visibility.Collapsed;

            // Gérer les actions pour les envoi message
            this.DialogService_Abonner(_oMainViewModel);
            // Subscriptions are registered before the toaster is initialised and before the app
            // bar is built, so messages sent during the rest of loading already reach this window.
            this.Messenger_Abonner();
            _oDialogService.Initialiser_Toaster(this);

            // Only labels that do not depend on the synchro configuration are set here; the
            // source-dependent synchro labels are filled by Aff_Metro_Static_Evenement_External
            // when the synchro popup opens.
            this.Aff_Metro_Static_Evenement_Local();

            // Créer les OPP Button
            this.OPP_Generer();
            // Pages are generated only after the buttons exist, and OPP_Generer already selects
            // the initial page button.
            this.OPP_Generer_Pages();

            // Synchronisation en mode auto
            this._oMainViewModel.Action_Synchroniser_CRM_AutoStart();

            // Tracker fermeture du chargement et vérification si des maj de GestRFX ont déjà été effectué
            _oBag.AddTraceOut("MainWindow_Loaded");
            // Runs after the trace is closed, so any window it opens is not counted inside the
            // load trace.
            this._oMainViewModel.Application_Verifier_Maj_App_RFX_Effectuee(this);
        }

        /// <summary>
        /// The close is always cancelled. Shutdown is left to Action_Fermer_Application, so
        /// mnu_Quitter_Click's Close() ends up here as well and never closes the window directly.
        /// </summary>
        private void MainWindow_Closing(object sender, CancelEventArgs e)
        {
            if (_oMainViewModel != null) { _oMainViewModel.Action_Fermer_Application(); }
            e.Cancel = true;
        }

        #endregion Gestion du clic sur la croix


        /// <summary>
        /// Translates the accent-colour context menu, the documentation popup, the profile popup
        /// and the fixed synchro captions, using the English literal as the fallback text for each
        /// resource id.
        /// </summary>
        private void Aff_Metro_Static_Evenement_Local()
        {
            // Configurer les menus contextuels sur la skin
            ContextMenu oCMAccentColors = (ContextMenu)this.Resources["WinMetro_2_ColorMenu"];

            // Menu items are addressed by position, not in colour order (index 9 is orange, index
            // 2 is steel). If the resource holds fewer items, or one is not a MenuItem, the
            // exception is swallowed and the remaining headers keep their XAML text.
            try
            {
                ((MenuItem)oCMAccentColors.Items.GetItemAt(0)).SetValue(MenuItem.HeaderProperty, _oLocal.GetText(Asy.IdRes, 58047, "BLUE", new string[] { })); //58047
                ((MenuItem)oCMAccentColors.Items.GetItemAt(1)).SetValue(MenuItem.HeaderProperty, _oLocal.GetText(Asy.IdRes, 59341, "BROWN", new string[] { }));
                ((MenuItem)oCMAccentColors.Items.GetItemAt(5)).SetValue(MenuItem.HeaderProperty, _oLocal.GetText(Asy.IdRes, 58547, "GRAY", new string[] { })); //58547
                ((MenuItem)oCMAccentColors.Items.GetItemAt(9)).SetValue(MenuItem.HeaderProperty, _oLocal.GetText(Asy.IdRes, 63536, "ORANGE", new string[] { })); //63536
                ((MenuItem)oCMAccentColors.Items.GetItemAt(8)).SetValue(MenuItem.HeaderProperty, _oLocal.GetText(Asy.IdRes, 60328, "PINK", new string[] { })); //60328
                ((MenuItem)oCMAccentColors.Items.GetItemAt(3)).SetValue(MenuItem.HeaderProperty, _oLocal.GetText(Asy.IdRes, 60919, "PURPLE", new string[] { })); //60919
                ((MenuItem)oCMAccentColors.Items.GetItemAt(4)).SetValue(MenuItem.HeaderProperty, _oLocal.GetText(Asy.IdRes, 62867, "RED", new string[] { })); //62867
                ((MenuItem)oCMAccentColors.Items.GetItemAt(2)).SetValue(MenuItem.HeaderProperty, _oLocal.GetText(Asy.IdRes, 58007, "STEEL", new string[] { })); //58007
                ((MenuItem)oCMAccentColors.Items.GetItemAt(6)).SetValue(MenuItem.HeaderProperty, _oLocal.GetText(Asy.IdRes, 59966, "{0}", new string[] { "GREEN" })); //59966
            }
            catch
            {
            }

            // Traductions
            string _sVersion = null;
            try
            {
                Assembly _oAssme = Assembly.GetExecutingAssembly();
                // Only the major and minor parts of the assembly version are used, followed by a
                // fixed suffix: version 3.7.x.y gives "Build 3.7" plus that suffix, which is
                // passed as the format argument of the WHAT'S NEW caption.
                _sVersion = String.Format("Build {0}.{1} - 2021", _oAssme.GetName().Version.Major, _oAssme.GetName().Version.Minor);

                this._popup_doc.mnu_Nouveautes.Header = _oLocal.GetText(Asy.IdRes, 59990, "WHAT'S NEW?", new string[] { _sVersion });
                this._popup_doc.mnu_Doc_Utilisateur.Header = _oLocal.GetText(Asy.IdRes, 59717, "User Manual", new string[] { });
                this._popup_doc.mnu_SiteWeb.Header = _oLocal.GetText(Asy.IdRes, 58448, "Web Site", new string[] { });
                this._popup_doc.mnu_Notes_Maj.Header = _oLocal.GetText(Asy.IdRes, 58978, "Update Report", new string[] { });
            }
            catch
            {
            }

            // These profile and synchro captions sit outside any try block, so a failure in
            // GetText here escapes into MainWindow_Loaded.
            this._popup_profil.btn_Preferences_text.Text = _oLocal.GetText(Asy.IdRes, 58007, "PREFERENCES", new string[] { });
            this._popup_profil.btn_Modifier_Password_text.Text = _oLocal.GetText(Asy.IdRes, 59341, "CHANGE PASSWORD", new string[] { });
            this._popup_profil.btn_Deconnecter_text.Text = _oLocal.GetText(Asy.IdRes, 60328, "SIGN OUT", new string[] { });

            this._popup_synchro.btn_Synchroniser_CRM_text.Text = _oLocal.GetText(Asy.IdRes, 61882, "CRM", new string[] { });
            this._popup_synchro.btn_Synchroniser_Cubes_text.Text = _oLocal.GetText(Asy.IdRes, 59541, "Cubes", new string[] { });
            this._popup_synchro.tsw_SynchroCRMAuto.OnLabel = _oLocal.GetText(Asy.IdRes, 60182, "Activated", new string[] { });
            this._popup_synchro.tsw_SynchroCRMAuto.OffLabel = _oLocal.GetText(Asy.IdRes, 59692, "Activation", new string[] { });
            this._popup_synchro.tsw_SynchroCubeAuto.OnLabel = _oLocal.GetText(Asy.IdRes, 60231, "Activated", new string[] { });
            this._popup_synchro.tsw_SynchroCubeAuto.OffLabel = _oLocal.GetText(Asy.IdRes, 57777, "Activation", new string[] { });
        }
        /// <summary>
        /// Captions built from the configured source labels of the contact and agenda
        /// synchronisation. The method is called each time the synchro popup is opened and after
        /// preferences are saved, so the text follows configuration changes.
        /// </summary>
        private void Aff_Metro_Static_Evenement_External()
        {
            // Configurer les menus contextuels sur la synchro
            string sLibelle_CRM = _oBaseCliente.Config_Synchro_Contacts.Libelle_Source;
            this._popup_synchro.tsw_SynchroContactAuto.OnLabel = _oLocal.GetText(Asy.IdRes, 57777, "{0} Activated", new string[] { sLibelle_CRM });
            this._popup_synchro.btn_Synchroniser_Contact_text.Text = _oLocal.GetText(Asy.IdRes, 59677, "Sync {0} Contacts", new string[] { sLibelle_CRM });
            this._popup_synchro.tsw_SynchroContactAuto.OffLabel = _oLocal.GetText(Asy.IdRes, 62026, "Activate {0} sync", new string[] { sLibelle_CRM });
            
            // The same variable is reused: from here on it holds the agenda source label instead
            // of the contacts one.
            sLibelle_CRM = _oBaseCliente.Config_Synchro_Agenda.Libelle_Source;
            this._popup_synchro.tsw_SynchroAgendaAuto.OnLabel = _oLocal.GetText(Asy.IdRes, 59069, "{0} Activated", new string[] { sLibelle_CRM });
            this._popup_synchro.btn_Synchroniser_Agenda_text.Text = _oLocal.GetText(Asy.IdRes, 58120, "Sync {0} Events", new string[] { sLibelle_CRM });
            this._popup_synchro.tsw_SynchroAgendaAuto.OffLabel = _oLocal.GetText(Asy.IdRes, 63286, "Activate {0} sync", new string[] { sLibelle_CRM });
        }

        #region Message Toaster (pop-up)

        private void Messenger_Abonner()
        {
            // Toast messages sent on the toaster context are handed to DialogService.Toaster_Send;
            // string-array messages on the external-search context go to
            // Notifier_Global_meteo_Actualiser.
            CalreVo.Wpf.Messenger.Default.Register<claMessengerToast>(this, DialogService.Toaster_Send, eMessengerContext.MW_Toaster);

            CalreVo.Wpf.Messenger.Default.Register<string[]>(this, Notifier_Global_meteo_Actualiser, eMessengerContext.MW_RechercheExterne);
        }

        /// <summary>
        /// Closes every popup when an external-search message arrives; the array's content is
        /// ignored. The synchro Off toggle is resynchronised from the On toggle after that toggle's
        /// popup is closed.
        /// </summary>
        private void Notifier_Global_meteo_Actualiser(string[] _args)
        {
            this._popup_synchro.Fermer(this.btn_Winbar_Synchro_On);

            this._popup_profil.Fermer(this.btn_Winbar_Profil);
            this._popup_accentcolors.Fermer(this.btn_Winbar_AccentColors);
            this.btn_Winbar_Synchro_Off.IsChecked = this.btn_Winbar_Synchro_On.IsChecked;
            this._popup_themes.Fermer(this.btn_Winbar_Themes);
            this._popup_doc.Fermer(this.btn_Winbar_Doc);
            this._popup_base.Fermer(this.btn_Statut_Base);
        }
        
        #endregion Message Toaster (pop-up)
        
        private void OPP_Data_Generer()
        {
            // Each call replaces the table with a new one, so entries added earlier are discarded.
            _dicOPP = new Dictionary<byte, UIElement>();
            _dicOPP.Add(0, new PackIconMaterial { Kind = PackIconMaterialKind.Hexagram, Width = _iSizeMini_OPP_Button, Height = _iSizeMini_OPP_Button });
        }
        /// <summary>
        /// Builds the left-hand page radio buttons and the right-hand quit button. Each Binding has
        /// no Source, so it resolves against the window's DataContext, the MainViewModel, and shows
        /// or collapses a button from a boolean property. A button follows the property string in
        /// its Binding, not the variable's name: the dashboard button tracks Page_Files_Visible,
        /// and most of the other buttons share the one bound to Page_Compte_Visible.
        /// </summary>
        private void OPP_Generer()
        {
            // Binding 
            Binding oBinding_PageCompte = new Binding("Page_Files_Visible"); oBinding_PageCompte.Converter = new BooleanToVisibilityConverter();
            Binding oBinding_PageHistory = new Binding("Page_Compte_Visible"); oBinding_PageHistory.Converter = new BooleanToVisibilityConverter();
            Binding oBinding_PageStatistiques = new Binding("Page_Equipe_Visible"); oBinding_PageStatistiques.Converter = new BooleanToVisibilityConverter();
            Binding oBinding_PageEquipe = new Binding("Page_Statistiques_Visible"); oBinding_PageEquipe.Converter = new BooleanToVisibilityConverter();
            Binding oBinding_PageAdministration = new Binding("Page_Administration_Visible"); oBinding_PageAdministration.Converter = new BooleanToVisibilityConverter();

            
            // enum_Idx_Page.Synthese
            MetroAppRadioButton _appBarRadioButton_Synthese = new MetroAppRadioButton() { Text = _oLocal.GetText(Asy.IdRes, 60635, "DASHBOARD", new string[] { }), MinWidth = _iSizeMini_Metro_Ligth_Button };
            // The ePage value stored in the attached Key property is what
            // OPP_AppBarRadioButton_CheckedChanged reads back and passes to cmd_ChangerPage; the
            // caption plays no part in navigation.
            _appBarRadioButton_Synthese.SetValue(MetroBaseBar.KeyProperty, global::ePage.Synchro_Dashboard);
            _appBarRadioButton_Synthese.SetIcon(new PackIconFontAwesome() { Kind = PackIconFontAwesomeKind.ChartPieSolid, Width = _iSizeMini_OPP_Button, Height = _iSizeMini_OPP_Button });
            _appBarRadioButton_Synthese.SetBinding(UIElement.VisibilityProperty, oBinding_PageCompte);
            // LeftItems keeps insertion order, so the order of these blocks is the order of the
            // buttons on the bar.
            this._AppBar.LeftItems.Add(_appBarRadioButton_Synthese);

            // enum_Idx_Page.Evenement_Non_Traite
            MetroAppRadioButton _appBarRadioButton_Evenement_Prochain = new MetroAppRadioButton() { Text = _oLocal.GetText(Asy.IdRes, 63046, "Sync Panel", new string[] { }), MinWidth = _iSizeMini_Metro_Ligth_Button };
            _appBarRadioButton_Evenement_Prochain.SetValue(MetroBaseBar.KeyProperty, global::ePage.Synchro_Evenement);
            _appBarRadioButton_Evenement_Prochain.SetIcon(new PackIconFontAwesome() { Kind = PackIconFontAwesomeKind.AddressBookSolid, Width = _iSizeMini_OPP_Button, Height = _iSizeMini_OPP_Button });
            _appBarRadioButton_Evenement_Prochain.SetBinding(UIElement.VisibilityProperty, oBinding_PageHistory);
            this._AppBar.LeftItems.Add(_appBarRadioButton_Evenement_Prochain);
            
            // enum_Idx_Page.Equipe
            MetroAppRadioButton _appBarRadioButton_Equipe = new MetroAppRadioButton() { Text = _oLocal.GetText(Asy.IdRes, 61472, "Filters", new string[] { }), MinWidth = _iSizeMini_Metro_Ligth_Button };
            _appBarRadioButton_Equipe.SetValue(MetroBaseBar.KeyProperty, global::ePage.Synchro_Filtres);
            _appBarRadioButton_Equipe.SetIcon(new PackIconMaterial() { Kind = PackIconMaterialKind.AccountMultiple, Width = _iSizeMini_OPP_Button, Height = _iSizeMini_OPP_Button });
            _appBarRadioButton_Equipe.SetBinding(UIElement.VisibilityProperty, oBinding_PageEquipe);
            this._AppBar.LeftItems.Add(_appBarRadioButton_Equipe);
            
            // enum_Idx_Page.Files
            MetroAppRadioButton _appBarRadioButton_Files = new MetroAppRadioButton() { Text = _oLocal.GetText(Asy.IdRes, 60704, "QUEUES", new string[] { }), MinWidth = _iSizeMini_Metro_Ligth_Button };
            _appBarRadioButton_Files.SetValue(MetroBaseBar.KeyProperty, global::ePage.Synchro_Queues);
            _appBarRadioButton_Files.SetIcon(new PackIconMaterial() { Kind = PackIconMaterialKind.Database, Width = _iSizeMini_OPP_Button, Height = _iSizeMini_OPP_Button });
            _appBarRadioButton_Files.SetBinding(UIElement.VisibilityProperty, oBinding_PageHistory);
            this._AppBar.LeftItems.Add(_appBarRadioButton_Files);

            // enum_Idx_Page.Evenement_Non_Traite
            MetroAppRadioButton _appBarRadioButton_Evenement_NonTraite = new MetroAppRadioButton() { Text = _oLocal.GetText(Asy.IdRes, 63228, "ERRORS", new string[] { }), MinWidth = _iSizeMini_Metro_Ligth_Button };
            _appBarRadioButton_Evenement_NonTraite.SetValue(MetroBaseBar.KeyProperty, global::ePage.Synchro_Trt_Erreurs);
            _appBarRadioButton_Evenement_NonTraite.SetIcon(new PackIconMaterial() { Kind = PackIconMaterialKind.BugOutline, Width = _iSizeMini_OPP_Button, Height = _iSizeMini_OPP_Button });
            _appBarRadioButton_Evenement_NonTraite.SetBinding(UIElement.VisibilityProperty, oBinding_PageHistory);
            this._AppBar.LeftItems.Add(_appBarRadioButton_Evenement_NonTraite);

            // enum_Idx_Page.Evenement_Encours
            MetroAppRadioButton _appBarRadioButton_Evenement_Encours = new MetroAppRadioButton() { Text = _oLocal.GetText(Asy.IdRes, 62307, "TO SYNC", new string[] { }), MinWidth = _iSizeMini_Metro_Ligth_Button };
            _appBarRadioButton_Evenement_Encours.SetValue(MetroBaseBar.KeyProperty, global::ePage.Synchro_SuiviEnCours);
            _appBarRadioButton_Evenement_Encours.SetIcon(new PackIconFontAwesome() { Kind = PackIconFontAwesomeKind.TaskSolid, Width = _iSizeMini_OPP_Button, Height = _iSizeMini_OPP_Button });
            _appBarRadioButton_Evenement_Encours.SetBinding(UIElement.VisibilityProperty, oBinding_PageHistory);
            this._AppBar.LeftItems.Add(_appBarRadioButton_Evenement_Encours);

            // enum_Idx_Page.Evenement_ArchiveDemain
            MetroAppRadioButton _appBarRadioButton_Evenement_ArchiveDemain = new MetroAppRadioButton() { Text = _oLocal.GetText(Asy.IdRes, 61970, "Event planned", new string[] { }), MinWidth = _iSizeMini_Metro_Ligth_Button };
            _appBarRadioButton_Evenement_ArchiveDemain.SetValue(MetroBaseBar.KeyProperty, global::ePage.Synchro_Evenement_Prochain);
            _appBarRadioButton_Evenement_ArchiveDemain.SetIcon(new PackIconModern() { Kind = PackIconModernKind.Calendar, Width = _iSizeMini_OPP_Button, Height = _iSizeMini_OPP_Button });
            // This button is the only one bound to the Page_Statistiques_Visible flag (through the
            // variable named for statistics).
            _appBarRadioButton_Evenement_ArchiveDemain.SetBinding(UIElement.VisibilityProperty, oBinding_PageStatistiques);
            this._AppBar.LeftItems.Add(_appBarRadioButton_Evenement_ArchiveDemain);

            // enum_Idx_Page.Evenement_Encours_Passe
            MetroAppRadioButton _appBarRadioButton_Evenement_Encours_Passe = new MetroAppRadioButton() { Text = _oLocal.GetText(Asy.IdRes, 60695, "Event History", new string[] { }), MinWidth = _iSizeMini_Metro_Ligth_Button };
            _appBarRadioButton_Evenement_Encours_Passe.SetValue(MetroBaseBar.KeyProperty, global::ePage.Synchro_Evenement_Passe);
            _appBarRadioButton_Evenement_Encours_Passe.SetIcon(new PackIconModern() { Kind = PackIconModernKind.Calendar2Edit, Width = _iSizeMini_OPP_Button, Height = _iSizeMini_OPP_Button });
            _appBarRadioButton_Evenement_Encours_Passe.SetBinding(UIElement.VisibilityProperty, oBinding_PageHistory);
            this._AppBar.LeftItems.Add(_appBarRadioButton_Evenement_Encours_Passe);

            // enum_Idx_Page.Contact
            MetroAppRadioButton _appBarRadioButton_Contact = new MetroAppRadioButton() { Text = _oLocal.GetText(Asy.IdRes, 60205, "Contact history", new string[] { }), MinWidth = _iSizeMini_Metro_Ligth_Button };
            _appBarRadioButton_Contact.SetValue(MetroBaseBar.KeyProperty, global::ePage.Synchro_SyncHistory);
            _appBarRadioButton_Contact.SetIcon(new PackIconFontAwesome() { Kind = PackIconFontAwesomeKind.AddressBookSolid, Width = _iSizeMini_OPP_Button, Height = _iSizeMini_OPP_Button });
            _appBarRadioButton_Contact.SetBinding(UIElement.VisibilityProperty, oBinding_PageHistory);
            this._AppBar.LeftItems.Add(_appBarRadioButton_Contact);

            // enum_Idx_Page.EnvoiSMS
            MetroAppRadioButton _appBarRadioButton_EnvSMS = new MetroAppRadioButton() { Text = _oLocal.GetText(Asy.IdRes, 58708, "Disable/Enable", new string[] { }), MinWidth = _iSizeMini_Metro_Ligth_Button };
            _appBarRadioButton_EnvSMS.SetValue(MetroBaseBar.KeyProperty, global::ePage.Synchro_Synchro_ActiveOff);
            _appBarRadioButton_EnvSMS.SetIcon(new PackIconOcticons() { Kind = PackIconOcticonsKind.Tools, Width = _iSizeMini_OPP_Button, Height = _iSizeMini_OPP_Button });
            _appBarRadioButton_EnvSMS.SetBinding(UIElement.VisibilityProperty, oBinding_PageHistory);
            this._AppBar.LeftItems.Add(_appBarRadioButton_EnvSMS);

            // enum_Idx_Page.Administration
            MetroAppRadioButton _appBarRadioButton_Administration = new MetroAppRadioButton() { Text=_oLocal.GetText(Asy.IdRes, 60644, "Administration", new string[] { }), MinWidth = _iSizeMini_Metro_Ligth_Button };
            _appBarRadioButton_Administration.SetValue(MetroBaseBar.KeyProperty, global::ePage.Synchro_Administration);
            _appBarRadioButton_Administration.SetIcon(new PackIconFontAwesome() { Kind = PackIconFontAwesomeKind.CogsSolid, Width = _iSizeMini_OPP_Button, Height = _iSizeMini_OPP_Button });
            _appBarRadioButton_Administration.SetBinding(UIElement.VisibilityProperty, oBinding_PageHistory);
            this._AppBar.LeftItems.Add(_appBarRadioButton_Administration);

            // enum_Idx_Page.Reparation
            MetroAppRadioButton _appBarRadioButton_Reparation = new MetroAppRadioButton() { Text=_oLocal.GetText(Asy.IdRes, 63536, "Fixes", new string[] { }), MinWidth = _iSizeMini_Metro_Ligth_Button };
            _appBarRadioButton_Reparation.SetValue(MetroBaseBar.KeyProperty, global::ePage.Synchro_Reparation);
            _appBarRadioButton_Reparation.SetIcon(new PackIconModern() { Kind = PackIconModernKind.ApplianceConfiguration, Width = _iSizeMini_OPP_Button, Height = _iSizeMini_OPP_Button });
            _appBarRadioButton_Reparation.SetBinding(UIElement.VisibilityProperty, oBinding_PageHistory);
            this._AppBar.LeftItems.Add(_appBarRadioButton_Reparation);
            

            // right
            // buto Quitter
            MetroAppButton _appBarButton_Quitter = new MetroAppButton() { MinWidth = _iSizeMini_Metro_Ligth_Button };
            // A plain string key, not an ePage, so the radio-button handler ignores this button;
            // only OPP_AppBarButton_ButtonClick recognises "System.Quit".
            _appBarButton_Quitter.SetValue(MetroBaseBar.KeyProperty, "System.Quit");
            _appBarButton_Quitter.SetIcon(new PackIconMaterial { Kind = PackIconMaterialKind.Logout, Width = _iSizeMini_OPP_Button, Height = _iSizeMini_OPP_Button });
            this._AppBar.RightItems.Add(_appBarButton_Quitter);

            // Marks the Sync Panel page button as selected when the bar is first shown.
            _AppBar.SelectButton(global::ePage.Synchro_Evenement);
        }

        /// <summary>
        /// Only MetroAppButton senders with a string key are handled; at present "System.Quit" is
        /// the only key acted on.
        /// </summary>
        private void OPP_AppBarButton_ButtonClick(object sender, AppBarEventArgs e)
        {
            // Choose to click
            MetroAppButton _button = e.Button as MetroAppButton; if (_button == null) { return; }
            string _key = _button.GetValue(MetroBaseBar.KeyProperty) as string; if (_key == null) { return; }
            if (_key == "System.Quit") { this.OPP_AppBarButton_ButtonClick_02_Quit(_button); return; }
        }
        private void OPP_AppBarButton_ButtonClick_02_Quit(MetroAppButton _oMetroAppButton)
        {
            // While the quit menu is open, further clicks are ignored until
            // ContextMenu_Quitter_Closed resets the flag.
            if (_bLanceResize) { return; }

            // Ouvrir le menu sous le bouton quitter
            ContextMenu oCMQuitter = this.FindResource("ContextMenu_Quitter") as ContextMenu;
            // The menu is anchored below the quit button and moved 10 pixels left and 30 pixels up
            // from that position.
            oCMQuitter.PlacementTarget = _oMetroAppButton;
            oCMQuitter.Placement = System.Windows.Controls.Primitives.PlacementMode.Bottom;
            oCMQuitter.HorizontalOffset = -10;
            oCMQuitter.VerticalOffset = -30;
            oCMQuitter.IsOpen = true;
            _bLanceResize = true;
        }

        private void ContextMenu_Quitter_Closed(object sender, RoutedEventArgs e)
        {
            _bLanceResize = false;
        }

        /// <summary>
        /// Close() raises MainWindow_Closing, which cancels the close and delegates shutdown to the
        /// view model.
        /// </summary>
        private void mnu_Quitter_Click(object sender, RoutedEventArgs e)
        {
            this.Close();
        }

        private void OPP_AppBarRadioButton_CheckedChanged(object sender, AppBarEventArgs e)
        {
            MetroAppRadioButton _button = e.Button as MetroAppRadioButton; if (_button == null) { return; }
            // Keys that are not ePage values, such as the quit button's string, are dropped here;
            // the page change runs only when the command's CanExecute accepts the key.
            object _key = _button.GetValue(MetroBaseBar.KeyProperty); if (_key.GetType() != typeof(global::ePage)) { return; }
            if (_oMainViewModel.cmd_ChangerPage.CanExecute(_key)) { _oMainViewModel.cmd_ChangerPage.Execute(_key); }
        }
        
        #region Ouverture des pops-up
        private void mnu_Preferences_Click(object sender, RoutedEventArgs e)
        {
            // Fermer le popup
            _popup_profil.FermerAvecMouseOverPopup(this.btn_Winbar_Profil);

            // The timer is suspended before the modal dialog opens, so it does not run while
            // preferences are being edited.
            _oMainViewModel.Action_Suspendre_Timer();
            bool? bResult = false;
            WinPreferences WinPreferences = new WinPreferences(_oBag, _oMainViewModel, _oBaseCliente) { Owner = this, WindowStartupLocation = WindowStartupLocation.CenterOwner };
            WinPreferences.Charger();
            bResult = WinPreferences.ShowDialog();

            // En cas d'annulation hors première configuration, reprendre le timer
            if (bResult != true && _oBaseCliente.Config_Synchro_Agenda.Est_Premiere == false && _oBaseCliente.Config_Synchro_Contacts.Est_Premiere == false)
            {
                _oMainViewModel.Action_Continuer_Timer();
            }
            else
            {
                // Reached when the dialog was accepted, or when either the agenda or the contacts
                // configuration is still at its first setup: the configuration is reloaded, the
                // timer restarted rather than resumed, and the source-dependent synchro captions
                // rebuilt.
                _oMainViewModel.Synchronisation_Raffraichir_Configuration();
                _oMainViewModel.Action_Redemarrer_Timer();
                this.Aff_Metro_Static_Evenement_External();
            }
        }
        
        private void mnu_AdministrationMenu_Click(object sender, RoutedEventArgs e)
        {
            // Verrouiller la synchro auto, sortir si le verrou n'est pas disponible
            bool bOK = _oMainViewModel.SynchroCRM.Verrouiller_Synchronisation();
            // If another synchronisation holds the lock, nothing is opened and the timer is left
            // untouched.
            if (bOK == false) { return; }

            _oMainViewModel.Action_Suspendre_Timer();
            // Detail windows are closed before the modal admin panel opens; null is passed as the
            // argument.
            _oMainViewModel.Application_Fermer_Fenetres_Detail(null);

            // Ouvrir le panel
            Window TmpWin = new WinAdminMenu(_oBag, _oMainViewModel) { Owner = this };
            TmpWin.ShowDialog();

            // Reprendre la synchro auto
            _oMainViewModel.SynchroCRM.Deverrouiller_Synchronisation();
            _oMainViewModel.Action_Continuer_Timer();
        }
        private void mnu_ModifierPassword_Click(object sender, RoutedEventArgs e)
        {
            frmDialogPassword oWinDialogPassword = new frmDialogPassword() { StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen };
            // The WinForms dialog is shown only if Formulaire_Configurer returns true, and it is
            // disposed in both cases because WinForms forms shown modally are not disposed on
            // close.
            if (oWinDialogPassword.Formulaire_Configurer(_oBag) == true) { oWinDialogPassword.ShowDialog(); }
            oWinDialogPassword.Dispose();
        }

        private void mnu_Doc_Click(object sender, RoutedEventArgs e)
        {
            // Only opens the documentation popup: when its toggle is already checked, nothing
            // happens, so this menu never closes the popup.
            if (this.btn_Winbar_Doc.IsChecked == false)
            {
                this.btn_Winbar_Doc.IsChecked = true;
                _popup_doc.Basculer_Ouvert_Ferme(this.btn_Winbar_Doc);
            }
        }
        #endregion Ouverture des pops-up 


        #region Ouverture des pops-up synchro

        private void btn_Winbar_Synchro_On_Click(object sender, RoutedEventArgs e)
        {
            // The Off toggle copies the On toggle's new state, because both represent the one
            // synchro popup.
            this.btn_Winbar_Synchro_Off.IsChecked = this.btn_Winbar_Synchro_On.IsChecked;

            // Captions are rebuilt only when opening, so they reflect the current source labels
            // each time the popup appears.
            if (this.btn_Winbar_Synchro_On.IsChecked == true) { this.Aff_Metro_Static_Evenement_External(); }
            _popup_synchro.Basculer_Ouvert_Ferme(this.btn_Winbar_Synchro_On);
        }

        private void btn_Winbar_Synchro_Off_Click(object sender, RoutedEventArgs e)
        {
            // The mirror of the previous handler: here the On toggle follows the Off toggle, and
            // the popup is toggled against the Off button.
            this.btn_Winbar_Synchro_On.IsChecked = this.btn_Winbar_Synchro_Off.IsChecked;

            if (this.btn_Winbar_Synchro_Off.IsChecked == true) { this.Aff_Metro_Static_Evenement_External(); }
            _popup_synchro.Basculer_Ouvert_Ferme(this.btn_Winbar_Synchro_Off);
        }

        private void btn_Winbar_Profil_Click(object sender, RoutedEventArgs e)
        {
            _popup_profil.Basculer_Ouvert_Ferme(this.btn_Winbar_Profil);
        }

        private void btn_Winbar_Themes_Click(object sender, RoutedEventArgs e)
        {
            _popup_themes.Basculer_Ouvert_Ferme(this.btn_Winbar_Themes);
        }

        private void btn_Winbar_AccentColors_Click(object sender, RoutedEventArgs e)
        {
            _popup_accentcolors.Basculer_Ouvert_Ferme(this.btn_Winbar_AccentColors);
        }

        private void btn_Winbar_Doc_Click(object sender, RoutedEventArgs e)
        {
            _popup_doc.Basculer_Ouvert_Ferme(this.btn_Winbar_Doc);
        }

        private void btn_Statut_Base_Click(object sender, RoutedEventArgs e)
        {
            // By the time Click fires, the toggle already holds its new state, so the status is
            // loaded only when the popup is being opened, not when it is closed.
            if (this.btn_Statut_Base.IsChecked == true)
            {
                this.Statut_Base_Charger();
            }

            _popup_base.Basculer_Ouvert_Ferme(this.btn_Statut_Base);
        }

        /// <summary>
        /// Forces the synchro popup open: both toggles are checked, the captions refreshed and the
        /// popup toggled. When it is already open, the handler does nothing.
        /// </summary>
        private void btn_Winbar_Synchro_Verif_Click(object sender, RoutedEventArgs e)
        {
            // Ouvrir la synchro si le toggle est désactivé
            if (this.btn_Winbar_Synchro_On.IsChecked == false)
            {
                this.btn_Winbar_Synchro_On.IsChecked = true;
                this.btn_Winbar_Synchro_Off.IsChecked = true;
                this.Aff_Metro_Static_Evenement_External();
                this._popup_synchro.Basculer_Ouvert_Ferme(this.btn_Winbar_Synchro_On);
            }
        }



        #endregion Ouverture des pops-up

        /// <summary>
        /// Each documentation menu handler passes its own fixed numeric identifier to
        /// Start_Process_File, with true as the second argument.
        /// </summary>
        private void mnu_Nouveautes_Click(object sender, RoutedEventArgs e)
        {
            _oDialogService.Start_Process_File(9676, true);
        }

        private void mnu_SiteWeb_Click(object sender, RoutedEventArgs e)
        {
            _oDialogService.Start_Process_File(3325, true);
        }

        private void mnu_Notes_Maj_Click(object sender, RoutedEventArgs e)
        {
            _oDialogService.Start_Process_File(2125, true);
        }

        private void mnu_Doc_Utilisateur_Click(object sender, RoutedEventArgs e)
        {
            _oDialogService.Start_Process_File(14151, true);
        }

    }
}
