using MahApps.Metro;
using MahApps.Metro.IconPacks;
using Microsoft.Win32;
using ReflexClient.Classes;
using ReflexClient.Fenetres;
using ReflexClient.UserControls;
using System;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Threading;
using ToastNotifications;
using CalreVo.Theme.MetroTheme;
using CalreVo.Wpf;
using CalreVo.Wpf.Metro;
using static ReflexClient.Classes.claRfxSynchroAgenda;
using static ReflexClient.Classes.claRfxSynchroAuto;
using static ReflexClient.Classes.claRfxSynchroContact;
using static ReflexClient.Functions;

namespace ReflexClient
{
    public partial class MainViewModel : ViewModels.ViewModelBase
    {
        #region Evenements

        /// <summary>
        /// Autorise ou refuse le changement de page selon l'état de la synchronisation des contacts.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void OnTransitionRequete(object sender, RequestEventArgs e)
        {
            if (Model.Synchronisation_Auto_Contact_Active_SESSION == false)
            {
                e.Completed = true;
                return;
            }
            if (Synchronisation_Controler_Verrou_CRM(false) == false ||
                Synchronisation_Controler_Verrou_Agenda(false) == false)
            {
                e.Completed = false;
                return;
            }
            if (ro.Synchroniser_Contact_Interactif(eModeSynchro.mcDescendante))
            {
                e.Completed = true;
            }
            else
            {
                // Autoriser le changement de page que si la synchronisation est terminée !.
                e.Completed = !ro.Flag_Operation_en_cours ;
                // En cas d'échec de connexion, on désactive la synchro.
                if (ro.Retour_Echec_Connexion) Model.Synchronisation_Auto_Contact_Active_SESSION = false;
                // Si la synchro est terminée sans échec de connexion, informer l'utilisateur !
                if (ro.Flag_Operation_en_cours == false && ro.Retour_Echec_Connexion == false)
                {
                    // Afficher une information comme quoi la synchro n'est pas passée ;) 
                    Toaster_Send_Warning(_oLocal.GetText(Asy.IdRes, "TEXTE_CONNEXION_AR_SORTANTE", Asy.SourceNomCourt, new string[] { _oBaseCliente.Config_Synchro_Contacts.Libelle_Source }), "");
                }
            }
            Synchronisation_Construire_Textes_Statut();
        }
        #endregion
        #region Actions

        private void Action_Connecter_User(object a) => Application_Demarrer_Session();
        private void Action_Deconnecter(object a) => Action_Deconnecter_User();
        private void Action_Afficher_Page(object a) => Transitionner_Vers_Page((ePage)a);
        private void Action_Afficher_Nouveau_Contact(object a) => Application_Ouvrir_Nouveau_Contact();
        private void Action_Afficher_Nouveau_Dossier(object a) => Application_Ouvrir_Nouveau_Dossier();
        private void Action_Afficher_Nouvel_Evenement(object a) => Application_Ouvrir_Nouvel_Evenement();
        private void Action_Afficher_Nouvelle_Affaire(object a) => Application_Ouvrir_Nouvelle_Affaire();

        #endregion
        #region Notifications

        /// <summary>
        /// Ecoute les exceptions sur les threads d'interface.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void OnApplicationDispatcherError(object sender, DispatcherUnhandledExceptionEventArgs e)
        {
            rh.OnApplicationDispatcherError(e, "Une erreur fatale est survenue dans le thread d'interface.");
        }
        /// <summary>
        /// Ecoute les exceptions sur les threads en arrière-plan.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void OnApplicationError(object sender, UnhandledExceptionEventArgs e)
        {
            rh.OnApplicationError((Exception)e.ExceptionObject, "Une erreur fatale est survenue en arrière-plan.");
        }
        /// <summary>
        /// Ecoute les exceptions se trouvants dans des tâches.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void OnTaskError(object sender, UnobservedTaskExceptionEventArgs e)
        {
            rh.OnTaskError(e.Exception);
        }
        #endregion
        #region Traitements initiaux autonomes

        /// <summary>
        /// Démarre la session utilisateur.
        /// </summary>
        private async void Asynchroniser_Application_Demarrer_Session_1()
        {
            _oBaseCliente.Ajouter_Info_Journal("Entrée 'Asynchroniser_Application_Demarrer_Session_1'");
            if (Application_Verrouiller_Saisie("", true) == false) return;
            if (Synchronisation_Controler_Verrou_Agenda(false) == false) { Application_Deverrouiller_Saisie(); return; }
            if (Synchronisation_Controler_Verrou_Contact(false) == false) { Application_Deverrouiller_Saisie(); return; }
            if (_oSynchro.Verrouiller_Synchronisation() == false) { Application_Deverrouiller_Saisie(); return; }
            Application_Fermer_Fenetres_Detail(null);
            await Task.Run(() =>
            {
                return Synchroniser_Debut_Session(null);
            }).ContinueWith((a) =>
            {
                Finaliser_Debut_Session(a);
            });
        }
        private async void Asynchroniser_Application_Demarrer_Session_Annuler(Action<object> aAction)
        {
            Task vTask = Task.Run(() =>
            {
                return Synchroniser_Annulation(true);
            }).ContinueWith((aTask) =>
            {
                Finaliser_Synchronisation_Annulation(aTask);
            });
            if (aAction == null) return;
            await vTask.ContinueWith((aTask) =>
            {
                aAction(null);

            }, TaskScheduler.FromCurrentSynchronizationContext());
        }
        private async void Asynchroniser_Application_Demarrer_Session_2(Action<object> aAction)
        {
            Task vTask = Task.Run(() =>
            {
                return Synchroniser_Contacts_en_Session(true);

            }).ContinueWith((aTask) =>
            {
                Finaliser_Synchronisation_Contacts(aTask);
            });
            if (aAction == null) return;
            await vTask.ContinueWith((aTask) =>
            {
                aAction(null);

            }, TaskScheduler.FromCurrentSynchronizationContext());
        }

        private async void Asynchroniser_Application_Demarrer_Session_2_Initial(Action<object> aAction)
        {
            Task vTask = Task.Run(() =>
            {
                return Synchroniser_Contacts_en_Session(false);
            }).ContinueWith((aTask) =>
            {
                Finaliser_Synchronisation_Contacts(aTask);
            });
            if (aAction == null) return;
            await vTask.ContinueWith((aTask) =>
            {
                aAction(null);
            }, TaskScheduler.FromCurrentSynchronizationContext());
        }

        /// <summary>
        /// Au premier chargement de la vue, démarre la synchronisation automatique,
        /// sinon déverrouille la saisie.
        /// </summary>
        private async void Asynchroniser_Application_Demarrer_Fenetre()
        {
            if (_ViewModel_est_Initialise == false)
            {
                _ViewModel_est_Initialise = true;
                if (_oSynchro.Retour_Version_Serveur_Differente) Toaster_Send_Warning(_oLocal.GetText(Asy.IdRes, "Vous utilisez une version non compatible avec le serveur.", Asy.SourceNomCourt, Array.Empty<string>()), "");
                await Task.Run(() =>
                {
                    return TASK_Synchronisation_Auto_Start(null);
                }).ContinueWith((a) =>
                {
                    Finaliser_Demarrage_Fenetre(a);
                });
            }
            else
            {
                Application_Deverrouiller_Saisie();
            }
        }
        #endregion
    }
}
