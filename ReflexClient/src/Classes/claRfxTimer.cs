/*
 * Drives periodic synchronisation requests for three domains, CRM, Agenda and Contact, from a
 * DispatcherTimer that ticks every m_Tempo_Minimal minutes. Each tick disables the timer and
 * starts one BackgroundWorker. The worker advances a cycle counter and the per-domain counters
 * since the last synchro, refreshes the local CRM lock date when needed, then asks Agenda, Contact
 * and CRM in turn whether to raise their request event; the worker's completion re-enables the
 * timer. A domain raises its event on its periodic tick, at once when its immediate flag is set,
 * or on a retry tick after a request no handler completed, and never before m_Nb_Tempo_Minimal
 * ticks have passed since its last completed synchro.
 */
using ReflexClient.AppLayer;
using ReflexClient.Common;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Threading;
using CalreVo.Wpf;
using WinForm=ReflexClient.WinForm;

namespace ReflexClient.Classes
{
    /// <summary>
    /// One instance owns at most one timer and tracks the latest worker; subscribers to the three
    /// events report whether a requested synchro was done by setting Completed on the arguments.
    /// </summary>
    public class claRfxTimer
    {
        private claBag                  m_oBag;
        private CalreVo.Kernel.ClaLocalisation m_oLocalisation;
        private ClaAppLayer             m_oBaseCliente;
        private WinForm.claWinUser      m_oUser;
        /// <summary>
        /// Null until the first Demarrer_Timer and again after Arreter; Demarrer_Timer creates it
        /// only when null.
        /// </summary>
        private DispatcherTimer         m_oTimer;                   // Déclenchement tous les x mn
        /// <summary>
        /// Always holds the latest worker started, so the busy check in Evenement_Timer looks at
        /// the last run.
        /// </summary>
        private BackgroundWorker        m_oWorker;                  // Traitement en cours (un seul à la fois)
        private int                     m_Tempo_Minimal;            // Tempo Minimal entre 2 déclenchements
        /// <summary>
        /// Holds 1 to 15 while the synchro methods read it: incremented at the start of each worker
        /// run and set back to 0 once it reaches m_Nb_Tempo_Minimal_Reset, after the synchros have
        /// seen it; also zeroed when a new timer is created.
        /// </summary>
        private int                     m_Compteur_Tempo;           // Comptage des tempos Minimal
        private int                     m_Nb_Tempo_Minimal_Reset;   // nb Tempos avant Reset
        private int                     m_Nb_Tempo_Minimal;         // nb Tempos mini pour synchro
        private bool                    m_Declenchement_CRM;        // Avertissement en attente CRM
        private bool                    m_Declenchement_CRM_Eclair; // Déclenchement immédiat CRM
        private bool                    m_Declenchement_Agenda;     // Avertissement en attente Agenda
        private bool                    m_Solo_Declenchement_Agenda;// Déclenchement immédiat Agenda
        private bool                    m_Declenchement_Contact;    // Avertissement en attente Contact
        private bool                    m_Solo_Declenchement_Contact;// Déclenchement immédiat Contact
        private int                     m_Tempo_Synchro_CRM;        // Tempo de la synchro périodique CRM
        private List<int>               m_Liste_Blocage_CRM;// Liste des tempos pendant lesquelles on relance une synchro CRM en attente
        /// <summary>
        /// Ticks since the last completed CRM request; Synchro_CRM refuses to fire below
        /// m_Nb_Tempo_Minimal, and the counter returns to 0 only on completion or through
        /// Init_Compteur_Derniere_Synchro_CRM.
        /// </summary>
        private int                     m_Compteur_Tempo_Derniere_Synchro_CRM;  // Derniere synchro CRM lancée par l'utilisateur
        private int                     m_Tempo_Synchro_Agenda;     // Tempo de la synchro périodique Agenda
        private List<int>               m_Bloquage_Agenda;// Liste des tempos pendant lesquelles on relance une synchro Agenda en attente
        private int                     m_Compteur_Tempo_Derniere_Synchro_Agenda;// Derniere synchro Agenda lancée par l'utilisateur
        /// <summary>
        /// With -1 the periodic branch never matches, since the cycle counter is at least 1 there,
        /// and Traitement_DoWork stops counting Contact ticks; Contact requests then go through
        /// only after Demarrer(true) has raised its counter to m_Nb_Tempo_Minimal.
        /// </summary>
        private int                     m_Tempo_Synchro_Contact;    // Tempo de la synchro périodique Contact (-1 : aucune)
        private List<int>               m_Bloquage_Contact;// Liste des tempos pendant lesquelles on relance une synchro Contact en attente
        private int                     m_Compteur_Tempo_Derniere_Synchro_Contact;// Derniere synchro Contact lancée par l'utilisateur
        /// <summary>
        /// Backing delegates for the three events, changed only through the compare-and-swap add
        /// and remove accessors.
        /// </summary>
        private RequestEventHandler     m_ev_Needed_CRM_Synchronisation;
        private RequestEventHandler     m_ev_Needed_Agenda_Synchronisation;
        private RequestEventHandler     m_ev_Needed_Contact_Synchronisation;
        public claRfxTimer(claBag p_oBag, WinForm.claWinUser p_oUser, ClaAppLayer p_oBaseCliente)
        {
            this.m_oBag                                   = p_oBag ;
            this.m_oLocalisation                          = this.m_oBag.Local;
            this.m_oBaseCliente                           = p_oBaseCliente;
            this.m_oUser                                  = p_oUser;

            // Retry ticks for a pending request, spaced m_Nb_Tempo_Minimal apart and disjoint
            // between domains so two retries never fall on the same tick; the CRM list holds its
            // periodic tick 15 and the Agenda list its periodic tick 7.
            this.m_Liste_Blocage_CRM                      = new List<int>{5,10,15};
            this.m_Bloquage_Agenda                        = new List<int>{2,7,12};
            this.m_Bloquage_Contact                       = new List<int>{1,6,11};

            this.m_Declenchement_CRM                      = false; 
            this.m_Declenchement_Agenda                   = false; 
            this.m_Declenchement_Contact                  = false; 
            this.m_Declenchement_CRM_Eclair               = false; 
            this.m_Solo_Declenchement_Agenda              = false; 
            this.m_Solo_Declenchement_Contact             = false;

            this.m_Compteur_Tempo                         = 0;
            this.m_Compteur_Tempo_Derniere_Synchro_CRM    = 0;
            this.m_Compteur_Tempo_Derniere_Synchro_Agenda = 0;
            this.m_Compteur_Tempo_Derniere_Synchro_Contact= 0;

            // Within a 15-tick cycle, periodic CRM requests land on tick 15 and Agenda on tick 7,
            // so each fires once per cycle.
            this.m_Tempo_Synchro_CRM                      = 15;
            this.m_Tempo_Synchro_Agenda                   = 7;
            this.m_Tempo_Synchro_Contact                  = -1;

            // Interval in minutes; with these values Nb_Minutes_Minimal is 5 * 1 = 5 and the cycle
            // counter wraps after 15 ticks.
            this.m_Tempo_Minimal                          = 1;
            this.m_Nb_Tempo_Minimal_Reset                 = 15;
            this.m_Nb_Tempo_Minimal                       = 5;
        }

