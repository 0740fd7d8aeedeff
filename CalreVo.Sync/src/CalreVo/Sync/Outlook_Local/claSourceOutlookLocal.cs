/*
 * Drives a local Outlook instance through COM interop so a sync engine can read and change one
 * calendar folder and one contacts folder of a mail account. The caller builds it with an account,
 * and optionally a calendar. It then calls SeConnecter, which attaches to Outlook and opens the
 * calendar, and SetDatesHorizon before any event lookup. SetCurrentGroupeContact must come before
 * any contact operation. Event lookups restrict the calendar's items with filters and match on
 * GlobalAppointmentID; recurring series are expanded by computing dates, substituting moved
 * exceptions and fetching each occurrence. Conversions go through AgendaEventWriter, and most
 * public calls clear the shared Journal before appending their own and the converter's messages.
 */
using System;
using System.Diagnostics;
using System.Collections.Generic;
using Microsoft.Office.Interop.Outlook;
using System.Runtime.InteropServices;
using System.Globalization;
using System.Threading;
using CalreVo.Sync.General;
using System.Linq;
using Newtonsoft.Json;
namespace CalreVo.Sync.Outlook_Local
{
    /// <summary>
    /// Implémentation, pour Outlook en local, des interfaces de synchronisation d'agenda et de contacts
    /// </summary>
    public class claSourceOutlookLocal : ISourceSyncAgenda, ISourceSync, ISourceSyncContact
    {
        //https://msdn.microsoft.com/en-us/library/office/ff821905.aspx?f=255&MSPPError=-2147217396
        //https://msdn.microsoft.com/en-us/library/dd925799(v=office.12).aspx?f=255&MSPPError=-2147217396
        private const string ID_CALENDID = "http://schemas.microsoft.com/mapi/proptag/0x35E30102";
        internal const string SmtpAddressPropTag = "http://schemas.microsoft.com/mapi/proptag/0x39FE001E", EmailAddressPropTag = "http://schemas.microsoft.com/mapi/id/{00062004-0000-0000-C000-000000000046}/8084001F", binaryEntryIdPropTag = "http://schemas.microsoft.com/mapi/proptag/0x00410102";
        /// <summary>
        /// Separator character for DossiersRacineOutlookNonCompteEmail;
        /// RecupererListCompteMailOutlook builds that list with the same comma, written as a
        /// literal.
        /// </summary>
        public const char SEP_DOSSIERS_NON_COMPTE_EMAIL = ',';

        /// <summary>
        /// Pause in milliseconds that AjouterCategManquantes inserts after each category it adds to
        /// the store.
        /// </summary>
        private const int OUTLOOK_SURSIS_PERF_RELAI = 50;

        /// <summary>
        /// Shared Journal for the whole instance; nearly every public method clears it on entry, so
        /// it holds only the messages of the latest call, which MsgLog reads back.
        /// </summary>
        private Journal mLog;

        /// <summary>
        /// COM application object, set by ConnecterAppliOutlook either from the running instance or
        /// from a newly created one; every namespace, session and folder access goes through it.
        /// </summary>
        private Microsoft.Office.Interop.Outlook.Application mApplication;
        /// <summary>
        /// Set only by SeConnecter, to its result; VerifierConnecte throws while it is false, which
        /// blocks most calendar and contact operations until a connection succeeds.
        /// </summary>
        private bool mEstConnecte;
        /// <summary>
        /// Account being synchronised; it is passed by ref into AgendaEventWriter conversions, so
        /// those calls can assign a different instance to this field.
        /// </summary>
        internal claCompteMailOutlook CurrentEmailAccount;
        /// <summary>
        /// Calendar chosen by the caller; SeConnecter resolves its IdCalend to mFolderCalendActuel.
        /// It stays null with the contact-only constructor, and then no calendar folder is opened.
        /// </summary>
        private claCalend mCalendActuel;
        /// <summary>
        /// Calendar folder opened by SeConnecter; every event search and insertion works on its
        /// Items. If it is still null, those calls throw inside their try blocks and report
        /// failure.
        /// </summary>
        private Folder mFolderCalendActuel;
        private bool mLiaisonViaOutlook;
        /// <summary>
        /// This group and the folder below are set together by SetCurrentGroupeContact; contact
        /// methods return false while the group is null and log an error while the folder is null.
        /// </summary>
        private claGroupeContact mGroupeContactActuel;
        private Folder mFolderContactActuel;

        /// <summary>
        /// Two separate horizons, one for single events and one for recurring series.
        /// SetDatesHorizon only accepts UTC values at exactly midnight, and the filters add one day
        /// to each end bound.
        /// </summary>
        private DateTime mDateDebHorizonUtcNonRecur, mDateFinHorizonUtcNonRecur, mDateDebHorizonUtcRecur, mDateFinHorizonUtcRecur;
        /// <summary>
        /// False until SetDatesHorizon succeeds; while it is false, DatesHorizonSontDefinies logs
        /// and returns false, so lookups fail instead of filtering on default dates.
        /// </summary>
        private bool mDatesHorizonDefinies;
        /// <summary>
        /// Current culture's list separator, read once in the constructor. ModifierTypeEvt splits
        /// an item's category string on its first character and joins a new category with the whole
        /// string.
        /// </summary>
        private string mStrSeparListe;

        private bool mEnableTraceMode;
        /// <summary>
        /// Comma-separated names of top-level folders that RecupererListCompteMailOutlook could not
        /// match to any account's delivery store; the trailing comma is stripped after each
        /// listing.
        /// </summary>
        private string mDossiersRacineOutlookNonCompteEmail;


        /// <summary>
        /// Liste des catégories Outlook associées aux types d'événement
        /// </summary>
        private List<claCategOutlookLocal> mListeCateg;

        /// <summary>
        /// Adresse email du compte Outlook utilisé pour la synchro des contacts
        /// </summary>
        public string AdrEmailSync
        {
            // Both address properties return the same account's address; after the parameterless
            // constructor CurrentEmailAccount is null and reading either one throws.
            get { return this.CurrentEmailAccount.AdrEmail; }
        }

        /// <summary>
        /// Adresse email du compte Outlook utilisé pour la synchro des agendas
        /// </summary>
        public string AdrEmailCalend
        {
            get { return this.CurrentEmailAccount.AdrEmail; }
        }

        /// <summary>
        /// La trace actuelle de l'activité.
        /// A chaque appel, la trace courante est raz
        /// </summary>
        /// <returns></returns>
        public string MsgLog
        {
            get { return this.mLog.BuildReport(true, this.EnableTraceMode); }
        }
        /// <summary>
        /// Active la trace des durées d'exécution
        /// </summary>
        /// <returns></returns>
        public bool EnableTraceMode
        {
            get { return this.mEnableTraceMode; }
            set { this.mEnableTraceMode = value; }
        }

        public claCompteMailOutlook CompteEmailActuel
        {
            // Same field as CurrentEmailAccount; VerifierCompte and VerifierCompteEtCalend test
            // this property for null.
            get { return this.CurrentEmailAccount; }
        }

        public string DossiersRacineOutlookNonCompteEmail
        {
            get { return this.mDossiersRacineOutlookNonCompteEmail; }
            internal set { this.mDossiersRacineOutlookNonCompteEmail = value; }
        }

        /// <summary>
        /// Calend actuel
        /// </summary>
        /// <returns></returns>
        public claCalend CalendActuel
        {
            get { return this.mCalendActuel; }
        }

        /// <summary>
        /// Indique si la liaison avec le calendrier est distante
        /// </summary>
        /// <returns></returns>
        public bool LiaisonEstDistante
        {
            get { return this.mLiaisonViaOutlook; }
        }

        /// <summary>
        /// Liste des noms de catégories utilisées dans l'agenda outlook,
        /// servant à synchroniser les types d'événement principaux
        /// </summary>
        public List<claCategOutlookLocal> ListeCateg
        {
            get { return this.mListeCateg; }
            // Assigning a list replaces it wholesale; the coherence check and category creation
            // only run inside SeConnecter, so a list set afterwards is used as is.
            set { this.mListeCateg = value; }
        }

        /// <summary>
        /// Constructeur avec COntact et Agenda
        /// </summary>
        /// <param name="p_compteEmailConfig">Les compte email à synchroniser</param>
        /// <param name="p_calendConfig">Le calendrier à synchroniser</param>
        public claSourceOutlookLocal(claCompteMailOutlook p_compteEmailConfig, claCalend p_calendConfig)
            : this(p_compteEmailConfig)
        {
            // Chains through the one-argument constructor, which chains to the parameterless one,
            // so the log and defaults exist before the account and then the calendar are assigned;
            // a null calendar throws.
            this.mCalendActuel = p_calendConfig ?? throw new ArgumentNullException();

        }

        /// <summary>
        /// Constructeur avec uniquement Contact
        /// </summary>
        /// <param name="p_compteEmailConfig">Le compte email</param>
        public claSourceOutlookLocal(claCompteMailOutlook p_compteEmailConfig) 
            : this()
        {
            // A null account throws here; the parameterless constructor has already set up the
            // log, the list separator and the empty category list.
            this.CurrentEmailAccount = p_compteEmailConfig ?? throw new ArgumentNullException();
        }

        /// <summary>
        /// Constructeur sans param
        /// </summary>
        public claSourceOutlookLocal()
        {
            this.mLog = new Journal();
            this.mApplication = null;
            this.mEstConnecte = false;
            this.mLiaisonViaOutlook = false;
            this.mFolderCalendActuel = null;
            this.mGroupeContactActuel = null;
            this.mFolderContactActuel = null;
            this.mDatesHorizonDefinies = false;
            // Taken from the culture at construction time; a later change of CurrentCulture does
            // not affect how this instance splits or joins category strings.
            this.mStrSeparListe = CultureInfo.CurrentCulture.TextInfo.ListSeparator;
            this.EnableTraceMode = false;
            // Starts empty; with no categories configured, SeConnecter's coherence check passes,
            // no categories are created, and events are saved without one. Each entry ties an
            // event type to a category name, and GetCategoryName returns the first match.
            this.ListeCateg = new List<claCategOutlookLocal>();
            // Starts empty so RecupererListCompteMailOutlook can append unmatched folder names to
            // it.
            this.DossiersRacineOutlookNonCompteEmail = "";
            
        }

        /// <summary>
        /// Connexion à l'application Outlook et au calendrier courant
        /// </summary>
        /// <returns></returns>
        public bool SeConnecter(bool p_estModeInteractif)
        {
            String v_msgLog;
            bool v_reussiAgenda = false;
            // Cleared first so that MsgLog read after a connection attempt shows only this
            // attempt's messages.
            this.mLog.Clear();
            this.mLog.Add(LogLevel.EffacerApresSync, StringTable.sj(3449));
            // Outlook must be reached first; if that fails, nothing below runs and the instance is
            // left disconnected.
            v_reussiAgenda = this.ConnecterAppliOutlook();
            if (v_reussiAgenda)
            {
                // Without a configured calendar (contact-only constructor), success depends only
                // on reaching the Outlook application.
                if (this.mCalendActuel != null)
                {
                    try
                    {
                        // Opening the configured calendar by its id can throw. Connection then
                        // fails, but the category check below still runs.
                        Folder v_folderCalend = (Microsoft.Office.Interop.Outlook.Folder)this.mApplication.GetNamespace("MAPI").GetFolderFromID(this.mCalendActuel.IdCalend, Type.Missing);
                        this.mFolderCalendActuel = v_folderCalend;
                    }
                    catch (System.Exception v_ex)
                    {
                        v_reussiAgenda = false;
                        v_msgLog = "[SeConnecter-Exception:" + v_ex.Message;
                        this.mLog.Add(LogLevel.ErreurControleable, v_msgLog);
                    }
                    // Duplicate category names or duplicate event types in ListeCateg also make
                    // the connection fail, even when the calendar folder opened.
                    if (!this.ListeCategEstCoherente())
                    {
                        v_reussiAgenda = false;
                        v_msgLog = "[SeConnecter-]->Appel à 'ModifierAppelHorizonLocal' non réussi)";
                        this.mLog.Add(LogLevel.ErreurControleable, v_msgLog);
                    }



                    // Missing categories are created only when some are configured and the folder
                    // actually opened, because they are added to that folder's store.
                    if (this.ListeCateg.Count > 0 && this.mFolderCalendActuel != null)
                    {
                        this.AjouterCategManquantes();
                    }
                }

            }
            // Stored so that VerifierConnecte in later calls reflects this attempt; a failed
            // reconnection turns a previously connected instance back to disconnected.
            this.mEstConnecte = v_reussiAgenda;
            return v_reussiAgenda;
        }

        public bool SetDatesHorizon(DateTime p_dateDebHorizonUtcNonRecur, DateTime p_dateFinHorizonUtcNonRecur, DateTime p_dateDebHorizonUtcRecur, DateTime p_dateFinHorizonUtcRecur)
        {
            // All four bounds must be of kind UTC; a Local or Unspecified value throws instead of
            // being converted.
            if (p_dateDebHorizonUtcNonRecur.Kind != DateTimeKind.Utc || p_dateFinHorizonUtcNonRecur.Kind != DateTimeKind.Utc || p_dateDebHorizonUtcRecur.Kind != DateTimeKind.Utc || p_dateFinHorizonUtcRecur.Kind != DateTimeKind.Utc)
            {
                throw new ArgumentException(StringTable.sj(3091));
            }
            // Each bound must be exactly midnight. A value at 08:30 UTC has TimeOfDay.TotalSeconds
            // of 30600 and is rejected. The end bounds are kept as the start of the last day, and
            // the filters add one day to include it.
            if (p_dateDebHorizonUtcNonRecur.TimeOfDay.TotalSeconds > 0d || p_dateFinHorizonUtcNonRecur.TimeOfDay.TotalSeconds > 0d 
                || p_dateDebHorizonUtcRecur.TimeOfDay.TotalSeconds > 0d || p_dateFinHorizonUtcRecur.TimeOfDay.TotalSeconds > 0d)
            {
                throw new ArgumentException(StringTable.sj(3157));
            }
            this.mDateDebHorizonUtcNonRecur = p_dateDebHorizonUtcNonRecur;
            this.mDateFinHorizonUtcNonRecur = p_dateFinHorizonUtcNonRecur;
            this.mDateDebHorizonUtcRecur = p_dateDebHorizonUtcRecur;
            this.mDateFinHorizonUtcRecur = p_dateFinHorizonUtcRecur;
            this.mDatesHorizonDefinies = true;
            // Never returns false: invalid input throws, and valid input replaces all four bounds
            // together.
            return true;
        }

