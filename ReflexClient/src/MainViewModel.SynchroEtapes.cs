/*
 * Holds the start, execute and completion steps of the synchronisation runs, plus the société list
 * and detail-form helpers. Each start or execute step is a bool-returning function that shows a
 * busy message, calls one _synchroCRM, _synchroAgenda or _synchroContact operation and, when data
 * changed, reloads the user and refreshes the pages. Each completion handler takes the finished
 * Task<bool>, unlocks input and reports a fault, a failure report or a success. Connection
 * failures switch off the matching session-level automatic synchronisation flag in Model.
 */
using System;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using System.Windows;
using ICSharpCode.AvalonEdit.Highlighting;
using ICSharpCode.AvalonEdit.Highlighting.Xshd;
using LiveCharts;
using LiveCharts.Wpf;
using ReflexClient.AppLayer;
using ReflexClient.Classes;
using ReflexClient.Common;
using ReflexClient.ViewModels;
using ReflexClient.WinForm;

namespace ReflexClient
{
    public partial class MainViewModel : ViewModelBase
	{
        #region Synchro

        #region OnSynchroCUBID_Completed

        /// <summary>
        /// Completion of the CUBE run: clears the running flag, finishes the sync, refreshes the
        /// current page and status texts, calls _session.Calculer_Duree_Demarrage and unlocks
        /// input, all before any message is shown.
        /// </summary>
        private void OnSynchroCUBICompleted(Task<bool> task)
        {
            Model.Synchronisation_En_Cours = false;

            Synchronisation_Terminer();
            Page_Actualiser(_pageCourante);
            Synchronisation_Construire_Textes_Statut();
            _session.Calculer_Duree_Demarrage();

            _oBag.AddTraceOut(@"");
            _oBag.AddTraceSeparator();
            Application_Deverrouiller_Saisie();

            // A faulted task shows its first inner exception's message. Result is read further
            // down only when the task did not fault, since reading it on a faulted task would
            // throw.
            if (task.IsFaulted)
            {
                MessageBox_Show_Error(task.Exception.InnerException.Message, String.Empty);
            }
            else
            {
                // A warning toaster is sent when the CRM sync flagged Retour_Erreur_Grave even
                // though the task itself did not fault.
                if (_synchroCRM.Retour_Erreur_Grave)
                {
                    Toaster_Send_Warning(_oLocal.GetText(Asy.IdRes, Asy.XML_SYoYOk, "Session - IU", null), "");
                }
            }

            // The cube window opens only when the run returned true, the user has at least one
            // cube, and automatic start is not disabled in the user base settings.
            if (!task.IsFaulted && task.Result && !(WinUser.Liste_Cube_User.Count <= 0))
            {
                if (!_oBaseCliente.UserBaseSettings.Pref_Synchronisation_CUBE_Auto_Start_Disabled)
                    ExecuterCubeWindow();
            }

            // Runs Synchronisation_CUBE_Finaliser synchronously on the UI thread, whatever the
            // outcome above.
            Application.Current.Dispatcher.Invoke(new Action(Synchronisation_CUBE_Finaliser));
        }
        #endregion

        #region OnSynchroCRM_Start

        /// <summary>
        /// CRM step in session mode: any exception is caught, written to the client journal and the
        /// trace, and turned into a false result.
        /// </summary>
        private bool OnSynchroCRM_Start(object obj)
        {            
            String oMsg_AvantSynchro = "";
            bool bOk;

            Application_Afficher_BusyMessage(oMsg_AvantSynchro);

            try
            {
                bOk = _synchroCRM.Synchroniser_CRM_Interactif(eModeSynchro.Session, false);
            }
            catch (Exception ex)
            {
                bOk = false;

                string oMess = _oLocal.GetText(Asy.IdRes, Asy.XML_IUoYo, "", null) + Environment.NewLine + ex.Message;
                _oBaseCliente.Ajouter_Info_Journal(oMess);
                _oBag.AddTrace(oMess, 0);
            }

            // Model mirrors the connection-failure flag, and on failure the session's automatic
            // CRM sync is turned off.
            Model.Echec_Connexion_Serveur = _synchroCRM.Retour_Echec_Connexion_Serveur;
            if (_synchroCRM.Retour_Echec_Connexion_Serveur)
                Model.Synchronisation_Auto_CRM_Active_SESSION = false; // Changer le statut de synchro auto CRM

            // When the sync asks for a reload, the user is reloaded and the pages are refreshed,
            // even if the call above failed or threw.
            if (_synchroCRM.Retour_Recharger_Donnees)
            {
                Application_Recharger_User_apres_synchro(false, true);

                Application_Raffraichir_Pages(true);
            }

            return bOk;
        }
        #endregion