        /// <summary>
        /// Déclenchement Evènement Synchro CRM 
        /// </summary>
        public bool Declenchement_CRM_Eclair
        {
            // Setting true asks for a CRM request on the next worker run that passes the
            // minimal-gap check; Demarrer(true) reads it to raise the counter so that check passes
            // at once, and Synchro_CRM clears it when it fires.
            get { return m_Declenchement_CRM_Eclair; }
            set { m_Declenchement_CRM_Eclair = value; }
        }

        /// <summary>
        /// Same role for Agenda, backed by m_Solo_Declenchement_Agenda.
        /// </summary>
        public bool Declenchement_Agenda_Eclair
        {
            get { return m_Solo_Declenchement_Agenda; }
            set { m_Solo_Declenchement_Agenda = value; }
        }

        /// <summary>
        /// Same role for Contact, backed by m_Solo_Declenchement_Contact.
        /// </summary>
        public bool Declenchement_Contact_Eclair
        {
            get { return m_Solo_Declenchement_Contact; }
            set { m_Solo_Declenchement_Contact = value; }
        }

         /// <summary>
         /// Durée minimale entre deux synchros en minutes 
         /// </summary>
         public int Nb_Minutes_Minimal
        {
            // Derived on each read: 5 ticks of 1 minute give 5.
            get { return m_Nb_Tempo_Minimal * m_Tempo_Minimal; }
        }


