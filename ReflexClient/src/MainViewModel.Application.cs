/*
 * Holds MainViewModel's application-level actions: starting a CRM sync off the UI thread, logging
 * out, driving the sync timer, updating the progress and splash windows, locking input, rebuilding
 * and refreshing page view models, and closing the session. Input locking works as a flag pair:
 * Application_Verrouiller_Saisie sets AppIsBusy and AppBusyMessage only when not already busy,
 * Application_Afficher_BusyMessage changes the text only while busy, and
 * Application_Deverrouiller_Saisie clears both. CreatePagesViewModel fills _pages, which
 * Application_Raffraichir_Pages walks and AfficherPage reads. The timer methods share _timer and
 * read Model's auto-sync flags and the agenda and contact sync configurations.
 */
using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using ReflexClient.Classes;
using System.Windows;
using ReflexClient.ViewModels;
using MahApps.Metro.IconPacks;
using CalreVo.Kernel;
using ReflexClient.AppLayer;
using CalreVo.Wpf;
using ReflexClient.Fenetres;

namespace ReflexClient
{
    public partial class MainViewModel : ViewModelBase
    {
        /// <summary>
        /// Runs the sync on a thread-pool thread. Once it finishes, the callback is invoked with
        /// null on the context captured at the await, which is the UI thread when called from it.
        /// Because the method is async void, callers cannot await it.
        /// </summary>
        public async void Action_Synchroniser_CRM_Apres_Admin_Meta(Action<object> p_Action_Thread_UI)
        {
            await System.Threading.Tasks.Task.Run(() =>
            {
                Executer_Synchronisation_CRM_Apres_Admin_Meta();
            });
            p_Action_Thread_UI?.Invoke(null);
        }
        /// <summary>
        /// Starts the CRM sync through OnSynchroCRM_Start with a null argument. When reached from
        /// the method above, it runs on the worker thread.
        /// </summary>
        private void Executer_Synchronisation_CRM_Apres_Admin_Meta()
        {
            OnSynchroCRM_Start(null);
        }

        /// <summary>
        /// Clear_Login runs before Shutdown, so the login is cleared before the application starts
        /// to exit.
        /// </summary>
        public void Action_Deconnecter_User()
        {
            this._oBaseCliente.UserBaseSettings.Clear_Login();

            Application.Current.Shutdown();

        }

        /// <summary>
        /// For each of CRM, agenda and contacts, sets the timer's immediate-trigger flag when the
        /// matching indicator is false and auto-sync is on. x records whether any flag was set.
        /// </summary>
        public void Action_Redemarrer_Timer()
        {

            bool x = false;

            if (_indicateur1 == false && Model.Synchronisation_Auto_CRM_Active == true)
            {
                _timer.Declenchement_CRM_Eclair = true;
                x = true;
            }

            // Because && binds tighter than ||, a first agenda sync (Est_Premiere true) sets the
            // flag on its own. For example, with _indicateur2 true and auto agenda sync off, the
            // flag is still set and x becomes true.
            if (_indicateur2 == false && Model.Synchronisation_Auto_Agenda_Active == true || _oBaseCliente.Config_Synchro_Agenda.Est_Premiere == true)
            {
                _timer.Declenchement_Agenda_Eclair = true;
                x = true;
            }

            // The same precedence applies here: Est_Premiere on the contacts configuration alone
            // is enough to request an immediate contact sync.
            if (_indicateur3 == false && Model.Synchronisation_Auto_Contact_Active == true || _oBaseCliente.Config_Synchro_Contacts.Est_Premiere == true)
            {
                _timer.Declenchement_Contact_Eclair = true;
                x = true;
            }

            // Demarrer receives true only if at least one immediate-trigger flag was set above.
            _timer.Demarrer(x);
        }
        /// <summary>
        /// Resumes the timer without requesting any immediate sync, unlike Action_Redemarrer_Timer.
        /// </summary>
        public void Action_Continuer_Timer()
        {
            _timer.Demarrer(false);
        }
        public void Action_Arreter_Timer()
        {
            _timer.Arreter();
        }

        private void Afficher_Apropos()
        {

            var lo_LN = _session.LN;

            lo_LN.Afficher_Fenetre_Apropos(false);

            // When _session.LN reports Modifiee once the window call returns, the application
            // shuts down.
            if (_session.LN.Modifiee)
            {
                Application.Current.Shutdown();
            }


        }


