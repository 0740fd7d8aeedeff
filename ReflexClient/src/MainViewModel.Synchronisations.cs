/*
 * Runs the main window's session: after the login it reads the sync settings, loads the user and
 * its pages, creates the timer and hooks its three triggers, then shows the start page. A sync the
 * user asks for locks the input, checks the other syncs' locks, runs its work on a pool task, and
 * continues on the interface thread in a completion handler that reports the result and unlocks
 * the input. The timer handlers run on the timer's worker, use Dispatcher.Invoke for interface
 * work, and set e.Completed to say whether the request is done. The state shared between these
 * paths is the lock of _synchroCRM, the Model's *_SESSION flags and the _pages dictionary. Closing
 * stops the timer, waits for running syncs, takes the CRM lock and shuts the application down.
 */
using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using System.Windows;
using ReflexClient.Classes;
using ReflexClient.Common;
using ReflexClient.Fenetres;
using ReflexClient.ViewModels;
using ReflexClient.WinForm;
using CalreVo.Kernel;
using CalreVo.Wpf;

namespace ReflexClient
{
    /// <summary>
    /// Pieces of the main view model the other pieces call: connection display, user pages, page
    /// changes, synchronisations (commands, timer, administration), detail windows and closing.
    /// </summary>
    public partial class MainViewModel
    {
        #region Connexion et interface

        /// <summary>
        /// After the login: window texts, synchronisation settings, the user's data and pages, the
        /// synchronisation timer, then the start page.
        /// </summary>
        public void Application_Afficher_Connexion()
        {
            // Window texts and sync settings are read into the Model before the user is loaded and
            // before the timer's handlers are attached, so the *_SESSION flags those handlers test
            // are already set.
            this.FormatterLibelles_Fenetre();
            this.Synchronisation_Raffraichir_Configuration();
            this.Application_Init_User(true, false);

            // The timer is created and its three triggers subscribed here, so _timer stays null
            // until the first login; Synchronisation_Terminer and Application_Preparer_Fermeture
            // check for that.
            this._timer = new claRfxTimer(_oBag, WinUser, _oBaseCliente);
            this._timer.Declencheur_Synchro_CRM += Timer_Declencheur_Synchro_CRM;
            this._timer.Declencheur_Synchro_Agenda += Timer_Declencheur_Synchro_Agenda;
            this._timer.Declencheur_Synchro_Contact += Timer_Declencheur_Synchro_Contact;

            // _pageCourante is the page remembered by ChangeViewModelPage, so the page last opened
            // is the one shown again.
            this.AfficherPage(_pageCourante);
            // Status texts are built last, from the last-sync dates and results held by
            // _oBaseCliente.
            this.Synchronisation_Construire_Textes_Statut();
        }

        /// <summary>Texts and accesses that follow the user's rights.</summary>
        public void Application_Actualiser_Interface()
        {
            this.FormatterLibelles();
            this.FormatterLibelles_Modules();
        }

        private void Application_Init_User_CRM()
        {
            this.Entities_Charger();
        }

        /// <summary>The synchronisation menus open to the user.</summary>
        private void Application_Init_User_Menus()
        {
            // These two calls are also made at the end of each block of
            // Synchronisation_Raffraichir_Configuration, so the menus match the agenda and contact
            // session flags.
            this.f_Synchronisation_Raffraichir_Acces_Agenda_SESSION();
            this.f_Synchronisation_Raffraichir_Acces_Contact_SESSION();
        }

        /// <summary>
        /// The pages the user may open: home, the CRM lists and agenda, the cubes. They are built
        /// once: after a synchronisation the user is reloaded and the pages are refreshed
        /// (Application_Raffraichir_Pages), the page shown stays.
        /// </summary>
        private void Application_Init_User_Pages()
        {
            // Once the dictionary holds any page, this returns at once, so a later call made with
            // other rights neither adds nor removes pages.
            if (_pages.Count > 0) return;

            // The home page is added whatever the rights, so every user has at least this page.
            _pages.Add(ePage.ACCUEIL, new VM_PageAccueil(ePage.ACCUEIL));

            if (Model.Acces_CRM)
            {
                // These eight list pages share VM_ListeCRM and differ only by the page id passed
                // in.
                foreach (ePage page in new[] { ePage.SOCIETES, ePage.CONTACTS, ePage.GROUPES, ePage.NOTES, ePage.RDV, ePage.TACHES, ePage.ABSENCES, ePage.ANNONCES })
                {
                    _pages.Add(page, new VM_ListeCRM(_oBag, _oBaseCliente, WinUser, page));
                }
                // Opportunities needs the module right on top of CRM access; the agenda page is
                // added after it.
                if (Model.Acces_Module_Opportunites)
                {
                    _pages.Add(ePage.OPPORTUNITES, new VM_ListeCRM(_oBag, _oBaseCliente, WinUser, ePage.OPPORTUNITES));
                }
                _pages.Add(ePage.AGENDA, new VM_PageAgenda(_oBag, _oBaseCliente, ePage.AGENDA));
            }

            if (Model.Acces_Cubes)
            {
                _pages.Add(ePage.CUBES, new VM_PageCubes(_oBag, _oBaseCliente, WinUser, ePage.CUBES));
            }
        }