        /// <summary>
        /// Looks the event up by uid alone through TryFindByIcalUid, so a single event is searched
        /// over the whole non-recurring horizon, and then converts it. An empty uid throws, and an
        /// unset horizon returns false.
        /// </summary>
        public bool RecupererEvtByIcalUid(string p_icalUid,out CalendarEvent p_ret_claEvt)
        {
            bool v_reussi = false;
            AgendaEventWriter v_conv;
            Microsoft.Office.Interop.Outlook.AppointmentItem v_evenement;
            p_ret_claEvt = null;
            this.mLog.Clear();
            v_conv = new AgendaEventWriter(this.CurrentEmailAccount, this.mApplication);
            if (string.IsNullOrEmpty(p_icalUid))
            {
                throw new ArgumentNullException();
            }
            if (!this.DatesHorizonSontDefinies())
            {
                return v_reussi;
            }
            try
            {
                if (this.TryFindByIcalUid(p_icalUid,out v_evenement))
                {
                    // A null occurrence date and a false all-day flag are passed, the same way
                    // single events are read while listing; a failed conversion resets the output
                    // to null.
                    bool v_estConvOk = v_conv.TryReadEvent(ref this.CurrentEmailAccount, v_evenement, v_evenement.GlobalAppointmentID, out p_ret_claEvt, null, false);
                    this.mLog += v_conv.Log;
                    if (v_estConvOk==true)
                    {
                        v_reussi = true;
                    }
                    else
                    {
                        v_reussi = false;
                        p_ret_claEvt = null;
                    }
                }
            }
            catch (System.Exception v_ex)
            {
                v_reussi = false;
                mLog.Add(LogLevel.ErreurControleable, ("[RecupererEvtByIcalUid->Exception:" + v_ex.Message));
            }
            return v_reussi;
        }

        /// <summary>
        /// Récupère la liste des événements depuis la source, d'un coup, dans l'
        /// interval permis.
        /// </summary>
        /// <param name="p_rechRecur">Si True les récurents sont recherchés, sinon c'est juste les non récurent qui le sont</param>
        /// <param name="p_ret_listEvt">La liste des événements pour la période indiquée</param>
        /// <returns>Réussit ou non</returns>
        public bool RecupererListEvt(bool p_rechRecur, out List<CalendarEvent> p_ret_listEvt,out int p_ret_nbErrConv)
        {
            // Gathers single events and, on request, expanded recurring occurrences within their
            // horizons, and reports how many items failed to convert.
            bool v_reussiNonRecur,v_reussiRecur,v_reussi=false;
            List<CalendarEvent> v_listNonRecur=null, v_listRecur=null;
            int v_nbErrConvNonRecur,v_nbErrConvRecur;
            p_ret_listEvt = new List<CalendarEvent>();
            p_ret_nbErrConv = 0;
            v_nbErrConvNonRecur = 0;
            v_nbErrConvRecur = 0;
            v_reussiNonRecur = false;
            v_reussiRecur = false;
            this.mLog.Clear();
            try
            {
                // Connection and configuration checks throw; here their messages are caught and
                // turned into a false result, unlike the event-writing methods, where they
                // propagate.
                this.VerifierConnecte();
                this.VerifierCompteEtCalend();
            }
            catch (System.Exception v_ex)
            {
                this.mLog.Add(LogLevel.ErreurControleable, v_ex.Message);
                return false;
            }
            if (!this.DatesHorizonSontDefinies())
            {
                return false;
            }
            // Recurring series are read only after single events succeed, and only when asked. If
            // single events fail, or recurrence is requested and fails, the result is false with
            // an empty list. Otherwise the lists are concatenated, single events first, and the
            // error counts are added.
            v_reussiNonRecur = this.RecupererLevenementNonrecur(out v_listNonRecur, out v_nbErrConvNonRecur);
            if (v_reussiNonRecur && p_rechRecur)
            {
                v_reussiRecur = this.RecupererLevenementRecur(out v_listRecur, out v_nbErrConvRecur);
            }
            if (v_reussiNonRecur && p_rechRecur && v_reussiRecur)
            {
                p_ret_listEvt.Clear();
                // The Clear acts on the list created at entry; Concat then builds a new list that
                // replaces it.
                p_ret_listEvt = p_ret_listEvt.Concat(v_listNonRecur).Concat(v_listRecur).ToList<CalendarEvent>();
                p_ret_nbErrConv = v_nbErrConvNonRecur + v_nbErrConvRecur;
                v_reussi = true;
            }
            else if (v_reussiNonRecur && !p_rechRecur)
            {
                p_ret_listEvt = v_listNonRecur;
                p_ret_nbErrConv = v_nbErrConvNonRecur;
                v_reussi = true;
            }

            return v_reussi;
        }

        /// <summary>
        /// Restricts the calendar to the non-recurring horizon filter and converts each match. A
        /// conversion failure only raises the count; a COM exception stops the scan and returns
        /// false, and RecupererListEvt then ignores the partial list.
        /// </summary>
        private bool RecupererLevenementNonrecur(out List<CalendarEvent> p_ret_list,out int p_ret_nbErrConv)
        {
            int v_numItem;
            bool v_reussi=false;
            p_ret_list = new List<CalendarEvent>();
            p_ret_nbErrConv = 0;
            string v_filtre = this.ConstruireFiltreNonrecur();
            try
            {
                // Restrict lets Outlook select the items matching the filter string; if the
                // calendar folder was never opened this throws and the method returns false.
                Items v_restrItems = this.mFolderCalendActuel.Items.Restrict(v_filtre);
                Microsoft.Office.Interop.Outlook.AppointmentItem v_appointItem;
                // Outlook collections are 1-based, so the loop runs from 1 to Count inclusive.
                for (v_numItem = 1; v_numItem <= v_restrItems.Count; v_numItem++)
                {
                    v_appointItem = (Microsoft.Office.Interop.Outlook.AppointmentItem)v_restrItems[v_numItem];
                    this.ConvOutClaEvtEtAjouterEvtOuListeErr(v_appointItem, v_appointItem.GlobalAppointmentID, ref p_ret_list, ref p_ret_nbErrConv);
                }
                v_reussi = true;
            }
            catch (System.Exception v_ex)
            {
                v_reussi = false;
                this.mLog.Add(LogLevel.ErreurControleable, "[RecupererLevenementNonrecur->" + v_ex.Message);                
            }
            return v_reussi;
        }

        /// <summary>
        /// For each recurring master selected by ConstruireFiltreRecur, expands occurrences up to
        /// one day past the local end bound, keeps those that overlap the recurring horizon, and
        /// converts each. Each one is tagged with the master's GlobalAppointmentID, its original
        /// UTC date and the master's all-day flag.
        /// </summary>
        private bool RecupererLevenementRecur(out List<CalendarEvent> p_ret_list,out int p_ret_nbErrConv)
        {
            int v_numItem;
            bool v_reussi = false;
            p_ret_list = new List<CalendarEvent>();
            p_ret_nbErrConv = 0;
            // Bounds are converted once to local wall-clock time for the timed-occurrence test.
            // Example: in a UTC+2 zone an end bound at 00:00 UTC becomes 02:00 local, and the test
            // then accepts starts before 02:00 local on the following day.
            DateTime v_debutHorizonLocal = TimeZoneInfo.ConvertTimeFromUtc(mDateDebHorizonUtcRecur, TimeZoneInfo.Local);
            DateTime v_finHorizonLocal = TimeZoneInfo.ConvertTimeFromUtc(mDateFinHorizonUtcRecur, TimeZoneInfo.Local);
            string v_filtre = this.ConstruireFiltreRecur();
            try
            {
                Items v_restrItems = this.mFolderCalendActuel.Items.Restrict(v_filtre);
                for (v_numItem = 1; v_numItem <= v_restrItems.Count; v_numItem++)
                {
                    
                    Microsoft.Office.Interop.Outlook.AppointmentItem v_appointItem = (Microsoft.Office.Interop.Outlook.AppointmentItem)v_restrItems[v_numItem];
                    // The expansion end is the same local end bound plus one day used as the
                    // test's upper limit, so every occurrence that could pass the test has been
                    // computed.
                    this.RecupererOccurrencesDansHorizon(v_appointItem, v_finHorizonLocal.AddDays(1.0), out List<Tuple<AppointmentItem, DateTime>> v_occurrences);
                    foreach (Tuple<AppointmentItem, DateTime> v_tuple in v_occurrences)
                    {
                        AppointmentItem v_occur = v_tuple.Item1;
                        bool v_dansHorizon;
                        // All-day occurrences are tested against the recurring UTC bounds used
                        // as wall-clock values. Timed occurrences are tested against the recurring
                        // horizon converted to local time. Both ends are exclusive overlap tests,
                        // and the end gets one extra day.
                        if (v_occur.AllDayEvent)
                        {
                            // Example: a recurring end bound at 00:00 UTC on day D accepts an
                            // all-day occurrence starting at 00:00 on D, since that start is
                            // before 00:00 on D+1.
                            v_dansHorizon = v_occur.Start < this.mDateFinHorizonUtcRecur.AddDays(1.0) && v_occur.End > this.mDateDebHorizonUtcRecur;
                        }
                        else
                        {
                            v_dansHorizon = v_occur.Start < v_finHorizonLocal.AddDays(1.0) && v_occur.End > v_debutHorizonLocal;
                        }
                        if (v_dansHorizon)
                        {
                            // The master's id is passed, not the occurrence's; the original UTC
                            // date in Item2 is the same value that RecupererEvtRecurParUid later
                            // compares with the date decoded from a recurring uid.
                            this.ConvOutClaEvtEtAjouterEvtOuListeErr(v_occur, v_appointItem.GlobalAppointmentID, ref p_ret_list, ref p_ret_nbErrConv, v_tuple.Item2, v_appointItem.AllDayEvent);
                        }
                    }
                }
                v_reussi = true;
            }
            catch (System.Exception v_ex)
            {
                v_reussi = false;
                this.mLog.Add(LogLevel.ErreurControleable, "[RecupererEvtRecur->" + v_ex.Message);
            }
            return v_reussi;
        }

        /// <summary>
        /// Voir specs dans l'interface
        /// </summary>
        /// <param name="p_evt"></param>
        /// <returns></returns>
        public bool AjouterEvt(ref CalendarEvent p_evt,bool p_envMailPartic)
        {
            // Creates a new appointment in the current calendar from p_evt, assigns its category,
            // saves it, optionally sends it, and writes its GlobalAppointmentID back into
            // p_evt.ICalUid.
            bool v_reussi = false;
            AgendaEventWriter v_conv;
            AppointmentItem v_appointmentItemAAdd;
            string v_nomCateg;
            this.mLog.Clear();
            // Connection and configuration checks throw out of this method instead of returning
            // false.
            this.VerifierConnecte();
            this.VerifierCompteEtCalend();
            v_conv = new AgendaEventWriter(this.CurrentEmailAccount, this.mApplication);
            try
            {
                // The new item exists only in memory until Save below, so every early return
                // leaves nothing stored in the calendar.
                v_appointmentItemAAdd = (Microsoft.Office.Interop.Outlook.AppointmentItem)this.mFolderCalendActuel.Items.Add(Type.Missing);
            }
            catch (System.Exception v_ex)
            {
                v_reussi = false;
                this.mLog.Add(LogLevel.ErreurControleable, StringTable.sj(648) + v_ex.Message);
                return v_reussi;
            }
            bool v_convOk = v_conv.ApplyToAppointment(ref this.CurrentEmailAccount, ref p_evt, ref v_appointmentItemAAdd);
            // Reminders are turned off for events whose UTC start has already passed; this runs
            // before the conversion result is checked, on the unsaved item.
            if (v_appointmentItemAAdd.StartUTC < DateTime.UtcNow)
            {
                v_appointmentItemAAdd.ReminderSet = false;
            }
            if (!v_convOk)
            {
                v_reussi = false;
                this.mLog += v_conv.Log;
                return v_reussi;
            }
            // Categories are applied only when some are configured; a type with no configured
            // category is logged as an error, but the event is still saved without one.
            if (this.ListeCateg.Count > 0)
            {
                v_nomCateg = this.GetCategoryName(p_evt.TypeEvt);
                if (string.IsNullOrEmpty(v_nomCateg))
                {
                    this.mLog.Add(LogLevel.ErreurControleable, StringTable.sj(554));
                }
                else
                {
                    v_appointmentItemAAdd.Categories = v_nomCateg;
                }
            }
            try
            {
                // Save runs before the optional Send. ICalUid is read back only after both
                // succeed, so if Send throws, the item stays saved, p_evt keeps its previous
                // ICalUid, and false is returned.
                v_appointmentItemAAdd.Save();
                if (p_envMailPartic)
                {
                    v_appointmentItemAAdd.Send();
                }
                p_evt.ICalUid = v_appointmentItemAAdd.GlobalAppointmentID;
                v_reussi = true;
            }
            catch (System.Exception v_ex)
            {
                v_reussi = false;
                this.mLog.Add(LogLevel.ErreurControleable, StringTable.sj(627) + v_ex.Message);
            }
            return v_reussi;
        }

