/*
 * Keeps per-user settings in a claXmlIniManager store and hands some of them to a claGlobalInfo.
 * The constructor loads the store, or initializes it if loading throws, and copies the trace flags
 * and SQL Server instance and timeout into the global info. It then writes any missing switch
 * defaults. Load reads the remembered base, the proxy, the spreadsheet settings and the day
 * windows, and the Save methods write values back and persist the file. claUserLicence holds
 * option flags, and claUserPrivilege reads and sets privileges as bits packed in long role masks.
 */
using System;
using CalreVo.Kernel;
using CalreVo.Wpf;

namespace ReflexClient.Common {

	// ========================================================================================
	// Classe pour la gestion des parametres globaux utilisateur
	// ========================================================================================
	public class claUserGlobalSettings {

		#region Variables internes

		private claXmlIniManager m_XmlManager;

		private claTableurSettings m_Tableur;

		private const string SECTION_PREFERENCES = "Preferences";

		private const string SECTION_BASE_MEMO = "Base_Memo";

		private const string SECTION_INTERNET_MEMO = "Internet_Memo";

		private const string SECTION_COMMUTATEURS = "Commutateurs";

		private const string KEY_LANGUAGE = "Language";

		private const string KEY_PREF_NB_JOURS_RECENT = "pref_nb_jours_recent";

		private const string KEY_PREF_NB_JOURS_NOUVEAU = "pref_nb_jours_nouveau";

		private const string KEY_SQLSERVER_INSTANCE = "sqlserver_instance";

		private const string KEY_SQLSERVER_TIMEOUT_SERVER = "sqlserver_timeout_server";

		private const string KEY_USER_LASTBASE = "user_lastbase";

		private const string KEY_USER_LASTHTTPPROXY = "user_lasthttpproxy";

		private const string KEY_MODE_TRACE = "mode_trace";

		private const string KEY_MODE_JOURNAL = "mode_journal";

		private const string KEY_MODE_TRACE_GEOLOCALISATION = "mode_trace_geolocalisation";

		private const string MASQUE_CLE = "<KEY_PLACEHOLDER>";

		private const string MASQUE_IV = "<IV_PLACEHOLDER>";

		#endregion

		#region Variables privées

		private string m_Lastbase = "";
		private string m_LastHttpProxy = "";
		private int m_NbJours_Recent = 1;
		private DateTime m_Date_Recent = DateTime.Today;
		private int m_NbJours_Nouveau = 1;
		private DateTime m_Date_Nouveau = DateTime.Today;

		#endregion

		public claUserGlobalSettings(claGlobalInfo p_oGlobalInfo) {

			m_XmlManager = new claXmlIniManager();
			// A store that cannot be loaded is replaced by a fresh one rather than failing
			// construction.
			try {
				m_XmlManager.Load_UserFolderGlobal();
			} catch (Exception ex) {
				m_XmlManager.Init_UserFolderGlobal();
			}

			// Trace and journal flags are read only for the admin program; otherwise claGlobalInfo
			// keeps whatever values it already had. bool.Parse throws on anything other than true
			// or false, ignoring case.
			if (p_oGlobalInfo.LogicielAdmin) {
				p_oGlobalInfo.ModeTrace_Geolocalisation = bool.Parse(m_XmlManager.GetValue(SECTION_PREFERENCES, "mode_trace_geolocalisation", "false"));
				p_oGlobalInfo.ModeTrace = bool.Parse(m_XmlManager.GetValue(SECTION_PREFERENCES, "mode_trace", "false"));
				p_oGlobalInfo.ModeJournal = bool.Parse(m_XmlManager.GetValue(SECTION_PREFERENCES, "mode_journal", "true"));
			}

			p_oGlobalInfo.SQLServer_Instance = m_XmlManager.GetValue(SECTION_COMMUTATEURS, "sqlserver_instance", "");
			// A non-empty instance gets a leading backslash, so "SQLEXPRESS" becomes
			// "\SQLEXPRESS"; an empty or null value is normalized to "".
			if (!string.IsNullOrEmpty(p_oGlobalInfo.SQLServer_Instance)) {
				p_oGlobalInfo.SQLServer_Instance = @"\" + p_oGlobalInfo.SQLServer_Instance;
			} else {
				p_oGlobalInfo.SQLServer_Instance = "";
			}

			// This read happens before Save_Switches, so when the key is absent the first run uses
			// 30, while the file is given "15" for later runs.
			p_oGlobalInfo.SQLServer_TimeOut_Server = Convert.ToInt32(NumericHelper.Val(m_XmlManager.GetValue(SECTION_COMMUTATEURS, "sqlserver_timeout_server", "30")));

			// Runs last so that missing defaults are written after the values above have been
			// read.
			Save_Switches();

		}

		#region Propriétés

		public claXmlIniManager XmlManager {
			get { return m_XmlManager; }
			set { m_XmlManager = value; }
		}

