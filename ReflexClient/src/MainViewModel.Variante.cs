// Pieces of MainViewModel nothing in this program calls and that need classes or members that
// exist nowhere here: another variant's synchronisation-server and session-start code (CSServeur,
// CSSyncData, Actions.ActionModel, _oSynchro, claRfxSynchroAuto, Traitement_Executer...), a listing
// of modified objects, and the removal of an opportunity. Moved here from MainViewModel.Libelles,
// .Application, .Erreurs, .Quitter and _Opport; this file stays out of the build (README).
using System;
using System.Threading.Tasks;
using ReflexClient.Classes;
using ReflexClient.Common;
using CalreVo.Wpf;

namespace ReflexClient
{
    public partial class MainViewModel
    {
        // From MainViewModel.Libelles.cs
        //-----------------------------------------------------------------
        private async void ExecuterSynchroForceeCRM()
        {
            // Returns at once unless the environment id is 1 or the consolidation option is on;
            // when neither holds, nothing is opened, synchronised or shown.
            if (_oBag.UserInfo.Id_Env != 1 && _oBaseCliente.Registry_Srv_Option_Consolidation == false) return;

            // Both results start at ErrInit; rs changes only when the forced-sync option is on,
            // and it is only read under that same option.
            CSServeur.eResultat rsVer = CSServeur.eResultat.ErrInit;
            CSServeur.eResultat rs = CSServeur.eResultat.ErrInit;

            // This server-stopped message is assigned before any check, so it is set on every run
            // that passes the first guard, whatever the version and exchange results are.
            Msg_Afficher_CommandeMessageBox = new Actions.ActionModel.CommandeMessageBoxInfo(
                    _oLocal.GetText(Asy.IdRes, "Information", "Information", ""),
                    _oLocal.GetText(Asy.IdRes, "Le serveur de synchronisation est arrêté, aucune nouvelle donnée CRM ne pourra être envoyée ou récupérée.", "The synchronization server has stopped, no new CRM data can be sent or recovered.", ""),
                    "Synchronisation",
                    Actions.ActionModel.eMessageBoxAvecIcone.OK);

            //Ouverture du context
            _oBag.OEFDat.OpenAccess();
            
            //-- Version serveur
            rsVer = CSSyncData.Binary_And_Db_Version_Valid;
            //-- Option Sync Avant Ouverture CRM
            if (_oBaseCliente.Registry_Srv_Option_Sync_Force_Avant_Ouverture_CRM)
            {
                //-- Synchro CRM
                rs = CSSyncData.Snd_Rcv_CRM(); 
            }

            // The version read and the optional CRM exchange both happen inside one open access,
            // which is closed before any message is chosen.
            _oBag.OEFDat.CloseAccess();
            
            //Message
            if (_oBaseCliente.Registry_Srv_Option_Sync_Force_Avant_Ouverture_CRM)
            {
                // A version result other than OK wins: the database-update message is set and the
                // exchange result is not examined, even if it also failed.
                if (rsVer != CSServeur.eResultat.OK)
                {
                    Msg_Version_CommandeMessageBox = new Actions.ActionModel.CommandeMessageBoxInfo(
                        _oLocal.GetText(Asy.IdRes, "Information", "Information", ""),
                        _oLocal.GetText(Asy.IdRes, "La base est en cours de mise à jour, aucune nouvelle donnée CRM ne pourra être envoyée ou récupérée.", "The database is being updated, no new CRM data can be sent or received.", ""),
                        "Synchronisation",
                        Actions.ActionModel.eMessageBoxAvecIcone.OK);
                    return;
                }
                else if (rs == CSServeur.eResultat.ErrSocket)
                {
                    // Only a socket error gets its own message, made of the localised word for
                    // server, the registry IP, the localised unreachable text and a full stop;
                    // other failure codes set no second message.
                    Msg_Version_CommandeMessageBox = new Actions.ActionModel.CommandeMessageBoxInfo(
                        _oLocal.GetText(Asy.IdRes, "Information", "Information", ""),
                        _oLocal.GetText(Asy.IdRes, "Serveur", "Serveur", "") + " " + _oBaseCliente.Registry_Srv_IP + " " + _oLocal.GetText(Asy.IdRes, "non joignable", "Serveur non joignable", "") + ".",
                        "Synchronisation",
                        Actions.ActionModel.eMessageBoxAvecIcone.OK);
                    return;
                }
            }
        }