        /// <summary>The pages built for the user, in the order they were added.</summary>
        public IEnumerable<ePage> Pages_Utilisateur
        {
            get { return _pages.Keys; }
        }

        #endregion

        /// <summary>The progress window of the databases' update (claRfxSession).</summary>
        public void frmProg_Ouvrir(string p_Titre)
        {
            // Each call builds a new window and replaces the one held in _progression.
            _progression = new frmProgression() { Titre = p_Titre };
            _progression.Show();
            // The bar starts at 0 with an empty label until the session reports progress.
            _progression.ModifierProgression1(0, "");
        }

        #region Changement de page

        private bool CanChangeViewModelPage(object p_Page)
        {
            // Any argument that is not an ePage, including null, disables the command, as does
            // AppIsBusy.
            return p_Page is ePage && !AppIsBusy;
        }

        private void ChangeViewModelPage(object p_Page)
        {
            // The cast relies on CanChangeViewModelPage having accepted only ePage values.
            ePage page = (ePage)p_Page;
            AfficherPage(page);
            // The page is read back from CurrentPageViewModel, so _pageCourante records what
            // AfficherPage actually shows; if nothing is shown, the previous value stays.
            if (CurrentPageViewModel != null)
                _pageCourante = CurrentPageViewModel.Id_Page;
        }

        /// <summary>The page is refreshed now when it is shown, otherwise when it is next shown.</summary>
        private void Page_Actualiser(ePage p_Page)
        {
            // A page the user has no right to was never added, so a request for it is ignored.
            if (!_pages.ContainsKey(p_Page)) return;

            IViewModelPage page = _pages[p_Page];
            // Reference comparison: only the very view model on screen is refreshed now; any other
            // is flagged and refreshes when next shown.
            if (CurrentPageViewModel == page)
                page.Raffraichir_page_courante();
            else
                page.Page_doit_etre_raffraichie = true;
        }

        private void Afficher_Deconnexion()
        {
            // Texts come from the localisation resources, with the French strings as fallback when
            // a key is missing.
            string titre = _oLocal.GetText(Asy.IdRes, "Deconnexion_Titre", "Déconnexion");
            string message = _oLocal.GetText(Asy.IdRes, "Deconnexion_Question", "Se déconnecter ? L'identifiant sera demandé au prochain démarrage.");
            if (MessageBox_Show(message, titre, MessageBoxImage.Question, MessageBoxButton.YesNo) == MessageBoxResult.Yes)
                Action_Deconnecter_User();
        }

        #endregion

        #region Synchronisations demandées

        private void Synchroniser_CRM()
        {
            // The input lock comes first; if it fails, nothing else has been taken.
            if (!Application_Verrouiller_Saisie("", true)) return;
            // Agenda and contact are checked before the CRM lock is taken, and || stops at the
            // first refusal, so the CRM lock is only taken when the other two are free; every
            // refusal unlocks the input.
            if (!Synchronisation_Controler_Verrou_Agenda(true) || !Synchronisation_Controler_Verrou_Contact(true) || !_synchroCRM.Verrouiller_Synchronisation())
            {
                Application_Deverrouiller_Saisie();
                return;
            }
            // The timer is held so that its CRM trigger cannot compete with this run;
            // Synchronisation_Terminer starts it again with Demarrer(false).
            _timer.Suspendre();
            // FromCurrentSynchronizationContext makes OnSynchroCUBICompleted run on the interface
            // thread, so this method has to be called from that thread.
            Task.Run(() => OnSynchroCRM_Start(null)).ContinueWith(OnSynchroCUBICompleted, TaskScheduler.FromCurrentSynchronizationContext());
        }

