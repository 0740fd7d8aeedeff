/*
 * Code-behind for an administration menu window that shows one tile per admin area and opens the
 * matching admin dialog when a tile is clicked. For most tiles the click locks the window, asks
 * the main view model for a CRM synchronisation, and continues in a callback. The callback opens
 * the dialog modally, reloads the user when the dialog reports changes, then starts a second
 * synchronisation whose end calls Action_Terminer_Synchro to unlock the window. IsEnabled is the
 * shared lock: every click handler returns at once while it is false. WindowIsBusy tracks whether
 * a synchronisation is running.
 */
using System.Windows;
using System.Windows.Input;

namespace ReflexClient.Fenetres
{
    public partial class WinAdminMenu : WindowBase
    {

        #region Variables

        /// <summary>
        /// Shared view model that supplies the access rights, the synchronisation actions and the
        /// reload methods used by every handler; it is also the DataContext.
        /// </summary>
        private MainViewModel _oMainViewModel;

        #endregion

        #region Constructeur

        /// <summary>
        /// The base class receives the bag and the view model's BaseCliente, so _oBag and
        /// _oBaseCliente used below refer to the same objects passed here.
        /// </summary>
        public WinAdminMenu(Common.claBag p_oBag, MainViewModel p_oMainViewModel)
            : base(p_oBag, p_oMainViewModel.BaseCliente)
        {
            // ----------------
            // Initialisation
            // ----------------
            _oMainViewModel = p_oMainViewModel;

            // -------------------
            // Chargement du form
            // -------------------
            InitializeComponent();

            // ----------------
            // Chargement MVVM
            // ----------------
            this.DataContext = _oMainViewModel;

            // Must run after InitializeComponent, because the tile fields it sets are created from
            // the XAML there.
            Initialiser_Fenetre();
        }

        #endregion

        #region Initialisation

        /// <summary>
        /// Titre, et tuiles selon les accès de l'utilisateur (MainModel.Acces_Admin_*) : groupes et
        /// restrictions avec les utilisateurs
        /// </summary>
        private void Initialiser_Fenetre()
        {
            Title = _oLocal.GetText(Asy.IdRes, "Administration", "Administration");

            // Collapsed rather than Hidden, so tiles the user may not use also give up their
            // layout space.
            MainModel oModel = _oMainViewModel.Model;
            til_Admin_Profils.Visibility = oModel.Acces_Admin_Profils ? Visibility.Visible : Visibility.Collapsed;
            til_Admin_Users.Visibility = oModel.Acces_Admin_Users ? Visibility.Visible : Visibility.Collapsed;
            til_Admin_Groupes_Users.Visibility = oModel.Acces_Admin_Users ? Visibility.Visible : Visibility.Collapsed;
            til_Admin_Crit.Visibility = oModel.Acces_Admin_Users ? Visibility.Visible : Visibility.Collapsed;
            til_Admin_Param.Visibility = oModel.Acces_Admin_Param ? Visibility.Visible : Visibility.Collapsed;
            til_Admin_Champs_param.Visibility = oModel.Acces_Admin_Champs_param ? Visibility.Visible : Visibility.Collapsed;
        }

        #endregion

        #region Gestion des evenements de la fenetre

        /// <summary>
        /// Escape closes the menu from anywhere in the window, because the preview event arrives
        /// before child controls handle the key.
        /// </summary>
        private void this__PreviewKeyDown(object sender, KeyEventArgs e)
        {
            if (e.Key == Key.Escape) this.Close();
        }

        #endregion

        #region Menu Droit ==> Administration

        #region Profils

        /// <summary>
        /// The IsEnabled check is a re-entrancy guard: a second click while a synchronisation or
        /// dialog is in progress is ignored.
        /// </summary>
        private void til_Admin_Profils_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            // -------------
            // Verrou actif
            // -------------
            if (this.IsEnabled == false) return;
            this.IsEnabled = false;

            // ------------------------------------------------
            // Message de synchro si besoins sur Admin Profils
            // ------------------------------------------------
            WindowIsBusy = true;
            // Control resumes in Action_Ouvrir_Fenetre_Liste_Profils, passed as a callback, once
            // the pre-administration synchronisation has finished.
            _oMainViewModel.Action_Synchroniser_CRM_Avant_Admin_Profils(Action_Ouvrir_Fenetre_Liste_Profils);
        }