        #region OnSynchroUsers_Start
        
        /// <summary>
        /// Admin user sync; with bSimuler true, nothing is reloaded. The result comes from
        /// _synchroCRM.Retour_Synchro_OK rather than from the call, and unlike the CRM step,
        /// exceptions are not caught here, so they fault the task.
        /// </summary>
        private bool OnSynchroUsers_Start(bool bSimuler)
        {
            string oMsg_AvantSynchro = "";

            Application_Afficher_BusyMessage(oMsg_AvantSynchro);

            _synchroCRM.Synchroniser_Admin_Users(bSimuler);

            if (!bSimuler)
            {
                Application_Recharger_User_apres_synchro(false, true);

                Application_Raffraichir_Pages(true);
            }

            return _synchroCRM.Retour_Synchro_OK;
        }
        #endregion

        #region OnSynchroUsers_Completed
        
        /// <summary>
        /// Input is unlocked first, so it is released on every outcome. A fault shows the inner
        /// exception; a false result shows the full report with a warning icon.
        /// </summary>
        private void OnSynchroUsers_Completed(Task<bool> task)
        {
            Application_Deverrouiller_Saisie();

            if (task.IsFaulted)
            {
                MessageBox_Show_Error(task.Exception.InnerException.Message, _oLocal.GetText(Asy.IdRes, Asy.XML_UoY, "Utilisateurs - IU", null));
                return;
            }

            if (!task.Result)
            {
                String sMessage = _oLocal.GetText(Asy.IdRes, Asy.XML_SU, "Ecran - Administration",
                    null);
                MessageBox_Show(_synchroCRM.Retour_CompteRendu_Complet, sMessage, MessageBoxImage.Warning, MessageBoxButton.OK, MessageBoxResult.None, MessageBoxOptions.None);
            }
        }
        #endregion

        #region OnSynchroProfils_Start

        /// <summary>
        /// Same pattern as OnSynchroUsers_Start, applied to profiles.
        /// </summary>
        private bool OnSynchroProfils_Start(bool bSimuler)
        {
            String oMsg_AvantSynchro = "";

            Application_Afficher_BusyMessage(oMsg_AvantSynchro);
            
            _synchroCRM.Synchroniser_Admin_Profils(bSimuler);

            if (!bSimuler)
            {
                Application_Recharger_User_apres_synchro(false, true);

                Application_Raffraichir_Pages(true);
            }

            return _synchroCRM.Retour_Synchro_OK;
        }
        #endregion

        #region OnSynchroProfils_Completed

        /// <summary>
        /// Same handling as OnSynchroUsers_Completed, with a profile-specific error title.
        /// </summary>
        private void OnSynchroProfils_Completed(Task<bool> task)
        {
            Application_Deverrouiller_Saisie();

            if (task.IsFaulted)
            {
                MessageBox_Show_Error(task.Exception.InnerException.Message, _oLocal.GetText(Asy.IdRes, Asy.XML_PoFIU, "Utilisateurs - IU", null));
                return;
            }

            if (!task.Result)
            {
                String sMessage = _oLocal.GetText(Asy.IdRes, Asy.XML_SU, "Ecran - Administration",
                    null);
                MessageBox_Show(_synchroCRM.Retour_CompteRendu_Complet, sMessage, MessageBoxImage.Warning, MessageBoxButton.OK, MessageBoxResult.None, MessageBoxOptions.None);
            }
        }
        #endregion

        #region OnSynchroRestrictions_Start