        private void Synchroniser_Agenda()
        {
            // The status shown while the input is locked is a localised text followed by "...".
            if (!Application_Verrouiller_Saisie(_oLocal.GetText(Asy.IdRes, Asy.XML_SAoYOk, "Session - IU", null) + "...", true)) return;
            // Only the CRM lock is checked here; agenda and contact runs share
            // OnSynchroAgenda_Start as their first step.
            if (!Synchronisation_Controler_Verrou_CRM(true))
            {
                Application_Deverrouiller_Saisie();
                return;
            }
            // With &&, Execute runs only when Start returned true; a false from either step
            // reaches OnSynchroAgenda_Completed as a false result.
            Task.Run(() => OnSynchroAgenda_Start(null) && OnSynchroAgenda_Execute(null)).ContinueWith(OnSynchroAgenda_Completed, TaskScheduler.FromCurrentSynchronizationContext());
        }

        private void Synchroniser_Contact()
        {
            if (!Application_Verrouiller_Saisie(_oLocal.GetText(Asy.IdRes, Asy.XML_SAoYOk, "Session - IU", null) + "...", true)) return;
            if (!Synchronisation_Controler_Verrou_CRM(true))
            {
                Application_Deverrouiller_Saisie();
                return;
            }
            Task.Run(() => OnSynchroAgenda_Start(null) && OnSynchroContact_Execute(null)).ContinueWith(OnSynchroContact_Completed, TaskScheduler.FromCurrentSynchronizationContext());
        }

        private void OnSynchroContact_Completed(Task<bool> task)
        {
            // Status texts and input unlock happen before any test, so they run whatever the
            // outcome, including a fault.
            Synchronisation_Construire_Textes_Statut();
            Application_Deverrouiller_Saisie();

            if (task.IsFaulted)
            {
                // A faulted task holds an AggregateException; the inner exception carries the
                // message shown.
                MessageBox_Show_Error(task.Exception.InnerException.Message, _oLocal.GetText(Asy.IdRes, Asy.XML_SAioAT, "Session - IU", null));
                return;
            }

            if (task.Result)
            {
                // On success, a toast names the contacts' source, taken from the contacts' sync
                // configuration.
                Toaster_Send_Success(_oLocal.GetText(Asy.IdRes, Asy.XML_SAoAScs, "Session - IU", new string[] { _oBaseCliente.Config_Synchro_Contacts.Libelle_Source }), "");
            }
            else if (_synchroContact.Flag_Operation_en_cours || _synchroContact.Flag_Synchronisation_en_cours || _synchroContact.Retour_Echec_Connexion)
            {
                // A run that was busy or could not connect gets a warning toast rather than a
                // modal box.
                Toaster_Send_Warning(_synchroContact.Retour_CompteRendu_Complet, "");
            }
            else
            {
                // Any other failure shows the full report in a modal box that waits for OK.
                MessageBox_Show(_synchroContact.Retour_CompteRendu_Complet, _oLocal.GetText(Asy.IdRes, Asy.XML_SAsStSCrAoAC, "Session - IU", null), MessageBoxImage.Exclamation, MessageBoxButton.OK, MessageBoxResult.None, MessageBoxOptions.None);
            }
        }

        private void Synchroniser_Cube()
        {
            Synchronisation_Cube_Ouvrir(false);
        }

        /// <summary>
        /// Start of the main window: the CRM is synchronised when the automatic synchronisation is
        /// on (not with the /ls argument), then the cubes follow as OnSynchroCUBICompleted decides.
        /// </summary>
        private async Task ExecuterSynchroForceeAsync()
        {
            // && stops at the first false, so the CRM lock is only taken when the automatic sync
            // is on for the session and the /ls argument is absent.
            bool synchroniser = Model.Synchronisation_Auto_CRM_Active_SESSION && !_session.Argument_SansSynchro && _synchroCRM.Verrouiller_Synchronisation();
            // When no sync is run, the task returns true at once and OnSynchroCUBICompleted still
            // runs, with a true result.
            Task<bool> tache = Task.Run(() => !synchroniser || OnSynchroCRM_Start(null));
            try
            {
                // Awaiting rethrows a fault; it is caught so that the handler below runs either
                // way, and the fault stays readable in tache.
                await tache;
            }
            catch
            {
                // OnSynchroCUBICompleted shows the fault.
            }
            // Dispatcher.Invoke runs the handler on the interface thread whichever thread the
            // await resumed on.
            Application.Current.Dispatcher.Invoke(new Action(() => OnSynchroCUBICompleted(tache)));
        }