        /// <summary>
        /// Updates the progress window only when one exists. The percentage is narrowed to short,
        /// and BringToFront runs after every update.
        /// </summary>
        public void frmProg_ModifierProgression1(int p_Pourcentage, string p_Etat)
        {

            if (_progression != null)
            {
                _progression.ModifierProgression1((short)p_Pourcentage, p_Etat);
                _progression.BringToFront();
            }

        }

        public void frmProg_Fermer()
        {
            if (_progression != null)
            {
                _progression.Close();
                _progression.Dispose();
            }
        }

        public void Application_Fermer_SplashScreen()
        {
            if (_splash != null)
                _splash.Close();
        }


        /// <summary>
        /// Returns false without changing anything when already busy, so only the first caller gets
        /// true and owns the lock until Application_Deverrouiller_Saisie. Passing true for
        /// p_Demarrage_Synchro also marks a sync as running.
        /// </summary>
        public bool Application_Verrouiller_Saisie(string p_Message, bool p_Demarrage_Synchro)
        {
            if (AppIsBusy)
                return false;

            AppBusyMessage = p_Message;

            AppIsBusy = true;

            if (p_Demarrage_Synchro)
                Model.Synchronisation_En_Cours = true;

            return true;
        }
        /// <summary>
        /// Releases unconditionally and also clears Synchronisation_En_Cours, even if the lock was
        /// taken without it.
        /// </summary>
        public void Application_Deverrouiller_Saisie()
        {
            AppIsBusy = false;

            Model.Synchronisation_En_Cours = false;

            AppBusyMessage = "";
        }

        public void Application_Afficher_BusyMessage(string p_msg = "")
        {
            if (AppIsBusy == false)
                return;

            // A blank or whitespace-only message falls back to the localized Synchronization text
            // followed by " ...".
            if (string.IsNullOrWhiteSpace(p_msg))
            {
                AppBusyMessage =
                    _oLocal.GetText(Asy.IdRes,
                    "Synchronization",
                    "Synchronisation") + " ...";
            }
            else
            {
                AppBusyMessage = p_msg;
            }
            

        }

        /// <summary>
        /// Reloads the base after the sync, then the user. If the interactive user reload fails,
        /// the application shuts down and returns, so Application_Init_User is never reached.
        /// </summary>
        public void Application_Recharger_User_apres_synchro(bool p_restaurer_frmMain, bool p_ouvrir_fenetre_progression)
        {
            _oBaseCliente.Recharger_Apres_Synchro();

            if (WinUser.Recharger_User_Interactif() == false)
            {
                Application.Current.Shutdown();
                return;
            }

            Application_Init_User(p_restaurer_frmMain, p_ouvrir_fenetre_progression);
        }