        /// <summary>
        /// Deletes a single event found by uid within the non-recurring horizon, optionally
        /// cancelling the meeting first. An empty uid is logged and throws, recurring ids (per
        /// CalendarEvent.EstRecurrentParId) are refused with false, and an event not found is
        /// logged at EffacerApresSync level and returns false.
        /// </summary>
        public bool SupprimerEvt(string p_icalUIDOutlookEvt,bool p_envMailPartic)
        {
            bool v_reussi = false;
            this.mLog.Clear();
            this.VerifierConnecte();
            this.VerifierCompteEtCalend();
            AppointmentItem v_evenement;
            if (string.IsNullOrEmpty(p_icalUIDOutlookEvt))
            {
                string v_log = "[SupprimerEvt-p_icalUIDOutlookEvt null ou vide]";
                this.mLog.Add(LogLevel.ErreurControleable, v_log);
                throw new ArgumentNullException(v_log);
            }
            if (!this.DatesHorizonSontDefinies())
            {
                return v_reussi;
            }
            if (CalendarEvent.EstRecurrentParId(p_icalUIDOutlookEvt))
            {
                this.mLog.Add(LogLevel.ErreurControleable, "[SupprimerEvt-Evt recurrent non suppr]");
                return v_reussi;
            }
            if (this.TryFindByIcalUid(p_icalUIDOutlookEvt, out v_evenement))
            {
                // When participants are to be told, the meeting is marked cancelled, saved and
                // sent before deletion; a failure there is only logged and Delete still runs, so
                // the result reflects Delete alone.
                if (this.DoitEnvoyerAuxParticipants(p_envMailPartic, ref v_evenement))
                {
                    try
                    {
                        v_evenement.MeetingStatus = OlMeetingStatus.olMeetingCanceled;
                        v_evenement.Save();
                        v_evenement.Send();
                    }
                    catch (System.Exception v_ex)
                    {
                        this.mLog.Add(LogLevel.ErreurControleable, "[SupprEvt-Préav annul Réu ctxt Exc]" + v_ex.Message);
                    }
                }
                try
                {
                    v_evenement.Delete();
                    v_reussi = true;
                }
                catch (System.Exception v_ex)
                {                    
                    this.mLog.Add(LogLevel.ErreurControleable, "[SupprEvt-Exc]" + v_ex.Message);                    
                }
            }
           else
            {
                this.mLog.Add(LogLevel.EffacerApresSync, "[SupprHvt-Evt non trouvé]");
            }


            return v_reussi;
        }

        /// <summary>
        /// Builds the account list by pairing each top-level MAPI folder with the account whose
        /// delivery store has the same StoreID, keeping the account's SMTP address and the folder's
        /// EntryID. It returns true or throws: a failure outside the per-item handlers is logged
        /// and rethrown as a new exception carrying only the message.
        /// </summary>
        public bool RecupererListCompteMailOutlook(out List<claCompteMailOutlook> p_ret_listCompteMail)
        {
            Account v_account;
            List<Account> v_listAccount;
            bool v_reussi = false;
            this.mLog.Clear();
            v_listAccount = new List<Account>();
            this.VerifierConnecte();
            p_ret_listCompteMail = new List<claCompteMailOutlook>();
            try
            {
                int v_numAccount;

                // Accounts is 1-based, and its Count is read through the session again on every
                // pass.
                for (v_numAccount = 1; v_numAccount <= this.mApplication.Session.Accounts.Count; v_numAccount++)
                {
                    v_account = null;
                    try
                    {
                        v_account = (Account)this.mApplication.Session.Accounts[v_numAccount];
                        // Reading StoreID is what filters accounts: one whose delivery store
                        // cannot be reached throws, is logged, and is left out of the candidates.
                        var v_id = v_account.DeliveryStore.StoreID;
                        v_listAccount.Add(v_account);
                    }
                    catch (System.Exception v_ex)
                    {
                        this.mLog.Add(LogLevel.EffacerApresSync, "[RecupListCompteMailOutlook->" + v_ex.Message);
                    }
                }

                foreach (Folder v_folder in this.mApplication.GetNamespace("MAPI").Folders)
                {
                    Account v_actImage = null;
                    try
                    {
                         // Store ids are compared by exact string equality; if reading a store id
                         // throws, the folder is treated as unmatched.
                         v_actImage = v_listAccount.Find((Account v_accountAcChercher) => v_accountAcChercher.DeliveryStore.StoreID == v_folder.Store.StoreID);
                    }
                    catch (System.Exception v_ex)
                    {
                        this.mLog.Add(LogLevel.EffacerApresSync, ("[RecupListCompteMail- No Store->" + v_ex.Message));
                        v_actImage = null;
                    }
                    if (v_actImage == null)
                    {
                        this.mLog.Add(LogLevel.EffacerApresSync, "RecupListCompteMail->else dossier '" + v_folder.Name + "' considéré comme Spam (pas assoc avec Delivery Store).");
                        // Each unmatched name is appended with a trailing comma, and the last
                        // comma is removed after the loop. Example: unmatched folders X and Y give
                        // "X,Y," and then "X,Y".
                        this.DossiersRacineOutlookNonCompteEmail = this.DossiersRacineOutlookNonCompteEmail + v_folder.Name + ",";
                        continue;
                    }
                   
                    p_ret_listCompteMail.Add(new claCompteMailOutlook(v_actImage.SmtpAddress, v_folder.EntryID));
                }
                if (!string.IsNullOrEmpty(this.DossiersRacineOutlookNonCompteEmail))
                {
                    this.DossiersRacineOutlookNonCompteEmail = this.DossiersRacineOutlookNonCompteEmail.Remove(this.DossiersRacineOutlookNonCompteEmail.Length - 1);
                }
                v_reussi = true;
            }
            catch (System.Exception v_ex)
            {
                this.mLog.Add(LogLevel.ErreurControleable, ("[RecupListCompteOutlook-Exc->" + v_ex.Message));
                throw new System.Exception("[RecupListCompteOutlook-Exc->" + v_ex.Message);
            }
            return v_reussi;
        }

        /// <summary>
        /// Retourne la liste des agendas d'une messagerie Outlook locale donnée
        /// </summary>
        /// <param name="p_idMailbox"></param>
        /// <returns></returns>
        public List<claCalend> RecupererListCalend(string p_idMailbox)
        {
            // Lists every appointment folder under a mailbox root, flagging those that are some
            // account's default calendar as principal.
            List<claCalend> v_retListCalend;
            List<string> v_listIdCalendParDefaut;
            string v_idPremCalend;
            Microsoft.Office.Interop.Outlook.MAPIFolder v_defaultAgendaFolder;

            this.mLog.Clear();
            v_retListCalend = new List<claCalend>();
            v_listIdCalendParDefaut = new List<string>();
            v_idPremCalend = "";
            this.VerifierConnecte();
            // Default calendar EntryIDs of all accounts decide which found calendars are
            // principal; RecupListIdCalendParDefaut throws if any account's default calendar
            // cannot be read.
            v_listIdCalendParDefaut = this.RecupListIdCalendParDefaut();
            // The id read from the mailbox store stops the recursive walk from descending below
            // the folder with that EntryID; a failure to read it throws.
            v_idPremCalend = this.RecupererIdAgendaMailboxActif(p_idMailbox);
            // The mailbox root is opened by its EntryID; an unknown p_idMailbox makes this throw
            // out of the method.
            v_defaultAgendaFolder = this.mApplication.GetNamespace("MAPI").GetFolderFromID(p_idMailbox, Type.Missing);
            // An empty result is logged and thrown; a list with no principal calendar is only
            // logged.
            this.RechRecursCalendRecur(ref v_retListCalend, v_defaultAgendaFolder.Folders, v_defaultAgendaFolder.EntryID, ref v_idPremCalend, ref v_listIdCalendParDefaut);
            if (v_retListCalend.Count<=0)
            {
                this.mLog.Add(LogLevel.ErreurControleable, "[RecListCalend-Aucun Calend trouvé]");
                throw new System.Exception("[RecListCalend-Aucun Calend trouvé]");
            }
            if (!v_retListCalend.Exists((claCalend v_calend) => v_calend.EstPrincipal))
            {
                this.mLog.Add(LogLevel.EffacerApresSync, StringTable.sj(1822));
            }
            return v_retListCalend;
            
        }

        /// <summary>
        /// Changes the subject of an event found by uid near its UTC start, saves it, and sends it
        /// when DoitEnvoyerAuxParticipants agrees. An empty uid or title throws, and a non-UTC date
        /// returns false. With EnableTraceMode, each phase and the whole call are timed into the
        /// log.
        /// </summary>
        public bool ModifierTitreEvt(string p_icalUIDOutlookEvt, DateTime p_dateDebUtc,string p_nouveauTitre, bool p_envMailPartic)
        {
            bool v_reussi=false;
            Stopwatch v_chronoFnct,v_chronoTemp;
            v_chronoFnct = new Stopwatch();
            v_chronoTemp = new Stopwatch();
            if (EnableTraceMode)
            {
                v_chronoFnct.Start();
            }
            this.mLog.Clear();

            if (string.IsNullOrEmpty(p_icalUIDOutlookEvt) || (string.IsNullOrEmpty(p_nouveauTitre)))
            {
                throw new ArgumentNullException();
            }
            if (p_dateDebUtc.Kind!=DateTimeKind.Utc)
            {
                this.mLog.Add(LogLevel.EffacerApresSync, "[ModifierTitreEvt-p_dateDebLocale.kind non UTC]");
                return v_reussi;
            }
            try
            {
                if (EnableTraceMode)
                {
                    v_chronoTemp.Start();
                }
                // For a single event, the start date narrows the search to a window from one day
                // before to one day after; for a recurring id, the date encoded in the uid is used
                // instead.
                bool v_evtTrouve = this.TryFindByUidAndDate(p_icalUIDOutlookEvt, p_dateDebUtc, out AppointmentItem v_evt);
                if (EnableTraceMode)
                {
                    // TracerChrono stops, logs and resets the stopwatch, so it has to be started
                    // again before each timed phase, as done below.
                    this.TracerChrono(v_chronoTemp, StringTable.sj(1711));
                }
                if (v_evtTrouve)
                {
                    v_evt.Subject = p_nouveauTitre;
                    if (EnableTraceMode)
                    {
                        v_chronoTemp.Start();
                    }
                    v_evt.Save();
                    if (EnableTraceMode)
                    {
                        this.TracerChrono(v_chronoTemp, StringTable.sj(1772));
                    }
                    if (EnableTraceMode)
                    {
                        v_chronoTemp.Start();
                    }
                    if (this.DoitEnvoyerAuxParticipants(p_envMailPartic, ref v_evt))
                    {
                        v_evt.Send();
                    }
                    if (EnableTraceMode)
                    {
                        this.TracerChrono(v_chronoTemp, StringTable.sj(1748));
                    }
                    v_reussi = true;
                }
                else
                {
                    this.mLog.Add(LogLevel.ErreurControleable, "[ModifierTitreEvt-Un seul Evt a trouver = false]");
                }
            }
            catch (System.Exception v_ex)
            {
                v_reussi = false;
                this.mLog.Add(LogLevel.ErreurControleable, "[ModifierTitreEvt-Exception:'"+v_ex.Message);
                // Leaves the phase stopwatch zeroed; the whole-call stopwatch keeps running and is
                // still reported below.
                v_chronoTemp.Stop();
                v_chronoTemp.Reset();
            }
            if (EnableTraceMode)
            {
                this.TracerChrono(v_chronoFnct, StringTable.sj(1436));
            }
            return v_reussi;
        }

        /// <summary>
        /// Same flow as ModifierTitreEvt for the body text, without timing: an empty uid or text
        /// throws, a non-UTC date returns false, and an event not found is logged and returns
        /// false.
        /// </summary>
        public bool ModifierDescriptionEvt(string p_icalUIDOutlookEvt, DateTime p_dateDebUtc, string p_nouvelleDescription, bool p_envMailPartic)
        {
            bool v_reussi = false;
            this.mLog.Clear();

            if (string.IsNullOrEmpty(p_icalUIDOutlookEvt) || (string.IsNullOrEmpty(p_nouvelleDescription)))
            {
                throw new ArgumentNullException();
            }
            if (p_dateDebUtc.Kind!=DateTimeKind.Utc)
            {
                this.mLog.Add(LogLevel.EffacerApresSync, "[ModifDesc-p_dateDebLocale non utc]");
                return v_reussi;
            }
            try
            {
                if (this.TryFindByUidAndDate(p_icalUIDOutlookEvt, p_dateDebUtc, out AppointmentItem v_evt))
                {
                    v_evt.Body = p_nouvelleDescription;
                    v_evt.Save();
                    if (this.DoitEnvoyerAuxParticipants(p_envMailPartic, ref v_evt))
                    {
                        v_evt.Send();
                    }
                    v_reussi = true;
                }
                else
                {
                    this.mLog.Add(LogLevel.ErreurControleable, "[ModifDesc-Bien un evt trouvé = false]");
                }

            }
            catch(System.Exception v_ex)
            {
                v_reussi = false;
                this.mLog.Add(LogLevel.ErreurControleable, "[ModifDecs-ctxtExcet:" + v_ex.Message);
            }
            return v_reussi;
        }

        public bool ModifierLieuEvt(string p_icalUIDOutlookEvt, DateTime p_dateDebUtc, string p_nouveauLieu, bool p_envMailPartic)
        {
            bool v_reussi = false;
            this.mLog.Clear();
            // Unlike title and description, an empty location is accepted, so a location can be
            // cleared; only null throws.
            if (string.IsNullOrEmpty(p_icalUIDOutlookEvt) || (p_nouveauLieu == null))
            {
                throw new ArgumentNullException();
            }
            if (p_dateDebUtc.Kind!=DateTimeKind.Utc)
            {
                this.mLog.Add(LogLevel.EffacerApresSync, "[ModifierLieuEvt-p_dateDebLocale != Utc]");
                return v_reussi;
            }
            try
            {
                if (this.TryFindByUidAndDate(p_icalUIDOutlookEvt, p_dateDebUtc, out AppointmentItem v_evt))
                {
                    v_evt.Location = p_nouveauLieu;
                    v_evt.Save();
                    if (this.DoitEnvoyerAuxParticipants(p_envMailPartic, ref v_evt))
                    {
                        v_evt.Send();
                    }
                    v_reussi = true;
                }
                else
                {
                    this.mLog.Add(LogLevel.ErreurControleable, "[ModifierLieu-Bien un seul evt trouvé = false]");
                }
            }
            catch(System.Exception v_ex)
            {
                v_reussi = false;
                this.mLog.Add(LogLevel.ErreurControleable, "[ModifierLieu-ctxt exception:'"+v_ex.Message);
            }
            return v_reussi;
        }

