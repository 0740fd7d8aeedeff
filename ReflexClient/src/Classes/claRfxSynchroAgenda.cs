/*
 * Runs one interactive agenda synchronisation. Synchroniser_Agenda_Interactif checks the
 * configured source, the owning user and whether an operation or synchro is already running, then
 * marks the synchro as running and tells the UI through Messenger or the busy-message event. It
 * then passes the work to a new claAppSynchroAgenda through Synchroniser_Agenda, which starts,
 * performs and ends the synchro and then asks the views to reload. Results are kept in private
 * flags and a report string, which callers read through the read-only accessors once the call
 * returns. Verrouiller_Operation_en_cours and Deverrouiller_Operation_en_cours let other code mark
 * an operation as running, which stops a synchro from starting.
 */
using System;
using System.Collections.Generic;

using System.Windows;
using CalreVo.Kernel;
using CalreVo.Wpf;
using ReflexClient.Common;

namespace ReflexClient.Classes
{
    public partial class claRfxSynchroAgenda
    {
        #region "Private Attributs"
        private ReflexClient.Common.claBag _oBag;
        private ClaLocalisation _oLocal;
        private ReflexClient.AppLayer.ClaAppLayer _oAppLayer;
        private ReflexClient.AppLayer.claAppCache _AppCache;
        /// <summary>
        /// Created anew for each interactive synchro and set back to null once its report has been
        /// read, so it is only in use during Synchroniser_Agenda_Interactif.
        /// </summary>
        private ReflexClient.AppLayer.claAppSynchroAgenda _oSynchroAgenda;

        private string _Libelle_Operation_En_Cours = "";
        /// <summary>
        /// True only while a synchro runs. Together with _Flag_Operation_En_Cours, it makes a
        /// second call to Synchroniser_Agenda_Interactif return false without starting.
        /// </summary>
        private bool _Flag_Synchronisation_En_Cours = false;
        private bool _Flag_Operation_En_Cours = false;
        private string _Message_Retour_Session = "";
        private bool _Retour_Recharger_Agenda_Supabase = false;
        /// <summary>
        /// Set when the configuration or user checks fail, or copied from the agent's
        /// connection-failure flag when the start fails; it decides which report text is kept.
        /// </summary>
        private bool _Flag_Echec_Synchro_Agenda = false;
        /// <summary>
        /// Set only from the agent's start and run results (false if they throw); it is the return
        /// value and is passed when the last synchro date is saved.
        /// </summary>
        private bool _Flag_Synchro_Effectue = false;

        /// <summary>
        /// Backing delegate for Demande_Affichage_BusyMessage, changed only through the
        /// compare-exchange loops below.
        /// </summary>
        private RequestEventHandler _CompetitionEventHandler;
        #endregion

        #region "Constructeur"
        /// <summary>
        /// Reads Cache from p_oBaseCliente and Local from p_Bag, so neither argument may be null;
        /// the synchro agent is not created here.
        /// </summary>
        public claRfxSynchroAgenda(ReflexClient.Common.claBag p_Bag, ReflexClient.AppLayer.ClaAppLayer p_oBaseCliente)
        {
            // --- Set des objets generiques de l'infrastructure
            _oBag = p_Bag;
            _AppCache = p_oBaseCliente.Cache;
            _oAppLayer = p_oBaseCliente;
            _oLocal = _oBag.Local;
        }
        #endregion

        #region "EventHandler"
        public event RequestEventHandler Demande_Affichage_BusyMessage
        {
            add
            {
                // Builds the combined delegate from a snapshot and stores it only if the field
                // still holds that snapshot. If another thread changed the field meanwhile,
                // CompareExchange returns the newer value and the loop retries with it.
                RequestEventHandler vHandler = _CompetitionEventHandler;
                RequestEventHandler vOldHandler;

                do
                {
                    vOldHandler = vHandler;
                    vHandler = System.Threading.Interlocked.CompareExchange(ref _CompetitionEventHandler, (RequestEventHandler)System.Delegate.Combine(vOldHandler, value), vOldHandler);
                } while ((object)vHandler != (object)vOldHandler);
            }
            remove
            {
                // Same retry loop as add, but using Delegate.Remove; removing a handler that is
                // not attached leaves the list as it is.
                RequestEventHandler vHandler = _CompetitionEventHandler;
                RequestEventHandler vOldHandler;

                do
                {
                    vOldHandler = vHandler;
                    vHandler = System.Threading.Interlocked.CompareExchange(ref _CompetitionEventHandler, (RequestEventHandler)System.Delegate.Remove(vOldHandler, value), vOldHandler);
                } while ((object)vHandler != (object)vOldHandler);
            }
        }

        /// <summary>
        /// Raised with this object as sender, and only for synchro modes other than
        /// eSynchroAcceptFull.
        /// </summary>
        private void OnAttenteLongueChanged(RequestEventArgs argsEvent)
        {
            if (_CompetitionEventHandler != null)
            {
                _CompetitionEventHandler(this, argsEvent);
            }
        }
        #endregion

