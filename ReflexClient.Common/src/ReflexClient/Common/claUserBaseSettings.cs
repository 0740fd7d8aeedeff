/*
 * Holds a user's settings for one base and keeps them in one XML file per base, through a
 * claXmlIniManager organised by section and key. Load_File_Of_Base sets the path and reads the
 * file and the login. Load_User then turns the stored text into typed preferences, falling back to
 * a default when a value is missing or does not parse. Each Save method writes its own group of
 * keys and saves the file at once, so a value changed in memory reaches the file only through the
 * method that covers its key.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.IO;
using CalreVo.Kernel;

namespace ReflexClient.Common
{
    // ========================================================================================
    // Paramètres de l'utilisateur propres à une base : fichier <base>.xml dans USERFOLDER
    // ========================================================================================
    public class claUserBaseSettings
    {
        private const string SECTION_LOGIN = "Login";
        private const string SECTION_PREFERENCES = "Preferences";
        private const string SECTION_SYNCHRO = "Synchronisation";
        private const string SECTION_FENETRES = "Fenetres";
        private const string SECTION_PAGES = "Pages";

        /// <summary>
        /// Every read and write goes through this manager. Replacing it through XmlManager makes
        /// later reads and saves use whatever the new manager holds.
        /// </summary>
        private claXmlIniManager m_XmlManager = new claXmlIniManager();
        /// <summary>
        /// Empty until Load_File_Of_Base runs; while it is empty, Kill_File_Of_Base deletes
        /// nothing.
        /// </summary>
        private string m_Chemin = "";
        /// <summary>
        /// Meaningful only while Pref_Date_jour_base_Definie is true; otherwise Date_jour_base
        /// ignores it.
        /// </summary>
        private DateTime m_Date_jour_base = DateTime.Today;

        /// <summary>The document selected in each page (-1 when none).</summary>
        public class claPageSelection
        {
            /// <summary>
            /// Kept in memory only: no Load or Save method here reads or writes it.
            /// </summary>
            private readonly Dictionary<ePage, int> m_Selection = new Dictionary<ePage, int>();

            public int this[ePage p_Page]
            {
                // A page that was never set gives -1; setting a page again replaces its id.
                get { int l_Id; return m_Selection.TryGetValue(p_Page, out l_Id) ? l_Id : -1; }
                set { m_Selection[p_Page] = value; }
            }
        }

        public claXmlIniManager XmlManager
        {
            get { return m_XmlManager; }
            set { m_XmlManager = value; }
        }

        public string Login { get; private set; } = "";
        public string Password { get; private set; } = "";

        public claPageSelection Page_Selection { get; } = new claPageSelection();

        public bool Pref_Synchronisation_CRM_Active { get; set; }
        public bool Pref_Synchronisation_ERP { get; set; }
        public bool Pref_Synchronisation_AGENDA_Active { get; set; }
        public bool Pref_Synchronisation_CONTACTS_Active { get; set; }
        public bool Pref_Synchronisation_CUBE_Auto_Start_Disabled { get; set; }
        public bool Pref_Synchronisation_PJ_Etendue { get; set; }
        public bool Pref_Synchronisation_PJ_Etendue_Next { get; set; }
        public short Pref_Synchronisation_PJ_Niveau { get; set; }

        public TimeSpan Pref_Agenda_Heure_Debut_Travail { get; set; } = new TimeSpan(8, 0, 0);
        public TimeSpan Pref_Agenda_Heure_Fin_Travail { get; set; } = new TimeSpan(18, 0, 0);
        public DayOfWeek Pref_Agenda_Premier_Jour_Semaine { get; set; } = DayOfWeek.Monday;
        public CalendarWeekRule Pref_Agenda_Premiere_Semaine_Annee { get; set; } = CalendarWeekRule.FirstFourDayWeek;
        /// <summary>Working days, one bit a day from Sunday (bit 0) to Saturday (bit 6).</summary>
        public byte Pref_Agenda_Flags_Jours_Semaine_Travail { get; set; } = 62;

        public string Pref_Echange_Dossier { get; private set; } = "";
        public string Pref_PJ_Dossier { get; private set; } = "";

        public string Apparence_Theme { get; set; } = "";
        public string Apparence_Couleur_Accent { get; set; } = "";

        public bool frmDetailSociete_Contacts_Groupe { get; set; }
        public bool frmDropZone_Memo_Open { get; set; }
        public int frmMemo_State { get; set; }
        public Rectangle frmMemo_Location { get; set; }
        public int frmListe_State { get; set; }
        public Rectangle frmListe_Location { get; set; }

        /// <summary>The day the user works at in this base: today unless a day is set in the preferences.</summary>
        public DateTime Date_jour_base
        {
            // DateTime.Today is read on each call, so a working day that is not set follows the
            // clock past midnight.
            get { return Pref_Date_jour_base_Definie ? m_Date_jour_base : DateTime.Today; }
        }

        public bool Pref_Date_jour_base_Definie { get; private set; }

        /// <summary>Sets the working day; Constantes.ctDATE_MIN gives today back.</summary>
        public void Set_Date_jour_base(DateTime p_Date)
        {
            // ctDATE_MIN marks "not set": passing it clears the flag, and any other date sets it.
            Pref_Date_jour_base_Definie = p_Date != Constantes.ctDATE_MIN;
            // Only the day is kept and the time of day is dropped, so the getter returns midnight
            // of that day.
            m_Date_jour_base = p_Date.Date;
        }

        /// <summary>Reads the settings file of the base (empty settings when it does not exist yet).</summary>
        public void Load_File_Of_Base(string p_NomBase)
        {
            // The file is the base name plus .xml in the folder from Get_UserAppData_Path; base
            // "Ventes" gives Ventes.xml there.
            m_Chemin = Path.Combine(claXmlIniManager.Get_UserAppData_Path(), p_NomBase + ".xml");
            m_XmlManager.Init_ThisPath(m_Chemin);
            if (File.Exists(m_Chemin)) m_XmlManager.Deserialiser(File.ReadAllText(m_Chemin));
            // The login is read here and not in Load_User. Load_User reads the manager filled by
            // this call, so it has to run after it.
            Login = m_XmlManager.GetValue(SECTION_LOGIN, "login", "");
            Password = m_XmlManager.GetValue(SECTION_LOGIN, "password", "");
        }

        public void Kill_File_Of_Base()
        {
            if (m_Chemin != "" && File.Exists(m_Chemin)) File.Delete(m_Chemin);
            m_XmlManager.Init_ThisPath(m_Chemin);
        }

        /// <summary>Reads the user's preferences; the CRM ones only when the profile opens the CRM.</summary>
        public void Load_User(bool p_Profil_CRM_Acceder)
        {
            // && stops before reading when the profile has no CRM access, so these four switches
            // are false whatever the file holds. Save_Preferences then writes false for crm_active
            // and erp, replacing the stored values.
            Pref_Synchronisation_CRM_Active = p_Profil_CRM_Acceder && Lire_Bool(SECTION_SYNCHRO, "crm_active", true);
            Pref_Synchronisation_ERP = p_Profil_CRM_Acceder && Lire_Bool(SECTION_SYNCHRO, "erp", false);
            Pref_Synchronisation_AGENDA_Active = p_Profil_CRM_Acceder && Lire_Bool(SECTION_SYNCHRO, "agenda_active", false);
            Pref_Synchronisation_CONTACTS_Active = p_Profil_CRM_Acceder && Lire_Bool(SECTION_SYNCHRO, "contacts_active", false);
            // The attachment and cube settings are read whatever the profile.
            Pref_Synchronisation_PJ_Etendue = Lire_Bool(SECTION_SYNCHRO, "pj_etendue", false);
            Pref_Synchronisation_PJ_Etendue_Next = Lire_Bool(SECTION_SYNCHRO, "pj_etendue_next", false);
            Pref_Synchronisation_PJ_Niveau = (short)Lire_Int(SECTION_SYNCHRO, "pj_niveau", 0);
            Pref_Synchronisation_CUBE_Auto_Start_Disabled = Lire_Bool(SECTION_SYNCHRO, "cube_auto_start_disabled", false);

            // Stored as minutes since midnight: the default 8 * 60 = 480 gives 08:00, and 18 * 60
            // = 1080 gives 18:00.
            Pref_Agenda_Heure_Debut_Travail = TimeSpan.FromMinutes(Lire_Int(SECTION_PREFERENCES, "agenda_heure_debut", 8 * 60));
            Pref_Agenda_Heure_Fin_Travail = TimeSpan.FromMinutes(Lire_Int(SECTION_PREFERENCES, "agenda_heure_fin", 18 * 60));
            // These casts do not check the value: a stored 9 becomes a DayOfWeek that names no
            // day.
            Pref_Agenda_Premier_Jour_Semaine = (DayOfWeek)Lire_Int(SECTION_PREFERENCES, "agenda_premier_jour", (int)DayOfWeek.Monday);
            Pref_Agenda_Premiere_Semaine_Annee = (CalendarWeekRule)Lire_Int(SECTION_PREFERENCES, "agenda_premiere_semaine", (int)CalendarWeekRule.FirstFourDayWeek);
            // The default 62 is binary 0111110, which sets bits 1 to 5 (Monday to Friday) and
            // leaves Sunday (bit 0) and Saturday (bit 6) off.
            Pref_Agenda_Flags_Jours_Semaine_Travail = (byte)Lire_Int(SECTION_PREFERENCES, "agenda_jours_travail", 62);
            DateTime l_Date;
            // An empty or unparsable date maps to ctDATE_MIN, which leaves the working day unset.
            // Save_Preferences writes yyyy-MM-dd, which this invariant parse reads back.
            Set_Date_jour_base(DateTime.TryParse(m_XmlManager.GetValue(SECTION_PREFERENCES, "date_jour_base", ""), CultureInfo.InvariantCulture, DateTimeStyles.None, out l_Date) ? l_Date : Constantes.ctDATE_MIN);
            Pref_Echange_Dossier = m_XmlManager.GetValue(SECTION_PREFERENCES, "echange_dossier", "");
            Pref_PJ_Dossier = m_XmlManager.GetValue(SECTION_PREFERENCES, "pj_dossier", "");
            Apparence_Theme = m_XmlManager.GetValue(SECTION_PREFERENCES, "theme", "");
            Apparence_Couleur_Accent = m_XmlManager.GetValue(SECTION_PREFERENCES, "couleur_accent", "");

            frmDetailSociete_Contacts_Groupe = Lire_Bool(SECTION_FENETRES, "societe_contacts_groupe", false);
            frmDropZone_Memo_Open = Lire_Bool(SECTION_FENETRES, "memo_dropzone", false);
        }

        public void Save_Login(string p_Login, string p_Password)
        {
            // Null becomes an empty string both in memory and in the file.
            Login = p_Login ?? "";
            Password = p_Password ?? "";
            m_XmlManager.SetValue(SECTION_LOGIN, "login", Login);
            m_XmlManager.SetValue(SECTION_LOGIN, "password", Password);
            // Writes the file now, as every Save method in this class does.
            m_XmlManager.Save();
        }

        public void Clear_Login()
        {
            // Keeps both keys with empty values rather than removing them, so a later
            // Load_File_Of_Base reads an empty login and password.
            Save_Login("", "");
        }

        /// <summary>
        /// Covers only the keys below. agenda_active, contacts_active, pj_etendue_next, the
        /// folders, the theme and the window flags are written by their own methods.
        /// </summary>
        public void Save_Preferences()
        {
            Ecrire(SECTION_SYNCHRO, "crm_active", Pref_Synchronisation_CRM_Active);
            Ecrire(SECTION_SYNCHRO, "erp", Pref_Synchronisation_ERP);
            Ecrire(SECTION_SYNCHRO, "pj_etendue", Pref_Synchronisation_PJ_Etendue);
            Ecrire(SECTION_SYNCHRO, "pj_niveau", Pref_Synchronisation_PJ_Niveau);
            Ecrire(SECTION_SYNCHRO, "cube_auto_start_disabled", Pref_Synchronisation_CUBE_Auto_Start_Disabled);
            // (int)TotalMinutes truncates: 08:30:45 is stored as 510 and read back as 08:30.
            Ecrire(SECTION_PREFERENCES, "agenda_heure_debut", (int)Pref_Agenda_Heure_Debut_Travail.TotalMinutes);
            Ecrire(SECTION_PREFERENCES, "agenda_heure_fin", (int)Pref_Agenda_Heure_Fin_Travail.TotalMinutes);
            Ecrire(SECTION_PREFERENCES, "agenda_premier_jour", (int)Pref_Agenda_Premier_Jour_Semaine);
            Ecrire(SECTION_PREFERENCES, "agenda_premiere_semaine", (int)Pref_Agenda_Premiere_Semaine_Annee);
            Ecrire(SECTION_PREFERENCES, "agenda_jours_travail", Pref_Agenda_Flags_Jours_Semaine_Travail);
            // Writes an empty value when no day is set, and Load_User reads that back as unset.
            m_XmlManager.SetValue(SECTION_PREFERENCES, "date_jour_base", Pref_Date_jour_base_Definie ? m_Date_jour_base.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture) : "");
            m_XmlManager.Save();
        }

        /// <summary>The agenda and contacts synchronisation switches.</summary>
        public void Save_SynchroConfig()
        {
            Ecrire(SECTION_SYNCHRO, "agenda_active", Pref_Synchronisation_AGENDA_Active);
            Ecrire(SECTION_SYNCHRO, "contacts_active", Pref_Synchronisation_CONTACTS_Active);
            m_XmlManager.Save();
        }

        public void Save_SynchroDocEtendueNext(bool p_Valeur)
        {
            Pref_Synchronisation_PJ_Etendue_Next = p_Valeur;
            Ecrire(SECTION_SYNCHRO, "pj_etendue_next", p_Valeur);
            m_XmlManager.Save();
        }

        public void Save_EchangeDossier(string p_Dossier)
        {
            Pref_Echange_Dossier = p_Dossier ?? "";
            m_XmlManager.SetValue(SECTION_PREFERENCES, "echange_dossier", Pref_Echange_Dossier);
            m_XmlManager.Save();
        }

        public void Save_PJ_Dossier(string p_Dossier)
        {
            Pref_PJ_Dossier = p_Dossier ?? "";
            m_XmlManager.SetValue(SECTION_PREFERENCES, "pj_dossier", Pref_PJ_Dossier);
            m_XmlManager.Save();
        }

        /// <summary>Appearance and window states, written when the application closes.</summary>
        public void Save()
        {
            m_XmlManager.SetValue(SECTION_PREFERENCES, "theme", Apparence_Theme ?? "");
            m_XmlManager.SetValue(SECTION_PREFERENCES, "couleur_accent", Apparence_Couleur_Accent ?? "");
            Ecrire(SECTION_FENETRES, "societe_contacts_groupe", frmDetailSociete_Contacts_Groupe);
            Ecrire(SECTION_FENETRES, "memo_dropzone", frmDropZone_Memo_Open);
            m_XmlManager.Save();
        }

        private bool Lire_Bool(string p_Section, string p_Cle, bool p_Defaut)
        {
            bool l_Valeur;
            // bool.TryParse ignores case and surrounding white space, so "true" and "True" both
            // read as set; any other text gives the default.
            return bool.TryParse(m_XmlManager.GetValue(p_Section, p_Cle, ""), out l_Valeur) ? l_Valeur : p_Defaut;
        }

        private int Lire_Int(string p_Section, string p_Cle, int p_Defaut)
        {
            int l_Valeur;
            // Invariant culture with NumberStyles.Integer allows a sign and surrounding spaces but
            // no separators or decimals, so "1,080" falls back to the default.
            return int.TryParse(m_XmlManager.GetValue(p_Section, p_Cle, ""), NumberStyles.Integer, CultureInfo.InvariantCulture, out l_Valeur) ? l_Valeur : p_Defaut;
        }

        private void Ecrire(string p_Section, string p_Cle, object p_Valeur)
        {
            // Convert.ToString with the invariant culture writes bools as True or False and
            // numbers as plain digits, which Lire_Bool and Lire_Int parse back.
            m_XmlManager.SetValue(p_Section, p_Cle, Convert.ToString(p_Valeur, CultureInfo.InvariantCulture));
        }
    }
}