        /// <summary>
        /// Finds the event by uid alone, so single events are searched over the whole non-recurring
        /// horizon. It rewrites start, end and the all-day flag through SetAppointmentTimes, then
        /// saves and optionally sends. An empty ICalUid throws.
        /// </summary>
        public bool ModifierDatesDebFinEvt(CalendarEvent p_evtModifiee,bool p_envMailPartic)
        {
            bool v_reussi = false;
            AgendaEventWriter v_conv = new AgendaEventWriter(this.CurrentEmailAccount, this.mApplication);
            this.mLog.Clear();
            if (string.IsNullOrEmpty(p_evtModifiee.ICalUid))
            {
                throw new ArgumentNullException();
            }
            if (!this.DatesHorizonSontDefinies())
            {
                return v_reussi;
            }
            try
            {
                if (this.TryFindByIcalUid(p_evtModifiee.ICalUid, out AppointmentItem v_evt))
                {
                    v_conv.SetAppointmentTimes(ref v_evt, p_evtModifiee.TouteJournee, p_evtModifiee.DateDebUtc, p_evtModifiee.DateFinUtc);
                    v_evt.Save();
                    if (this.DoitEnvoyerAuxParticipants(p_envMailPartic, ref v_evt))
                    {
                        v_evt.Send();
                    }
                    v_reussi = true;
                }
                else
                {
                    this.mLog.Add(LogLevel.ErreurControleable, ("[ModifierDatDebFinEvt->Evt non trouvé));"));
                }
            }
            catch (System.Exception v_ex)
            {
                v_reussi = false;
                this.mLog.Add(LogLevel.ErreurControleable, ("[ModifDatDebFinEvt->Exc ctxt :" + v_ex.Message));
            }
            return v_reussi;
        }

        /// <summary>
        /// Replies to a meeting on behalf of the synced account. The account must be among the
        /// event's resolved recipients, and the status must map to an Outlook meeting response. The
        /// reply comes from Respond with its no-dialog flag set, is saved, and is sent only when
        /// p_envMailPartic is true.
        /// </summary>
        public bool ModifierStatutReponseUserSync(string p_icalUID, eAgendaReponse p_nouvStatutReponsePartic,bool p_envMailPartic)
        {
            bool v_reussi = false;
            string v_log = "";
            this.mLog.Clear();
            AgendaEventWriter v_conv = new AgendaEventWriter(this.CurrentEmailAccount, this.mApplication);
            if (string.IsNullOrEmpty(p_icalUID))
            {
                throw new ArgumentNullException();
            }
            if (!this.DatesHorizonSontDefinies())
            {
                return v_reussi;
            }
            try
            {
                if (this.TryFindByIcalUid(p_icalUID, out AppointmentItem v_evenement))
                {
                    // The account address is compared with exact, case-sensitive string equality
                    // against each recipient address read by the converter.
                    if (this.RecupPositionParticipantDansRecipient(v_evenement, this.CurrentEmailAccount.AdrEmail) != -1)
                    {
                        if (v_conv.TryGetMeetingResponse(p_nouvStatutReponsePartic, out OlMeetingResponse v_statutOutRep))
                        {
                            Microsoft.Office.Interop.Outlook.MeetingItem v_retReply = v_evenement.Respond(v_statutOutRep, true, Type.Missing);
                            v_retReply.Save();
                            if (p_envMailPartic)
                            {
                                v_retReply.Send();
                            }
                            v_reussi = true;
                        }
                        else
                        {
                            this.mLog.Add(LogLevel.ErreurControleable, StringTable.sj(15257));
                        }
                    }
                    else
                    {
                        v_log = StringTable.sj(15324) + p_icalUID + StringTable.sj(15134);
                        this.mLog.Add(LogLevel.ErreurControleable, v_log);
                    }
                }
                else
                {
                    v_log = StringTable.sj(15120) + p_icalUID;
                    this.mLog.Add(LogLevel.ErreurControleable, v_log);
                }
            }
            catch (System.Exception v_ex)
            {
                v_reussi = false;
                v_log = "[ModifStatutRepondUserSync->Exc ctxt :" + v_ex.Message;
                this.mLog.Add(LogLevel.ErreurControleable, v_log);
            }
            return v_reussi;
        }

        /// <summary>
        /// Adds the category configured for p_nouvTypeEvt to an event found by uid near its UTC
        /// start. An empty uid throws, and a non-UTC date returns false; trace mode times the
        /// lookup, the category search and the save.
        /// </summary>
        public bool ModifierTypeEvt(string p_icalUID, DateTime p_dateDebUtc, eTypeEvt p_nouvTypeEvt)
        {
            bool v_reussi = false;
            bool v_EvtTrouve = false;
            string v_log = "";
            Stopwatch v_chronoFnct,v_chronoTemps;
            this.mLog.Clear();
            AgendaEventWriter v_conversionClaEvtVersOutlook = new AgendaEventWriter(this.CurrentEmailAccount, this.mApplication);
            v_chronoFnct = new Stopwatch();
            v_chronoTemps = new Stopwatch();
            if (EnableTraceMode)
            {
                v_chronoFnct.Start();
            }
            if (string.IsNullOrEmpty(p_icalUID))
            {
                throw new ArgumentNullException();
            }
            if (p_dateDebUtc.Kind!=DateTimeKind.Utc)
            {
                this.mLog.Add(LogLevel.EffacerApresSync, "[ModifierTypeEvt-p_dateDebLocale non utc]");
                return v_reussi;
            }
            try
            {
                if (EnableTraceMode)
                {
                    v_chronoTemps.Start();
                }
                v_EvtTrouve = this.TryFindByUidAndDate(p_icalUID, p_dateDebUtc, out AppointmentItem v_appointOut);
                if (EnableTraceMode)
                {
                    this.TracerChrono(v_chronoTemps, StringTable.sj(15048));
                }
                if (v_EvtTrouve)
                {
                    String v_categgAAjouter;
                    AppointmentItem v_evtPourPropCategue;
                    // For an occurrence of a series, the category is written on its Parent, the
                    // series master, so it applies to the whole series rather than one occurrence.
                    if (v_appointOut.IsRecurring)
                    {
                        v_evtPourPropCategue = (AppointmentItem)v_appointOut.Parent;
                    }
                    else
                    {
                        v_evtPourPropCategue = v_appointOut;
                    }
                    if (EnableTraceMode)
                    {
                        v_chronoTemps.Start();
                    }
                    v_categgAAjouter = this.GetCategoryName(p_nouvTypeEvt);
                    if (EnableTraceMode)
                    {
                        v_chronoTemps.Stop();
                        this.mLog.Add(LogLevel.EffacerApresSync, string.Format(StringTable.sj(14908), v_chronoTemps.ElapsedMilliseconds));
                        v_chronoTemps.Reset();
                    }
                    // With no category configured for the type, the error is logged, but the item
                    // is still saved unchanged and true is returned.
                    if (string.IsNullOrEmpty(v_categgAAjouter))
                    {
                        this.mLog.Add(LogLevel.ErreurControleable, "[ModifTypeEvt-Erreur config dans interface[predefini Type Evt=indispo]");
                    }
                    else
                    {
                        // Existing categories are split on the separator's first character and
                        // trimmed before comparing. Example with separator ";": "A; B" gives "A"
                        // and "B", and adding "C" stores "A; B;C". If the category is already
                        // present, true is returned without saving.
                        if (!string.IsNullOrEmpty(v_evtPourPropCategue.Categories) && !string.IsNullOrEmpty(this.mStrSeparListe))
                        {
                            this.mLog.Add(LogLevel.EffacerApresSync,"v_evt.Categories="+v_evtPourPropCategue.Categories);
                            this.mLog.Add(LogLevel.EffacerApresSync,"v_categgAAjouter="+v_categgAAjouter);
                            string[] v_tabStrCatego = v_evtPourPropCategue.Categories.Split(this.mStrSeparListe[0]);
                            for (int v_cpt = 0; v_cpt<v_tabStrCatego.Count<string>();v_cpt++)
                            {
                                v_tabStrCatego[v_cpt] = v_tabStrCatego[v_cpt].Trim();
                            }
                            if (!v_tabStrCatego.Contains<string>(v_categgAAjouter))
                            {
                                v_evtPourPropCategue.Categories = v_evtPourPropCategue.Categories + this.mStrSeparListe + v_categgAAjouter;
                            }
                            else
                            {
                                this.mLog.Add(LogLevel.EffacerApresSync,"[ModTypeEvt-Evt a déjà la categ type appropr]");
                                return true;
                            }
                        }
                        else
                        {
                            // With no existing categories, or an empty separator, the new category
                            // replaces the whole string.
                            v_evtPourPropCategue.Categories = v_categgAAjouter;
                        }
                    }
                    if (EnableTraceMode)
                    {
                        v_chronoTemps.Start();
                    }
                    v_evtPourPropCategue.Save();
                    if (EnableTraceMode)
                    {
                        this.TracerChrono(v_chronoTemps, StringTable.sj(14646));
                    }
                    v_reussi = true;
                }
                else
                {
                    v_log = "[ModifTypeEvt-Evt pas trouvé ICalUIDOutlook=" + p_icalUID;
                    this.mLog.Add(LogLevel.ErreurControleable, v_log);
                }
            }
            catch (System.Exception v_ex)
            {
                v_reussi = false;
                v_log = "[ModifTypeEvt-Exc:" + v_ex.Message;
                this.mLog.Add(LogLevel.ErreurControleable, v_log);
                v_chronoTemps.Stop();
                v_chronoTemps.Reset();
            }
            if (EnableTraceMode)
            {
                this.TracerChrono(v_chronoFnct, StringTable.sj(14529));
            }
            return v_reussi;
        }

        /// <summary>
        /// Adds an address as a required attendee to an event found by uid. Empty arguments throw,
        /// and an address rejected by EmailValidator throws ArgumentException. An address already
        /// present is logged and returns false without changes.
        /// </summary>
        public bool AjouterParticEvt(string p_icalUIDOutlookEvt, string p_adrEmailPartic, bool p_envMailPartic)
        {
            bool v_reussi = false;
            this.mLog.Clear();
            if (string.IsNullOrEmpty(p_icalUIDOutlookEvt) || string.IsNullOrEmpty(p_adrEmailPartic))
            {
                throw new ArgumentNullException();
            }
            if (!EmailValidator.IsValidEmail(p_adrEmailPartic))
            {
                throw new ArgumentException(StringTable.sj(14385) + p_adrEmailPartic + StringTable.sj(14366));
            }
            if (!this.DatesHorizonSontDefinies())
            {
                return v_reussi;
            }
            try
            {
                if ((this.TryFindByIcalUid(p_icalUIDOutlookEvt, out AppointmentItem v_evt))==true)
                {
                    if (this.RecupPositionParticipantDansRecipient(v_evt, p_adrEmailPartic) != -1)
                    {
                        this.mLog.Add(LogLevel.EffacerApresSync,"[AjoutPartic-Adr mail exist déjà]");
                    }
                    else
                    {
                        // Type is set on the Recipient returned by Add; olRequired makes it a
                        // required attendee.
                        v_evt.Recipients.Add(p_adrEmailPartic).Type =(int)OlMeetingRecipientType.olRequired;
                        // Recomputes the meeting status from the new recipient list before saving.
                        // The update is sent only if that made the item a meeting, so adding only
                        // the account's own address sends nothing.
                        if (this.RafraichirResolutionRecipients(ref v_evt))
                        {
                            v_evt.Save();
                            if (p_envMailPartic && (v_evt.MeetingStatus==OlMeetingStatus.olMeeting))
                            {
                                v_evt.Send();
                            }
                            v_reussi = true;
                        }
                        else
                        {
                            this.mLog.Add(LogLevel.ErreurControleable, "[AjoutPartic-RafrecptisonAdrPartNonReussie]");
                        }
                    }
                }
                else
                {
                    this.mLog.Add(LogLevel.ErreurControleable, "[ModifDescEvt-Evt non trouvé]");
                }
            }
            catch(System.Exception v_ex)
            {
                v_reussi = false;
                this.mLog.Add(LogLevel.ErreurControleable, ("[AjoutPartic-exception:" + v_ex.Message));
            }
            return v_reussi;
        }

        /// <summary>
        /// Removes an attendee by its 1-based recipient position, refreshes the meeting status and
        /// saves. Unlike AjouterParticEvt, it sends whenever p_envMailPartic is true, whether or
        /// not the item is still a meeting. An address not found is logged and returns false.
        /// </summary>
        public bool SupprimerParticEvt(string p_icalUIDOutlookEvt, string p_adrEmailPartic, bool p_envMailPartic)
        {
            bool v_reussi = false;
            int v_posRecip = -1; 
            AppointmentItem v_evenement;
            this.mLog.Clear();
            if (string.IsNullOrEmpty(p_icalUIDOutlookEvt) || string.IsNullOrEmpty(p_adrEmailPartic))
            {
                throw new ArgumentNullException();
            }
            if (!this.DatesHorizonSontDefinies())
            {
                return v_reussi;
            }
            try
            {
                if ((this.TryFindByIcalUid(p_icalUIDOutlookEvt, out v_evenement))==true)
                {
                    v_posRecip = this.RecupPositionParticipantDansRecipient(v_evenement, p_adrEmailPartic);
                    if (v_posRecip != -1)
                    {
                        v_evenement.Recipients.Remove(v_posRecip);
                        if (this.RafraichirResolutionRecipients(ref v_evenement))
                        {
                            v_evenement.Save();
                            if (p_envMailPartic)
                            {
                                v_evenement.Send();
                            }
                            v_reussi = true;
                        }
                        else
                        {
                            this.mLog.Add(LogLevel.ErreurControleable,"[SupprPartic-Rafraichissement adr non reussi]");
                        }
                    }
                    else
                    {
                        this.mLog.Add(LogLevel.EffacerApresSync, "[SuprPartic-Adr mail partic pas trouvée {0}]");
                    }
                }
                else
                {
                    this.mLog.Add(LogLevel.ErreurControleable, "[SupprPartic-Evt pas trouvé]");
                }
            }
            catch (System.Exception v_ex)
            {
                v_reussi = false;
                this.mLog.Add(LogLevel.ErreurControleable, ("[SupprPartic-exception:" + v_ex.Message));
            }
            return v_reussi;
        }