        // From MainViewModel.Erreurs.cs
        #region Evenements

        /// <summary>
        /// Autorise ou refuse le changement de page selon l'état de la synchronisation des contacts.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void OnTransitionRequete(object sender, RequestEventArgs e)
        {
            // When automatic contact sync is off for the session, the page change is allowed at
            // once and no lock is checked.
            if (Model.Synchronisation_Auto_Contact_Active_SESSION == false)
            {
                e.Completed = true;
                return;
            }
            // If the CRM or the agenda lock check fails, the change is refused, and this return
            // also skips the status text rebuild at the end.
            if (Synchronisation_Controler_Verrou_CRM(false) == false ||
                Synchronisation_Controler_Verrou_Agenda(false) == false)
            {
                e.Completed = false;
                return;
            }
            // A true result from the interactive downward contact sync lets the page change go
            // ahead with no further checks.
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
            // Reached after both a successful sync and a failed or unfinished one, so the status
            // texts always follow the last attempt.
            Synchronisation_Construire_Textes_Statut();
        }
        #endregion
        #region Actions

        /// <summary>
        /// These actions ignore the command parameter and forward to the matching application
        /// method.
        /// </summary>
        private void Action_Connecter_User(object a) => Application_Demarrer_Session();
        private void Action_Deconnecter(object a) => Action_Deconnecter_User();
        /// <summary>
        /// The parameter is unboxed to ePage, so a parameter that is not a boxed ePage makes the
        /// cast throw.
        /// </summary>
        private void Action_Afficher_Page(object a) => Transitionner_Vers_Page((ePage)a);
        private void Action_Afficher_Nouveau_Contact(object a) => Application_Ouvrir_Nouveau_Contact();
        private void Action_Afficher_Nouveau_Dossier(object a) => Application_Ouvrir_Nouveau_Dossier();
        private void Action_Afficher_Nouvel_Evenement(object a) => Application_Ouvrir_Nouvel_Evenement();
        private void Action_Afficher_Nouvelle_Affaire(object a) => Application_Ouvrir_Nouvelle_Affaire();

        #endregion
        #region Traitements initiaux autonomes