        #region "Controle acces processus"
        /// <summary>
        /// While this flag is set, Synchroniser_Agenda_Interactif refuses to start. Only
        /// Deverrouiller_Operation_en_cours clears it, so every lock needs a matching unlock.
        /// </summary>
        public void Verrouiller_Operation_en_cours()
        {
            _Flag_Operation_En_Cours = true;

            _Libelle_Operation_En_Cours = _oLocal.GetText(Asy.IdRes, "", "", new String[0]);
        }

        public void Deverrouiller_Operation_en_cours()
        {
            _Flag_Operation_En_Cours = false;
            _Libelle_Operation_En_Cours = "";
        }
        #endregion

        #region "Accesseurs"
        public bool Flag_Synchronisation_en_cours
        {
            get { return _Flag_Synchronisation_En_Cours; }
        }

        public bool Flag_Operation_en_cours
        {
            get { return _Flag_Operation_En_Cours; }
        }

        public String Message_statut_en_cours
        {
            get { return _Libelle_Operation_En_Cours; }
        }

        public String Retour_CompteRendu_Complet
        {
            get { return _Message_Retour_Session; }
        }

        public bool Retour_Echec_Connexion
        {
            get { return _Flag_Echec_Synchro_Agenda; }
        }

        public bool Retour_Synchro_OK
        {
            get { return _Flag_Synchro_Effectue; }
        }

        public bool Retour_Recharger_Agenda
        {
            get { return _Retour_Recharger_Agenda_Supabase; }
        }
        #endregion

        #region "Methodes Publiques"
        /// <summary>
        /// Returns true only when the synchro both started and ran successfully. Each early exit
        /// returns false before the running flag is set.
        /// </summary>
        public bool Synchroniser_Agenda_Interactif(eModeSynchro p_ModeSynchro)
        {
            Initialiser_Retours_Session();

            _oBag.AddTraceIn(REF_BAG + "Mode Synchro : " + System.Enum.GetName(typeof(eModeSynchro), p_ModeSynchro));
            if (_oAppLayer.Config_Synchro_Agenda.Source == eAgendaSource.eSourceAgenda_Aucune)
            {
                _Flag_Echec_Synchro_Agenda = true;
                _Message_Retour_Session = _oLocal.GetText(Asy.IdRes, "", "", new String[0]);

                _Message_Retour_Session = _Message_Retour_Session + Environment.NewLine + _oLocal.GetText(Asy.IdRes, "", "", new String[0]);
                _oBag.AddTraceOut(REF_APPEL);
                return false;  // PAS DE REINIT FLAG DEJA EN COURS
            }

            // The stored configuration belongs to another user than the one logged in, so no
            // synchro is run for that account.
            if (_oAppLayer.Config_Synchro_Agenda.Id_User != _oBag.UserInfo.Id_User)
            {
                _Flag_Echec_Synchro_Agenda = true;
                _Message_Retour_Session = _oLocal.GetText(Asy.IdRes, "", "", new String[0]);
                _Message_Retour_Session = _Message_Retour_Session + Environment.NewLine + _oLocal.GetText(Asy.IdRes, "", "", new String[0]);
                _oBag.AddTraceOut(REF_APPEL);
                return false; // PAS DE REINIT FLAG DEJA EN COURS
            }

            // Either an outside operation or an earlier synchro still running blocks this one.
            if (_Flag_Operation_En_Cours || _Flag_Synchronisation_En_Cours == true)
            {
                _Message_Retour_Session = _oLocal.GetText(Asy.IdRes, "", "", new String[0]);
                _Message_Retour_Session = _Message_Retour_Session + Environment.NewLine + _oLocal.GetText(Asy.IdRes, "", "", new String[0]);
                _oBag.AddTraceOut(REF_APPEL);
                return false; // PAS DE REINIT FLAG DEJA EN COURS
            }

            _Flag_Synchronisation_En_Cours = true;
            _Libelle_Operation_En_Cours = _oLocal.GetText(Asy.IdRes, REF_BASE_CLIENTE, REF_TABLE_AGENDA, new String[0]) + "...";

            Messenger.Default.Send(new String[] { this._Libelle_Operation_En_Cours }, eMessengerContext.eMessage_StatusBarreTraitementEnCours);

            // In eSynchroAcceptFull mode, a selection with Checked true goes to the date-time
            // filter context, and the same kind of selection with Checked false is sent after the
            // run. Other modes show the busy message through the event instead.
            if (p_ModeSynchro == eModeSynchro.eSynchroAcceptFull)
            {
              ReflexClient.Common.claMessengerSelection oFilteringDate = new ReflexClient.Common.claMessengerSelection(0, -1);
              oFilteringDate.Checked = true;
              Messenger.Default.Send(oFilteringDate, ReflexClient.Common.eMessengerContext.eMessage_OpenFilteringDateTime);
            }
            else
            {
                RequestEventArgs vArgs = new RequestEventArgs();
                vArgs.Message = _Libelle_Operation_En_Cours;
                OnAttenteLongueChanged(vArgs);
            }

            _oSynchroAgenda = new ReflexClient.AppLayer.claAppSynchroAgenda(_oBag, _oAppLayer);
            // An exception from the run is caught so that the date save, first-sync cleanup, flag
            // reset and status-bar clearing below always take place.
            try
            {
                Synchroniser_Agenda(p_ModeSynchro);
            }
            catch(Exception vEx)
            {
                _Flag_Synchro_Effectue = false;
                _Message_Retour_Session = _Message_Retour_Session + Environment.NewLine + new String('-', 60) + Environment.NewLine + vEx.Message;
            }

            // Called after every run that got past the checks, whether it succeeded or not, with
            // the success flag as argument.
            _oAppLayer.Sauvegarder_date_derniere_synchro_Agenda(_Flag_Synchro_Effectue);
            // The first-synchro marker is removed after any attempt that reached this point,
            // failed ones included.
            if (_oAppLayer.Config_Synchro_Agenda.Est_Premiere == true)
                _oAppLayer.Config_Synchro_Agenda.Retirer_Indicateur_Premiere_Synchro_Agenda();

            _Flag_Synchronisation_En_Cours = false;
            _Libelle_Operation_En_Cours = "";

            if (p_ModeSynchro == eModeSynchro.eSynchroAcceptFull)
            {
                ReflexClient.Common.claMessengerSelection oFilteringDate = new ReflexClient.Common.claMessengerSelection(0, -1);
                oFilteringDate.Checked = false;
                Messenger.Default.Send(oFilteringDate, ReflexClient.Common.eMessengerContext.eMessage_OpenFilteringDateTime);
            }

            // An empty string clears the status-bar text set at the start.
            Messenger.Default.Send(new String[] { "" }, eMessengerContext.eMessage_StatusBarreTraitementEnCours);
                                                                 
            // On success the report is a localised text. On a connection failure it is the agent's
            // own session report. Any other failure gives a localised header, a line of 60 dashes,
            // and then the agent's report.
            if (_Flag_Synchro_Effectue)
                _Message_Retour_Session = _oLocal.GetText(Asy.IdRes, "", "", new String[0]);
            else if (_Flag_Echec_Synchro_Agenda)
                _Message_Retour_Session = _oSynchroAgenda.CompteRendu_Session;
            else
            {
                _Message_Retour_Session = _oLocal.GetText(Asy.IdRes, "", "", new String[0]);
                _Message_Retour_Session = _Message_Retour_Session + Environment.NewLine + new String('-', 60) + Environment.NewLine + _oSynchroAgenda.CompteRendu_Session;
            }

            _oSynchroAgenda = null;

            _oBag.AddTraceOut(REF_APPEL);
            return _Flag_Synchro_Effectue;
        }