        /// <summary>
        /// Révoque l'accès au compte (remet la trace à zéro)
        /// </summary>
        public void RevoquerAccesCompte()
        {
            this.mLog.Clear();
        }

        /// <summary>
        /// Calcule les occurrences d'un événement récurrent jusqu'à la date de fin donnée
        /// </summary>
        private void RecupererOccurrencesDansHorizon(AppointmentItem p_evtRecur, DateTime p_dateFin, out List<Tuple<AppointmentItem, DateTime>> p_ret_occurrences)
        {
            // Expands a series in three steps that must all succeed. First it computes pattern
            // dates up to p_dateFin, then it maps moved exceptions by original date, then it pairs
            // each computed date with its effective date. Any step failing yields an empty list
            // and a log line, not an exception.
            List<DateTime> v_datesCalculees = null;
            Dictionary<DateTime, DateTime> v_exceptions = null;
            Dictionary<DateTime, DateTime> v_datesOccurrences = null;
            bool v_exceptionsOk = false;
            bool v_datesOk = false;
            p_ret_occurrences = new List<Tuple<AppointmentItem, DateTime>>();
            RecurrencePattern v_recurrPattern = p_evtRecur.GetRecurrencePattern();
            bool v_calculOk = this.CalculerDatesOccurrences(p_evtRecur, p_dateFin, out v_datesCalculees);
            if (v_calculOk)
            {
                v_exceptionsOk = this.RecupererExceptionsModifiees(p_evtRecur, out v_exceptions);
            }
            if (v_calculOk && v_exceptionsOk)
            {
                v_datesOk = this.AppliquerExceptions(v_datesCalculees, v_exceptions, out v_datesOccurrences);
            }
            if (v_datesOk)
            {
                foreach (KeyValuePair<DateTime, DateTime> v_paire in v_datesOccurrences)
                {
                    try
                    {
                        // The occurrence is fetched at its effective date, so a moved occurrence
                        // is found at its new start. A date where Outlook has no occurrence either
                        // throws, which is logged, or returns null; in both cases that date is
                        // skipped.
                        AppointmentItem v_occurrence = v_recurrPattern.GetOccurrence(v_paire.Value);
                        if (v_occurrence != null)
                        {
                            // ToUniversalTime treats the computed date as local unless its Kind is
                            // already Utc, giving the UTC original date compared in
                            // RecupererEvtRecurParUid.
                            DateTime v_dateUtc = v_paire.Key.ToUniversalTime();
                            Tuple<AppointmentItem, DateTime> v_tuple = new Tuple<AppointmentItem, DateTime>(v_occurrence, v_dateUtc);
                            p_ret_occurrences.Add(v_tuple);
                        }
                    }
                    catch (System.Exception v_ex)
                    {
                        string v_log = StringTable.sj(15943) + Environment.NewLine + StringTable.sj(15749) + v_ex.Message + StringTable.sj(15851) + p_evtRecur.Subject + StringTable.sj(15859) + string.Format(StringTable.sj(15862), v_paire.Key) + string.Format(StringTable.sj(15659), v_paire.Value);
                        this.mLog.Add(LogLevel.EffacerApresSync, v_log);
                    }
                }
            }
            else
            {
                string v_log = StringTable.sj(15631) + string.Format(StringTable.sj(15709), p_evtRecur.Subject, p_evtRecur.StartUTC);
                this.mLog.Add(LogLevel.EffacerApresSync, v_log);
            }
        }

        /// <summary>
        /// Calcule les dates des occurrences à partir du modèle de récurrence Outlook
        /// </summary>
        private bool CalculerDatesOccurrences(AppointmentItem p_evtRecur, DateTime p_dateFin, out List<DateTime> p_ret_dates)
        {
            // Translates the Outlook pattern into RecurrenceSettings for RecurrenceCalculator. A
            // series with no end date is bounded by p_dateFin; otherwise its occurrence count
            // bounds it and p_dateFin is ignored. On a calculator exception, the settings are
            // logged as JSON, and the output is null with a false result.
            bool v_reussi = false;
            p_ret_dates = new List<DateTime>();
            RecurrenceCalculator.Calculator v_recurrenceCalculator = new RecurrenceCalculator.Calculator();
            RecurrencePattern v_recurrPattern = p_evtRecur.GetRecurrencePattern();
            RecurrenceSettings v_param = new RecurrenceSettings();
            if (v_recurrPattern.NoEndDate)
            {
                v_param.EndDate = p_dateFin;
            }
            else
            {
                v_param.Occurrences = v_recurrPattern.Occurrences;
            }
            v_param.DayOfMonth = v_recurrPattern.DayOfMonth;
            v_param.MonthOfYear = v_recurrPattern.MonthOfYear;
            // PatternStartDate carries only the date, so the pattern's start time is added to give
            // computed dates their time of day, which the exact key match in AppliquerExceptions
            // depends on. Example: a date at 00:00 with start time 09:30 gives a start of 09:30
            // that day.
            v_param.StartDate = v_recurrPattern.PatternStartDate;
            DateTime v_heureDebut = v_recurrPattern.StartTime;
            TimeSpan v_decalage = v_heureDebut.TimeOfDay;
            if (v_decalage.TotalSeconds != 0d)
            {
                v_param.StartDate = v_param.StartDate.Add(v_decalage);
            }
            // Each weekday flag in DayOfWeekMask is tested on its own and turns on the matching
            // day; days whose flag is clear keep the settings' default.
            if ((v_recurrPattern.DayOfWeekMask & OlDaysOfWeek.olSunday) != 0)
            {
                v_param.Sunday = true;
            }
            if ((v_recurrPattern.DayOfWeekMask & OlDaysOfWeek.olMonday) != 0)
            {
                v_param.Monday = true;
            }
            if ((v_recurrPattern.DayOfWeekMask & OlDaysOfWeek.olTuesday) != 0)
            {
                v_param.Tuesday = true;
            }
            if ((v_recurrPattern.DayOfWeekMask & OlDaysOfWeek.olWednesday) != 0)
            {
                v_param.Wednesday = true;
            }
            if ((v_recurrPattern.DayOfWeekMask & OlDaysOfWeek.olThursday) != 0)
            {
                v_param.Thursday = true;
            }
            if ((v_recurrPattern.DayOfWeekMask & OlDaysOfWeek.olFriday) != 0)
            {
                v_param.Friday = true;
            }
            if ((v_recurrPattern.DayOfWeekMask & OlDaysOfWeek.olSaturday) != 0)
            {
                v_param.Saturday = true;
            }
            v_param.Interval = v_recurrPattern.Interval;
            // A recurrence type not listed below leaves RecurrenceType at the default of
            // RecurrenceSettings.
            switch (v_recurrPattern.RecurrenceType)
            {
                case OlRecurrenceType.olRecursDaily:
                    v_param.RecurrenceType = RecurrenceCalculator.RecurrenceType.Daily;
                    // Daily patterns turn on all seven days, whatever the mask held.
                    v_param.Sunday = true;
                    v_param.Monday = true;
                    v_param.Tuesday = true;
                    v_param.Wednesday = true;
                    v_param.Thursday = true;
                    v_param.Friday = true;
                    v_param.Saturday = true;
                    break;
                case OlRecurrenceType.olRecursWeekly:
                    v_param.RecurrenceType = RecurrenceCalculator.RecurrenceType.Weekly;
                    // A weekly interval of 0 is treated as every week.
                    if (v_recurrPattern.Interval == 0)
                    {
                        v_param.Interval = 1;
                    }
                    break;
                case OlRecurrenceType.olRecursMonthly:
                    v_param.RecurrenceType = RecurrenceCalculator.RecurrenceType.Monthly;
                    v_param.Instance = v_recurrPattern.Instance;
                    break;
                case OlRecurrenceType.olRecursMonthNth:
                    v_param.RecurrenceType = RecurrenceCalculator.RecurrenceType.MonthNth;
                    v_param.Instance = v_recurrPattern.Instance;
                    break;
                case OlRecurrenceType.olRecursYearly:
                    v_param.RecurrenceType = RecurrenceCalculator.RecurrenceType.Yearly;
                    // The yearly interval is divided by 12 with integer division: 12 gives 1, 24
                    // gives 2, and anything below 12 gives 0.
                    v_param.Interval = v_recurrPattern.Interval / 12;
                    v_param.Instance = v_recurrPattern.Instance;
                    break;
                case OlRecurrenceType.olRecursYearNth:
                    v_param.RecurrenceType = RecurrenceCalculator.RecurrenceType.YearNth;
                    v_param.Interval = v_recurrPattern.Interval / 12;
                    v_param.Instance = v_recurrPattern.Instance;
                    break;
            }
            try
            {
                // The calculator's sequence is materialised inside the try, so an exception raised
                // while enumerating it is caught here.
                p_ret_dates = v_recurrenceCalculator.CalculateOccurrences(v_param).ToList<DateTime>();
                v_reussi = true;
            }
            catch (System.Exception v_ex)
            {
                p_ret_dates = null;
                string v_jsonSer = Newtonsoft.Json.JsonConvert.SerializeObject(v_param, Newtonsoft.Json.Formatting.None);
                this.mLog.Add(LogLevel.EffacerApresSync, StringTable.sj(15551) + v_ex.Message + StringTable.sj(15563) + v_jsonSer);
                v_reussi = false;
            }
            return v_reussi;
        }

        /// <summary>
        /// Récupère les occurrences déplacées (non supprimées) : date d'origine -> nouvelle date de début
        /// </summary>
        private bool RecupererExceptionsModifiees(AppointmentItem p_evtRecur, out Dictionary<DateTime, DateTime> p_ret_exceptions)
        {
            bool v_reussi = false;
            p_ret_exceptions = new Dictionary<DateTime, DateTime>();
            try
            {
                foreach (Microsoft.Office.Interop.Outlook.Exception v_exception in p_evtRecur.GetRecurrencePattern().Exceptions)
                {
                    // Deleted exceptions are skipped, so their original dates stay in the computed
                    // list and are left to the GetOccurrence step. Two exceptions with the same
                    // OriginalDate make Add throw, and the whole map fails.
                    if (!v_exception.Deleted)
                    {
                        p_ret_exceptions.Add(v_exception.OriginalDate, v_exception.AppointmentItem.Start);
                    }
                }
                v_reussi = true;
            }
            catch (System.Exception v_ex)
            {
                this.mLog.Add(LogLevel.EffacerApresSync, StringTable.sj(15566) + v_ex.Message);
                v_reussi = false;
            }
            return v_reussi;
        }

        /// <summary>
        /// Associe à chaque date calculée sa date effective, en tenant compte des exceptions
        /// </summary>
        private bool AppliquerExceptions(List<DateTime> p_datesCalculees, Dictionary<DateTime, DateTime> p_exceptions, out Dictionary<DateTime, DateTime> p_ret_dates)
        {
            // Builds a map from computed date to effective date: a computed date that is the
            // original date of a moved occurrence maps to its new start, and any other date maps
            // to itself. Example: a computed 09:30 whose exception moved it to 14:00 that day
            // gives 09:30 → 14:00.
            bool v_reussi = false;
            p_ret_dates = new Dictionary<DateTime, DateTime>();
            try
            {
                for (int v_cpt = 0; v_cpt < p_datesCalculees.Count; v_cpt++)
                {
                    DateTime v_dateCalculee = p_datesCalculees[v_cpt];
                    DateTime v_dateEffective;
                    // Keys match only on the exact DateTime, time of day included; a repeated
                    // computed date makes Add throw, which fails the whole series.
                    if (p_exceptions.ContainsKey(v_dateCalculee))
                    {
                        v_dateEffective = p_exceptions[v_dateCalculee];
                    }
                    else
                    {
                        v_dateEffective = v_dateCalculee;
                    }
                    p_ret_dates.Add(v_dateCalculee, v_dateEffective);
                }
                v_reussi = true;
            }
            catch (System.Exception v_ex)
            {
                this.mLog.Add(LogLevel.EffacerApresSync, StringTable.sj(15376) + v_ex.Message);
                v_reussi = false;
            }
            return v_reussi;
        }
        
        /// <summary>
        /// Converts one item and either appends it or counts a failure. A thrown exception is
        /// logged along with the converter's messages but neither appends nor counts, so the error
        /// count can be lower than the number of items not returned. Single events leave both
        /// optional arguments at their defaults.
        /// </summary>
        private void ConvOutClaEvtEtAjouterEvtOuListeErr(AppointmentItem p_appointment, string p_globalApptID,
            ref List<CalendarEvent> ref_listEvt,ref int ref_nbErreurConv, DateTime? p_dateOccurrence = null, bool p_touteJournee = false)
        {
            AgendaEventWriter v_conv = new AgendaEventWriter(this.CurrentEmailAccount, this.mApplication);
            CalendarEvent v_claEvtConv;
            string v_log;
            try
            {
                bool v_reussConv = v_conv.TryReadEvent(ref this.CurrentEmailAccount, p_appointment, p_globalApptID, out v_claEvtConv, p_dateOccurrence, p_touteJournee);
                if (v_reussConv == true)
                {
                    this.mLog += v_conv.Log;
                    ref_listEvt.Add(v_claEvtConv);
                }
                else
                {
                    this.mLog += v_conv.Log;
                    ref_nbErreurConv++;
                }
            }
            catch (System.Exception v_ex)
            {
                v_log = StringTable.sj(13194) + v_ex.Message;                
                this.mLog.Add(LogLevel.ErreurControleable, v_log);
                if (v_conv != null && v_conv.Log != null)
                {
                    this.mLog += v_conv.Log;
                }
            }

        }

