/*
 * Carries the options of a batch run: which synchronisation and consolidation steps are requested,
 * a CRM level and a login. It also owns the run's journal. The constructor opens the journal under
 * a fixed name, purges it, then writes a header with a separator, a blank line, the process
 * command line, the product version and the operating-system user name. All flags start false and
 * the CRM level starts at -1 until a caller sets them. The finalizer appends a closing line when
 * the garbage collector reclaims the object.
 */
using System;
using CalreVo.Kernel;

namespace ReflexClient.Common
{
    public class claBatch
    {
        private claJournal _journal;

        /// <summary>
        /// Starts empty and is filled only through the Login setter; the constructor's header logs
        /// Environment.UserName instead.
        /// </summary>
        private string _login = "";

        private bool _synchronisationCrm;

        private bool _synchronisationCrmErp;

        private bool _synchronisationCube;

        private bool _consolidationPhase1;

        private bool _consolidationPhase2;

        private bool _razSynchroCube;

        /// <summary>
        /// The default is -1 and the class never reads this value itself; callers decide what each
        /// level means.
        /// </summary>
        private short _synchronisationCrmLevel = -1;

        public short Synchronisation_CRM_Level
        {
            get
            {
                return _synchronisationCrmLevel;
            }
            set
            {
                _synchronisationCrmLevel = value;
            }
        }

        public bool Synchronisation_CRM_ERP
        {
            get
            {
                return _synchronisationCrmErp;
            }
            set
            {
                _synchronisationCrmErp = value;
            }
        }

        public string Login
        {
            get
            {
                return _login;
            }
            set
            {
                _login = value;
            }
        }

        public bool RAZ_Synchro_CUBE
        {
            get
            {
                return _razSynchroCube;
            }
            set
            {
                _razSynchroCube = value;
            }
        }

        public bool Synchronisation_CRM
        {
            get
            {
                return _synchronisationCrm;
            }
            set
            {
                _synchronisationCrm = value;
            }
        }

        public bool Synchronisation_CUBE
        {
            get
            {
                return _synchronisationCube;
            }
            set
            {
                _synchronisationCube = value;
            }
        }

        public bool Consolidation_Phase_1
        {
            get
            {
                return _consolidationPhase1;
            }
            set
            {
                _consolidationPhase1 = value;
            }
        }

        public bool Consolidation_Phase_2
        {
            get
            {
                return _consolidationPhase2;
            }
            set
            {
                _consolidationPhase2 = value;
            }
        }

        public claJournal Journal
        {
            get
            {
                return _journal;
            }
            set
            {
                _journal = value;
            }
        }

        public claBatch()
        {
            _journal = new claJournal("RAFRESH_BATCH", true);
            // The purge runs before any of this run's header lines are appended.
            _journal.PurgerJournal(3000);
            _journal.AjouterInfo(new string('-', 80));
            _journal.AjouterInfo("");
            // The command line and the OS account name let each run be told apart in a shared
            // journal.
            _journal.AjouterInfo("Commande : " + Environment.CommandLine);
            _journal.AjouterInfo("Version : " + claGlobalInfo.Version_Produit);
            _journal.AjouterInfo("Login : " + Environment.UserName);
        }

        /// <summary>
        /// The finalizer runs whenever the garbage collector reclaims the object, not at a fixed
        /// point. It writes to whatever journal the Journal property holds at that time, then drops
        /// the reference.
        /// </summary>
        ~claBatch()
        {
            _journal.AjouterInfo("\r\n:::::::::: Fermeture de l'application ::::::::::");
            _journal = null;
        }
    }
}