        /// <summary>
        /// Evènement demande Synchronisation CRM 
        /// </summary>
        public event RequestEventHandler Declencheur_Synchro_CRM
        {
            // Builds the combined delegate from a snapshot and publishes it with
            // Interlocked.CompareExchange, looping until no other thread replaced the field in
            // between, so concurrent subscriptions are not lost.
            add
            {
                RequestEventHandler temp;
                RequestEventHandler orig;
                do
                {
                    orig                                        = this.m_ev_Needed_CRM_Synchronisation;
                    temp                                        = (RequestEventHandler)System.Delegate.Combine(orig, value);
                } while (System.Threading.Interlocked.CompareExchange(ref m_ev_Needed_CRM_Synchronisation
                                                                    , temp
                                                                    , orig) != orig);
            }
            // Delegate.Remove returns the list unchanged when value was not subscribed, and the
            // loop then ends after one pass.
            remove
            {
                RequestEventHandler temp;
                RequestEventHandler orig;
                do
                {
                    orig                                        = this.m_ev_Needed_CRM_Synchronisation;
                    temp                                        = (RequestEventHandler)System.Delegate.Remove(orig, value);
                } while (System.Threading.Interlocked.CompareExchange(ref m_ev_Needed_CRM_Synchronisation
                                                                    , temp
                                                                    , orig) != orig);
            }
        }

        private void On_Declencheur_Synchro_CRM(RequestEventArgs e)
        {
            // Reads the field once so a concurrent removal of the last handler between the null
            // check and the call cannot lead to invoking null; with no subscriber the arguments
            // are returned untouched.
            RequestEventHandler handler                         = this.m_ev_Needed_CRM_Synchronisation;
            if (handler == null) { return; }
            // Handlers run synchronously on the calling thread, here the worker thread, and report
            // success through e.Completed.
            handler(this, e);
        }

        /// <summary>
        /// Evènement demande Synchronisation Agenda 
        /// </summary>
        public event RequestEventHandler Declencheur_Synchro_Agenda
        {
            // Same compare-and-swap loop as the CRM event.
            add
            {
                RequestEventHandler temp;
                RequestEventHandler orig;
                do
                {
                    orig                                        = this.m_ev_Needed_Agenda_Synchronisation;
                    temp                                        = (RequestEventHandler)System.Delegate.Combine(orig, value);
                } while (System.Threading.Interlocked.CompareExchange(ref m_ev_Needed_Agenda_Synchronisation
                                                                    , temp
                                                                    , orig) != orig);
            }
            remove
            {
                RequestEventHandler temp;
                RequestEventHandler orig;
                do
                {
                    orig                                        = this.m_ev_Needed_Agenda_Synchronisation;
                    temp                                        = (RequestEventHandler)System.Delegate.Remove(orig, value);
                } while (System.Threading.Interlocked.CompareExchange(ref m_ev_Needed_Agenda_Synchronisation
                                                                    , temp
                                                                    , orig) != orig);
            }
            }

        private void On_Declencheur_Synchro_Agenda(RequestEventArgs e)
        {
            // Same single-read raise as On_Declencheur_Synchro_CRM.
            RequestEventHandler handler                         = this.m_ev_Needed_Agenda_Synchronisation;
            if (handler == null) { return; }
            handler(this, e);
        }

        /// <summary>
        /// Evènement demande Synchronisation CONTACT 
        /// </summary>
        public event RequestEventHandler Declencheur_Synchro_Contact
        {
            // Same compare-and-swap loop as the CRM event.
            add
            {
                RequestEventHandler temp;
                RequestEventHandler orig;
                do
                {
                    orig                                        = this.m_ev_Needed_Contact_Synchronisation;
                    temp                                        = (RequestEventHandler)System.Delegate.Combine(orig, value);
                } while (System.Threading.Interlocked.CompareExchange(ref m_ev_Needed_Contact_Synchronisation
                                                                    , temp
                                                                    , orig) != orig);
            }
            remove
            {
                RequestEventHandler temp;
                RequestEventHandler orig;
                do
                {
                    orig                                        = this.m_ev_Needed_Contact_Synchronisation;
                    temp                                        = (RequestEventHandler)System.Delegate.Remove(orig, value);
                } while (System.Threading.Interlocked.CompareExchange(ref m_ev_Needed_Contact_Synchronisation
                                                                    , temp
                                                                    , orig) != orig);
                }
          }