        /// <summary>
        /// Se rattache à une instance Outlook active, ou en crée une
        /// </summary>
        private bool ConnecterAppliOutlook()
        {
            // When no process with the configured name is running, a new instance is created
            // directly. Otherwise the running instance is fetched with GetActiveObject, and
            // creation is tried if that fails.
            bool v_reussi = false;
            if (Process.GetProcessesByName(StringTable.sj(13077)).Length <= 0)
            {
                this.mLog.Add(LogLevel.EffacerApresSync, StringTable.sj(13018));
                if (this.ReessayerInstancierAppliOutlook())
                {
                    v_reussi = true;
                }
                return v_reussi;
            }
            this.mLog.Add(LogLevel.EffacerApresSync, StringTable.sj(13165));
            try
            {
                this.mApplication = System.Runtime.InteropServices.Marshal.GetActiveObject("Outlook.Application") as Microsoft.Office.Interop.Outlook.Application;
                this.mLog.Add(LogLevel.EffacerApresSync, StringTable.sj(13140));
                v_reussi = true;
            }
            catch (System.Exception v_ex)
            {
                this.mLog.Add(LogLevel.EffacerApresSync, StringTable.sj(12958) + v_ex.Message);
                if (this.ReessayerInstancierAppliOutlook())
                {
                    v_reussi = true;
                }
            }
            return v_reussi;
        }

        private bool ReessayerInstancierAppliOutlook()
        {
            bool v_reussi = false;
            try
            {
                this.mLog.Add(LogLevel.EffacerApresSync, StringTable.sj(12813));
                // Creates the COM class resolved by TypeFromClsid; any failure is logged without
                // its exception details and leaves mApplication unchanged.
                this.mApplication = (Microsoft.Office.Interop.Outlook.Application)Activator.CreateInstance(TypeFromClsid(new Guid("0006F03A-0000-0000-C000-000000000046")));
                v_reussi = true;
                this.mLog.Add(LogLevel.EffacerApresSync, StringTable.sj(12924));
            }
            catch (System.Exception)
            {
                this.mLog.Add(LogLevel.ErreurControleable,"[ReassayInstancOutlookApp-Exc] ");
            }            
            return v_reussi;
        }

        /// <summary>
        /// La classe enregistrée sous un identifiant de classe COM; là où la plateforme n'a pas de
        /// registre COM, c'est la classe qui porte ce Guid parmi les assemblys chargés du programme.
        /// </summary>
        private static Type TypeFromClsid(Guid p_clsid)
        {
            try
            {
                // GetTypeFromCLSID relies on COM registration; where the platform has none it
                // throws PlatformNotSupportedException, which is handled below.
                return Marshal.GetTypeFromCLSID(p_clsid);
            }
            catch (PlatformNotSupportedException)
            {
                // Dynamic assemblies are skipped, and assemblies whose exported types cannot be
                // listed count as empty. First throws InvalidOperationException when no class
                // carries the Guid, and that reaches the caller's catch.
                return AppDomain.CurrentDomain.GetAssemblies().Where(a => !a.IsDynamic)
                    .SelectMany(a => { try { return a.GetExportedTypes(); } catch (System.Exception) { return Type.EmptyTypes; } })
                    .First(t => t.IsClass && t.IsDefined(typeof(GuidAttribute), false) && t.GUID == p_clsid);
            }
        }

        /// <summary>
        /// Every child folder whose default item type is appointment is listed, and marked
        /// principal when its EntryID is among the accounts' default calendars; each child with
        /// subfolders is visited the same way. The children of a folder whose EntryID equals
        /// p_idPremCalend are not visited, although that folder can still be listed by its parent's
        /// loop.
        /// </summary>
        private void RechRecursCalendRecur(ref List<claCalend> p_ref_listCalend, Folders p_folders, string p_mailboxEntryId, ref string p_idPremCalend, ref List<string> p_listIdCalendParDefaut)
        {
            if (p_mailboxEntryId!=p_idPremCalend)
            {
                foreach (Microsoft.Office.Interop.Outlook.Folder v_folder in p_folders)
                {
                    if (v_folder.DefaultItemType==Microsoft.Office.Interop.Outlook.OlItemType.olAppointmentItem)
                    {
                        bool v_estPrincCalend = false;
                        if (p_listIdCalendParDefaut.IndexOf(v_folder.EntryID)!=-1)
                        {
                            v_estPrincCalend = true;
                        }
                        claCalend v_calend = new claCalend(v_folder.EntryID, v_folder.Name, v_estPrincCalend);
                        p_ref_listCalend.Add(v_calend);
                    }
                    if (v_folder.Folders.Count > 0)
                    {
                        this.RechRecursCalendRecur(ref p_ref_listCalend, v_folder.Folders, v_folder.EntryID, ref p_idPremCalend, ref p_listIdCalendParDefaut);
                    }
                }
            }
        }

        /// <summary>
        /// Renvoi l'identifiant de l'agenda de la boîte aux lettres indiquée,
        /// lu dans les propriétés de son magasin
        /// </summary>
        /// <param name="p_idxMailbxAGTrier"></param>
        /// <returns></returns>
        private string RecupererIdAgendaMailboxActif(string p_idxMailbxAGTrier)
        {
            string v_idAgend = "";
            try
            {
                // The property is read from the store that holds the given folder, not from the
                // folder itself, and BinaryToString turns the binary value into a string id.
                PropertyAccessor v_propAccessor = this.mApplication.GetNamespace("MAPI").GetFolderFromID(p_idxMailbxAGTrier, Type.Missing).Store.PropertyAccessor;
                object v_valeur = v_propAccessor.GetProperty(StringTable.sj(12751));
                v_idAgend = v_propAccessor.BinaryToString(v_valeur);
            }
            catch (System.Exception v_ex)
            {
                // Failure is logged and rethrown, so callers never receive an empty id from this
                // method.
                this.mLog.Add(LogLevel.ErreurControleable, StringTable.sj(12596) + v_ex.Message);
                throw new System.Exception(StringTable.sj(12596) + v_ex.Message);
            }
            return v_idAgend;
        }

        /// <summary>
        /// Récupère les entry id des agendas par défaut de chaque compte
        /// </summary>
        /// <returns></returns>
        private List<string> RecupListIdCalendParDefaut()
        {            
            List<string> v_listId = new List<string>();
            try
            {
                // One entry per account; a single account whose default calendar cannot be read
                // makes the whole call throw.
                foreach (Account v_account in this.mApplication.Session.Accounts)
                {
                    MAPIFolder v_folderCalend = v_account.DeliveryStore.GetDefaultFolder(OlDefaultFolders.olFolderCalendar);
                    v_listId.Add(v_folderCalend.EntryID);
                }
            }
            catch (System.Exception v_ex)
            {
                this.mLog.Add(LogLevel.ErreurControleable, StringTable.sj(12663) + v_ex.Message);
                throw new System.Exception(StringTable.sj(12663) + v_ex.Message);
            }
            return v_listId;
        }

        /// <summary>
        /// Renvoi la position (base 1) du participant d'adresse donnée, -1 si absent
        /// </summary>
        private int RecupPositionParticipantDansRecipient(AppointmentItem p_evt, string p_adrEmail)
        {
            // Recipients are resolved first so the converter can read their addresses. The result
            // is the 1-based index of the first exact, case-sensitive match, as expected by
            // Recipients.Remove. A recipient whose address cannot be read is logged and skipped.
            int v_position = -1;
            AgendaEventWriter v_conv = new AgendaEventWriter(this.CurrentEmailAccount, this.mApplication);
            p_evt.Recipients.ResolveAll();
            for (int v_cpt = 1; v_cpt <= p_evt.Recipients.Count; v_cpt++)
            {
                bool v_convOk = v_conv.TryReadRecipientAddress(p_evt.Recipients[v_cpt], out string v_adrEmailRecip);
                this.mLog += v_conv.Log;
                if (v_convOk)
                {
                    if (v_adrEmailRecip == p_adrEmail)
                    {
                        v_position = v_cpt;
                        break;
                    }
                }
                else
                {
                    this.mLog.Add(LogLevel.ErreurControleable, StringTable.sj(12471));
                }
            }
            return v_position;
        }

        /// <summary>
        /// Indique s'il faut envoyer la mise à jour aux participants
        /// (envoi demandé et au moins un participant autre que le compte courant)
        /// </summary>
        private bool DoitEnvoyerAuxParticipants(bool p_envMailPartic, ref AppointmentItem p_evt)
        {
            // If sending is not requested or there are no recipients, the result is false; two or
            // more recipients give true. A single recipient gives true only if its address is
            // readable and differs from the synced account's, so a meeting whose only attendee is
            // the account itself is never sent.
            AgendaEventWriter v_conv = new AgendaEventWriter(this.CurrentEmailAccount, this.mApplication);
            p_evt.Recipients.ResolveAll();
            if (!p_envMailPartic || p_evt.Recipients.Count <= 0)
            {
                return false;
            }
            if (p_evt.Recipients.Count != 1)
            {
                return true;
            }
            bool v_convOk = v_conv.TryReadRecipientAddress(p_evt.Recipients[1], out string v_adrEmail);
            this.mLog += v_conv.Log;
            if (!v_convOk)
            {
                return false;
            }
            return v_adrEmail != this.CurrentEmailAccount.AdrEmail;
        }

        private bool VerifierConnecte()
        {
            // Returns true or throws, and never returns false, so callers only ever see success
            // from it.
            if (this.mEstConnecte)
            {
                return this.mEstConnecte;
            }
            this.mLog.Add(LogLevel.ErreurControleable, StringTable.sj(12531));
            throw new System.Exception(StringTable.sj(12333));
        }

        private bool VerifierCompteEtCalend()
        {
            // Throws only when both the account and the calendar are null; having either one is
            // enough to pass.
            if (this.CompteEmailActuel == null && this.CalendActuel == null)
            {
                this.mLog.Add(LogLevel.ErreurControleable, StringTable.sj(12289));
                throw new System.Exception(StringTable.sj(12289));
            }
            return true;
        }

        private bool VerifierCompte()
        {
            // Used by the contact methods, which need an account but no calendar.
            if (this.CompteEmailActuel == null)
            {
                this.mLog.Add(LogLevel.ErreurControleable, StringTable.sj(12376));
                throw new System.Exception(StringTable.sj(12376));
            }
            return true;
        }

        /// <summary>
        /// Vérifie que les catégories configurées ont des noms et des types d'événement distincts
        /// </summary>
        private bool ListeCategEstCoherente()
        {
            // Compares distinct names and distinct types with the entry count; an empty list
            // passes. Example: three entries where two share a name give 2 distinct names against
            // 3 entries, so the list is rejected.
            int v_nbCateg = this.ListeCateg.Count<claCategOutlookLocal>();
            int v_nbNomsDistincts = this.ListeCateg.Select((claCategOutlookLocal v_categ) => v_categ.NomCateg).Distinct().Count();
            int v_nbTypesDistincts = this.ListeCateg.Select((claCategOutlookLocal v_categ) => v_categ.TypeEvtRfx).Distinct().Count();
            if (v_nbCateg == 0)
            {
                return true;
            }
            return (v_nbNomsDistincts == v_nbCateg) && (v_nbTypesDistincts == v_nbCateg);
        }

        /// <summary>
        /// Met à jour le statut réunion de l'événement selon ses participants
        /// </summary>
        private bool RafraichirResolutionRecipients(ref AppointmentItem p_evt)
        {
            // Sets MeetingStatus from the recipients: none gives a non-meeting, more than one
            // gives a meeting, and exactly one gives a meeting unless it is the synced account's
            // own address. It returns false only when that single address cannot be read, leaving
            // the status as it was.
            bool v_reussi = false;
            AgendaEventWriter v_conv = new AgendaEventWriter(this.CurrentEmailAccount, this.mApplication);
            bool v_convOk = false;
            string v_adrEmail = null;
            if (p_evt == null || p_evt.Recipients == null || p_evt.Recipients.Count <= 0)
            {
                p_evt.MeetingStatus = OlMeetingStatus.olNonMeeting;
                v_reussi = true;
                return v_reussi;
            }
            if (p_evt.Recipients.Count > 1)
            {
                p_evt.MeetingStatus = OlMeetingStatus.olMeeting;
                v_reussi = true;
            }
            if (p_evt.Recipients.Count != 1)
            {
                return v_reussi;
            }
            v_convOk = v_conv.TryReadRecipientAddress(p_evt.Recipients[1], out v_adrEmail);
            this.mLog += v_conv.Log;
            if (v_convOk && v_adrEmail != this.CurrentEmailAccount.AdrEmail)
            {
                p_evt.MeetingStatus = OlMeetingStatus.olMeeting;
                v_reussi = true;
                return v_reussi;
            }
            if (v_convOk && v_adrEmail == this.CurrentEmailAccount.AdrEmail)
            {
                p_evt.MeetingStatus = OlMeetingStatus.olNonMeeting;
                v_reussi = true;
                return v_reussi;
            }
            this.mLog.Add(LogLevel.ErreurControleable, StringTable.sj(14209));
            return v_reussi;
        }

        /// <summary>
        /// Ajoute à l'agenda outlook les catégories configurées qui n'y existent pas encore
        /// </summary>
        private void AjouterCategManquantes()
        {
            // Names already in the calendar store are collected first. Each configured category
            // whose exact name is missing is then added with its configured colour, and the thread
            // sleeps OUTLOOK_SURSIS_PERF_RELAI (50 ms) after each addition.
            List<string> v_listCategActuel = new List<string>();
            Categories v_categoriesOut = this.mFolderCalendActuel.Store.Categories;
            foreach (Category v_categOut in v_categoriesOut)
            {
                v_listCategActuel.Add(v_categOut.Name);
            }
            foreach (claCategOutlookLocal v_monCateg in this.ListeCateg)
            {
                if (v_listCategActuel.Exists((string v_x) => v_x == v_monCateg.NomCateg))
                    continue;
                v_categoriesOut.Add(v_monCateg.NomCateg, v_monCateg.CouleurOutlook, Type.Missing);
                Thread.Sleep(OUTLOOK_SURSIS_PERF_RELAI);
            }
        }