        /// <summary>
        /// Every list page gets the same constructor arguments and differs only by its ePage key
        /// and localized title. AfficherPage later looks pages up by this key, so a page not added
        /// here cannot be shown.
        /// </summary>
        void CreatePagesViewModel()
        {
            #region CreatePagesViewModel

            _pages.Add(ePage.Page_Accueil, new VM_PageAccueil(ePage.Page_Accueil));

            var lo_Page01 = new VM_ListeCRM(_oBag, _oBaseCliente, WinUser, ePage.Page_Annonces);
            lo_Page01.ViewTitle = _oBag.Local.GetText(
                            Asy.IdRes,
                            "Announces_s",
                            "Announce(s)"
                        );
            _pages.Add(ePage.Page_Annonces, lo_Page01);

            var lo_Page04 = new VM_ListeCRM(_oBag, _oBaseCliente, WinUser, ePage.Page_ListUser);
            lo_Page04.ViewTitle = _oBag.Local.GetText(
                    Asy.IdRes,
                    "UserList",
                    "User List"
                );
            _pages.Add(ePage.Page_ListUser, lo_Page04);

            var lo_Page02 = new VM_ListeCRM(_oBag, _oBaseCliente, WinUser, ePage.Page_Compte);
            lo_Page02.ViewTitle = _oBag.Local.GetText(
                    Asy.IdRes,
                    "Company",
                    "Account"
                );
            _pages.Add(ePage.Page_Compte, lo_Page02);

            var lo_Page07 = new VM_ListeCRM(_oBag, _oBaseCliente, WinUser, ePage.Page_Services);
            lo_Page07.ViewTitle = _oBag.Local.GetText(
                    Asy.IdRes,
                    "Services",
                    "Services"
                );
            _pages.Add(ePage.Page_Services, lo_Page07);

            var lo_Page08 = new VM_ListeCRM(_oBag, _oBaseCliente, WinUser, ePage.Page_Equipes);
            lo_Page08.ViewTitle = _oBag.Local.GetText(
                    Asy.IdRes,
                    "Teams",
                    "Teams"
                );
            _pages.Add(ePage.Page_Equipes, lo_Page08);

            _pages.Add(ePage.Page_Agenda, new VM_PageAgenda(_oBag, _oBaseCliente, ePage.Page_Agenda));

            var lo_Page09 = new VM_ListeCRM(_oBag, _oBaseCliente, WinUser, ePage.Page_BilanAdmin);
            lo_Page09.ViewTitle = _oBag.Local.GetText(
                            Asy.IdRes,
                            "AdminDashboard",
                            "Admin Dashboard"
                        );
            _pages.Add(ePage.Page_BilanAdmin, lo_Page09);

            var lo_Page10 = new VM_ListeCRM(_oBag, _oBaseCliente, WinUser, ePage.Page_AdminListeProfil);
            lo_Page10.ViewTitle = _oBag.Local.GetText(
                            Asy.IdRes,
                            "UserProfiles_uf",
                            "User profiles"
                        );
            _pages.Add(ePage.Page_AdminListeProfil, lo_Page10);

            var lo_Page11 = new VM_ListeCRM(_oBag, _oBaseCliente, WinUser, ePage.Page_AdminListeUser);
            lo_Page11.ViewTitle = _oBag.Local.GetText(
                            Asy.IdRes,
                            "Administration",
                            "Administration"
                        );
            _pages.Add(ePage.Page_AdminListeUser, lo_Page11);

            var lo_Page13 = new VM_ListeCRM(_oBag, _oBaseCliente, WinUser, ePage.Page_AutresPlanifies);
            lo_Page13.ViewTitle = _oBag.Local.GetText(
                            Asy.IdRes,
                            "Agenda_RdvTachesAbsences_tlc",
                            "Agenda (appointments, tasks or absences)"
                        );
            _pages.Add(ePage.Page_AutresPlanifies, lo_Page13);

            _pages.Add(ePage.Page_Cubes, new VM_PageCubes(_oBag, _oBaseCliente, WinUser, ePage.Page_Cubes));

            #endregion

        }

        public void Application_Fermer_page_courante()
        {
            try
            {
                // Errors raised by Terminer are swallowed so the caller can carry on.
                if (CurrentPageViewModel != null)
                    CurrentPageViewModel.Terminer();
            }
            catch { }
        }

        public void Application_Raffraichir_Pages(bool p_page_courante_immediatement)
        {

            // Marks every page as needing a refresh. Only the current page is refreshed right
            // away, and only when p_page_courante_immediatement is true.
            foreach (var page_vm in _pages.Values)
            {

                page_vm.Page_doit_etre_raffraichie = true;


            }

            if (p_page_courante_immediatement)
            {
                if (CurrentPageViewModel != null)
                    CurrentPageViewModel.Raffraichir_page_courante();

            }
        }


        /// <summary>
        /// Returns false when a detail window of any of the four listed types is open, or when any
        /// Windows Forms form is visible. A hidden form does not block, so true means none of these
        /// are showing.
        /// </summary>
        public bool Application_Verifier_Fenetre_Detail_Ouverte()
        {
            WindowCollection e = WpfHelper.GetOpenWindows();

            if (WpfHelper.ContainsWindow<WinDetailRdv>(e))
                return false;

            if (WpfHelper.ContainsWindow<WinDetailTache>(e))
                return false;

            if (WpfHelper.ContainsWindow<WinDetailAbsence>(e))
                return false;

            if (WpfHelper.ContainsWindow<WinDetailAnnonce>(e))
                return false;

            foreach (System.Windows.Forms.Form frmMdi in System.Windows.Forms.Application.OpenForms)
            {
                if (frmMdi.Visible)
                    return false;
            }

            return true;


        }

        /// <summary>
        /// Ends the session first. On a Windows shutdown, the closing is also written to the base
        /// journal. Any error is traced, and a failure of that trace is itself swallowed, so no
        /// exception leaves this method.
        /// </summary>
        public void Application_Terminer(bool p_WindowsShutdownInProgress)
        {
            try
            {
                _session.Terminer();

                if (p_WindowsShutdownInProgress == false)
                    _oBag.AddTrace("Application closed by the user", 0);
                else
                {
                    _oBaseCliente.Ajouter_Info_Journal("Application closed by the user");
                    _oBag.AddTrace("Application closed by the user", 0);
                }
            }
            catch(Exception ex)
            {
                try
                {
                    this._oBag.AddTrace("MainViewModel | Application_Closing | error : " + ex.Message, 0);
                }
                catch
                { }

            }


        }



    }
}