		public string Lastbase {
			get { return m_Lastbase; }
		}

		public string LastHttpProxy {
			get { return m_LastHttpProxy; }
		}

		public claTableurSettings Tableur {
			get { return m_Tableur; }
			set { m_Tableur = value; }
		}

		public DateTime Date_Recent {
			get { return m_Date_Recent; }
		}

		public DateTime Date_Nouveau {
			get { return m_Date_Nouveau; }
		}

		/// <summary>
		/// Setting the count also fixes the threshold date: 30 gives today minus 30 days. The date
		/// is computed once here and stays fixed until the property is set again.
		/// </summary>
		public int NbJours_Recent {
			get { return m_NbJours_Recent; }
			set {
				m_NbJours_Recent = value;
				m_Date_Recent = DateTime.Today.AddDays(-m_NbJours_Recent);
			}
		}

		public int NbJours_Nouveau {
			get { return m_NbJours_Nouveau; }
			set {
				m_NbJours_Nouveau = value;
				m_Date_Nouveau = DateTime.Today.AddDays(-m_NbJours_Nouveau);
			}
		}
		#endregion

		public void Load(string p_Language) {

			// Load, Save_Switches and Save_LastBase all pass "user_lastbase" and "Base_Memo" in
			// the same order, so they read and write the same entry.
			m_Lastbase = m_XmlManager.GetValue("user_lastbase", "Base_Memo", "");

			m_LastHttpProxy = m_XmlManager.GetValue("user_lasthttpproxy", "Internet_Memo", "");

			// Charger les settings du tableur stockés dans USERFOLDER
			m_Tableur = new claTableurSettings(m_XmlManager);
			m_Tableur.Load(p_Language);

			// int.Parse throws if the stored text is not an integer. Going through the property
			// also recomputes the matching date.
			NbJours_Recent = int.Parse(m_XmlManager.GetValue("Preferences", "pref_nb_jours_recent", "30"));
			NbJours_Nouveau = int.Parse(m_XmlManager.GetValue("Preferences", "pref_nb_jours_nouveau", "30"));

		}

		/// <summary>
		/// Enregistre les parametres dans le fichier INI dans USERFOLDER
		/// </summary>
		public void Save() {
			m_XmlManager.Save();
		}

		/// <summary>
		/// Enregistre les parametres dans le fichier INI dans USERFOLDER
		/// </summary>
		public void Save_Switches() {

			// Tracks whether any default was added, so an already complete file is not rewritten.
			bool val = false;

			if (!m_XmlManager.KeyExists(SECTION_COMMUTATEURS, KEY_SQLSERVER_TIMEOUT_SERVER)) {
				m_XmlManager.SetValue(SECTION_COMMUTATEURS, KEY_SQLSERVER_TIMEOUT_SERVER, "15");
				val = true;
			}

			if (!m_XmlManager.KeyExists(SECTION_COMMUTATEURS, KEY_SQLSERVER_INSTANCE)) {
				m_XmlManager.SetValue(SECTION_COMMUTATEURS, KEY_SQLSERVER_INSTANCE, "");
				val = true;
			}

			if (!m_XmlManager.KeyExists("user_lastbase", "Base_Memo")) {
				m_XmlManager.SetValue("user_lastbase", "Base_Memo", "Base_1");
				val = true;
			}

			if (val) {
				m_XmlManager.Save();
			}

		}

		/// <summary>
		/// Enregistre les préférences (jours des récents et des nouveaux, tableur) dans USERFOLDER
		/// </summary>
		public void Save_Preferences() {

			m_XmlManager.SetValue(SECTION_PREFERENCES, KEY_PREF_NB_JOURS_RECENT, m_NbJours_Recent.ToString());
			m_XmlManager.SetValue(SECTION_PREFERENCES, KEY_PREF_NB_JOURS_NOUVEAU, m_NbJours_Nouveau.ToString());
			// The spreadsheet settings are skipped when Load has not run and Tableur was never
			// assigned.
			if (m_Tableur != null) {
				m_Tableur.Save();
			}
			m_XmlManager.Save();

		}

		/// <summary>
		/// Updates the in-memory value and writes the file immediately.
		/// </summary>
		public void Save_LastBase(string p_Lastbase) {

			m_Lastbase = p_Lastbase;

			m_XmlManager.SetValue("user_lastbase", "Base_Memo", m_Lastbase);
			m_XmlManager.Save();

		}

		public void Save_LastProxy(string p_Lastproxy) {

			m_LastHttpProxy = p_Lastproxy;

			m_XmlManager.SetValue("user_lasthttpproxy", "Internet_Memo", m_LastHttpProxy);
			m_XmlManager.Save();

		}

		/// <summary>
		/// Only changes the store in memory; the language is persisted by a later Save or by any
		/// other method here that saves.
		/// </summary>
		public void Set_Language(string p_Language) {

			m_XmlManager.SetValue("Commutateurs", "Language", p_Language);

		}

	}