        private bool DatesHorizonSontDefinies()
        {
            // Logs an error on every call made before SetDatesHorizon succeeds.
            if (this.mDatesHorizonDefinies)
            {
                return true;
            }
            if (this.mLog != null)
            {
                this.mLog.Add(LogLevel.ErreurControleable, StringTable.sj(14285));
            }
            return false;
        }

        internal bool TryFindByIcalUid(string p_icalUid, out AppointmentItem p_AppointmentItem)
        {
            // DateTime.MinValue means no start date, which makes single-event searches use the
            // whole non-recurring horizon filter.
            return this.TryFindByUidAndDate(p_icalUid, DateTime.MinValue, out p_AppointmentItem);
        }

        /// <summary>
        /// Dispatches on CalendarEvent.EstRecurrentParId: recurring ids go through series
        /// expansion, and others through a filtered scan. An empty uid throws, and an unset horizon
        /// returns false.
        /// </summary>
        internal bool TryFindByUidAndDate(string p_icalUid, DateTime p_dateDebUtc, out AppointmentItem p_AppointmentItemOut)
        {
            bool v_reussi = false;
            p_AppointmentItemOut = null;
            if (string.IsNullOrEmpty(p_icalUid))
            {
                throw new ArgumentNullException();
            }
            if (!this.DatesHorizonSontDefinies())
            {
                return v_reussi;
            }
            if (CalendarEvent.EstRecurrentParId(p_icalUid))
            {
                v_reussi = this.RecupererEvtRecurParUid(p_icalUid, p_dateDebUtc, out p_AppointmentItemOut);
            }
            else
            {
                v_reussi = this.RecupererEvtNonRecurParUid(p_icalUid, p_dateDebUtc, out p_AppointmentItemOut);
            }
            return v_reussi;
        }

        private bool RecupererEvtNonRecurParUid(string p_icalUid, DateTime p_dateDebUtc, out AppointmentItem p_AppointmentItemOut)
        {
            bool v_reussi = false;
            string v_filtre;
            p_AppointmentItemOut = null;
            // With a date, the search window is one day on each side of it rather than the
            // horizon.
            if (p_dateDebUtc == DateTime.MinValue)
            {
                v_filtre = this.ConstruireFiltreNonrecur();
            }
            else
            {
                v_filtre = this.ConstruireFiltreAutourDate(p_dateDebUtc);
            }
            try
            {
                Items v_itemsRest = this.mFolderCalendActuel.Items.Restrict(v_filtre);
                for (int v_cpt = 1; v_cpt <= v_itemsRest.Count; v_cpt++)
                {
                    AppointmentItem v_item = (AppointmentItem)v_itemsRest[v_cpt];
                    // Returns the first restricted item whose GlobalAppointmentID equals the uid
                    // exactly; a COM failure is logged and returns false, even if the scan had not
                    // finished.
                    if (v_item != null && v_item.GlobalAppointmentID == p_icalUid)
                    {
                        p_AppointmentItemOut = v_item;
                        v_reussi = true;
                        break;
                    }
                }
            }
            catch (System.Exception v_ex)
            {
                string v_log = StringTable.sj(14143) + p_icalUid + StringTable.sj(14158) + v_ex.Message;
                this.mLog.Add(LogLevel.ErreurControleable, v_log);
            }
            return v_reussi;
        }

        private string ConstruireFiltreNonrecur()
        {
            string v_filtre = string.Empty;
            string v_format = StringTable.sj(14147);
            DateTime v_debutLocal = TimeZoneInfo.ConvertTimeFromUtc(this.mDateDebHorizonUtcNonRecur, TimeZoneInfo.Local);
            DateTime v_finLocal = TimeZoneInfo.ConvertTimeFromUtc(this.mDateFinHorizonUtcNonRecur, TimeZoneInfo.Local);
            // Two date ranges are joined, one built from the UTC horizon bounds and one from the
            // same bounds converted to local time. In each, the end bound is pushed forward one
            // day and written before the start bound, with format and connecting text taken from
            // the string table.
            v_filtre = StringTable.sj(14149) + this.mDateFinHorizonUtcNonRecur.AddDays(1.0).ToString(v_format) + StringTable.sj(14164) + this.mDateDebHorizonUtcNonRecur.ToString(v_format) + StringTable.sj(13989);
            v_filtre = v_filtre + StringTable.sj(14059) + v_finLocal.AddDays(1.0).ToString(v_format) + StringTable.sj(14164) + v_debutLocal.ToString(v_format) + StringTable.sj(14078);
            return v_filtre;
        }

        private string ConstruireFiltreAutourDate(DateTime p_date)
        {
            string v_format = StringTable.sj(13861);
            // The window runs from one day before p_date to one day after, both ends in the same
            // table format.
            return StringTable.sj(13863) + p_date.AddDays(-1.0).ToString(v_format) + StringTable.sj(13876) + p_date.AddDays(1.0).ToString(v_format) + StringTable.sj(13831);
        }

        private bool RecupererEvtRecurParUid(string p_icalUid, DateTime p_dateDebUtc, out AppointmentItem p_AppointmentItemOut)
        {
            bool v_reussi = false;
            Tuple<string, DateTime> v_uidEtDate = null;
            p_AppointmentItemOut = null;
            // The uid is split into the master's GlobalAppointmentID and the occurrence date; a
            // uid that cannot be split is logged and returns false.
            if (!CalendarEvent.DecomposeUidRecurr(p_icalUid, out v_uidEtDate))
            {
                this.mLog.Add(LogLevel.ErreurControleable, StringTable.sj(13849) + p_icalUid);
                return v_reussi;
            }
            string v_filtre = this.ConstruireFiltreRecur();
            try
            {
                Items v_itemsRestr = this.mFolderCalendActuel.Items.Restrict(v_filtre);
                for (int v_countItem = 1; v_countItem <= v_itemsRestr.Count; v_countItem++)
                {
                    AppointmentItem v_item = (AppointmentItem)v_itemsRestr[v_countItem];
                    if (v_item.GlobalAppointmentID != v_uidEtDate.Item1)
                    {
                        continue;
                    }
                    // Expansion stops one calendar month after the occurrence's day, which bounds
                    // the computed dates of series with no end date. Example: an occurrence on the
                    // 10th is expanded up to the 10th of the next month.
                    DateTime v_dateOccur = v_uidEtDate.Item2.Date;
                    DateTime v_dateFin = v_dateOccur.AddMonths(1);
                    this.RecupererOccurrencesDansHorizon(v_item, v_dateFin, out List<Tuple<AppointmentItem, DateTime>> v_occurrences);
                    // A master with no computable occurrences ends the search with false; a master
                    // whose occurrences miss that date is logged, and the scan moves on to the
                    // next item with the same id.
                    if (v_occurrences.Count == 0)
                    {
                        string v_log = StringTable.sj(13703) + v_item.Subject + StringTable.sj(13764) + v_item.GlobalAppointmentID + StringTable.sj(13789);
                        this.mLog.Add(LogLevel.ErreurControleable, v_log);
                        break;
                    }
                    // The match needs the occurrence's original UTC date to equal the decoded date
                    // exactly, time included.
                    Tuple<AppointmentItem, DateTime> v_trouve = v_occurrences.Find((Tuple<AppointmentItem, DateTime> v_tuple) => v_tuple.Item2 == v_uidEtDate.Item2);
                    if (v_trouve != null && v_trouve.Item1 != null)
                    {
                        p_AppointmentItemOut = v_trouve.Item1;
                        v_reussi = true;
                        break;
                    }
                    string v_log2 = StringTable.sj(13703) + v_item.Subject + StringTable.sj(13764) + v_item.GlobalAppointmentID + StringTable.sj(13670) + string.Format(StringTable.sj(13689), v_uidEtDate.Item2);
                    this.mLog.Add(LogLevel.ErreurControleable, v_log2);
                }
            }
            catch (System.Exception v_ex)
            {
                string v_log = StringTable.sj(13475) + p_icalUid + StringTable.sj(13566) + v_ex.Message;
                this.mLog.Add(LogLevel.ErreurControleable, v_log);
            }
            return v_reussi;
        }

        private string ConstruireFiltreRecur()
        {
            // The filter is one fixed string table entry and does not depend on the horizon dates.
            return StringTable.sj(13555);
        }

        /// <summary>
        /// Renvoi le nom de la catégorie correspondant au type d'événement fourni
        /// </summary>
        /// <param name="p_typeEvt"></param>
        /// <returns></returns>
        internal string GetCategoryName(eTypeEvt p_typeEvt)
        {
            string v_retNomCateg;
            claCategOutlookLocal v_retCategOut;
            v_retNomCateg = null;
            // Returns null when no configured category has this type; callers treat null or empty
            // as a configuration error.
            v_retCategOut = this.ListeCateg.Find((claCategOutlookLocal v_categ) => v_categ.TypeEvtRfx == p_typeEvt);
            if (v_retCategOut != null)
            {
                v_retNomCateg = v_retCategOut.NomCateg;
            }
            return v_retNomCateg;
        }

        /// <summary>
        /// Lists contact folders below the account's mailbox root, recursively, without descending
        /// below the folder whose EntryID equals the id read from the store, as for calendars. It
        /// throws if that id cannot be read, and returns false if the walk throws.
        /// </summary>
        public bool RecupererListGroupeContact(out List<claGroupeContact> p_listGrpContact)
        {
            bool v_reussi = false;
            string v_idPremDossier;
            MAPIFolder v_mailboxFolder;
            p_listGrpContact = new List<claGroupeContact>();
            v_idPremDossier = string.Empty;
            this.mLog.Clear();
            this.VerifierConnecte();
            this.VerifierCompte();
            v_idPremDossier = this.RecupererIdAgendaMailboxActif(this.CurrentEmailAccount.IdMailbox);
            v_mailboxFolder = this.mApplication.GetNamespace(StringTable.sj(13528)).GetFolderFromID(this.CurrentEmailAccount.IdMailbox, Type.Missing);
            try
            {
                this.RechRecursGroupeContact(ref p_listGrpContact, v_mailboxFolder.Folders, v_mailboxFolder.EntryID, ref v_idPremDossier);
                v_reussi = true;
            }
            catch (System.Exception v_ex)
            {
                this.mLog.Add(LogLevel.ErreurControleable, StringTable.sj(13533) + v_ex.Message);
                v_reussi = false;
            }
            return v_reussi;
        }

        /// <summary>
        /// Returns an existing group with the same name (first match, exact comparison) instead of
        /// creating a duplicate; otherwise it creates a contacts folder directly under the mailbox
        /// root. The group is not made current.
        /// </summary>
        public bool AjouterGroupeContact(string p_nomGrpContact, out claGroupeContact p_grpContact)
        {
            bool v_reussi = false;
            MAPIFolder v_mailboxFolder;
            List<claGroupeContact> v_listGrp;
            p_grpContact = null;
            this.mLog.Clear();
            this.VerifierConnecte();
            this.VerifierCompte();
            v_mailboxFolder = this.mApplication.GetNamespace(StringTable.sj(13361)).GetFolderFromID(this.CurrentEmailAccount.IdMailbox, Type.Missing);
            // RecupererListGroupeContact clears the log again, so only messages from this point on
            // remain.
            if (!this.RecupererListGroupeContact(out v_listGrp))
            {
                return v_reussi;
            }
            if (v_listGrp.Exists((claGroupeContact v_grp) => v_grp.Nom == p_nomGrpContact))
            {
                p_grpContact = v_listGrp.Find((claGroupeContact v_grp) => v_grp.Nom == p_nomGrpContact);
                v_reussi = true;
                return v_reussi;
            }
            try
            {
                // A folder created with olFolderContacts has contact as its default item type, so
                // RechRecursGroupeContact will list it afterwards.
                MAPIFolder v_nouvDossier = v_mailboxFolder.Folders.Add(p_nomGrpContact, OlDefaultFolders.olFolderContacts);
                p_grpContact = new claGroupeContact(v_nouvDossier.EntryID, p_nomGrpContact);
                v_reussi = true;
            }
            catch (System.Exception v_ex)
            {
                this.mLog.Add(LogLevel.ErreurControleable, StringTable.sj(13366) + p_nomGrpContact + StringTable.sj(13335) + v_ex.Message);
                v_reussi = false;
            }
            return v_reussi;
        }

        /// <summary>
        /// Adds a contact to the current contacts folder, which SetCurrentGroupeContact must have
        /// set. The new item's EntryID is written back into p_contact.Id.
        /// </summary>
        public bool AjouterContact(ref claContact p_contact)
        {
            bool v_reussi = false;
            ContactItem v_contactOut = null;
            AgendaEventWriter v_conv;
            this.mLog.Clear();
            this.VerifierConnecte();
            this.VerifierCompte();
            if (this.mGroupeContactActuel == null)
            {
                return v_reussi;
            }
            v_conv = new AgendaEventWriter(this.CurrentEmailAccount, this.mApplication);
            try
            {
                if (this.mFolderContactActuel != null)
                {
                    v_contactOut = (ContactItem)this.mFolderContactActuel.Items.Add(Type.Missing);
                    if (v_conv.ApplyToContact(p_contact, ref v_contactOut))
                    {
                        try
                        {
                            v_contactOut.Save();
                        }
                        catch (System.Exception v_ex)
                        {
                            this.mLog.Add(LogLevel.ErreurControleable, StringTable.sj(13420) + v_ex.Message);
                            v_reussi = false;
                        }
                        // An item only gets its EntryID once saved, so a non-empty id is what
                        // marks success here.
                        p_contact.Id = v_contactOut.EntryID;
                        if (!string.IsNullOrEmpty(p_contact.Id))
                        {
                            v_reussi = true;
                        }
                    }
                    else
                    {
                        this.mLog += v_conv.Log;
                    }
                }
                else
                {
                    this.mLog.Add(LogLevel.ErreurControleable, StringTable.sj(13389) + this.mGroupeContactActuel.Nom + StringTable.sj(11197));
                }
            }
            catch (System.Exception v_ex)
            {
                this.mLog.Add(LogLevel.ErreurControleable, StringTable.sj(11148) + v_ex.Message);
                v_reussi = false;
            }
            return v_reussi;
        }