        private void On_Declencheur_Synchro_Contact(RequestEventArgs e)
        {
            // Same single-read raise as On_Declencheur_Synchro_CRM.
            RequestEventHandler handler                         = this.m_ev_Needed_Contact_Synchronisation;
            if (handler == null) { return; }
            handler(this, e);
        }

        /// <summary>
        /// With false, only starts or resumes the timer. With true, runs one worker pass now: any
        /// enabled timer is suspended first, and each domain whose immediate flag is set gets its
        /// since-last counter raised to m_Nb_Tempo_Minimal, which the increment in
        /// Traitement_DoWork lifts past the gap check, e.g. CRM set to 5 becomes 6 &gt;= 5.
        /// </summary>
        public void Demarrer(bool p_Declencher_maintenant)
        {
            if (p_Declencher_maintenant == true)
            {
                if (m_oTimer != null)
                {
                    if (m_oTimer.IsEnabled == true)
                    { Suspendre(); }
                }
                if (m_Declenchement_CRM_Eclair == true) { m_Compteur_Tempo_Derniere_Synchro_CRM = m_Nb_Tempo_Minimal; }
                if (m_Solo_Declenchement_Agenda == true) { m_Compteur_Tempo_Derniere_Synchro_Agenda = m_Nb_Tempo_Minimal; };
                if (m_Solo_Declenchement_Contact == true) { m_Compteur_Tempo_Derniere_Synchro_Contact = m_Nb_Tempo_Minimal; };
                // This pass also adds one tick to the cycle counter, shifting later periodic
                // ticks; if a worker is already busy nothing more happens and the flags wait for
                // the next run. The timer is re-enabled, or created if missing, when the worker
                // completes.
                Evenement_Timer(null, new System.EventArgs());
                return;
            }
            Demarrer_Timer();
        }

        /// <summary>
        /// Suspension du Timer 
        /// </summary>
        public void Suspendre()
        {
            // Keeps the timer object and its Tick handler, so Demarrer_Timer resumes it without
            // resetting the cycle counter.
            if (m_oTimer != null) { m_oTimer.IsEnabled = false; }
        }

        /// <summary>
        /// Arret Timer
        /// </summary>
        public void Arreter()
        {
            if (m_oTimer != null)
            {
                m_oTimer.Stop(); 
            }

            // Dropping the reference makes the next Demarrer_Timer build a fresh timer with the
            // cycle counter at 0; a worker still running when this is called does that on
            // completion.
            m_oTimer                                          = null;
        }

        /// <summary>
        /// Restarts the CRM minimal gap: automatic CRM requests are refused during the next 4
        /// worker runs and allowed from the 5th.
        /// </summary>
        public void Init_Compteur_Derniere_Synchro_CRM()
        {
            m_Compteur_Tempo_Derniere_Synchro_CRM             = 0;
        }

        /// <summary>
        /// Same as the CRM reset, for Agenda.
        /// </summary>
        public void Init_Compteur_Derniere_Synchro_Agenda()
        {
            m_Compteur_Tempo_Derniere_Synchro_Agenda = 0;
        }

        /// <summary>
        /// Because the Contact counter does not advance while m_Tempo_Synchro_Contact is -1, after
        /// this reset Contact stays blocked until Demarrer(true) raises it again.
        /// </summary>
        public void Init_Compteur_Derniere_Synchro_Contact()
        {
            m_Compteur_Tempo_Derniere_Synchro_Contact = 0;
        }

        private void Demarrer_Timer()
        {
            // Creates the timer only once; later calls, including each worker completion, just
            // re-enable it, so the Tick handler is attached a single time.
            if (m_oTimer == null)
            {
                m_oBag.AddTraceIn("");
                this.m_oTimer                                 = new System.Windows.Threading.DispatcherTimer();
                m_oTimer.Interval                             = System.TimeSpan.FromMinutes(m_Tempo_Minimal);
                // A new timer starts a fresh 15-tick cycle.
                m_Compteur_Tempo                              = 0;
                m_oTimer.Tick                                 += new EventHandler(Evenement_Timer);
                m_oTimer.Start();
                m_oBag.AddTraceOut("");

            }
            else
            {
                m_oTimer.IsEnabled                            = true;
            }
        }