        /// <summary>
        /// Ouvre la fenetre d'administration de la liste des profils
        /// </summary>
        /// <param name="bidon"></param>
        public void Action_Ouvrir_Fenetre_Liste_Profils(object bidon)
        {
            // ------------
            // Synchro KO
            // ------------
            WindowIsBusy = false;
            // A failed pre-sync only unlocks the window. No dialog opens and no after-sync is
            // started.
            if (_oMainViewModel.SynchroCRM.Retour_Synchro_OK == false)
            {
                this.IsEnabled = true;
                return;
            }

            // ------------
            // Editer CF
            // ------------
            WinAdminListeProfil oWin = new WinAdminListeProfil(_oBag, _oMainViewModel.BaseCliente);
            // The dialog is owned by the menu's own owner, not by the menu, so it centres on that
            // parent window.
            oWin.Owner = this.Owner;
            oWin.WindowStartupLocation = WindowStartupLocation.CenterOwner;
            // Charger loads the dialog's data before ShowDialog blocks until the user closes it.
            oWin.Charger();
            oWin.ShowDialog();

            // ------------
            // Refresh 
            // ------------
            if (oWin.Flag_Recharger_Profil == true) _oMainViewModel.Application_Recharger_User_apres_synchro(false, true);

            // ------------
            // Synchro PG
            // ------------
            WindowIsBusy = true;
            this.IsEnabled = true;
            // The after-sync reports back through Action_Terminer_Synchro, which clears the busy
            // state.
            _oMainViewModel.Action_Synchroniser_CRM_Apres_Admin_Profils(Action_Terminer_Synchro);
        }

        #endregion

        #region Users

        /// <summary>
        /// Same lock, pre-sync and callback sequence as the profiles tile, using the user-specific
        /// synchronisation.
        /// </summary>
        private void til_Admin_Users_Click(object sender, RoutedEventArgs e)
        {
            // -------------
            // Verrou actif
            // -------------
            if (this.IsEnabled == false) return;
            this.IsEnabled = false;

            // ------------------------------------------------
            // Message de synchro si besoins sur Admin Users
            // ------------------------------------------------
            WindowIsBusy = true;
            _oMainViewModel.Action_Synchroniser_CRM_Avant_Admin_Users(Action_Ouvrir_Fenetre_Liste_Utilisateurs);
        }

        /// <summary>
        /// Callback of the user pre-sync. The bidon argument is not used. Until
        /// Action_Terminer_Synchro runs, the window stays disabled during the after-sync.
        /// </summary>
        public void Action_Ouvrir_Fenetre_Liste_Utilisateurs(object bidon)
        {
            // -------------
            // Synchro KO
            // -------------
            WindowIsBusy = false;
            // On failure, re-enabling here is the only way the lock is released, since no
            // after-sync follows.
            if (_oMainViewModel.SynchroCRM.Retour_Synchro_OK == false)
            {
                this.IsEnabled = true;
                return;
            }
            
            // -----------
            // Editer UT
            // -----------
            WinAdminListeUser oWin = new WinAdminListeUser(_oBag, _oMainViewModel.BaseCliente);
            oWin.Owner = this.Owner;
            oWin.WindowStartupLocation = WindowStartupLocation.CenterOwner;

            // Charger loads the dialog's data before the modal display.
            oWin.Charger();
            oWin.ShowDialog();

            // ------------
            // Refresh 
            // ------------
            if (oWin.Flag_Recharger_User == true)
            {
                // The person cache is refilled before the user is reloaded, so the reload sees the
                // edited list of people.
                _oBaseCliente.Cache.Fill_Liste_Personnes();
                _oMainViewModel.Application_Recharger_User_apres_synchro(false, true);
            }

            // -------------
            // Synchro PG
            // -------------
            WindowIsBusy = true;
            // Once this after-sync completes, Action_Terminer_Synchro releases the lock taken in
            // til_Admin_Users_Click.
            _oMainViewModel.Action_Synchroniser_CRM_Apres_Admin_Users(Action_Terminer_Synchro);
        }

        #endregion

        #region Groupes utilisateurs

