/*
 * Shows the user's preferences in a dialog and writes the edited values back to three stores: the
 * global user settings held by the bag, the per-base user settings of the client base, and the
 * window-level user settings, which hold the print option. The constructor fills the choice lists
 * and the localized texts. Charger must then be called to copy the stored values into the
 * controls. The OK button runs _ControlerPreferences and then _SauverPreferences, which reads the
 * controls back and saves both settings stores. The agenda and contact switches depend on a
 * configuration owned by the current user; that configuration is edited in child dialogs and
 * re-read when they close. Work days travel as a byte of flags: each checkbox Tag gives its bit
 * position, and bit 0 is Sunday.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using MahApps.Metro.Controls;
using CalreVo.Kernel;
using CalreVo.Wpf;
using ReflexClient.AppLayer;
using ReflexClient.ViewModels;
using ReflexClient.WinForm;
using ReflexClient.Common;
using ReflexClient.Controles;

namespace ReflexClient.Fenetres
{
    /// <summary>
    /// Fenêtres de propriétés de l'application.
    /// </summary>
    public partial class WinPreferences : WindowBase
    {
        #region Membres privés

        /// <summary>
        /// Main model that receives the agenda and contact synchronisation access flags on save,
        /// and that tells whether statistics cubes are available.
        /// </summary>
        private MainModel _oRfxMainModel;
        /// <summary>
        /// Window-level user settings: the source and target of the detailed-notes print option,
        /// also passed on to both synchronisation configuration dialogs.
        /// </summary>
        private claWinUser _oWinRFXGlobalSettings;
        /// <summary>
        /// Language read when Charger runs and compared with the selection at save time to decide
        /// whether the language-change messages appear, so Charger must run before OK is used.
        /// </summary>
        private string _Language_InitValue;
        private IEnumerable<Expander> _Expanders;
        /// <summary>
        /// Used only by the three journal link handlers to open the synchronisation journals.
        /// </summary>
        private clsWinPreferences_Wrapper _wrapper;

        #endregion

        #region Constructeurs

        /// <summary>
        /// Constructeur.
        /// </summary>
        /// <param name="p_oBag"></param>
        /// <param name="p_VM"></param>
        /// <param name="p_oBaseCliente"></param>
        public WinPreferences(claBag p_oBag, MainViewModel p_VM, ClaAppLayer p_oBaseCliente)
            : base(p_oBag, p_oBaseCliente)
        {
            // Must come first, since every later step uses named controls that it creates.
            InitializeComponent();

            _oRfxMainModel = p_VM.Model;
            _oWinRFXGlobalSettings = p_VM.WinUser;

            _Expanders = WpfHelper.FindChildren<Expander>(this);
            _wrapper = new clsWinPreferences_Wrapper(p_oBag, p_oBaseCliente);

            // The lists are filled before Charger can run, so the SelectedValue assignments made
            // there can find matching entries; the texts set next do not depend on the lists.
            _Charger_Listes();
            _libeller_textes();
        }

        #endregion

        #region Méthodes privées

        /// <summary>
        /// Listes à choix : langues (celle du système, puis celles de l'application), niveaux de
        /// conservation des fichiers joints, premier jour de la semaine et règle de la première
        /// semaine de l'année.
        /// </summary>
        private void _Charger_Listes()
        {
            // The system-language entry is added first, so index 0 is the fallback Charger uses
            // when the stored language matches no entry.
            var l_Langues = new List<KeyValuePair<string, string>>();
            l_Langues.Add(new KeyValuePair<string, string>(Constantes.ctLANGUE_SYSTEME, _oLocal.GetText(Asy.IdRes, "@NmsLBL_LangueSysteme", "Langue du système")));
            l_Langues.AddRange(vswLocalisation.GetLanguageList());
            cbo_Language.ItemsSource = l_Langues;

            // Only levels 0 and 1 are offered; Charger shows any stored level above 1 as level 1,
            // because no other entry exists.
            var l_Niveaux_PJ = new List<KeyValuePair<short, string>>();
            for (short i = 0; i <= 1; i++)
                l_Niveaux_PJ.Add(new KeyValuePair<short, string>(i, _oLocal.GetText(Asy.IdRes, "claRfxSynchroCRM_Niveau_PJ", "Niveau {0}", i.ToString())));
            cbo_sync_PJ.ItemsSource = l_Niveaux_PJ;

            var l_Jours = new List<KeyValuePair<DayOfWeek, string>>();
            // Enum.GetValues yields the days in enum order, Sunday (0) to Saturday (6), whatever
            // the culture's first day is.
            foreach (DayOfWeek l_Jour in Enum.GetValues(typeof(DayOfWeek)))
                l_Jours.Add(new KeyValuePair<DayOfWeek, string>(l_Jour, StringTools.FirstLetterToUpper(_oLocal.DateTimeInfo.GetDayName(l_Jour))));
            cbo_premier_jour_semaine.ItemsSource = l_Jours;

            var l_Regles = new List<KeyValuePair<CalendarWeekRule, string>>();
            // Each rule is shown by its enum identifier, not by localized text.
            foreach (CalendarWeekRule l_Regle in Enum.GetValues(typeof(CalendarWeekRule)))
                l_Regles.Add(new KeyValuePair<CalendarWeekRule, string>(l_Regle, l_Regle.ToString()));
            // The keys of these four lists (string, short, DayOfWeek, CalendarWeekRule) are the
            // values Charger selects and _SauverPreferences casts back, so changing a key type
            // breaks those casts.
            cbo_premiere_semaine_annee.ItemsSource = l_Regles;
        }

        /// <summary>
        /// Sets only captions: headers, separators, labels, switch captions and button texts, each
        /// from a resource key with a default text. It reads no stored value, so it does not depend
        /// on Charger.
        /// </summary>
        private void _libeller_textes()
        {
            // Titre de la fenêtre ainsi que de ses onglets.
            Title = _oLocal.GetText(Asy.IdRes, "@NmsTIT_WinItemPreferences", "Propriétés");
            exp_general.Header = _oLocal.GetText(Asy.IdRes, "@NmsTIT_ExpTabPropriete", "Général");
            exp_crm.Header = _oLocal.GetText(Asy.IdRes, "@NmsTIT_ExpTab_Synchro_CRM", "Connexion CRM");
            exp_agenda.Header = _oLocal.GetText(Asy.IdRes, "@NmsTIT_ExpTab_Synchro_Agenda", "Agenda");
            exp_contact.Header = _oLocal.GetText(Asy.IdRes, "@NmsTIT_ExpTab_Synchro_Contacts", "Contacts");
            exp_cubes.Header = _oLocal.GetText(Asy.IdRes, "@NmsTIT_ExpTab_Cubes", "Statistiques");

            // Excel.
            sep_Excel.Text = _oLocal.GetText(Asy.IdRes, "@NmsTIT_PrefExcel", "TABLEUR", ":");
            lbl_Excel_DateDefaut.Content = _oLocal.GetText(Asy.IdRes, "@NmsLBL_ExcelParamDefaut", "Retour par défaut") + " traDeuxPoints";

            // Mode réseau - VMC.
            sep_VMC.Text = _oLocal.GetText(Asy.IdRes, "@NmsTIT_VMC", "VISUALISEUR MODELES COMMUNS");
            chk_Tableur_Relais.Content = _oLocal.GetText(Asy.IdRes, "@NmsLBL_Tableur_Relais", "Utiliser un logiciel relais");
            chk_Num_Port_VMC.Content = _oLocal.GetText(Asy.IdRes, "@NmsLBL_VMC_Num_Port", "Port du serveur VMC") + " traDeuxPoints";
            txt_Num_Port_VMC.Text = _oLocal.GetText(Asy.IdRes, "@NmsPAS_ConnexionPortVMCPasSpecifie", "Entrez le port de connexion du service VMC d'Opale.");

            // Langue
            sep_Language.Text = _oLocal.GetText(Asy.IdRes, "@NmsTIT_PrefLangue", "LANGUE (nécessite de redémarrer l'application)");
            lbl_Language.Content = _oLocal.GetText(Asy.IdRes, "@NmsLBL_PrefLangue", "Langue de l'application") + " traDeuxPoints";

            // Synchro CRM.
            sep_SynchroCRM.Text = _oLocal.GetText(Asy.IdRes, "@NmsTIT_Synchro_CRM", "SYNCHRONISATION AVEC LE CRM");

            // The agenda and contact switches get these same captions below, but their Off caption
            // is replaced later by the access methods according to the configuration state.
            tsw_SynchroCRMAuto.OnLabel = _oLocal.GetText(Asy.IdRes, "@NmsBTN_On", "Actif");
            tsw_SynchroCRMAuto.OffLabel = _oLocal.GetText(Asy.IdRes, "@NmsBTN_Off", "Inactif");

            txt_url_journal_synchro_crm.Text = _oLocal.GetText(Asy.IdRes, "@NmsURL_Consult_Journal_Synchro", "Consulter le journal de synchronisations.");

            // Récents
            sep_Recent.Text = _oLocal.GetText(Asy.IdRes, "@NmsTIT_PrefRecent", "RESULTATS RECENTS");
            lbl_Recent.Content = _oLocal.GetText(Asy.IdRes, "@NmsLBL_PrefRecent", "Durée de conservation");
            // Both day-count labels are lowered with the current culture's ToLower.
            lbl_Recent_jours.Text = _oLocal.GetText(Asy.IdRes, "@NmsLBL_NbJours", "jours").ToLower();

            // Nouveaux.
            sep_Nouveau.Text = _oLocal.GetText(Asy.IdRes, "@NmsTIT_PrefNouveau", "RESULTATS NOUVEAUX");
            lbl_Nouveau.Content = _oLocal.GetText(Asy.IdRes, "@NmsLBL_PrefNouveau", "Durée de mise en évidence");
            lbl_Nouveau_jours.Text = _oLocal.GetText(Asy.IdRes, "@NmsLBL_NbJours", "jours").ToLower();
            lbl_Nouveau_2.Content = _oLocal.GetText(Asy.IdRes, "@NmsLBL_PrefNouveau_2", "pour les ordres et les activités");

            // Synchro CRM.
            sep_CRM_sync.Text = _oLocal.GetText(Asy.IdRes, "@NmsTIT_CRM_Sync", "SYNCHRONISATION DES NOTES");

            chk_sync_erp.Content = _oLocal.GetText(Asy.IdRes, "@NmsLBL_SyncERP", "Synchroniser avec les données d'ERP/CRM");

            lbl_sync_PJ.Content = _oLocal.GetText(Asy.IdRes, "@NmsTIT_SyncPJ", "Conserver les fichiers joints");
            chk_sync_PJ_etendue.Content = _oLocal.GetText(Asy.IdRes, "@NmsLBL_EtendreSyncPJ", "Synchroniser autour de la période courante");
            btn_epurer_PJ_text.Text = _oLocal.GetText(Asy.IdRes, "@NmsTxt_btn_epurer_PJ", "Epurer les PJ des notes");

            // Impression.
            sep_Impression.Text = _oLocal.GetText(Asy.IdRes, "@NmsTIT_PrefImpression", "IMPRESSION");
            chk_Detail_ImpNotes.Content = _oLocal.GetText(Asy.IdRes, "@NmsTIT_PrefImpNotes", "Afficher les détails dans les notes imprimées");

            // Synchro agenda.
            sep_Agenda_synchro.Text = _oLocal.GetText(Asy.IdRes, "@NmsTIT_Synchro_Agenda", "SYNCHRONISATION AVEC DES AGENDAS EXTERNES");

            tsw_SynchroAgenda.OnLabel = _oLocal.GetText(Asy.IdRes, "@NmsBTN_On", "Actif");
            tsw_SynchroAgenda.OffLabel = _oLocal.GetText(Asy.IdRes, "@NmsBTN_Off", "Inactif");

            btn_Config_SynchroAgenda_text.Text = _oLocal.GetText(Asy.IdRes, "@NmsTxt_Synchro_Config", "Configuration de la synchronisation");

            txt_url_journal_synchro_agenda.Text = _oLocal.GetText(Asy.IdRes, "@NmsURL_Consult_Journal_Synchro", "Consulter le journal de synchronisations.");

            // Agenda.
            sep_Agenda_travail.Text = _oLocal.GetText(Asy.IdRes, "@NmsTIT_PrefAgenda", "AGENDA");
            lbl_Agenda_travail.Content = _oLocal.GetText(Asy.IdRes, "@NmsLBL_PrefAgenda_travail", "Heures et jours de travail") + " traDeuxPoints";
            // Only the start label is capitalised; the end label keeps the case of the resource
            // text.
            lbl_Agenda_heu_debut.Content = StringTools.FirstLetterToUpper(_oLocal.GetText(Asy.IdRes, "@NmsLBL_PrefAgenda_heu_debut", "début"));
            lbl_Agenda_heu_fin.Content = _oLocal.GetText(Asy.IdRes, "@NmsLBL_PrefAgenda_heu_fin", "fin");
            lbl_Agenda_semaine.Content = _oLocal.GetText(Asy.IdRes, "@NmsLBL_PrefAgenda_semaine", "Jours") + " traDeuxPoints";


            sep_Agenda_calendrier.Text = _oLocal.GetText(Asy.IdRes, "@NmsTIT_PrefAgenda_calendrier", "CALENDRIER");
            lbl_Agenda_premier_jour_semaine.Content = _oLocal.GetText(Asy.IdRes, "@NmsLBL_PrefAgenda_premier_jour_semaine", "Premier jour de la semaine") + " traDeuxPoints";
            lbl_Agenda_premiere_semaine_annee.Content = _oLocal.GetText(Asy.IdRes, "@NmsLBL_PrefAgenda_premiere_semaine_annee", "Première semaine de l'année") + " traDeuxPoints";

            // Jours de la semaine.
            chk_Agenda_dimanche.Content = _oLocal.DateTimeInfo.GetAbbreviatedDayName(DayOfWeek.Sunday);
            // The checkboxes show the culture's abbreviated day names, but the bit each one sets
            // comes from its Tag, not from its name or position here.
            chk_Agenda_lundi.Content = _oLocal.DateTimeInfo.GetAbbreviatedDayName(DayOfWeek.Monday);
            chk_Agenda_mardi.Content = _oLocal.DateTimeInfo.GetAbbreviatedDayName(DayOfWeek.Tuesday);
            chk_Agenda_mercredi.Content = _oLocal.DateTimeInfo.GetAbbreviatedDayName(DayOfWeek.Wednesday);
            chk_Agenda_jeudi.Content = _oLocal.DateTimeInfo.GetAbbreviatedDayName(DayOfWeek.Thursday);
            chk_Agenda_vendredi.Content = _oLocal.DateTimeInfo.GetAbbreviatedDayName(DayOfWeek.Friday);
            chk_Agenda_samedi.Content = _oLocal.DateTimeInfo.GetAbbreviatedDayName(DayOfWeek.Saturday);

            // Synchro contacts.
            sep_Contact_synchro.Text = _oLocal.GetText(Asy.IdRes, "@NmsTIT_Synchro_Contacts", "SYNCHRONISATION AVEC DES CONTACTS EXTERNES");

            tsw_SynchroContacts.OnLabel = _oLocal.GetText(Asy.IdRes, "@NmsBTN_On", "Actif");
            tsw_SynchroContacts.OffLabel = _oLocal.GetText(Asy.IdRes, "@NmsBTN_Off", "Inactif");

            btn_Config_SynchroContact_text.Text = _oLocal.GetText(Asy.IdRes, "@NmsTxt_Synchro_Config", "Configuration de la synchronisation");

            txt_url_journal_synchro_contact.Text = _oLocal.GetText(Asy.IdRes, "@NmsURL_Consult_Journal_Synchro", "Consulter le journal de synchronisations.");

            // Cubes.
            sep_Cubes_synchro.Text = _oLocal.GetText(Asy.IdRes, "@NmsTIT_Cubes_Synchro", "SYNCHRONISATION AVEC L'ENTREPOT");

            // This switch uses Automatic/Manual captions because its checked state means automatic
            // start.
            tsw_SynchroCubeAuto.OnLabel = _oLocal.GetText(Asy.IdRes, "@NmsBTN_Auto", "Automatique");
            tsw_SynchroCubeAuto.OffLabel = _oLocal.GetText(Asy.IdRes, "@NmsLBL_Manuel", "Manuelle");

            sep_Cubes_divers.Text = _oLocal.GetText(Asy.IdRes, "@NmsTIT_Cubes_Divers", "DIVERS");
            chk_Date_Jour.Content = _oLocal.GetText(Asy.IdRes, "@NmsLBL_DateJour", "Utilisation d'une date fixe");

            // Boutons du bas.
            bar_boutons.btn_OK.Content = _oLocal.GetText(Asy.IdRes, "@NmsBTN_OK", "OK");
            bar_boutons.btn_Cancel.Content = _oLocal.GetText(Asy.IdRes, "@NmsBTN_Annuler", "Annuler");
        }

        #endregion

        #region Méthodes publiques

        /// <summary>
        /// Permet de charger les paramètres de l'application, utilisateur, ...
        /// </summary>
        public void Charger()
        {
            #region Excel

            // The spreadsheet date section is always collapsed here, so this window never shows
            // those three controls.
            sep_Excel.Visibility = System.Windows.Visibility.Collapsed;

            lbl_Excel_DateDefaut.Visibility = System.Windows.Visibility.Collapsed;

            txt_Excel_DateDefaut.Visibility = System.Windows.Visibility.Collapsed;

            // Outside multi-session mode the relay box is shown unchecked whatever is stored, and
            // _SauverPreferences forces the stored value to false in that mode.
            chk_Tableur_Relais.IsChecked = _oBag.GlobalInfo.MultiSession ? _oBag.UserGlobalSettings.Tableur.Relais : false;
            // The port box is ticked only when the stored port differs from the default port.
            chk_Num_Port_VMC.IsChecked = _oBag.UserGlobalSettings.Tableur.Numero_Port != _oBag.UserGlobalSettings.Tableur.Numero_Port_DEFAUT;

            txt_Num_Port_VMC.Text = _oBag.UserGlobalSettings.Tableur.Numero_Port.ToString();

            #endregion

            #region Langues

            // Captured here so that _SauverPreferences can tell whether the user picked another
            // language.
            _Language_InitValue = _oLocal.Language;
            cbo_Language.SelectedValue = _Language_InitValue;

            // A stored language with no matching entry leaves SelectedIndex at -1, and index 0
            // then selects the system-language entry.
            if (cbo_Language.SelectedIndex == -1)
                cbo_Language.SelectedIndex = 0;

            #endregion

            #region Synchronisation CRM
            tsw_SynchroCRMAuto.IsChecked = _oBaseCliente.UserBaseSettings.Pref_Synchronisation_CRM_Active;

            #region Récents

            upd_NbJours_Recent.Value = _oBag.UserGlobalSettings.NbJours_Recent;

            #endregion

            #region Nouveaux

            upd_NbJours_Nouveau.Value = _oBag.UserGlobalSettings.NbJours_Nouveau;

            #endregion

            #region CRM
            // The ERP box starts disabled and unticked and is enabled only for a CRM-profile user
            // on a base with Registry_Cli_Sync_ERP set; _SauverPreferences always writes this box,
            // so other users save the ERP preference as false.
            chk_sync_erp.IsEnabled = false;
            chk_sync_erp.IsChecked = false;

            // The CRM profile shows or hides both the CRM and agenda expanders; the contact
            // expander is not changed here.
            if (_oBag.UserInfo.Profil_CRM_Acceder)
            {
                exp_crm.Visibility = Visibility.Visible;
                exp_agenda.Visibility = Visibility.Visible;

                if (_oBaseCliente.Registry_Cli_Sync_ERP)
                {
                    chk_sync_erp.IsEnabled = true;
                    chk_sync_erp.IsChecked = _oBaseCliente.UserBaseSettings.Pref_Synchronisation_ERP;
                }
            }
            else
            {
                exp_agenda.Visibility = Visibility.Collapsed;
                exp_crm.Visibility = Visibility.Collapsed;
            }
            #endregion

            #region CRM - PJ

            // Pas besoin de différencier le cas d'un CRM qui offre un plus haut niveau que la version actuelle de RFX.
            if (_oBaseCliente.UserBaseSettings.Pref_Synchronisation_PJ_Niveau > 1)
            {
                // Example: a stored level of 2 is shown as level 1; on OK for a CRM-profile user,
                // the stored 2 differs from the selected 1, so _SauverPreferences stores 1.
                cbo_sync_PJ.SelectedValue = (short)1;
            }
            else
            {
                cbo_sync_PJ.SelectedValue = _oBaseCliente.UserBaseSettings.Pref_Synchronisation_PJ_Niveau;
            }

            chk_sync_PJ_etendue.IsChecked = _oBaseCliente.UserBaseSettings.Pref_Synchronisation_PJ_Etendue;
            #endregion
            #endregion

            // Impression.
            chk_Detail_ImpNotes.IsChecked = _oWinRFXGlobalSettings.Pref_Detail_ImpNotes;

            #region Préferences Agenda

            // The switch state is loaded before the access rules, which then set visibility, the
            // Off caption and the badge from the same configuration.
            _Charger_sync_agenda();
            _GererAcces_Synchronisation_Agenda();

            heu_debut.WorkStartTime = System.TimeSpan.Zero;
            heu_debut.WorkEndTime = new TimeSpan(23, 0, 0);
            heu_debut.SelectedTime = _oBaseCliente.UserBaseSettings.Pref_Agenda_Heure_Debut_Travail;

            heu_fin.WorkStartTime = System.TimeSpan.Zero;
            heu_fin.WorkEndTime = new TimeSpan(23, 0, 0);
            heu_fin.SelectedTime = _oBaseCliente.UserBaseSettings.Pref_Agenda_Heure_Fin_Travail;

            cbo_premier_jour_semaine.SelectedValue = _oBaseCliente.UserBaseSettings.Pref_Agenda_Premier_Jour_Semaine;
            cbo_premiere_semaine_annee.SelectedValue = _oBaseCliente.UserBaseSettings.Pref_Agenda_Premiere_Semaine_Annee;

            // Ticks each day checkbox whose bit is set in the stored flags byte and clears the
            // others.
            _Charger_Jours_Semaine_Travail(_oBaseCliente.UserBaseSettings.Pref_Agenda_Flags_Jours_Semaine_Travail);
            #endregion

            #region Contacts

            _Charger_sync_contact();
            _GererAcces_Synchronisation_Contact();

            #endregion

            #region Mode Cubes

            // The cube switch is enabled only when the main model grants cube access.
            _Charger_sync_cubes();

            // Without a defined fixed date the picker shows today but the box stays unticked, so
            // saving stores ctDATE_MIN unless the user ticks it.
            if (_oBaseCliente.UserBaseSettings.Pref_Date_jour_base_Definie)
            {
                chk_Date_Jour.IsChecked = true;
                dat_Date_Jour.SelectedDate = _oBaseCliente.UserBaseSettings.Date_jour_base;
            }
            else
            {
                chk_Date_Jour.IsChecked = false;
                dat_Date_Jour.SelectedDate = DateTime.Today;
            }

            #endregion

            // Runs last and may show an information message while the dialog loads; it changes no
            // control.
            _Controler_Unicite_Config_Agenda();
        }

        /// <summary>
        /// Permet de lancer l'enregistrement des paramètres.
        /// </summary>
        private void _SauverPreferences()
        {
            #region Excel

            // The (bool) casts on IsChecked in this method require two-state boxes, because
            // unboxing a null value to bool throws.
            if (_oBag.GlobalInfo.MultiSession)
                _oBag.UserGlobalSettings.Tableur.Relais = (bool)chk_Tableur_Relais.IsChecked;
            else
                _oBag.UserGlobalSettings.Tableur.Relais = false;

            #region VMC

            // A port that fails the check, such as "80" (below 1024), is ignored and the stored
            // port is kept, since _ControlerPreferences does not test the port.
            if (Controler_saisie_Num_port(txt_Num_Port_VMC.Text))
                _oBag.UserGlobalSettings.Tableur.Numero_Port = Int32.Parse(txt_Num_Port_VMC.Text);

            // The language is stored before the save calls below, although it only takes effect at
            // the next start.
            _oBag.UserGlobalSettings.Set_Language((string)cbo_Language.SelectedValue);

            #endregion

            #endregion

            #region Synchronisation CRM

            _oBaseCliente.UserBaseSettings.Pref_Synchronisation_CRM_Active = (bool)tsw_SynchroCRMAuto.IsChecked;

            #region Récents

            _oBag.UserGlobalSettings.NbJours_Recent = (int)upd_NbJours_Recent.Value;

            #endregion

            #region Nouveaux

            _oBag.UserGlobalSettings.NbJours_Nouveau = (int)upd_NbJours_Nouveau.Value;

            #endregion

            _oBaseCliente.UserBaseSettings.Pref_Synchronisation_ERP = (bool)chk_sync_erp.IsChecked;

            _oBaseCliente.UserBaseSettings.Pref_Synchronisation_PJ_Etendue = (bool)chk_sync_PJ_etendue.IsChecked;

            // The attachment level is saved only for CRM-profile users and only when it changed; a
            // change also calls Save_SynchroDocEtendueNext(true).
            if (_oBag.UserInfo.Profil_CRM_Acceder)
            {
                //SYNCHRONISATION PJ.
                if (_oBaseCliente.UserBaseSettings.Pref_Synchronisation_PJ_Niveau != (short)cbo_sync_PJ.SelectedValue)
                {
                    _oBaseCliente.UserBaseSettings.Pref_Synchronisation_PJ_Niveau = (short)cbo_sync_PJ.SelectedValue;
                    _oBaseCliente.UserBaseSettings.Save_SynchroDocEtendueNext(true);
                }
            }
            #endregion

            _oWinRFXGlobalSettings.Pref_Detail_ImpNotes = (bool)chk_Detail_ImpNotes.IsChecked;

            #region Agenda

            // Sets the main model's agenda access flag and the agenda-active preference from the
            // current configuration, so it must run after any child dialog has changed that
            // configuration and before Save_Preferences.
            _GererAcces_sync_agenda();

            _oBaseCliente.UserBaseSettings.Pref_Agenda_Heure_Debut_Travail = heu_debut.SelectedTime;
            _oBaseCliente.UserBaseSettings.Pref_Agenda_Heure_Fin_Travail = heu_fin.SelectedTime;

            _oBaseCliente.UserBaseSettings.Pref_Agenda_Premier_Jour_Semaine = (DayOfWeek)cbo_premier_jour_semaine.SelectedValue;
            _oBaseCliente.UserBaseSettings.Pref_Agenda_Premiere_Semaine_Annee = (CalendarWeekRule)cbo_premiere_semaine_annee.SelectedValue;

            // Example: Monday to Friday ticked, with Tags 1 to 5, gives 2+4+8+16+32 = 62.
            _oBaseCliente.UserBaseSettings.Pref_Agenda_Flags_Jours_Semaine_Travail = _Lire_Jours_Semaine_Travail();

            #endregion

            _GererAcces_sync_contact();

            #region Cubes
            // A null IsChecked counts as unchecked: !null is null and ?? true stores auto start as
            // disabled; a checked switch stores false.
            _oBaseCliente.UserBaseSettings.Pref_Synchronisation_CUBE_Auto_Start_Disabled = !tsw_SynchroCubeAuto.IsChecked ?? true;

            // A fixed date is saved only when the box is ticked and a date is picked; in every
            // other case ctDATE_MIN is stored.
            if (chk_Date_Jour.IsChecked == true && dat_Date_Jour.SelectedDate != null)
                _oBaseCliente.UserBaseSettings.Set_Date_jour_base((DateTime)dat_Date_Jour.SelectedDate);
            else
                _oBaseCliente.UserBaseSettings.Set_Date_jour_base(Constantes.ctDATE_MIN);

            #endregion

            // Both stores are saved only after every field has been assigned, the per-base
            // settings first.
            _oBaseCliente.UserBaseSettings.Save_Preferences();
            _oBag.UserGlobalSettings.Save_Preferences();

            // The language messages come after saving, so answering No to the spreadsheet question
            // does not undo the saved language.
            if ((string)cbo_Language.SelectedValue != _Language_InitValue)
                _Changement_langue();
        }

        /// <summary>
        /// Permet de vérifier de valider les paramètres de connexion.
        /// </summary>
        /// <returns></returns>
        private bool _ControlerPreferences()
        {
            // The check is skipped only when both times are TimeSpan.MinValue; otherwise the start
            // must be strictly before the end, so 09:00 to 09:00 is rejected.
            if ((heu_debut.SelectedTime != TimeSpan.MinValue ||
                heu_fin.SelectedTime != TimeSpan.MinValue) &&
                heu_debut.SelectedTime >= heu_fin.SelectedTime)
            {
                string str_Message;

                str_Message = _oLocal.GetText(Asy.IdRes, "@NmsMSG_ERREUR_Agenda_Heures", "Veuillez corriger les heures de travail.");
                ReflexErreurUtilisateur(str_Message, "");
                heu_fin.Focus();

                return false;
            }

            int jours_travailles = 0;
            int deux_puissance_i = 0;
            int valeur_cochees_jours_semaine = _Lire_Jours_Semaine_Travail();

            // 127 means all seven bits are set, so a full week skips the consecutive-day and
            // two-day checks.
            if (valeur_cochees_jours_semaine >= 127)
                return true;

            // Set at the first unticked day that follows at least one ticked day; any ticked day
            // after that fails the check.
            bool gap = false;

            // i runs from 1 (Monday) to 7, and i = 7 maps to bit 0, so the days are read Monday to
            // Sunday. Examples: Saturday+Sunday (64+1 = 65) passes with two days; Monday+Wednesday
            // (2+8 = 10) fails at Wednesday; Sunday+Monday (1+2 = 3) fails because Sunday is read
            // last, after the gap from Tuesday to Saturday.
            for (int i = (int)DayOfWeek.Monday; i <= (int)DayOfWeek.Saturday + 1; i++)
            {
                // La semaine est lue du lundi au dimanche : le dimanche (premier bit) est lu après le samedi.
                if (i > ((int)DayOfWeek.Saturday))
                    deux_puissance_i = Convert.ToInt32(Math.Pow(2, (i - 7)));
                else
                    deux_puissance_i = Convert.ToInt32(Math.Pow(2, i));

                if ((valeur_cochees_jours_semaine & deux_puissance_i) > 0)
                {
                    if (gap)
                    {
                        string str_Message;

                        str_Message = _oLocal.GetText(Asy.IdRes, "@NmsMSG_ERREUR_Agenda_Jours_semaine_espace", "Veuillez cocher des jours travaillés consécutifs.");
                        ReflexErreurUtilisateur(str_Message, "");
                        chk_Agenda_dimanche.Focus();

                        return false;
                    }
                    jours_travailles++;
                }

                else if (jours_travailles > 0)
                {
                    gap = true;
                }
            }

            // Also reached when no day is ticked (flags 0) or only one is.
            if (jours_travailles < 2)
            {
                string str_Message;

                // The minimum is passed to the message as the text "2" while the test above uses
                // the literal 2, so both must change together.
                str_Message = _oLocal.GetText(
                    Asy.IdRes,
                    "@NmsMSG_ERREUR_Agenda_Jours_semaine_Inf_Deux",
                    "Veuillez cocher au moins {0} jours.",
                    "2");

                ReflexErreurUtilisateur(str_Message, "");
                chk_Agenda_dimanche.Focus();

                return false;
            }

            return true;
        }

        #endregion

        #region Event handlers

        /// <summary>
        /// Calls the base window's SetMaxHeight each time the window moves.
        /// </summary>
        private void this__LocationChanged(object sender, System.EventArgs e)
        {
            SetMaxHeight();
        }


        /// <summary>
        /// Scrolls the expander that raised the event into view.
        /// </summary>
        void expander_RequestBringIntoView(object sender, RoutedEventArgs e)
        {
            ((Expander)sender).BringIntoView();
        }

        private void txt_Num_Port_VMC_PreviewTextInput(object sender, TextCompositionEventArgs e)
        {
            int port;
            // Rejects the keystroke when the current text with the typed text appended is not an
            // int or exceeds 65535. The caret position and any selection are not considered, and
            // the lower bound is checked only by Controler_saisie_Num_port.
            e.Handled = !int.TryParse(((TextBox)sender).Text + e.Text, out port) || port > 65535;
        }

        /// <summary>
        /// Permet de contrôler la valeu saise dans la zone n° de port VMC
        /// </summary>
        /// <param name="str"></param>
        /// <returns></returns>
        public static bool Controler_saisie_Num_port(string str)
        {
            int port;

            // Accepts only 1024 to 65535: "80" and "70000" give false, "8080" gives true. It is
            // static, so no window instance is needed to call it.
            if (int.TryParse(str, out port) && port >= 1024 && port <= 65535)
                return true;

            return false;
        }

        private void btn_test_cnx_VMC_Click(object sender, RoutedEventArgs e)
        {
            claClientVMCTableur v_vmc = null;

            string message_retour = null;

            // The port is checked before the window is marked busy, so this early return leaves
            // the window state unchanged.
            if (!Controler_saisie_Num_port(txt_Num_Port_VMC.Text))
            {
                message_retour = _oLocal.GetText(Asy.IdRes, "@NmsPAS_ConnexionPortVMCPasSpecifie", "Entrez le port de connexion du service VMC d'Opale.");
                ReflexAvertissementUtilisateur(message_retour, "");
                return;
            }

            // The busy state and the disabled button are restored on each of the three exit paths
            // below.
            this.WindowIsBusy = true;
            btn_test_cnx_VMC.IsEnabled = false;

            // The connection and the version check are called directly in this handler, so the
            // window waits for them.
            v_vmc = new claClientVMCTableur("Preferences");

            if (v_vmc.Connexion_Serveur(int.Parse(txt_Num_Port_VMC.Text)) == false)
            {
                this.WindowIsBusy = false;
                ReflexAvertissementUtilisateur(v_vmc.Message_Erreur, "");
                btn_test_cnx_VMC.IsEnabled = true;
                return;
            }

            // Only a compatible version leads to the success message; an incompatible server is
            // disconnected before the warning is built.
            if (v_vmc.Version_VMC_Compatible == false)
            {
                v_vmc.Deconnexion_Serveur();

                this.WindowIsBusy = false;
                message_retour = _oLocal.GetText(Asy.IdRes, "@NmsMsgBox_VMC_VersionIncompatible", "La version courante de Rflex Client nécessite la version {0} du serveur VMC d'Opale.");
                // The server's version is appended only when it is known.
                if (v_vmc.Version_VMC != Constantes.ctVERSION_INDETERMINEE)
                {
                    message_retour = message_retour + " (Version de VMC sur le port: " + v_vmc.Version_VMC + ")";
                }
                message_retour = message_retour + Environment.NewLine + _oLocal.GetText(Asy.IdRes, "@MSG_BoxPreferences", "Veuillez lancer une mise à jour de Visualiseur modèles communs et relancer le test.");
                btn_test_cnx_VMC.IsEnabled = true;
                ReflexAvertissementUtilisateur(message_retour, base.Title);
                return;
            }
            v_vmc.Deconnexion_Serveur();
            v_vmc = null;

            this.WindowIsBusy = false;
            btn_test_cnx_VMC.IsEnabled = true;

            message_retour = _oLocal.GetText(Asy.IdRes, "@NmsMSG_Connexion_VMC_OK", "Connexion au serveur VMC réussie.");
            // Success is shown as information with the window title, unlike the warnings above.
            _oDialogService.MessageBox_Show(message_retour, base.Title, MessageBoxImage.Asterisk, MessageBoxButton.OK, MessageBoxResult.None, MessageBoxOptions.None);
        }

        private void btn_Config_SynchroAgenda_Click(object sender, RoutedEventArgs e)
        {
            // Records whether a source existed before the child dialog opened; NAucune means no
            // source.
            eAgendaSource val_Prec = eAgendaSource.NAucune;

            // This window stays disabled while the modal child dialog is open and is re-enabled at
            // the end.
            this.IsEnabled = false;

            if (_oBaseCliente.Config_Synchro_Agenda.Source != eAgendaSource.NAucune)
                val_Prec = _oBaseCliente.Config_Synchro_Agenda.Source;

            var win = new WinConfigSynchroAgenda(_oBag, _oWinRFXGlobalSettings, _oBaseCliente)
            {
                Owner = this,
                WindowStartupLocation = WindowStartupLocation.CenterOwner
            };
            win.Charger();
            // The child dialog's result is not read; the configuration is re-read from
            // _oBaseCliente instead.
            win.ShowDialog();

            // The switch is usable only when a source exists and belongs to the current user. It
            // is turned on automatically only when there was no source before, so an existing
            // choice is kept.
            if (_oBaseCliente.Config_Synchro_Agenda.Source != eAgendaSource.NAucune && _oBaseCliente.Config_Synchro_Agenda.Id_User == _oBag.UserInfo.Id_User)
            {
                tsw_SynchroAgenda.IsEnabled = true;

                if (val_Prec == eAgendaSource.NAucune)
                {
                    tsw_SynchroAgenda.IsChecked = true;
                }
            }

            else
            {
                // A removed configuration, or one owned by another user, forces the switch off,
                // and _GererAcces_sync_agenda then saves agenda sync as inactive.
                tsw_SynchroAgenda.IsEnabled = false;
                tsw_SynchroAgenda.IsChecked = false;
            }

            // Refreshes the Off caption and the badge to match the new configuration.
            _GererAcces_Synchronisation_Agenda();

            this.IsEnabled = true;
        }

        private void btn_Config_SynchroContact_Click(object sender, RoutedEventArgs e)
        {
            // Follows the same steps as the agenda configuration handler, for the contact
            // configuration and switch.
            eContactSource val_Prec = eContactSource.NAucune;

            this.IsEnabled = false;

            if (_oBaseCliente.Config_Synchro_Contacts.Source != eContactSource.NAucune)
                val_Prec = _oBaseCliente.Config_Synchro_Contacts.Source;

            var win = new WinConfigSynchroContacts(_oBag, _oWinRFXGlobalSettings, _oBaseCliente)
            {
                Owner = this,
                WindowStartupLocation = WindowStartupLocation.CenterOwner
            };
            win.Charger();
            win.ShowDialog();

            if (_oBaseCliente.Config_Synchro_Contacts.Source != eContactSource.NAucune && _oBaseCliente.Config_Synchro_Contacts.Id_User == _oBag.UserInfo.Id_User)
            {
                tsw_SynchroContacts.IsEnabled = true;

                if (val_Prec == eContactSource.NAucune)
                {
                    tsw_SynchroContacts.IsChecked = true;
                }
            }

            else
            {
                tsw_SynchroContacts.IsEnabled = false;
                tsw_SynchroContacts.IsChecked = false;
            }

            _GererAcces_Synchronisation_Contact();

            this.IsEnabled = true;
        }

        private void btn_OK_Click(object sender, RoutedEventArgs e)
        {
            // On failure the message is already shown, nothing is saved and the dialog stays open.
            if(!_ControlerPreferences())
                return;

            _SauverPreferences();
            // For a window opened with ShowDialog, this returns true to the caller.
            DialogResult = true;
            Close();
        }

        /// <summary>
        /// Epure les pièces jointes de la base cliente comme la synchronisation le fait (corps des
        /// documents annulés, puis les plus anciens au-delà de la capacité de la base)
        /// </summary>
        private void btn_epurer_PJ_Click(object sender, RoutedEventArgs e)
        {
            // The purge runs directly in the handler while the window shows as busy, and only a
            // failure is reported, with the session report as its text.
            this.WindowIsBusy = true;
            var oSynchro = new claAppSynchroCRM(_oBag, _oBaseCliente, false);
            bool bOk = oSynchro.Effectue_AutoEpuration_Client();
            this.WindowIsBusy = false;

            if (!bOk)
                ReflexErreurUtilisateur(oSynchro.CompteRendu_Session, Title);
        }

        private void url_journal_synchro_crm_Click(object sender, RoutedEventArgs e)
        {
            // Each journal link passes this window to the wrapper, which opens the matching
            // journal.
            _wrapper.Navigate_Journal_Synchro_crm(this);
        }

        private void url_journal_synchro_agenda_Click(object sender, RoutedEventArgs e)
        {
            _wrapper.Navigate_Journal_Synchro_agenda(this);
        }

        private void url_journal_synchro_contact_Click(object sender, RoutedEventArgs e)
        {
            _wrapper.Navigate_Journal_Synchro_contact(this);
        }
        #endregion

        #region Méthodes privées
        /// <summary>
        /// Changement de la langue.
        /// </summary>
        private void _Changement_langue()
        {
            string usr_libelle;
            string libelle_langue;

            // Holds the language just selected, that is, the new choice.
            string old_Language = (string)cbo_Language.SelectedValue;

            // Display text of the chosen entry, used in the spreadsheet-reset question.
            libelle_langue = ((KeyValuePair<string, string>)cbo_Language.SelectedItem).Value;

            // The reset question is asked only when the change is from or to the system-language
            // entry; a change between two explicit languages shows only the restart message.
            if (_Language_InitValue == Constantes.ctLANGUE_SYSTEME || old_Language == Constantes.ctLANGUE_SYSTEME)
            {
                // When leaving the system language for anything other than ctLANGUE_DEFAUT, the
                // question names the default language instead of the chosen one.
                if (_Language_InitValue == Constantes.ctLANGUE_SYSTEME && old_Language != Constantes.ctLANGUE_DEFAUT)
                    libelle_langue = vswLocalisation.GetLanguageName(Constantes.ctLANGUE_DEFAUT);

                usr_libelle = _oLocal.GetText(Asy.IdRes, "@NmsMSG_LanceParamExcel", "Attention, l'application utilisera les paramètres par défaut {0} au prochain démarrage d'Excel.", libelle_langue);

                // Yes is the default button; on Yes, both spreadsheet settings are reset with the
                // selected language.
                if (_oDialogService.MessageBox_Show(usr_libelle, Title, MessageBoxImage.Question, MessageBoxButton.YesNo, MessageBoxResult.Yes, MessageBoxOptions.None) == MessageBoxResult.Yes)
                {
                    _oBag.UserGlobalSettings.Tableur.Reset_Excel(old_Language);
                    _oBag.UserGlobalSettings.Tableur.Reset_OpenOffice(old_Language);
                }
            }

            // Shown for every language change, after the optional question.
            usr_libelle = _oLocal.GetText(Asy.IdRes, "@NmsMSG_BoxRedemarrageChangementLangue", "La langue sera appliquée au prochain démarrage de l'application..");

            _oDialogService.MessageBox_Show(usr_libelle, Title, MessageBoxImage.Asterisk, MessageBoxButton.OK, MessageBoxResult.None, MessageBoxOptions.None);
        }

        /// <summary>
        /// Coche les jours de travail selon les drapeaux de la semaine.
        /// </summary>
        private void _Charger_Jours_Semaine_Travail(byte p_Flags)
        {
            int flags = p_Flags;

            // The foreach casts every child of stk_Agenda_semaine to CheckBox, so any other child
            // type there throws. Example: flags 62 ticks the boxes tagged 1 to 5 and clears the
            // rest.
            foreach (CheckBox chk in stk_Agenda_semaine.Children)
            {
                chk.IsChecked = (flags & _Valeur_Jour(chk.Tag)) > 0;
            }
        }

        /// <summary>
        /// Lit les drapeaux des jours de travail cochés.
        /// </summary>
        private byte _Lire_Jours_Semaine_Travail()
        {
            int flags = 0;

            // Starts from 0 and ORs in the bit of each ticked box; an indeterminate box counts as
            // unticked.
            foreach (CheckBox chk in stk_Agenda_semaine.Children)
            {
                if (chk.IsChecked == true)
                    flags |= _Valeur_Jour(chk.Tag);
            }

            // Fits in a byte because seven bits give at most 127.
            return (byte)flags;
        }

        private int _Valeur_Jour(object p_Tag)
        {
            // Example: a Tag of 3 or "3" gives 2^3 = 8; a Tag that Convert.ToInt32 cannot convert
            // throws.
            return (int)Math.Pow(2, Convert.ToInt32(p_Tag));
        }

        /// <summary>
        /// Chargement de la synchronisation des statistiques selon l'accès aux cubes.
        /// </summary>
        private void _Charger_sync_cubes()
        {
            if (_oRfxMainModel.Acces_Cubes)
            {
                tsw_SynchroCubeAuto.IsEnabled = true;
                // Negated because the stored value records that auto start is disabled, while the
                // switch shows it as enabled.
                tsw_SynchroCubeAuto.IsChecked = !_oBaseCliente.UserBaseSettings.Pref_Synchronisation_CUBE_Auto_Start_Disabled;
            }

            else
            {
                // Without cube access the switch is off and locked, and on save that off state
                // stores auto start as disabled.
                tsw_SynchroCubeAuto.IsEnabled = false;
                tsw_SynchroCubeAuto.IsChecked = false;
            }
        }

        /// <summary>
        /// Chargement de l'état de la synchronisation de l'agenda.
        /// </summary>
        private void _Charger_sync_agenda()
        {
            eAgendaSource src_agenda = _oBaseCliente.Config_Synchro_Agenda.Source;

            // A configuration counts only if it has a source and belongs to the current user; the
            // same test is used in _GererAcces_sync_agenda and in the configuration button
            // handler.
            if (src_agenda != eAgendaSource.NAucune && _oBaseCliente.Config_Synchro_Agenda.Id_User == _oBag.UserInfo.Id_User)
            {
                tsw_SynchroAgenda.IsEnabled = true;
                tsw_SynchroAgenda.IsChecked = _oBaseCliente.UserBaseSettings.Pref_Synchronisation_AGENDA_Active;
            }

            else
            {
                tsw_SynchroAgenda.IsEnabled = false;
                tsw_SynchroAgenda.IsChecked = false;
            }
        }

        /// <summary>
        /// Chargement de l'état de la synchronisation des contacts.
        /// </summary>
        private void _Charger_sync_contact()
        {
            eContactSource src_contact = _oBaseCliente.Config_Synchro_Contacts.Source;

            // Same ownership test as for the agenda, applied to the contact configuration.
            if (src_contact != eContactSource.NAucune && _oBaseCliente.Config_Synchro_Contacts.Id_User == _oBag.UserInfo.Id_User)
            {
                tsw_SynchroContacts.IsEnabled = true;
                tsw_SynchroContacts.IsChecked = _oBaseCliente.UserBaseSettings.Pref_Synchronisation_CONTACTS_Active;
            }

            else
            {
                tsw_SynchroContacts.IsEnabled = false;
                tsw_SynchroContacts.IsChecked = false;
            }
        }

        /// <summary>
        /// Permet de gagner un accès à la synchronisation de l'agenda, selon les capacités de l'utilisateur.
        /// </summary>
        private void _GererAcces_sync_agenda()
        {
            eAgendaSource src_agenda = _oBaseCliente.Config_Synchro_Agenda.Source;

            // Only when the configuration counts is the switch state saved; otherwise both the
            // access flag and the preference are cleared.
            if (src_agenda != eAgendaSource.NAucune && _oBaseCliente.Config_Synchro_Agenda.Id_User == _oBag.UserInfo.Id_User)
            {
                _oRfxMainModel.Acces_Synchro_Agenda = true;
                _oBaseCliente.UserBaseSettings.Pref_Synchronisation_AGENDA_Active = (bool)tsw_SynchroAgenda.IsChecked;
            }

            else
            {
                _oRfxMainModel.Acces_Synchro_Agenda = false;
                _oBaseCliente.UserBaseSettings.Pref_Synchronisation_AGENDA_Active = false;
            }
        }

        /// <summary>
        /// Permet de gagner un accès à la synchronisation des contacts, selon les capacités de l'utilisateur.
        /// </summary>
        private void _GererAcces_sync_contact()
        {
            eContactSource src_contact = _oBaseCliente.Config_Synchro_Contacts.Source;

            // Same rule as _GererAcces_sync_agenda, for the contact access flag and preference.
            if (src_contact != eContactSource.NAucune && _oBaseCliente.Config_Synchro_Contacts.Id_User == _oBag.UserInfo.Id_User)
            {
                _oRfxMainModel.Acces_Synchro_Contacts = true;
                _oBaseCliente.UserBaseSettings.Pref_Synchronisation_CONTACTS_Active = (bool)tsw_SynchroContacts.IsChecked;
            }

            else
            {
                _oRfxMainModel.Acces_Synchro_Contacts = false;
                _oBaseCliente.UserBaseSettings.Pref_Synchronisation_CONTACTS_Active = false;
            }
        }

        /// <summary>
        /// Gestion des accès (règles, profil...) concernant la rubrique Agenda.
        /// </summary>
        private void _GererAcces_Synchronisation_Agenda()
        {
            // Without the CRM profile, the switch, button and link are collapsed, and neither the
            // caption nor the badge is set.
            if (_oBag.UserInfo.Profil_CRM_Acceder)
            {
                tsw_SynchroAgenda.Visibility = Visibility.Visible;
                btn_Config_SynchroAgenda.Visibility = Visibility.Visible;
                txt_url_journal_synchro_agenda.Visibility = Visibility.Visible;
            }

            else
            {
                tsw_SynchroAgenda.Visibility = Visibility.Collapsed;
                btn_Config_SynchroAgenda.Visibility = Visibility.Collapsed;
                txt_url_journal_synchro_agenda.Visibility = Visibility.Collapsed;
                return;
            }

            // The Off caption tells the user why the switch is off: no configuration, another
            // user's configuration, or simply inactive.
            if (_oBaseCliente.Config_Synchro_Agenda.Source == eAgendaSource.NAucune)
                tsw_SynchroAgenda.OffLabel = _oLocal.GetText(Asy.IdRes, "@NmsLb_Synchro_Passer_Configuration", "Passez par la configuration");
            else if (_oBaseCliente.Config_Synchro_Agenda.Id_User != _oBag.UserInfo.Id_User)
                tsw_SynchroAgenda.OffLabel = _oLocal.GetText(Asy.IdRes, "@NmsLBL_AgendaExternePasAdministrateur", "Contactez un administrateur");
            else
                tsw_SynchroAgenda.OffLabel = _oLocal.GetText(Asy.IdRes, "@NmsBTN_Off", "Inactif");

            // Hidden keeps the badge's layout space, unlike Collapsed.
            if (_oBaseCliente.Config_Synchro_Agenda.Source == eAgendaSource.NAucune)
                btn_Config_SynchroAgenda_badge.Visibility = Visibility.Hidden;
            else
                btn_Config_SynchroAgenda_badge.Visibility = Visibility.Visible;
        }

        /// <summary>
        /// Gestion des accès (règles, profil...) concernant la rubrique Contact.
        /// </summary>
        private void _GererAcces_Synchronisation_Contact()
        {
            // Mirrors _GererAcces_Synchronisation_Agenda for contacts, including the same
            // administrator caption key.
            if (_oBag.UserInfo.Profil_CRM_Acceder)
            {
                tsw_SynchroContacts.Visibility = Visibility.Visible;
                btn_Config_SynchroContact.Visibility = Visibility.Visible;
                txt_url_journal_synchro_contact.Visibility = Visibility.Visible;
            }

            else
            {
                tsw_SynchroContacts.Visibility = Visibility.Collapsed;
                btn_Config_SynchroContact.Visibility = Visibility.Collapsed;
                txt_url_journal_synchro_contact.Visibility = Visibility.Collapsed;
                return;
            }

            if (_oBaseCliente.Config_Synchro_Contacts.Source == eContactSource.NAucune)
                tsw_SynchroContacts.OffLabel = _oLocal.GetText(Asy.IdRes, "@NmsLb_Synchro_Passer_Configuration", "Passez par la configuration");
            else if (_oBaseCliente.Config_Synchro_Contacts.Id_User != _oBag.UserInfo.Id_User)
                tsw_SynchroContacts.OffLabel = _oLocal.GetText(Asy.IdRes, "@NmsLBL_AgendaExternePasAdministrateur", "Contactez un administrateur");
            else
                tsw_SynchroContacts.OffLabel = _oLocal.GetText(Asy.IdRes, "@NmsBTN_Off", "Inactif");

            if (_oBaseCliente.Config_Synchro_Contacts.Source == eContactSource.NAucune)
                btn_Config_SynchroContacts_badge.Visibility = Visibility.Hidden;
            else
                btn_Config_SynchroContacts_badge.Visibility = Visibility.Visible;
        }

        /// <summary>
        /// Avertit si le CRM est déjà utilisé par une autre configuration de synchronisation de l'agenda.
        /// </summary>
        private void _Controler_Unicite_Config_Agenda()
        {
            string msg;
            string id;

            // The check runs only when the server option requires a single agenda configuration.
            if (_oBaseCliente.Pref_Serveur.Agenda_Config_Unique == false)
                return;

            // Filled through ref by the check with the name of the configuration that already uses
            // the CRM, and shown in the message.
            id = string.Empty;

            // True means there is no conflict and no message is shown; false builds the three-part
            // message below.
            if (new claAppSynchroAgenda(_oBag, _oBaseCliente).Controler_Unicite_Config_Agenda(_oBaseCliente.Config_Synchro_Agenda.Id_Calend, ref id))
                return;

            msg = _oLocal.GetText(Asy.IdRes, "@NmsMSG_ERR_Synchro_CRM_Deja_Active", "Le CRM est déjà utilisé pour la synchronisation Agenda en cours.");
            msg += Environment.NewLine + _oLocal.GetText(Asy.IdRes, "@NmsMSG_Synchro_Interne_desactivee_Option_Restreinte", "La synchronisation Interne est désactivée suite à l'option \"Restreindre la synchronisation de l'agenda à une seule configuration\".");
            msg += Environment.NewLine + _oLocal.GetText(
                Asy.IdRes,
                "@NmsMSG_Configuration_en_cours", "La configuration " + System.Environment.NewLine + "\"{0}\"" + System.Environment.NewLine + "est toujours enregistrée.", id);

            // Information only; loading continues whatever the user does with this message.
            _oDialogService.MessageBox_Show(msg, "", MessageBoxImage.Information);
        }
        #endregion

    }
}