        /// <summary>
        /// Same pattern as OnSynchroUsers_Start, applied to restrictions.
        /// </summary>
        private bool OnSynchroRestrictions_Start(bool bSimuler)
        {
            String oMsg_AvantSynchro = "";

            Application_Afficher_BusyMessage(oMsg_AvantSynchro);
            
            _synchroCRM.Synchroniser_Admin_Restrictions(bSimuler);

            if (!bSimuler)
            {
                Application_Recharger_User_apres_synchro(false, true);

                Application_Raffraichir_Pages(true);
            }

            return _synchroCRM.Retour_Synchro_OK;
        }
        #endregion

        #region OnSynchroRestrictions_Completed

        /// <summary>
        /// Same handling as OnSynchroUsers_Completed, with a restriction-specific error title.
        /// </summary>
        private void OnSynchroRestrictions_Completed(Task<bool> task)
        {
            Application_Deverrouiller_Saisie();

            if (task.IsFaulted)
            {
                MessageBox_Show_Error(task.Exception.InnerException.Message, _oLocal.GetText(Asy.IdRes, Asy.XML_doooRIU, "Utilisateurs - IU", null));
                return;
            }

            if (!task.Result)
            {
                String sMessage = _oLocal.GetText(Asy.IdRes, Asy.XML_SU, "Ecran - Administration",
                    null);
                MessageBox_Show(_synchroCRM.Retour_CompteRendu_Complet, sMessage, MessageBoxImage.Warning, MessageBoxButton.OK, MessageBoxResult.None, MessageBoxOptions.None);
            }
        }
        #endregion

        #region OnSynchroAgenda_Start

        /// <summary>
        /// Waits for an agenda sync, then a contact sync, that is already running. It polls once a
        /// second and shows that sync's status message meanwhile, then shows the pre-sync message.
        /// It always returns true and swallows exceptions. Example: a sync that ends 2.5 s later is
        /// seen as finished on the third poll, about 3 s in.
        /// </summary>
        private bool OnSynchroAgenda_Start(object obj)
        {
            bool retour = true;
            try
            {
                // Built before waiting, so it can replace the running sync's status message once
                // the wait ends.
                String oMsg_AvantSynchro = _oLocal.GetText(Asy.IdRes, Asy.XML_SAoYOk, "Session - IU", null) + "...";
                if (_synchroAgenda.Flag_Synchronisation_en_cours)
                {
                    Application_Afficher_BusyMessage(_synchroAgenda.Message_statut_en_cours);

                    while (_synchroAgenda.Flag_Synchronisation_en_cours)
                    {
                        Thread.Sleep(1000);
                    }

                    Application_Afficher_BusyMessage(oMsg_AvantSynchro);
                }
                if (_synchroContact.Flag_Synchronisation_en_cours)
                {
                    Application_Afficher_BusyMessage(_synchroContact.Message_statut_en_cours);

                    while (_synchroContact.Flag_Synchronisation_en_cours)
                    {
                        Thread.Sleep(1000);
                    }

                    Application_Afficher_BusyMessage(oMsg_AvantSynchro);
                }
            }
            catch
            {

            }

            return retour;
        }
        #endregion

        #region OnSynchroAgenda_Execute

        private bool OnSynchroAgenda_Execute(object obj)
        {
            // Agenda sync in session mode; a connection failure turns off the session-level
            // automatic agenda sync.
            bool bOk = _synchroAgenda.Synchroniser_Agenda_Interactif(eModeSynchro.Session);

            if (_synchroAgenda.Retour_Echec_Connexion)
                Model.Synchronisation_Auto_Agenda_Active_SESSION = false;

            return bOk;
        }
        #endregion

        #region OnSynchroContact_Start

        /// <summary>
        /// Contact counterpart of OnSynchroAgenda_Execute, turning off the session-level automatic
        /// contact sync on connection failure.
        /// </summary>
        private bool OnSynchroContact_Execute(object obj)
        {
            bool bOk = _synchroContact.Synchroniser_Contact_Interactif(eModeSynchro.Session);

            if(_synchroContact.Retour_Echec_Connexion)
                Model.Synchronisation_Auto_Contact_Active_SESSION = false;

            return bOk;
        }
        #endregion