        /// <summary>
        /// Shared by timer ticks and by Demarrer(true), which passes a null sender. Disabling the
        /// timer first means no tick arrives while the worker runs, so ticks are spaced by the
        /// interval plus the worker's run time; when a worker is busy, its own completion turns the
        /// timer back on.
        /// </summary>
        private void Evenement_Timer(object sender, EventArgs e)
        {
            m_oBag.AddTrace("", 0);
            if (m_oTimer != null)
                m_oTimer.IsEnabled = false;
            if (m_oWorker != null && m_oWorker.IsBusy) { return; }  // Relancé à sa fin (Traitement_RunWorkerCompleted)
            // Each run gets a fresh worker whose completion handler restarts the timer; the field
            // keeps it for the busy check.
            System.ComponentModel.BackgroundWorker bw           = m_oWorker = new System.ComponentModel.BackgroundWorker();
            bw.WorkerSupportsCancellation                       = true;
            bw.WorkerReportsProgress                            = false;
            bw.DoWork                                           += new System.ComponentModel.DoWorkEventHandler(Traitement_DoWork);
            bw.RunWorkerCompleted                               += new System.ComponentModel.RunWorkerCompletedEventHandler(Traitement_RunWorkerCompleted);
            bw.RunWorkerAsync();
        }

        /// <summary>
        /// Runs on a worker thread, so the three events are raised off the dispatcher thread.
        /// Counters advance before the checks, which is why a counter raised to 5 by Demarrer reads
        /// 6 here.
        /// </summary>
        private void Traitement_DoWork(object sender, System.ComponentModel.DoWorkEventArgs e)
        {
            m_Compteur_Tempo                                  ++;
            m_Compteur_Tempo_Derniere_Synchro_CRM             ++;
            m_Compteur_Tempo_Derniere_Synchro_Agenda          ++;
            // With no periodic Contact synchro its counter is frozen, see m_Tempo_Synchro_Contact.
            if (m_Tempo_Synchro_Contact != -1)
            { m_Compteur_Tempo_Derniere_Synchro_Contact       ++; }

            // Each step swallows its own exception so one failing domain does not stop the others
            // or the reset below; a handler that throws after an immediate flag was cleared loses
            // that request, since neither the pending flag nor the counter is then updated.
            try { Update_Lock(); }catch{ }
            try { Synchro_Agenda(); }catch{ }   // Synchro Agenda Modification
            try { Synchro_Contact(); }catch{ }  // Synchro Contact Modification
            try { Synchro_CRM(); }catch{ }      // Synchro CRM Modification

            // The reset comes after the synchros so tick 15, CRM's periodic and last retry tick,
            // is seen before the counter wraps to 0.
            if (m_Compteur_Tempo >= m_Nb_Tempo_Minimal_Reset)
            {
                m_Compteur_Tempo                              = 0;
            }
        }

        private void Update_Lock()
        {
            // Only while Base_Client_Connectee is false and a local CRM access lock is set; the
            // lock date is then refreshed on every worker run.
            if (m_oBaseCliente.Base_Client_Connectee == false && m_oBaseCliente.Lock.Lock_Local_Acces_CRM_Pose == true)
            {
                m_oBaseCliente.Lock.Update_Date_Lock_Acces_CRM_Local();
            }
        }

        /// <summary>
        /// Returns true only when the event was raised and a handler set Completed. Checks run in
        /// order: minimal gap, then the immediate flag (fires at once and clears any pending
        /// request), then a pending request (fires only on ticks 5, 10 or 15), else the periodic
        /// tick 15. Example: a request left uncompleted on tick 15 becomes pending; ticks 1 to 4 of
        /// the next cycle are not in the list, and tick 5 retries.
        /// </summary>
        private bool Synchro_CRM()
        {
            int    v_Compteur_Tempo_Derniere_Synchro          = m_Compteur_Tempo_Derniere_Synchro_CRM;
            int    v_Nb_Tempo_Minimal                         = m_Nb_Tempo_Minimal;

            if (v_Compteur_Tempo_Derniere_Synchro < v_Nb_Tempo_Minimal)
            {
                  return false;
            }

            if (m_Declenchement_CRM_Eclair == true)
            {
                m_Declenchement_CRM_Eclair                    = false;
                m_Declenchement_CRM                           = false;
            }
            else if (m_Declenchement_CRM == true)
            {
                if (m_Liste_Blocage_CRM.Contains(m_Compteur_Tempo) == false)
                { return false; }
                m_Declenchement_CRM                           = false;
            }
            else
            {
                if (m_Compteur_Tempo != m_Tempo_Synchro_CRM) { return false; }
            }

            RequestEventArgs v_a                                = new RequestEventArgs();
            On_Declencheur_Synchro_CRM(v_a);
            if (v_a.Completed != true)
            {
                // An uncompleted request stays pending and its since-last counter keeps growing,
                // so only the retry list limits the next attempt.
                m_Declenchement_CRM                           = true;
                return false;
            }
            // Only a completed request restarts the minimal gap.
            m_Compteur_Tempo_Derniere_Synchro_CRM             = 0;
            return true;
        }