        /// <summary>End of a CRM synchronisation: the lock is released and the timer counts again.</summary>
        private void Synchronisation_Terminer()
        {
            // The lock is released first, so a null _timer still leaves the CRM free for the next
            // sync.
            _synchroCRM.Deverrouiller_Synchronisation();
            if (_timer != null)
            {
                // The counter since the last CRM sync starts again from now before the timer is
                // started.
                _timer.Init_Compteur_Derniere_Synchro_CRM();
                // Demarrer runs through the dispatcher, so this method can be called from a worker
                // thread.
                Application.Current.Dispatcher.Invoke(new Action(() => _timer.Demarrer(false)));
            }
        }

        /// <summary>Texts of the synchronisation popup: time since each last synchronisation and its result.</summary>
        private void Synchronisation_Construire_Textes_Statut()
        {
            // One instant is used for all three texts, so they are measured against the same time.
            DateTime maintenant = DateTime.Now;
            string ok = _oLocal.GetText(Asy.IdRes, "Synchro_Retour_OK", "Réussie");
            string echec = _oLocal.GetText(Asy.IdRes, "Synchro_Retour_Echec", "En erreur");

            Model.Synchronisation_CRM_Texte_Derniere = F_TimeSpanToString(_oBaseCliente.Date_derniere_synchro_CRM, maintenant);
            Model.Synchronisation_Agenda_Texte_Derniere = F_TimeSpanToString(_oBaseCliente.Date_derniere_synchro_Agenda, maintenant);
            // A true result shows the "OK" text, a false one the failure text; the CRM has no
            // result text here.
            Model.Synchronisation_Agenda_Texte_Retour = _oBaseCliente.Retour_derniere_synchro_Agenda ? ok : echec;
            Model.Synchronisation_Contact_Texte_Derniere = F_TimeSpanToString(_oBaseCliente.Date_derniere_synchro_Contact, maintenant);
            Model.Synchronisation_Contact_Texte_Retour = _oBaseCliente.Retour_derniere_synchro_Contact ? ok : echec;
        }

        /// <summary>After the cubes' synchronisation of the start: the cube page is reloaded.</summary>
        private void Synchronisation_CUBE_Finaliser()
        {
            Page_Actualiser(ePage.CUBES);
        }

        private void ExecuterCubeWindow()
        {
            // The cube forms are opened on the interface thread, marked as coming from the
            // automatic sync.
            Application.Current.Dispatcher.Invoke(new Action(() => Synchronisation_Cube_Ouvrir(true)));
        }

        /// <summary>The cubes' update screen of 009: consolidation or update, as the batch does.</summary>
        private void Synchronisation_Cube_Ouvrir(bool p_DepuisSynchroAuto)
        {
            // The server option chooses between the consolidation form and the update form; only
            // one is opened.
            if (_oBaseCliente.Registry_Srv_Option_Consolidation)
            {
                frmCubeConso frmConso = new frmCubeConso() { StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen };
                // The form is shown modally only when Formulaire_Configurer returns true, and it
                // is disposed in both cases.
                if (frmConso.Formulaire_Configurer(_oBag, p_DepuisSynchroAuto)) frmConso.ShowDialog();
                frmConso.Dispose();
            }
            else
            {
                frmCubeMaj frmMaj = new frmCubeMaj() { StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen };
                if (frmMaj.Formulaire_Configurer(_oBag, p_DepuisSynchroAuto)) frmMaj.ShowDialog();
                frmMaj.Dispose();
            }
            // The cube page is refreshed after either form, even when the form was not shown.
            Synchronisation_CUBE_Finaliser();
        }

        /// <summary>Reads the synchronisation preferences back into the model (after the preferences window).</summary>
        public void Synchronisation_Raffraichir_Configuration()
        {
            Model.Synchronisation_Auto_CRM_Active = _oBaseCliente.UserBaseSettings.Pref_Synchronisation_CRM_Active;
            // The session flag also needs a working server: for example, a preference of true with
            // Echec_Connexion_Serveur true gives true && !true = false.
            Model.Synchronisation_Auto_CRM_Active_SESSION = Model.Synchronisation_Auto_CRM_Active && !Model.Echec_Connexion_Serveur;

            Model.Synchronisation_Auto_Agenda_Active = _oBaseCliente.UserBaseSettings.Pref_Synchronisation_AGENDA_Active;
            // Agenda and contact session flags copy the preference without the server test; their
            // timer handlers turn them off on a connection failure.
            Model.Synchronisation_Auto_Agenda_Active_SESSION = Model.Synchronisation_Auto_Agenda_Active;
            f_Synchronisation_Raffraichir_Acces_Agenda_SESSION();

            Model.Synchronisation_Auto_Contact_Active = _oBaseCliente.UserBaseSettings.Pref_Synchronisation_CONTACTS_Active;
            Model.Synchronisation_Auto_Contact_Active_SESSION = Model.Synchronisation_Auto_Contact_Active;
            f_Synchronisation_Raffraichir_Acces_Contact_SESSION();

            // Automatic cube sync is the inverse of the "auto start disabled" preference.
            Model.Synchronisation_Auto_Cubes_Active = !_oBaseCliente.UserBaseSettings.Pref_Synchronisation_CUBE_Auto_Start_Disabled;
        }