        /// <summary>
        /// User groups share the users' access right and the users' synchronisation actions rather
        /// than having their own.
        /// </summary>
        private void til_Admin_Groupes_Users_Click(object sender, RoutedEventArgs e)
        {

            // -------------
            // Verrou actif
            // -------------
            if (this.IsEnabled == false) return;
            this.IsEnabled = false;

            // ------------------------------------------------
            // Message de synchro si besoins sur Admin Users
            // ------------------------------------------------
            WindowIsBusy = true;
            // Reuses the user pre-sync, with the group callback as continuation.
            _oMainViewModel.Action_Synchroniser_CRM_Avant_Admin_Users(Action_Ouvrir_Fenetre_Liste_Groupes_Utilisateurs);
        }

        /// <summary>
        /// Mirrors Action_Ouvrir_Fenetre_Liste_Utilisateurs step for step, only with the group list
        /// dialog.
        /// </summary>
        public void Action_Ouvrir_Fenetre_Liste_Groupes_Utilisateurs(object bidon)
        {

            // -------------
            // Synchro KO
            // -------------
            WindowIsBusy = false;
            if (_oMainViewModel.SynchroCRM.Retour_Synchro_OK == false)
            {
                this.IsEnabled = true;
                return;
            }

            // --------------
            // Editer Groupe
            // --------------
            WinAdminListeGroupeUser oWin = new WinAdminListeGroupeUser(_oBag, _oMainViewModel.BaseCliente);
            oWin.Owner = this.Owner;
            oWin.WindowStartupLocation = WindowStartupLocation.CenterOwner;

            oWin.Charger();
            oWin.ShowDialog();

            // ------------
            // Refresh 
            // ------------
            if (oWin.Flag_Recharger_User == true)
            {
                // Group changes also refresh the person cache, then the user, in the same order as
                // for users.
                _oBaseCliente.Cache.Fill_Liste_Personnes();
                _oMainViewModel.Application_Recharger_User_apres_synchro(false, true);
            }

            // -------------
            // Synchro PG
            // -------------
            WindowIsBusy = true;
            _oMainViewModel.Action_Synchroniser_CRM_Apres_Admin_Users(Action_Terminer_Synchro);
        }

        #endregion

        #region Restrictions

        /// <summary>
        /// Restrictions use their own pre-sync and after-sync pair, although the tile's visibility
        /// follows the users' access right.
        /// </summary>
        private void til_Admin_Crit_Click(object sender, RoutedEventArgs e)
        {
            // -------------
            // Verrou actif
            // -------------
            if (this.IsEnabled == false) return;
            this.IsEnabled = false;

            // ---------------------------------------------------
            // Message de synchro si besoins sur Admin TypeDoss
            // ---------------------------------------------------
            WindowIsBusy = true;
            // Control resumes in Action_Ouvrir_Fenetre_Liste_Restrictions.
            _oMainViewModel.Action_Synchroniser_CRM_Avant_Admin_Restrictions(Action_Ouvrir_Fenetre_Liste_Restrictions);
        }

        /// <summary>
        /// Same sequence as the other callbacks, with no cache refill before the user reload.
        /// </summary>
        public void Action_Ouvrir_Fenetre_Liste_Restrictions(object bidon)
        {
            // ------------
            // Synchro KO
            // ------------
            WindowIsBusy = false;
            if (_oMainViewModel.SynchroCRM.Retour_Synchro_OK == false)
            {
                this.IsEnabled = true;
                return;
            }

            // ------------
            // Editer CF
            // ------------
            WinAdminListeRestriction oWin = new WinAdminListeRestriction(_oBag, _oMainViewModel.BaseCliente, eModuleReflex.ModuleDossier);
            // The restriction dialog is opened for the dossier module only. It is owned and
            // centred like the other admin dialogs.
            oWin.Owner = this.Owner;
            oWin.WindowStartupLocation = WindowStartupLocation.CenterOwner;
            oWin.Charger();
            oWin.ShowDialog();

            // ------------
            // Refresh 
            // ------------
            if (oWin.Flag_Recharger_User == true) _oMainViewModel.Application_Recharger_User_apres_synchro(false, true);

            // ------------
            // Synchro PG
            // ------------
            WindowIsBusy = true;
            // Ends through Action_Terminer_Synchro like the other after-syncs.
            _oMainViewModel.Action_Synchroniser_CRM_Apres_Admin_Restrictions(Action_Terminer_Synchro);
        }

        #endregion

        #region Metadatas