	#region Classes locales

	#region claUserLicence

	/// <summary>
	/// Licence options, all false until set.
	/// </summary>
	public class claUserLicence {

		#region Variables privées

		private bool m_Option_Creation_Serveur;
		private bool m_Option_CRM;
		private bool m_Option_Consolidation;
		private bool m_Option_Mesures_Externes;

		#endregion

		#region Constructeurs

		public claUserLicence() {
			m_Option_Creation_Serveur = false;
			m_Option_CRM = false;
			m_Option_Consolidation = false;
			m_Option_Mesures_Externes = false;
		}
		#endregion

		#region Propriétés

		public bool Option_Creation_Serveur {
			get { return m_Option_Creation_Serveur; }
			set { m_Option_Creation_Serveur = value; }
		}

		public bool Option_CRM {
			get { return m_Option_CRM; }
			set { m_Option_CRM = value; }
		}

		public bool Option_Consolidation {
			get { return m_Option_Consolidation; }
			set { m_Option_Consolidation = value; }
		}

		public bool Option_Mesures_Externes {
			get { return m_Option_Mesures_Externes; }
			set { m_Option_Mesures_Externes = value; }
		}
		#endregion

	}
	#endregion

	#region claUserPrivilege

	/// <summary>
	/// Holds three role masks. Privilege number n is tested against bit n-1 of the mask.
	/// </summary>
	public class claUserPrivilege {
		private claUserInfo m_oUserInfo;
		private long m_Roles;
		private long m_Roles_Cube;
		private long m_Roles_Confidentiel;

		public long Roles {
			get { return m_Roles; }
			set { m_Roles = value; }
		}

		public long Roles_Cube {
			get { return m_Roles_Cube; }
			set { m_Roles_Cube = value; }
		}

		public long Roles_Confidentiel {
			get { return m_Roles_Confidentiel; }
			set { m_Roles_Confidentiel = value; }
		}
		public claUserPrivilege(claUserInfo p_oUserInfo) {
			m_oUserInfo = p_oUserInfo;
		}

		internal void Appliquer_Droits() {
			// Without a defined environment every right is denied, whatever the masks hold.
			if (m_oUserInfo.Environnement_Defini) {
				m_oUserInfo.Voir_Toutes_les_Societes = Get(ePrivilege.OptionVoirToutesLesSocietes);
				m_oUserInfo.Voir_Enregistrements_Annules = Get(ePrivilege.OptionVoirEnrAnnules);
				m_oUserInfo.Modification_CRM_Autorisee = Get(ePrivilege.OptionModifierCRM);
				// Negated: a set OptionModifierCubes bit turns cube modification off.
				m_oUserInfo.Modification_CUBE_Autorisee = !Get(ePrivilege.OptionModifierCubes);
			} else {
				m_oUserInfo.Voir_Toutes_les_Societes = false;
				m_oUserInfo.Voir_Enregistrements_Annules = false;
				m_oUserInfo.Modification_CRM_Autorisee = false;
				m_oUserInfo.Modification_CUBE_Autorisee = false;
			}
		}

		public bool Get(ePrivilege p_droit) {
			return GetFromRole(m_Roles, Convert.ToInt16(p_droit));
		}

		public bool Voir_Cube(eTypeCube p_TypeCube) {
			return GetFromRole(m_Roles_Cube, (short)p_TypeCube);
		}

		public bool Voir_Cube_Confidentiel(eTypeCube p_Typecube) {
			return GetFromRole(m_Roles_Confidentiel, (short)p_Typecube);
		}

		/// <summary>
		/// With p_droit 3 the mask is 2^2 = 4, so roles 5 (binary 101) gives false and roles 6
		/// (binary 110) gives true. With p_droit 64, 2^63 exceeds long.MaxValue and Convert.ToInt64
		/// throws an OverflowException.
		/// </summary>
		static public bool GetFromRole(long p_Roles, short p_droit) {

			long puissance = Convert.ToInt64(Math.Pow(2, p_droit - 1));

			if ((p_Roles & puissance) == puissance) {
				return true;
			} else {
				return false;
			}

		}

		/// <summary>
		/// Adds or subtracts the bit only when its state differs, so the arithmetic never carries
		/// into other bits. Roles 5 with p_droit 2 set to true becomes 7, and setting it again
		/// leaves 7.
		/// </summary>
		static public long SetToRole(long p_Roles, short p_droit, bool p_val_droit) {

			long role = 0;
			long puissance = Convert.ToInt64(Math.Pow(2, p_droit - 1));
			role = p_Roles;

			if (p_val_droit) {

				if (!GetFromRole(p_Roles, p_droit)) {
					role = role + puissance;
				}

			} else {

				if (GetFromRole(p_Roles, p_droit)) {
					role = role - puissance;
				}

			}

			return role;

		}

	}
	#endregion

	#endregion

}