        #endregion

        #region Synchronisations du timer

        /// <summary>
        /// Keeps the automatic synchronisations that were on, for Action_Redemarrer_Timer, and
        /// holds the timer.
        /// </summary>
        public void Action_Suspendre_Timer()
        {
            // The three indicators keep the preferences themselves, not the *_SESSION flags, which
            // connection failures may have turned off.
            _indicateur1 = Model.Synchronisation_Auto_CRM_Active;
            _indicateur2 = Model.Synchronisation_Auto_Agenda_Active;
            _indicateur3 = Model.Synchronisation_Auto_Contact_Active;
            _timer.Suspendre();
        }

        // The timer calls these from its worker; Completed false makes it try again a little later.
        private void Timer_Declencheur_Synchro_CRM(object sender, RequestEventArgs e)
        {
            // With the session flag off, the request is marked done so the timer does not try it
            // again.
            if (!Model.Synchronisation_Auto_CRM_Active_SESSION)
            {
                e.Completed = true;
                return;
            }
            // When another CRM run holds the lock, this returns without setting Completed, so the
            // request is not marked done.
            if (!_synchroCRM.Verrouiller_Synchronisation()) return;

            try
            {
                _synchroCRM.Synchroniser_CRM_Timer();
            }
            finally
            {
                // The lock is released even if the sync throws; the exception then leaves this
                // handler before the Model and the interface are updated.
                _synchroCRM.Deverrouiller_Synchronisation();
            }

            // A connection failure turns the session flag off, so later ticks end at the first
            // test until Synchronisation_Raffraichir_Configuration recomputes it.
            Model.Echec_Connexion_Serveur = _synchroCRM.Retour_Echec_Connexion_Serveur;
            if (_synchroCRM.Retour_Echec_Connexion_Serveur) Model.Synchronisation_Auto_CRM_Active_SESSION = false;

            Application.Current.Dispatcher.Invoke(new Action(() =>
            {
                // When the sync reports changed data, the user is reloaded and the pages refreshed
                // on the interface thread.
                if (_synchroCRM.Retour_Recharger_Donnees)
                {
                    Application_Recharger_User_apres_synchro(false, false);
                    Application_Raffraichir_Pages(true);
                }
                Synchronisation_Construire_Textes_Statut();
                Application_Deverrouiller_Saisie();
            }));
            // Invoke is synchronous, so the request is marked done only after the interface has
            // been updated.
            e.Completed = true;
        }

        private void Timer_Declencheur_Synchro_Agenda(object sender, RequestEventArgs e)
        {
            // An agenda sync needs both the session flag and the user's access to agenda sync;
            // either one missing ends the request.
            if (!Model.Synchronisation_Auto_Agenda_Active_SESSION || !Model.Acces_Synchro_Agenda)
            {
                e.Completed = true;
                return;
            }
            // While a CRM sync is running, the request is left open so the timer tries it again
            // later.
            if (_synchroCRM.Flag_Synchronisation_en_cours) return;

            _synchroAgenda.Synchroniser_Agenda_Interactif(eModeSynchro.Timer);
            // A connection failure stops the agenda's automatic sync for the rest of the session.
            if (_synchroAgenda.Retour_Echec_Connexion) Model.Synchronisation_Auto_Agenda_Active_SESSION = false;

            Application.Current.Dispatcher.Invoke(new Action(Synchronisation_Construire_Textes_Statut));
            // While the agenda reports an operation in progress, Completed stays false so the
            // timer retries.
            e.Completed = !_synchroAgenda.Flag_Operation_en_cours;
        }

        private void Timer_Declencheur_Synchro_Contact(object sender, RequestEventArgs e)
        {
            if (!Model.Synchronisation_Auto_Contact_Active_SESSION || !Model.Acces_Synchro_Contacts)
            {
                e.Completed = true;
                return;
            }
            if (_synchroCRM.Flag_Synchronisation_en_cours) return;

            _synchroContact.Synchroniser_Contact_Interactif(eModeSynchro.Timer);
            // A connection failure stops the contacts' automatic sync for the rest of the session.
            if (_synchroContact.Retour_Echec_Connexion) Model.Synchronisation_Auto_Contact_Active_SESSION = false;

            Application.Current.Dispatcher.Invoke(new Action(Synchronisation_Construire_Textes_Statut));
            // While the contacts report an operation in progress, Completed stays false so the
            // timer retries.
            e.Completed = !_synchroContact.Flag_Operation_en_cours;
        }