        /// <summary>
        /// Metadata editing uses a Windows Forms dialog with no pre-sync. The after-sync runs only
        /// if the form says it is needed.
        /// </summary>
        private void til_Admin_Champs_param_Click(object sender, RoutedEventArgs e)
        {
            // -------------
            // Verrou actif
            // -------------
            if (this.IsEnabled == false) return;
            this.IsEnabled = false;

            // ------------------
            // Fermeture des details
            // ------------------
            this._oMainViewModel.Application_Fermer_Fenetres_Detail(null);

            // -----------
            // Editer CF
            // -----------
            bool l_Flag_Meta_Ok = false;
            // Detail windows were closed just above, before this form opens.
            ReflexClient.WinForm.frmAdminMeta oWin = new ReflexClient.WinForm.frmAdminMeta();
            oWin.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            // When Formulaire_Configurer returns false the form is never shown, the user is not
            // reloaded, and the flag stays false.
            if (oWin.Formulaire_Configurer(_oBag) == true)
            {
                oWin.ShowDialog();

                // ------------------
                // Refresh 
                // ------------------
                _oMainViewModel.Application_Recharger_User_apres_synchro(false, true);
                // Read before Dispose below, since the form is unusable afterwards.
                l_Flag_Meta_Ok = oWin._Flag_Synchro_Necessaire;
            }
            // Disposed on both paths, shown or not.
            oWin.Dispose();

            // ------------
            // Synchro PG
            // ------------
            if (l_Flag_Meta_Ok == true)
            {
                // The message is shown, and the user must acknowledge it with OK, before the
                // after-sync starts.
                string l_MessageInfo = _oLocal.GetText(Asy.IdRes, "Synchro modèles non effectuée", "Paramétrage de la synchro des données sur des entités en erreur, veuillez vérifier votre système");
                string l_Libelle = _oLocal.GetText(Asy.IdRes, "Synchro modèles", "Synchro modèles");
                _oDialogService.MessageBox_Show(l_MessageInfo, l_Libelle, MessageBoxImage.None, MessageBoxButton.OK, MessageBoxResult.None, MessageBoxOptions.None);
                WindowIsBusy = true;
                this.IsEnabled = true;
                // This after-sync ends through Action_Terminer_Synchro, like the others.
                _oMainViewModel.Action_Synchroniser_CRM_Apres_Admin_Meta(Action_Terminer_Synchro);
            }
            else
            {
                // Without a needed sync, calling the end-of-sync callback directly releases the
                // lock. WindowIsBusy was never set, so setting it false is harmless.
                Action_Terminer_Synchro(null);
            }
        }

        #endregion

        #region Paramètre

        /// <summary>
        /// Parameters use a Windows Forms dialog with neither pre-sync nor after-sync. The lock is
        /// released at the end of this handler.
        /// </summary>
        private void til_Admin_Param_Click(object sender, RoutedEventArgs e)
        {
            // -------------
            // Verrou actif
            // -------------
            if (this.IsEnabled == false) return;
            this.IsEnabled = false;

            // ------------------
            // Fermeture des details
            // ------------------
            this._oMainViewModel.Application_Fermer_Fenetres_Detail(null);

            // -------------
            // Editer CF
            // -------------
            ReflexClient.WinForm.frmAdminParam oWin = new ReflexClient.WinForm.frmAdminParam();
            oWin.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            // If configuration fails, the form is disposed without being shown and nothing is
            // refreshed.
            if (oWin.Formulaire_Configurer(_oBag) == true)
            {
                oWin.ShowDialog();

                // ------------
                // Refresh 
                // ------------
                _oMainViewModel.Application_Recharger_User_apres_synchro(false, true);
                // Pages are refreshed after the user reload, since parameter changes can affect
                // how they display.
                _oMainViewModel.Application_Raffraichir_Pages(true);
            }
            oWin.Dispose();

            // No synchronisation callback follows here, so the window is re-enabled directly.
            this.IsEnabled = true;
        }

        #endregion

        #endregion

        #region Fin de synchro

        /// <summary>
        /// Libere la fenetre une fois la synchro terminee
        /// </summary>
        /// <param name="bidon"></param>
        public void Action_Terminer_Synchro(object bidon)
        {
            // Clears the busy state and releases the IsEnabled lock taken by the click handlers.
            // Its argument is ignored, which is why callers pass null.
            WindowIsBusy = false;
            this.IsEnabled = true;
        }

        #endregion
    }
}