        /// <summary>
        /// Démarre la session utilisateur.
        /// </summary>
        private async void Asynchroniser_Application_Demarrer_Session_1()
        {
            _oBaseCliente.Ajouter_Info_Journal("Entrée 'Asynchroniser_Application_Demarrer_Session_1'");
            // The input lock is taken first; each later failed check (agenda, contact, then
            // synchronisation lock) releases it again before returning.
            if (Application_Verrouiller_Saisie("", true) == false) return;
            if (Synchronisation_Controler_Verrou_Agenda(false) == false) { Application_Deverrouiller_Saisie(); return; }
            if (Synchronisation_Controler_Verrou_Contact(false) == false) { Application_Deverrouiller_Saisie(); return; }
            if (_oSynchro.Verrouiller_Synchronisation() == false) { Application_Deverrouiller_Saisie(); return; }
            // Detail windows are closed only once every lock is held, just before the background
            // work starts.
            Application_Fermer_Fenetres_Detail(null);
            // Synchroniser_Debut_Session runs on a pool thread; the continuation passes no
            // scheduler, unlike the callbacks below, and hands Finaliser_Debut_Session the
            // finished task, whether it completed or faulted.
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
            // The cancellation sync and its finaliser are started before the callback is checked,
            // so they run even when aAction is null.
            Task vTask = Task.Run(() =>
            {
                return Synchroniser_Annulation(true);
            }).ContinueWith((aTask) =>
            {
                Finaliser_Synchronisation_Annulation(aTask);
            });
            // With no callback the method returns without awaiting the chained task.
            if (aAction == null) return;
            // The callback is chained after the finaliser on the synchronisation context current
            // at this point, so aAction runs there, with null as its argument.
            await vTask.ContinueWith((aTask) =>
            {
                aAction(null);

            }, TaskScheduler.FromCurrentSynchronizationContext());
        }
        private async void Asynchroniser_Application_Demarrer_Session_2(Action<object> aAction)
        {
            Task vTask = Task.Run(() =>
            {
                // Passes true to the contact sync; the _Initial variant below is the same method
                // with false.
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
                // Same shape as Asynchroniser_Application_Demarrer_Session_2; only the flag given
                // to Synchroniser_Contacts_en_Session differs.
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
                // The flag is set before the first await, so a second call made while the start is
                // still running takes the else branch and only unlocks input.
                _ViewModel_est_Initialise = true;
                // The incompatible-version warning is shown only on this first load.
                if (_oSynchro.Retour_Version_Serveur_Differente) Toaster_Send_Warning(_oLocal.GetText(Asy.IdRes, "Vous utilisez une version non compatible avec le serveur.", Asy.SourceNomCourt, Array.Empty<string>()), "");
                await Task.Run(() =>
                {
                    // The auto-start result reaches Finaliser_Demarrage_Fenetre as a task, so that
                    // method sees both a normal result and a fault.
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

        // From MainViewModel.Quitter.cs
        #region Traitement verrouillé

        // Verrouille la saisie, contrôle les verrous CRM et Agenda puis lance le traitement en tâche de fond.
        // En cas de verrou déjà posé, la saisie est déverrouillée et rien n'est lancé.
        private async void Application_Lancer_Traitement()
        {
            if (!Application_Verrouiller_Saisie("", true)) return;

            if (!Synchronisation_Controler_Verrou_CRM(false))
            {
                Application_Deverrouiller_Saisie();
                return;
            }

            if (!Synchronisation_Controler_Verrou_Agenda(false))
            {
                Application_Deverrouiller_Saisie();
                return;
            }

            // Traitement_Terminer receives the Task<bool> in any final state; reading Result on a
            // faulted task throws an AggregateException.
            await Task.Run(new Func<bool>(Traitement_Executer)).ContinueWith(new Action<Task<bool>>(Traitement_Terminer));
        }

        #endregion


        // From MainViewModel.Application.cs
        private async void Lancer_Refaire_Listing()
        {
            // Refaire_Listing_Objets_Modifies is async void, so this outer task ends as soon as
            // that method reaches its own await; the listing runs in a second pool task that
            // nothing here awaits.
            await System.Threading.Tasks.Task.Run(() =>
            {
                Refaire_Listing_Objets_Modifies();
            });
        }

        private async void Refaire_Listing_Objets_Modifies()
        {
            await System.Threading.Tasks.Task.Run(() =>
            {
                _oBaseCliente.Refaire_Listing_Modified_Objects(claEnums.IN("", "HyGYJ2W58MhiFf.61bBRcCwjDO"));
            });
        }

        // From MainViewModel_Opport.cs: no layer removes an opportunity (claAppOpport and
        // claDataOpport have no removal), so Suppression_Opport cannot be written.
        public void Opport_Supprimer(ActionRequestEventArgs p_Selection)
        {
            // Nothing is closed or removed while the CRM lock check fails.
            if (Synchronisation_Controler_Verrou_CRM(false) == false) return;
            // The open detail window is unloaded only if its current opportunity is among the
            // selected items.
            if (frmDetailOpport.DefInstance != null)
            {                
                if (p_Selection.ItemList.Contains(frmDetailOpport.DefInstance.Id_Opport_Courant))
                {
                    frmDetailOpport.UnloadDefInstance(true);
                }                
            }

            // A new claAppOpport is made for each call and cleared afterwards, so _appOpport holds
            // a value only during the loop.
            _appOpport = new AppLayer.claAppOpport(_oBag);
            // The foreach casts each selected item to claElement; an item of another type throws
            // InvalidCastException.
            foreach (claElement oRow in p_Selection.ItemList)
            {
                Suppression_Opport(oRow);
            }
            _appOpport = null;            
        }
    }
}