        #endregion

        #region Synchronisations de l'administration

        // Before an administration window the server's users, profiles or restrictions are read
        // (p_debut true); after it the changes are sent back. The window's action follows on the
        // interface thread.
        public void Action_Synchroniser_CRM_Avant_Admin_Users(Action<object> p_Action_Thread_UI)
        {
            Executer_Synchro_Admin(() => OnSynchroUsers_Start(true), OnSynchroUsers_Completed, p_Action_Thread_UI);
        }

        public void Action_Synchroniser_CRM_Apres_Admin_Users(Action<object> p_Action_Thread_UI)
        {
            Executer_Synchro_Admin(() => OnSynchroUsers_Start(false), OnSynchroUsers_Completed, p_Action_Thread_UI);
        }

        public void Action_Synchroniser_CRM_Avant_Admin_Profils(Action<object> p_Action_Thread_UI)
        {
            Executer_Synchro_Admin(() => OnSynchroProfils_Start(true), OnSynchroProfils_Completed, p_Action_Thread_UI);
        }

        public void Action_Synchroniser_CRM_Apres_Admin_Profils(Action<object> p_Action_Thread_UI)
        {
            Executer_Synchro_Admin(() => OnSynchroProfils_Start(false), OnSynchroProfils_Completed, p_Action_Thread_UI);
        }

        public void Action_Synchroniser_CRM_Avant_Admin_Restrictions(Action<object> p_Action_Thread_UI)
        {
            Executer_Synchro_Admin(() => OnSynchroRestrictions_Start(true), OnSynchroRestrictions_Completed, p_Action_Thread_UI);
        }

        public void Action_Synchroniser_CRM_Apres_Admin_Restrictions(Action<object> p_Action_Thread_UI)
        {
            Executer_Synchro_Admin(() => OnSynchroRestrictions_Start(false), OnSynchroRestrictions_Completed, p_Action_Thread_UI);
        }

        private async void Executer_Synchro_Admin(Func<bool> p_Start, Action<Task<bool>> p_Completed, Action<object> p_Action_Thread_UI)
        {
            // The input is locked without testing the result; the completion handler passed in
            // runs on the interface thread.
            Application_Verrouiller_Saisie("", true);
            // The await covers the continuation as well, so p_Completed has finished before the
            // caller's action runs.
            await Task.Run(p_Start).ContinueWith(p_Completed, TaskScheduler.FromCurrentSynchronizationContext());
            // The caller's action gets null as its argument; a null action is skipped.
            p_Action_Thread_UI?.Invoke(null);
        }

        #endregion

        #region Messenger et fenêtres de détail

        /// <summary>
        /// The lists, the agenda and the memo grids of 009 ask here for a detail window or a removal.
        /// </summary>
        private void Messenger_Abonner()
        {
            // Agenda requests for a detail go straight to the detail opener from two contexts;
            // agenda deletions go through Messenger_Demande_Action like the lists.
            Messenger.Default.Register<ActionRequestEventArgs>(this, Messenger_Demande_Action, eMessengerContext.ControleListeDemandeAction);
            Messenger.Default.Register<AgendaRequestEventArgs>(this, Messenger_Ouvrir_Fenetre_Detail, eMessengerContext.Agenda_RequestPanDiagEvt);
            Messenger.Default.Register<AgendaRequestEventArgs>(this, Messenger_Ouvrir_Fenetre_Detail, eMessengerContext.AgendaView);
            Messenger.Default.Register<ActionRequestEventArgs>(this, Messenger_Demande_Action, eMessengerContext.Agenda_RequestDeleteEvt);
            // Memo requests go straight to Memo_Ouvrir_Detail, where the request's action chooses
            // creation or modification.
            Messenger.Default.Register<ActionRequestEventArgs>(this, Memo_Ouvrir_Detail, eMessengerContext.EdMemos);
        }

        private void Messenger_Demande_Action(ActionRequestEventArgs p_Selection)
        {
            // Actions other than Add, Modify and Delete are ignored.
            switch (p_Selection.Action)
            {
                case eActionRequest.Add:
                case eActionRequest.Modify:
                    Messenger_Ouvrir_Fenetre_Detail(p_Selection);
                    break;
                case eActionRequest.Delete:
                    Messenger_Supprimer(p_Selection);
                    break;
            }
        }

