/*
 * Holds the shared context objects for a client session (localisation, global info, user settings,
 * user info, licence and an optional batch) and writes trace lines to a journal. The constructor
 * builds every object except the batch, which stays null until the Batch setter assigns one. Each
 * trace method first checks the ModeTrace flag of the current global info and does nothing when it
 * is off. When the flag is on, the method creates the journal if none exists yet, adds its own
 * prefix or indentation and hands the line to AjouterInfo.
 */
namespace ReflexClient.Common
{
    public class claBag
    {
        private CalreVo.Kernel.ClaLocalisation _local;

        private claGlobalInfo _globalInfo;

        private claUserGlobalSettings _userGlobalSettings;

        private claUserInfo _userInfo;

        private claUserLicence _userLicence;

        private claBatch _batch;

        /// <summary>
        /// Set only by CreateTraceJournal, either from the constructor or from the first trace call
        /// that finds it null; it stays null while trace mode is off.
        /// </summary>
        private CalreVo.Kernel.claJournal _traceJournal;

        public claBatch Batch
        {
            get
            {
                return _batch;
            }
            set
            {
                _batch = value;
            }
        }
        public CalreVo.Kernel.ClaLocalisation Local
        {
            get
            {
                return _local;
            }
            set
            {
                _local = value;
            }
        }
        public claUserGlobalSettings UserGlobalSettings
        {
            get
            {
                return _userGlobalSettings;
            }
            set
            {
                _userGlobalSettings = value;
            }
        }
        public claUserInfo UserInfo
        {
            get
            {
                return _userInfo;
            }
            set
            {
                _userInfo = value;
            }
        }
        public claGlobalInfo GlobalInfo
        {
            get
            {
                return _globalInfo;
            }
            set
            {
                _globalInfo = value;
            }
        }
        public claUserLicence UserLicence
        {
            get
            {
                return _userLicence;
            }
            set
            {
                _userLicence = value;
            }
        }

        public claBag(bool p_contexte_AdminReflexClient)
        {
            _local = new CalreVo.Kernel.ClaLocalisation();
            // Global info must exist before the user global settings on the next line, because
            // their constructor receives it; the admin-context flag is passed through unchanged.
            _globalInfo = new claGlobalInfo(p_contexte_AdminReflexClient);
            _userGlobalSettings = new claUserGlobalSettings(_globalInfo);
            _userInfo = new claUserInfo();
            _userLicence = new claUserLicence();
            // Creating the journal here is only a shortcut: ModeTrace is read again on every trace
            // call, so a journal is still created later if it is null then.
            if (_globalInfo.ModeTrace)
            {
                CreateTraceJournal();
            }
        }

        public void AddTraceSeparator()
        {
            if (_globalInfo.ModeTrace)
            {
                // The empty catch swallows any exception from creating or writing the journal, so
                // a tracing failure does not propagate to the caller.
                try
                {
                    if (_traceJournal == null)
                    {
                        CreateTraceJournal();
                    }
                    _traceJournal.AjouterInfo(new string('-', 80));
                }
                catch
                {
                }
            }
        }

        public void AddTrace(string p_msg, int p_retrait = 0)
        {
            if (_globalInfo.ModeTrace)
            {
                try
                {
                    if (_traceJournal == null)
                    {
                        CreateTraceJournal();
                    }
                    // Each indent level adds four spaces, so p_retrait 2 prefixes 8 spaces; zero
                    // or a negative value leaves the message as is.
                    if (p_retrait > 0)
                    {
                        p_msg = new string(' ', p_retrait * 4) + p_msg;
                    }
                    _traceJournal.AjouterInfo(p_msg);
                }
                catch
                {
                }
            }
        }

        public void AddTraceIn(string p_msg)
        {
            if (_globalInfo.ModeTrace)
            {
                try
                {
                    if (_traceJournal == null)
                    {
                        CreateTraceJournal();
                    }
                    // The "=> " prefix marks entry into a step; AddTraceOut writes the matching
                    // "<= " line.
                    _traceJournal.AjouterInfo("=> " + p_msg);
                }
                catch
                {
                }
            }
        }

        public void AddTraceOut(string p_msg)
        {
            if (_globalInfo.ModeTrace)
            {
                try
                {
                    if (_traceJournal == null)
                    {
                        CreateTraceJournal();
                    }
                    _traceJournal.AjouterInfo("<= " + p_msg);
                }
                catch
                {
                }
            }
        }

        private void CreateTraceJournal()
        {
            // The journal name is a fixed prefix followed by a string built from the current time,
            // so it depends on when the journal is first created.
            _traceJournal = new CalreVo.Kernel.claJournal("ReflexClientTrace" + CalreVo.Kernel.DateTimeTools.NowToFileNameString(), false);
        }
    }
}