        /// <summary>
        /// Same decision as Synchro_CRM, with retry ticks 2, 7 and 12 and periodic tick 7; a
        /// request left uncompleted at tick 7 is retried at tick 12.
        /// </summary>
        private bool Synchro_Agenda()
        {
            int    v_Compteur_Tempo_Derniere_Synchro            = m_Compteur_Tempo_Derniere_Synchro_Agenda;
            int    v_Nb_Tempo_Minimal                           = m_Nb_Tempo_Minimal;

            if (v_Compteur_Tempo_Derniere_Synchro < v_Nb_Tempo_Minimal)
            {
                  return false;
            }

            if (m_Solo_Declenchement_Agenda == true)
            {
                m_Solo_Declenchement_Agenda                   = false;
                m_Declenchement_Agenda                        = false;
            }
            else if (m_Declenchement_Agenda == true)
            {
                if (m_Bloquage_Agenda.Contains(m_Compteur_Tempo) == false)
                { return false; }

                m_Declenchement_Agenda                        = false;
            }
            else
            {
                if (m_Compteur_Tempo != m_Tempo_Synchro_Agenda) { return false; }
            }

            RequestEventArgs v_a                                = new RequestEventArgs();
            On_Declencheur_Synchro_Agenda(v_a);
            if (v_a.Completed != true)
            {
                m_Declenchement_Agenda                        = true;
                return false;
            }
            m_Compteur_Tempo_Derniere_Synchro_Agenda          = 0;
            return true;
        }

        /// <summary>
        /// Same decision for Contact with retry ticks 1, 6 and 11; the periodic branch never fires
        /// while m_Tempo_Synchro_Contact is -1, so only the immediate flag or a pending retry reach
        /// the event.
        /// </summary>
        private bool Synchro_Contact()
        {
            int    v_Compteur_Tempo_Derniere_Synchro            = m_Compteur_Tempo_Derniere_Synchro_Contact;
            int    v_Nb_Tempo_Minimal                           = m_Nb_Tempo_Minimal;

            if (v_Compteur_Tempo_Derniere_Synchro < v_Nb_Tempo_Minimal)
            {
                  return false;
            }

            if (m_Solo_Declenchement_Contact == true)
            {
                m_Solo_Declenchement_Contact                  = false;
                m_Declenchement_Contact                       = false;
            }
            else if (m_Declenchement_Contact == true)
            {
                if (m_Bloquage_Contact.Contains(m_Compteur_Tempo) == false)
                { return false; }

                m_Declenchement_Contact                       = false;
            }
            else
            {
                if (m_Compteur_Tempo != m_Tempo_Synchro_Contact) { return false; }
            }

            RequestEventArgs v_a                                = new RequestEventArgs();
            On_Declencheur_Synchro_Contact(v_a);
            if (v_a.Completed != true)
            {
                m_Declenchement_Contact                       = true;
                return false;
            }
            m_Compteur_Tempo_Derniere_Synchro_Contact         = 0;
            return true;
        }

        /// <summary>
        /// Fin domaine asynchrone
        /// </summary>
        private void Traitement_RunWorkerCompleted(object sender, System.ComponentModel.RunWorkerCompletedEventArgs e)
        {
            // Raised through the synchronization context captured by RunWorkerAsync, so for a run
            // started from a tick it comes back on the dispatcher thread; restarts the timer,
            // creating a new one if Arreter cleared it.
            Demarrer_Timer();
        }

    }
}