        private void Messenger_Supprimer(ActionRequestEventArgs p_Selection)
        {
            // A single selection is moved into ItemList so the removal methods can read only the
            // list; for example, an empty list with Id_Selected 42 becomes one entry (42, its
            // name), and an id of 0 or below leaves the list empty.
            if (p_Selection.ItemList.Count == 0 && p_Selection.Id_Selected > 0)
                p_Selection.ItemList.Add(p_Selection.Id_Selected, p_Selection.Name_Selected);

            // Any other schema table is ignored, with no message.
            switch (p_Selection.Id_SchemaTable)
            {
                case eSchemaTable.SOCIETE: Societe_Supprimer(p_Selection); break;
                case eSchemaTable.CONTACT: Contact_Supprimer(p_Selection); break;
                case eSchemaTable.GROUPE: Groupe_Supprimer(p_Selection); break;
                case eSchemaTable.RDV: Rdv_Supprimer(p_Selection); break;
                case eSchemaTable.ABSENCE: Absence_Supprimer(p_Selection); break;
                case eSchemaTable.ANNONCE: Annonce_Supprimer(p_Selection); break;
                case eSchemaTable.TACHE: Tache_Supprimer(p_Selection); break;
            }
        }

        private void Preparer_Ouverture_Detail()
        {
            AddTimeInfo();
        }

        /// <summary>Traces the time a detail window is asked for.</summary>
        private void AddTimeInfo()
        {
            // The trace holds the time to the millisecond, at level 0.
            _oBag.AddTrace(string.Format("Ouverture d'un détail : {0:HH:mm:ss.fff}", DateTime.Now), 0);
        }

        private void OwinClosed(object sender, EventArgs e)
        {
            // Closing an absence window brings the main window back to the front, if there is one.
            Application.Current.MainWindow?.Activate();
        }

        public void Rdv_Ouvrir_Detail(ActionRequestEventArgs p_Selection)
        {
            // The CRM lock is checked first and then the agenda lock; either refusal means no
            // window is built.
            if (!Synchronisation_Controler_Verrou_CRM(false)) return;
            if (!Synchronisation_Controler_Verrou_Agenda(false)) return;

            Preparer_Ouverture_Detail();

            // The parent id is cast to short for the window's constructor.
            WinDetailRdv oWin = new WinDetailRdv(_oBag, _oBaseCliente, (short)p_Selection.Id_Parent);
            // On close, the window hands the same selection to Raise_Window.
            oWin.Closed += (sender, args) => Raise_Window(p_Selection);

            // Dates, company, contact and opportunity are pre-filled only when the request came as
            // an AgendaRequestEventArgs.
            AgendaRequestEventArgs oAgenda = p_Selection as AgendaRequestEventArgs;
            if (oAgenda != null)
            {
                oWin.Init_societe = oAgenda.Init_societe;
                oWin.Init_contact = oAgenda.Init_contact;
                oWin.Init_opport = oAgenda.Init_opport;
                oWin.Init_dates = oAgenda.Init_dates;
            }
            // When Charger refuses the selection, the window is never shown.
            if (!oWin.Charger(p_Selection)) return;

            oWin.Show();
            oWin.Activate();
        }

        public void Absence_Ouvrir_Detail(ActionRequestEventArgs p_Selection)
        {
            if (!Synchronisation_Controler_Verrou_CRM(false)) return;
            if (!Synchronisation_Controler_Verrou_Agenda(false)) return;

            Preparer_Ouverture_Detail();

            WinDetailAbsence oWin = new WinDetailAbsence(_oBag, _oBaseCliente, (short)p_Selection.Id_Parent);
            oWin.Closed += new EventHandler(OwinClosed);

            AgendaRequestEventArgs oAgenda = p_Selection as AgendaRequestEventArgs;
            if (oAgenda != null)
                oWin.Init_dates = oAgenda.Init_dates;

            if (!oWin.Charger(p_Selection)) return;

            oWin.Show();
            oWin.Activate();
        }