        #region OnSynchroAgenda_Completed

        /// <summary>
        /// Completion of the agenda run; the one-second pause comes before the status texts are
        /// rebuilt and input is unlocked.
        /// </summary>
        private void OnSynchroAgenda_Completed(Task<bool> task)
        {
            Thread.Sleep(1000);

            Synchronisation_Construire_Textes_Statut();
            Application_Deverrouiller_Saisie();

            if (task.IsFaulted)
            {
                MessageBox_Show_Error(task.Exception.InnerException.Message, _oLocal.GetText(Asy.IdRes, Asy.XML_SAioAT, "Session - IU", null));
                return;
            }

            // Success shows a toaster naming the configured source through Libelle_Source.
            if (task.Result)
            {
                Toaster_Send_Success(_oLocal.GetText(Asy.IdRes, Asy.XML_SAoAScs, "Session - IU", new string[] { _oBaseCliente.Config_Synchro_Agenda.Libelle_Source }), "");
            }
            else
            {
                // A failure while an operation or sync is still flagged, or after a connection
                // failure, gets a warning toaster with the report; any other failure gets a modal
                // message box.
                if (_synchroAgenda.Flag_Operation_en_cours || _synchroAgenda.Flag_Synchronisation_en_cours ||
                    _synchroAgenda.Retour_Echec_Connexion)
                {
                    Toaster_Send_Warning(_synchroAgenda.Retour_CompteRendu_Complet, "");
                    return;
                }
                else
                {
                    String sMessage = _oLocal.GetText(Asy.IdRes, Asy.XML_SAsStSCrAoAC, "Session - IU", null);
                    MessageBox_Show(_synchroAgenda.Retour_CompteRendu_Complet, sMessage, MessageBoxImage.Exclamation, MessageBoxButton.OK, MessageBoxResult.None, MessageBoxOptions.None);
                }
            }
        }
        #endregion

        #endregion

        #region Société
        /// <summary>
        /// Fills ds_ListeSociete through a new claAppSociete; Societe_Supprimer calls this after
        /// deleting.
        /// </summary>
        public void Societe_Charger_Liste()
        {
            claAppSociete oAppSociete = new claAppSociete(_oBag);
            oAppSociete.Fill_Liste_Societes(ds_ListeSociete);
        }

        public void Societe_plug_formulaire_detail()
        {
            // Created on first use; the following lines rely on DefInstance being set once
            // Formulaire_Initialiser has run.
            if (frmDetailSociete.DefInstance == null)
            {
                frmDetailSociete ofrm = new frmDetailSociete();
                ofrm.Formulaire_Initialiser(_oBag, WinUser, _oBaseCliente);
            }

            // The form receives the view model's list objects again on every plug.
            frmDetailSociete.DefInstance.ds_ListeSociete = ds_ListeSociete;
            frmDetailSociete.DefInstance.ds_ListeContact = ds_ListeContact;
        }

        /// <summary>
        /// Show the formulaire detail Society
        /// </summary>
        public void Societe_show_formulaire_detail()
        {
            // Any exception while showing is logged to the client journal instead of propagating,
            // followed by a line saying whether DefInstance was null.
            try
            {
                if (frmDetailSociete.DefInstance.WindowState == System.Windows.Forms.FormWindowState.Minimized)
                    frmDetailSociete.DefInstance.WindowState = System.Windows.Forms.FormWindowState.Normal;
                else
                    frmDetailSociete.DefInstance.Show();
                frmDetailSociete.DefInstance.BringToFront();
            }
            catch (Exception ex)
            {
                _oBaseCliente.Ajouter_Info_Journal("Impossible d'ouvrir le formualaire societe, exception : " + Environment.NewLine + ex.Message);
                if (frmDetailSociete.DefInstance == null)
                {
                    _oBaseCliente.Ajouter_Info_Journal("Formulaire introuvable.");
                }
                else
                {
                    _oBaseCliente.Ajouter_Info_Journal("Formulaire trouvé.");
                }
            }
        }
        #endregion
    }
}