        /// <summary>
        /// Finds the contact by EntryID in the current folder, applies the changes and saves; a
        /// missing group or empty id returns false without logging.
        /// </summary>
        public bool ModifierContact(claContact p_contactModifie)
        {
            bool v_reussi = false;
            AgendaEventWriter v_conv;
            this.mLog.Clear();
            this.VerifierConnecte();
            this.VerifierCompte();
            if (this.mGroupeContactActuel == null)
            {
                return v_reussi;
            }
            if (string.IsNullOrEmpty(p_contactModifie.Id))
            {
                return v_reussi;
            }
            v_conv = new AgendaEventWriter(this.CurrentEmailAccount, this.mApplication);
            try
            {
                if (this.mFolderContactActuel != null)
                {
                    if (this.TryFindContact(p_contactModifie.Id, out ContactItem v_contactOut))
                    {
                        if (v_conv.ApplyToContact(p_contactModifie, ref v_contactOut))
                        {
                            try
                            {
                                v_contactOut.Save();
                                v_reussi = true;
                            }
                            catch (System.Exception v_ex)
                            {
                                this.mLog.Add(LogLevel.ErreurControleable, StringTable.sj(11240) + v_ex.Message);
                                v_reussi = false;
                            }
                        }
                        else
                        {
                            this.mLog += v_conv.Log;
                        }
                    }
                    else
                    {
                        this.mLog.Add(LogLevel.ErreurControleable, StringTable.sj(11206) + p_contactModifie.Id + StringTable.sj(11219));
                    }
                }
                else
                {
                    this.mLog.Add(LogLevel.ErreurControleable, StringTable.sj(11043) + this.mGroupeContactActuel.Nom + StringTable.sj(11026));
                }
            }
            catch (System.Exception v_ex)
            {
                this.mLog.Add(LogLevel.ErreurControleable, StringTable.sj(11105) + v_ex.Message);
                v_reussi = false;
            }
            return v_reussi;
        }

        /// <summary>
        /// Reads one contact into a new claContact, resetting the output to null if conversion
        /// fails. An empty id throws, and a contact not found returns false without a specific log
        /// line.
        /// </summary>
        public bool RecupererContactById(string p_idContact, out claContact p_retClaContact)
        {
            bool v_reussi = false;
            AgendaEventWriter v_conv;
            p_retClaContact = null;
            this.mLog.Clear();
            this.VerifierConnecte();
            this.VerifierCompte();
            if (string.IsNullOrEmpty(p_idContact))
            {
                throw new ArgumentNullException(StringTable.sj(11084));
            }
            if (this.mGroupeContactActuel == null)
            {
                return v_reussi;
            }
            v_conv = new AgendaEventWriter(this.CurrentEmailAccount, this.mApplication);
            try
            {
                if (this.mFolderContactActuel != null)
                {
                    if (this.TryFindContact(p_idContact, out ContactItem v_contactOut))
                    {
                        p_retClaContact = new claContact();
                        bool v_convOk = v_conv.TryReadContact(v_contactOut, ref p_retClaContact);
                        this.mLog += v_conv.Log;
                        if (v_convOk)
                        {
                            v_reussi = true;
                        }
                        else
                        {
                            v_reussi = false;
                            p_retClaContact = null;
                        }
                    }
                }
                else
                {
                    this.mLog.Add(LogLevel.ErreurControleable, StringTable.sj(11096) + p_idContact + StringTable.sj(10916) + this.mGroupeContactActuel.Nom + StringTable.sj(10894));
                }
            }
            catch (System.Exception v_ex)
            {
                string v_log = StringTable.sj(10909) + p_idContact + StringTable.sj(11003) + v_ex.Message;
                this.mLog.Add(LogLevel.ErreurControleable, v_log);
            }
            return v_reussi;
        }

        /// <summary>
        /// Reads the current folder through an Outlook Table instead of item by item; with
        /// p_idSeulement only the table's default columns are used. Rows the converter rejects are
        /// skipped, leaving only its merged log, and the result is true even if every row was
        /// skipped.
        /// </summary>
        public bool RecupererListContact(out List<claContact> p_retListContact, bool p_idSeulement)
        {
            bool v_reussi = false;
            Table v_table = null;
            AgendaEventWriter v_conv;
            p_retListContact = new List<claContact>();
            this.mLog.Clear();
            this.VerifierConnecte();
            this.VerifierCompte();
            if (this.mGroupeContactActuel == null)
            {
                return v_reussi;
            }
            v_conv = new AgendaEventWriter(this.CurrentEmailAccount, this.mApplication);
            try
            {
                if (this.mFolderContactActuel != null)
                {
                    // A failure while building the table has already been logged, so the method
                    // just returns false.
                    if (!this.ConstruireTableContacts(out v_table, p_idSeulement))
                    {
                        return v_reussi;
                    }
                    // Rows are read until EndOfTable, and each row gets a fresh claContact.
                    while (!v_table.EndOfTable)
                    {
                        claContact v_contact = new claContact();
                        Row v_ligne = v_table.GetNextRow();
                        if (v_conv.TryReadContactRow(v_ligne, ref v_contact, p_idSeulement))
                        {
                            p_retListContact.Add(v_contact);
                        }
                    }
                    this.mLog += v_conv.Log;
                    v_reussi = true;
                }
                else
                {
                    this.mLog.Add(LogLevel.ErreurControleable, StringTable.sj(10992) + this.mGroupeContactActuel.Nom + StringTable.sj(10786));
                }
            }
            catch (System.Exception v_ex)
            {
                string v_log = StringTable.sj(10802) + v_ex.Message;
                this.mLog.Add(LogLevel.ErreurControleable, v_log);
            }
            return v_reussi;
        }

        /// <summary>
        /// Deletes the contacts folder with the group's id from the account's store. A null group
        /// throws, and a folder that cannot be opened is logged and returns false. The current
        /// group is not cleared, even when it is the one deleted.
        /// </summary>
        public bool SupprimerGroupeContact(claGroupeContact p_claGroupeContact)
        {
            bool v_reussi = false;
            Folder v_folderGrp = null;
            this.mLog.Clear();
            this.VerifierConnecte();
            this.VerifierCompte();
            if (p_claGroupeContact == null)
            {
                throw new ArgumentNullException(StringTable.sj(10768));
            }
            try
            {
                NameSpace v_namespace = this.mApplication.GetNamespace(StringTable.sj(10851));
                MAPIFolder v_mailboxFolder = v_namespace.GetFolderFromID(this.CurrentEmailAccount.IdMailbox, Type.Missing);
                // The StoreID of the mailbox root is passed so the folder is looked up in that
                // account's store.
                v_folderGrp = (Folder)v_namespace.GetFolderFromID(p_claGroupeContact.Id, v_mailboxFolder.StoreID);
            }
            catch (System.Exception v_ex)
            {
                this.mLog.Add(LogLevel.ErreurControleable, StringTable.sj(10872) + p_claGroupeContact.Nom + StringTable.sj(10683) + v_ex.Message + StringTable.sj(10673));
            }
            if (v_folderGrp != null)
            {
                try
                {
                    v_folderGrp.Delete();
                    v_reussi = true;
                }
                catch (System.Exception v_ex)
                {
                    this.mLog.Add(LogLevel.ErreurControleable, StringTable.sj(10675) + p_claGroupeContact.Nom + StringTable.sj(10683) + v_ex.Message + StringTable.sj(10673));
                }
            }
            return v_reussi;
        }

        /// <summary>
        /// Deletes a contact of the current folder found by EntryID. An empty id throws, a missing
        /// group returns false, and a contact not found is logged.
        /// </summary>
        public bool SupprimerContact(string p_idContact)
        {
            bool v_reussi = false;
            this.mLog.Clear();
            this.VerifierConnecte();
            this.VerifierCompte();
            if (string.IsNullOrEmpty(p_idContact))
            {
                throw new ArgumentNullException(StringTable.sj(10744));
            }
            if (this.mGroupeContactActuel == null)
            {
                return v_reussi;
            }
            try
            {
                if (this.mFolderContactActuel != null)
                {
                    if (this.TryFindContact(p_idContact, out ContactItem v_contactOut))
                    {
                        v_contactOut.Delete();
                        v_reussi = true;
                    }
                    else
                    {
                        this.mLog.Add(LogLevel.ErreurControleable, StringTable.sj(10740) + p_idContact + StringTable.sj(10707));
                    }
                }
                else
                {
                    this.mLog.Add(LogLevel.ErreurControleable, StringTable.sj(10740) + p_idContact + StringTable.sj(10558) + this.mGroupeContactActuel.Nom + StringTable.sj(10520));
                }
            }
            catch (System.Exception v_ex)
            {
                string v_log = StringTable.sj(10519) + p_idContact + StringTable.sj(10568) + v_ex.Message;
                this.mLog.Add(LogLevel.ErreurControleable, v_log);
            }
            return v_reussi;
        }

        /// <summary>
        /// Makes the given folder the target of all contact operations. The folder's current name
        /// is copied into p_grpContact, and that same object is kept as the current group, so later
        /// changes the caller makes to it are seen here. A null group or unknown id is caught,
        /// logged and returns false.
        /// </summary>
        public bool SetCurrentGroupeContact(ref claGroupeContact p_grpContact)
        {
            bool v_reussi = false;
            this.mLog.Clear();
            this.VerifierConnecte();
            this.VerifierCompte();
            try
            {
                NameSpace v_namespace = this.mApplication.GetNamespace(StringTable.sj(10573));
                MAPIFolder v_mailboxFolder = v_namespace.GetFolderFromID(this.CurrentEmailAccount.IdMailbox, Type.Missing);
                Folder v_folderGrp = (Folder)v_namespace.GetFolderFromID(p_grpContact.Id, v_mailboxFolder.StoreID);
                if (v_folderGrp != null)
                {
                    this.mFolderContactActuel = v_folderGrp;
                    if (p_grpContact.Nom != v_folderGrp.Name)
                    {
                        p_grpContact.Nom = v_folderGrp.Name;
                    }
                    this.mGroupeContactActuel = p_grpContact;
                    v_reussi = true;
                }
            }
            catch (System.Exception v_ex)
            {
                this.mLog.Add(LogLevel.ErreurControleable, StringTable.sj(10562) + v_ex.Message);
                v_reussi = false;
            }
            return v_reussi;
        }

        /// <summary>
        /// Prépare la table des contacts du dossier courant, avec ses colonnes
        /// si toutes les données sont demandées
        /// </summary>
        private bool ConstruireTableContacts(out Table p_ret_table, bool p_idSeulement)
        {
            bool v_reussi = false;
            p_ret_table = null;
            try
            {
                // A null filter covers all user items of the folder; when full data is requested,
                // columns named by string table entries are added in a fixed order.
                Table v_table = this.mFolderContactActuel.GetTable(null, OlTableContents.olUserItems);
                p_ret_table = v_table;
                if (!p_idSeulement)
                {
                    int[] v_idColonnes = { 10370, 10395, 10389, 10345, 10343, 12094, 12038, 10467, 10485, 12203, 12217, 10249, 10256, 12174, 12186, 10459, 10287, 12138, 12145, 12256, 12272, 10357, 10328, 12230, 12247, 12099 };
                    foreach (int v_idColonne in v_idColonnes)
                    {
                        p_ret_table.Columns.Add(StringTable.sj(v_idColonne));
                    }
                }
                v_reussi = true;
            }
            catch (System.Exception v_ex)
            {
                v_reussi = false;
                this.mLog.Add(LogLevel.ErreurControleable, StringTable.sj(12119) + v_ex.Message);
            }
            return v_reussi;
        }

        /// <summary>
        /// Same walk as RechRecursCalendRecur, but it lists folders whose default item type is
        /// contact.
        /// </summary>
        private void RechRecursGroupeContact(ref List<claGroupeContact> p_ref_listGrp, Folders p_folders, string p_mailboxEntryId, ref string p_idPremDossier)
        {
            if (p_mailboxEntryId != p_idPremDossier)
            {
                foreach (Folder v_folder in p_folders)
                {
                    if (v_folder.DefaultItemType == OlItemType.olContactItem)
                    {
                        p_ref_listGrp.Add(new claGroupeContact(v_folder.EntryID, v_folder.Name));
                    }
                    if (v_folder.Folders.Count > 0)
                    {
                        this.RechRecursGroupeContact(ref p_ref_listGrp, v_folder.Folders, v_folder.EntryID, ref p_idPremDossier);
                    }
                }
            }
        }

        /// <summary>
        /// Scans the current folder linearly, comparing EntryID exactly. The foreach casts each
        /// item to ContactItem, so a non-contact item met before the match throws, is logged, and
        /// the result is false.
        /// </summary>
        internal bool TryFindContact(string p_idContact, out ContactItem p_ret_contact)
        {
            bool v_reussi = false;
            p_ret_contact = null;
            if (string.IsNullOrEmpty(p_idContact))
            {
                throw new ArgumentNullException(StringTable.sj(11923));
            }
            try
            {
                foreach (ContactItem v_contact in this.mFolderContactActuel.Items)
                {
                    if (v_contact.EntryID == p_idContact)
                    {
                        p_ret_contact = v_contact;
                        break;
                    }
                }
                if (p_ret_contact != null)
                {
                    v_reussi = true;
                }
            }
            catch (System.Exception v_ex)
            {
                string v_log = StringTable.sj(12015) + p_idContact + StringTable.sj(11816) + v_ex.Message;
                this.mLog.Add(LogLevel.ErreurControleable, v_log);
            }
            return v_reussi;
        }

        /// <summary>
        /// Formats p_format with the elapsed seconds as its only argument, then resets the
        /// stopwatch so it can be started again for the next phase.
        /// </summary>
        private void TracerChrono(Stopwatch p_chrono, string p_format)
        {
            p_chrono.Stop();
            this.mLog.Add(LogLevel.EffacerApresSync, string.Format(p_format, p_chrono.Elapsed.TotalSeconds));
            p_chrono.Reset();
        }
    }
}