        /// <summary>The memo dialog of 009, for the record the memo belongs to.</summary>
        public void Memo_Ouvrir_Detail(ActionRequestEventArgs p_Selection)
        {
            // Only the CRM lock is checked for a memo; the agenda lock is not.
            if (!Synchronisation_Controler_Verrou_CRM(false)) return;

            frmDialogMemo oFrm = new frmDialogMemo();
            oFrm._Id_Table = (int)p_Selection.Id_SchemaTable_Associee;
            oFrm._Id_Cle = p_Selection.Id_Cle_Table;
            oFrm._Id_Memo = p_Selection.Id_Selected;
            oFrm._Id_Societe = p_Selection.Id_Parent;
            oFrm.ds_ListeContact = ds_ListeContact;

            // Add opens the memo in creation mode; any other action opens it in modification mode.
            eModeSaisie mode = p_Selection.Action == eActionRequest.Add ? eModeSaisie.Creation : eModeSaisie.Modification;
            if (!oFrm.Formulaire_Configurer(_oBag, mode))
            {
                // A form that cannot be configured is disposed without being shown.
                oFrm.Dispose();
                return;
            }
            oFrm.FormClosed += (sender, args) => Raise_Window(p_Selection);
            // The memo form is modeless; on close it hands the selection to Raise_Window.
            oFrm.Show();
            oFrm.BringToFront();
        }

        private bool Suppression_Groupe(claElement p_Element)
        {
            string titre = _oLocal.GetText(Asy.IdRes, "$7_Title_MsgBox--61442", "Suppression", new string[0]);
            string message = _oLocal.GetText(Asy.IdRes, "Groupe_Sup_Item", "Supprimer le groupe {0} ?", new string[] { p_Element.Libelle });
            // Only the "No" answer stops the removal here.
            if (MessageBox_Show(message, titre, MessageBoxImage.Warning, MessageBoxButton.YesNo) == MessageBoxResult.No)
                return false;

            if (!_appGroupe.Remove_Groupe(p_Element.Id))
            {
                message = _oLocal.GetText(Asy.IdRes, "Groupe_SupErreur", "Le groupe {0} ne peut pas être supprimé !", new string[] { p_Element.Libelle }) + "\n";
                // The error of _appGroupe is appended on a new line after the localised message.
                CalreVo.Kernel.StringTools.ConcatNewLine(ref message, _appGroupe.ErrorMsg);
                MessageBox_Show(message, titre, MessageBoxImage.Stop);
                return false;
            }

            // After a removal, a SUPPRESSION message with the table and the id lets the other
            // views drop the group.
            Messenger.Default.Send(new claMessengerSelection(eSchemaTable.GROUPE, p_Element.Id), eMessengerContext.SUPPRESSION);
            return true;
        }

        /// <summary>
        /// Closes the detail windows (agenda windows and the forms of 009), all but the one given.
        /// </summary>
        public void Application_Fermer_Fenetres_Detail(object p_Fenetre_Conservee)
        {
            Agenda_Fermer_Fenetres_Detail();

            // Each form is unloaded when it has an instance that is not the one kept; passing null
            // closes all four.
            if (frmDetailSociete.DefInstance != null && frmDetailSociete.DefInstance != p_Fenetre_Conservee) frmDetailSociete.UnloadDefInstance(true);
            if (frmDetailContact.DefInstance != null && frmDetailContact.DefInstance != p_Fenetre_Conservee) frmDetailContact.UnloadDefInstance(true);
            if (frmDetailGroupe.DefInstance != null && frmDetailGroupe.DefInstance != p_Fenetre_Conservee) frmDetailGroupe.UnloadDefInstance(true);
            if (frmDetailOpport.DefInstance != null && frmDetailOpport.DefInstance != p_Fenetre_Conservee) frmDetailOpport.UnloadDefInstance(true);
        }

        #endregion

        #region Fermeture

        /// <summary>The main window's close button.</summary>
        public void Action_Fermer_Application()
        {
            Application_Quitter();
        }

        private void Application_Preparer_Fermeture()
        {
            // _timer is null when the application closes before the first login.
            _timer?.Arreter();
        }

        /// <summary>Waits for a running synchronisation, then keeps others from starting.</summary>
        private bool Application_Fermer_Session()
        {
            // The calling thread is blocked and polls every 500 ms until none of the three syncs
            // reports a run in progress.
            while (_synchroCRM.Flag_Synchronisation_en_cours || _synchroAgenda.Flag_Synchronisation_en_cours || _synchroContact.Flag_Synchronisation_en_cours)
            {
                System.Threading.Thread.Sleep(500);
            }
            // Taking the CRM lock keeps a new CRM sync from starting; the result tells whether the
            // lock was taken.
            return _synchroCRM.Verrouiller_Synchronisation();
        }

        /// <summary>The application stops; OnExit then closes the session (Application_Terminer(bool)).</summary>
        private void Application_Terminer(Task<bool> p_Fermeture)
        {
            // Shutdown goes through the dispatcher, so this can be called from a worker thread.
            Application.Current.Dispatcher.Invoke(new Action(() => Application.Current.Shutdown()));
        }

        #endregion
    }
}