        /// <summary>
        /// Ends the synchro with Terminer_Synchro_Agenda only if Debuter_Synchro_Agenda succeeded.
        /// The view reloads run in every case.
        /// </summary>
        private void Synchroniser_Agenda(eModeSynchro p_ModeSynchro)
        {
            _oBag.AddTraceIn(REF_PROC);

            _Flag_Synchro_Effectue = _oSynchroAgenda.Debuter_Synchro_Agenda(p_ModeSynchro);
            // The connection-failure flag is copied only when the start fails; a failure in
            // Effectuer_Synchro_Agenda leaves it unchanged, which selects the third report form.
            if(!_Flag_Synchro_Effectue)
              _Flag_Echec_Synchro_Agenda = _oSynchroAgenda.Retour_Echec_Connexion;

            // ** Synchronisation des Tables de Travail
            if (_Flag_Synchro_Effectue)
            {
                _Flag_Synchro_Effectue = _oSynchroAgenda.Effectuer_Synchro_Agenda();
                _oSynchroAgenda.Terminer_Synchro_Agenda();
            }

            // Call des rechargements de vues
            try
            {
                // Sends one reload request for each selection in List_Rechargement that holds at
                // least one item. A reload error goes to the application journal with its stack
                // trace and is not rethrown, so it does not change the synchro result.
                foreach (ReflexClient.Common.claMessengerSelection oMain in _oSynchroAgenda.List_Rechargement.Values)
                {
                    if (oMain.ItemList.Count > 0)
                    {
                        Messenger.Default.Send(oMain, ReflexClient.Common.eMessengerContext.eMessage_RechargerVueApartirSelection);
                    }
                }
            }
            catch (Exception vEx)
            {
                _oAppLayer.Ajouter_Info_Journal("Rechargement Locale BD => Vues controles : PB " + vEx.Message);
                _oAppLayer.Ajouter_Info_Journal(vEx.StackTrace);
            }

            _oBag.AddTraceOut(REF_PROC);
        }
        #endregion
    }
}
