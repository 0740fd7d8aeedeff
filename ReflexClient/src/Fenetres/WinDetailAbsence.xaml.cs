/*
 * Edits a single absence in a window. The constructor creates the view model, subscribes to its
 * Model_Charge event, starts an empty absence, then sets up the date pickers and the localized
 * texts. Callers then call Charger with an action request to prepare a creation, a first read or a
 * reread; a first read also broadcasts a selection message for the absence. Each Model_Charge
 * refreshes the button label and the sync messages, and rebuilds the tooltip helper that the
 * tooltip handlers use. The OK, delete and restore buttons pass the work to the view model and
 * close the window only when it reports success.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using MahApps.Metro.Controls;
using CalreVo.Kernel;
using CalreVo.Wpf;
using ReflexClient.ViewModels;
using ReflexClient.AppLayer;
using ReflexClient.Common;
using ReflexClient.Models;
using ReflexClient.Utility;

namespace ReflexClient.Fenetres
{
    /// <summary>
    /// Description de WinDetailAbsence.
    /// </summary>
    public partial class WinDetailAbsence : WindowBase
    {
        /// <summary>
        /// View model that is also the DataContext; every handler reads the current absence through
        /// its Model.
        /// </summary>
        private VM_DetailAbsence _oVM;
        /// <summary>
        /// Backing field of DefInstance; holds the most recently constructed window.
        /// </summary>
        private static WinDetailAbsence _instance;
        /// <summary>
        /// Set once Montrer_Absence has sent a selection message, so Cacher_Absence sends the
        /// matching unselect message only after a select was sent.
        /// </summary>
        private bool _abo_mess;
        /// <summary>
        /// Reentrancy guard shared by both date-change handlers.
        /// </summary>
        private bool _maj_dates_en_cours;
        /// <summary>
        /// Rebuilt on every Model_Charge against the current Model; the tooltip handlers call Start
        /// on it.
        /// </summary>
        private claToolTipAction _oToolTip;

        public WinDetailAbsence(ReflexClient.Common.claBag p_oBag, ClaAppLayer p_oBaseCliente, short p_id_user_agenda)
            : base(p_oBag, p_oBaseCliente)
        {
        InitializeComponent();

            // Each new window replaces the static instance before any other setup runs.
            DefInstance = this;
            DataContext = _oVM = new VM_DetailAbsence(p_oBag, p_oBaseCliente, p_id_user_agenda);
            DialogService_Abonner(_oVM);
            // Subscribing before New_Model_Absence means that if that call raises Model_Charge,
            // the handler already runs for the first model.
            _oVM.Model_Charge += _oVM_Model_Charge;
            _oVM.New_Model_Absence();
            // InitialiserControles reads _oVM.ds_Absence, so it must come after the view model is
            // created.
            InitialiserControles();
            InitialiserTextes();
        }
        
        public static WinDetailAbsence DefInstance
        {
            get
            {
                return WinDetailAbsence._instance;
            }
            private set
            {
                WinDetailAbsence._instance = value;
            }
        }

        /// <summary>
        /// Returns -1 when no model is loaded, otherwise the loaded absence's id.
        /// </summary>
        public int Id_Absence_Courant
        {
            get
            {
                if (_oVM.Model == null) { return -1; }
                return _oVM.Model.id_absence;
            }
        }

        /// <summary>
        /// Date range handed to the view model when Charger runs a Creation; InitialiserControles
        /// sets it, and callers may overwrite it before calling Charger.
        /// </summary>
        public Tuple<DateTime, DateTime> Init_dates{get; set;}
        public bool Init_journee_entiere { get; set; }

        private void InitialiserControles()
        {
            DateTime same_day_time = DateTime.Today;
            // For example, today at 00:00 through tomorrow at 00:00, a one-day span starting at
            // midnight.
            Init_dates = new Tuple<DateTime,DateTime>(same_day_time, same_day_time.AddDays(1));
            dat_Date_debut.DefaultDuration = new TimeSpan(1,0,0);
            dat_Date_debut.WorkStartTime = _oBaseCliente.UserBaseSettings.Pref_Agenda_Heure_Debut_Travail;
            dat_Date_debut.WorkEndTime = _oBaseCliente.UserBaseSettings.Pref_Agenda_Heure_Fin_Travail;
            dat_Date_fin.DefaultDuration = new TimeSpan(1,0,0);
            dat_Date_fin.WorkStartTime = _oBaseCliente.UserBaseSettings.Pref_Agenda_Heure_Debut_Travail;
            dat_Date_fin.WorkEndTime = _oBaseCliente.UserBaseSettings.Pref_Agenda_Heure_Fin_Travail;
            // Links the end picker to the start picker; the Controler_Cohesion methods called from
            // the date handlers run on the end picker.
            dat_Date_fin.StartDateTimeControl = dat_Date_debut;

            // Text box limits come from the dataset column lengths, so typed text cannot exceed
            // what the columns hold.
            txt_ComplPublic.MaxLength = _oVM.ds_Absence.crmd_absence.complement_publicColumn.MaxLength;
            txt_libPrive.MaxLength = _oVM.ds_Absence.crmd_absence.titre_priveColumn.MaxLength;
            Init_journee_entiere = true;
            txt_message1.Text = "";
        }

        private void InitialiserTextes()
        {
            TextBoxHelper.SetWatermark(txt_ComplPublic, _oLocal.GetText(Asy.IdRes, "txt_001", "Complément d'information...", new string[] { }));
            TextBoxHelper.SetWatermark(txt_libPrive, _oLocal.GetText(Asy.IdRes, "txt_002", "Sous-titre...", new string[] { }));
            lbl_Date_debut.Text = _oLocal.GetText(Asy.IdRes, "dat_001", "Du", new string[] { });
            lbl_Date_fin.Text = _oLocal.GetText(Asy.IdRes, "dat_004", "Au", new string[] { });
            tsw_journee_entiere.OnLabel = _oLocal.GetText(Asy.IdRes, "sw_001", "Journée(s) entière(s)", new string[] { });
            tsw_journee_entiere.OffLabel = _oLocal.GetText(Asy.IdRes, "sw_002", "Toute la journée", new string[] { });
            txt_annule.Text = _oLocal.GetText(Asy.IdRes, "txt_003", "Absence annulée le", new string[] { });            
            // The configured sync source's label fills the {0} placeholder.
            txt_agenda_est_synchro.Text = _oLocal.GetText(Asy.IdRes, "txt_004", "Cet agenda est synchronisé avec {0}.", new string[] { _oBaseCliente.Config_Synchro_Agenda.Libelle_Source });
            txt_lib_user_affecte.Text = _oLocal.GetText(Asy.IdRes, "lbl_001", "Agenda", new string[] { }) + "  :";

            bar_boutons.btn_OK.Content = _oLocal.GetText(Asy.IdRes, "btn_003", "Valider",new string[] { });
            bar_boutons.btn_Cancel.Content = _oLocal.GetText(Asy.IdRes, "btn_004", "Fermer", new string[] { });
            bar_boutons.btn_Delete_Text.Text = _oLocal.GetText(Asy.IdRes, "btn_001", "Supprimer", new string[] { });
            bar_boutons.btn_Restore_Text.Text = _oLocal.GetText(Asy.IdRes, "btn_002", "Restaurer", new string[] { });            
        }

        #region " _oVM "

        /// <summary>
        /// Charge les données de le l'Absence.
        /// </summary>
        public bool Charger(ActionRequestEventArgs e)
        {
            // Only Creation and Init_Read can make Charger return false; Init_ReRead and any other
            // action always reach the focus call and return true.
            switch (e.Action)
            {
                case eActionRequest.Creation:
                    // The start values are copied into the view model before New_Model, so
                    // Init_dates and Init_journee_entiere must be set before Charger is called.
                    _oVM.InputDateRange = Init_dates;
                    _oVM.Init_journee_entiere = Init_journee_entiere;
                    if (!_oVM.New_Model()) { return false; }
                    break;
                case eActionRequest.Init_Read:
                    // The selection message goes out before the model loads, so it has already
                    // been sent even when New_Model fails and Charger returns false.
                    Montrer_Absence(e.Id_Selected);
                    if (!_oVM.New_Model(e.Id_Selected)) { return false; }
                    break;
                case eActionRequest.Init_ReRead:
                    // The refresh result is not checked here.
                    _oVM.RafraichirModelAbsence(e.Id_Selected);
                    break;
                default:
                    break;
            }
            txt_ComplPublic.Focus();

            return true;
        }

        private void Montrer_Absence(int p_Id_Absence)
        {
            _abo_mess = true;

            // Message for the crmd_absence table and this id with Checked true, sent on the Tri
            // context; Cacher_Absence sends the same message with Checked false.
            claMessengerSelection oSelection = new claMessengerSelection(eSchemaTable.crmd_absence, p_Id_Absence);
            oSelection.Checked = true;
            Messenger.Default.Send<claMessengerSelection>(oSelection, eMessengerContext.Tri);
        }

        private void Cacher_Absence()
        {
            if (!_abo_mess) { return; }
            // Uses Id_Absence_Courant, so the message carries -1 when no model is loaded.
            claMessengerSelection oSelection = new claMessengerSelection(eSchemaTable.crmd_absence, Id_Absence_Courant);
            oSelection.Checked = false;
            Messenger.Default.Send<claMessengerSelection>(oSelection, eMessengerContext.Tri);
        }

        #endregion

        #region " Gestion des événements des contrôles "

        #region " Dates "

        private void dat_Date_debut_SelectedDateTimeChanged(object sender, EventArgs e)
        {
            // Changes made before the base window's initialised flag is set are ignored.
            if (!_Fenetre_est_Initialisee) { return; }
            // A cohesion check can change the other picker, which raises the other handler; the
            // shared flag makes that nested call return at once instead of recursing.
            if (_maj_dates_en_cours) { return; }
            _maj_dates_en_cours = true;
            dat_Date_fin.Controler_Cohesion_Modif_Debut();
            _maj_dates_en_cours = false;
        }

        private void dat_Date_fin_SelectedDateTimeChanged(object sender, EventArgs e)
        {
            if (!_Fenetre_est_Initialisee) { return; }
            if (_maj_dates_en_cours) { return; }
            _maj_dates_en_cours = true;
            // Both handlers work through dat_Date_fin, which reaches the start picker through
            // StartDateTimeControl.
            dat_Date_fin.Controler_Cohesion_Modif_Fin();
            _maj_dates_en_cours = false;
        }

        #endregion

        #region " Changements de valeurs susceptibles de changer des boutons, textes, etc. "

        private void _oVM_Model_Charge(object sender, EventArgs e)
        {
            // The cancel button reads "Fermer" when the absence may be modified and "Retour" when
            // it may not.
            if (_oVM.Modification_est_autorisee)
                bar_boutons.btn_Cancel.Content = _oLocal.GetText(Asy.IdRes, "btn_004", "Fermer", new string[] { });

            else
                bar_boutons.btn_Cancel.Content = _oLocal.GetText(Asy.IdRes, "btn_005", "Retour", new string[] { });

            // Both messages are cleared first so that text left by a previous model does not
            // remain when its condition is now false.
            txt_message1.Text = "";
            txt_msg_info_origine_agenda_externe.Text = "";
            // This message is the clickable text handled by txt_message1_MouseLeftButtonUp.
            if (_oVM.Model.chk_uid_non_trouve)
            {
                txt_message1.Text = _oLocal.GetText(Asy.IdRes, "txt_005", "Absence trouvée aussi chez {0} en tant que Ressource.", new string[] { _oBaseCliente.Config_Synchro_Agenda.Libelle_Source });
            }
            // Absence venue de l'agenda Google synchronisé
            if (_oVM.Model.Id_origine_creation != (int)eOrigineCreationEvt.ReflexClient && _oBaseCliente.Config_Synchro_Agenda.Source == eAgendaSource.GoogleCalendar)
            {
                txt_msg_info_origine_agenda_externe.Text = _oLocal.GetText(Asy.IdRes, "Txt_006", "Cet agenda est géré depuis Google Agenda.", new string[] { });
            }
            // A new tooltip helper per load keeps it bound to the model that was just loaded, not
            // a previous one.
            _oToolTip = new claToolTipAction(_oBag, _oBaseCliente, this, _oVM.Model, AbsenceToolTip, popupToolTip);
        }


        #endregion

        #region " Fenêtre "
        private void this__Loaded(object sender, RoutedEventArgs e)
        {
            // Both pickers are activated once the window has loaded.
            dat_Date_debut.Activer();
            dat_Date_fin.Activer();
        }

        #endregion

        #region " Boutons de la barre des boutons "

        private void btn_OK_Click(object sender, RoutedEventArgs e)
        {
            // When Sauvegarder returns false the window stays open with its edits.
            if (_oVM.Sauvegarder(false))
            {
                Close();
            }
        }

        private void btn_Cancel_Click(object sender, RoutedEventArgs e)
        {
            Close();
        }

        private void btn_Delete_Click(object sender, RoutedEventArgs e)
        {
            if (_oVM.Supprimer())
            {
                Close();
            }
        }

        private void btn_Restore_Click(object sender, RoutedEventArgs e)
        {
            if (_oVM.Reactiver())
            {
                Close();
            }
        }

        #endregion

        #region " Clic sur message info synchro "

        private void txt_message1_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {
            // Without the flag the click does nothing; with it, the recreate flag is set on the
            // model and the message is replaced, and its decoration and hand cursor are removed.
            if (_oVM.Model.chk_uid_non_trouve)
            {
                _oVM.Model.chk_recreer_agenda_externe = true;
                txt_message1.Text = _oLocal.GetText(Asy.IdRes, "txt_007", "Au prochain enregistrement, une Ressource sera créée chez {0}.", new string[] { _oBaseCliente.Config_Synchro_Agenda.Libelle_Source });
                txt_message1.TextDecorations.Clear();
                txt_message1.Cursor = null;
            }
        }
        #endregion

        #region " Actions des contrôles avec 'bouton frère'"
         
        /// <summary>
        /// Appelé sur un clic sur le bouton frère à droite, permettant de lancer une action.
        /// </summary>
        private void txt_User_Affecte_RightButtonClick(object sender, RoutedEventArgs e)
        {
            string strFiltreAgenda;
            bool? bWinResult;
            // The picker filter has three cases: the view-all right, a non-empty share list, or
            // neither.
            bool bUserAutorisePartage = _oBag.UserInfo.Voir_Tous_les_Agendas;

            if (bUserAutorisePartage)
            {
                // Users with the view-all right get only the cod_type condition, with no user
                // restriction.
                strFiltreAgenda = string.Format("crmp_personne_specificite.cod_type = {0}", 42);
            }
            else if (_oBag.UserInfo.Liste_Users_Partage_Agenda.Count > 0)
            {
                strFiltreAgenda = string.Format("crmp_personne_specificite.cod_type = {0}", 42);
                string strFiltrePartage = _oBag.UserInfo.Construire_SQL_Users_Partage_Agenda();
                // The shared-users list is appended with AND, then the current user's id with OR,
                // so the current user remains selectable.
                SqlTools.addAnd(ref strFiltreAgenda, "crmp_personne_specificite.id_personne IN " + strFiltrePartage);
                SqlTools.addOr(ref strFiltreAgenda, "j.id_user=" + _oBag.UserInfo.Id_User.ToString());
            }
            else
            {
                strFiltreAgenda = string.Format("crmp_personne_specificite.cod_type = {0}", 42);
                // Without sharing, the only selectable user is the current one.
                SqlTools.addAnd(ref strFiltreAgenda, "j.id_user=" + _oBag.UserInfo.Id_User.ToString());
            }
            WinPickerPersonne winPicker = new WinPickerPersonne(_oBag, _oBaseCliente);

            winPicker.Owner = this;
            winPicker.WindowStartupLocation = WindowStartupLocation.CenterOwner;
            // DataSet.Copy gives the picker its own data, so changes inside the picker do not
            // touch the cache.
            winPicker.ds_ListePersonne = (dsPersonne)_oBaseCliente.Cache.ds_Personne.Copy();
            winPicker.Filtre_User = strFiltreAgenda;
            winPicker.lbl_description.Content = _oLocal.GetText(Asy.IdRes, "txt_008", "Sélectionnez l'utilisateur auquel l'absence appartient.\nSeules les Absences de cet utilisateur seront affichées en Rendez-vous 'Occupé'.", new string[] { });
            winPicker.SelectionUser = true;
            winPicker.SelectionContact = false;
            winPicker.SelectionMultiplePermise = false;
            winPicker.Email_Obligatoire = false;
            winPicker.Charger();
            // ShowDialog returns a nullable bool; only true updates the model, and false or null
            // leave it unchanged.
            bWinResult = winPicker.ShowDialog();

            if (bWinResult == true)
            {
                // The chosen id is cast to short to match id_user_agenda.
                _oVM.Model.id_user_agenda = (short)winPicker.Id_Choisi;
                _oVM.Model.prenom_nom_user_agenda = winPicker.Libelle_Choisi;
                // The source mapping is refreshed after the model's user changes.
                _oVM.RafraichirSourceMapping();
            }
        }

        #endregion

        #region "STD pour fenêre"

        ///STD Gérer le pressage de 'Esc' pour toutes les fenêtres qui accueillent un pop-up, afin que le 'Esc' ne fasse que fermer le pop-up lorsqu'il est affiché.
        private void ev_keydown_window(object sender, KeyEventArgs e)
        {
            KeyEventArgs eArg = e;

            // Escape is consumed only while the popup is open, so it closes the popup rather than
            // going on to whatever handles it next.
            if (eArg != null && eArg.Key == Key.Escape)
            {
                if (popupToolTip.IsOpen == true)
                {
                    popupToolTip.IsOpen = false;
                    e.Handled = true;
                }
            }
        }


        private void CommandBinding_Executed(object sender, ExecutedRoutedEventArgs e)
        {
            popupToolTip.IsOpen = false;
        }
      
        private void popupToolTip_Closed(object sender, EventArgs e)
        {
            // Clearing MainPanel when the popup closes detaches the tooltip's content.
            AbsenceToolTip.MainPanel = null;
        }

        #endregion

        #region " Gestion du Popup et des ToolTip "

        private void StdTooltip_MouseEnter(object sender, RoutedEventArgs e)
        {
            Button c = sender as Button;
            if (c == null) { return; }
            string sZoneClavier = string.Empty;
            sZoneClavier = _oLocal.GetText(Asy.IdRes, "lbl_003", "Email : {0}", new string[] { _oVM.Model.agenda_uid });
            // Starts a Date-type tooltip on the hovered button for the current absence id, with
            // the localized text built from agenda_uid.
            _oToolTip.Start(eTypeToolTip.Date, c, -1, _oVM.Model.id_absence, null, null, null, sZoneClavier, "");
        }

        private void txt_user_absence_affectee_readonly_MouseRightButtonUp(object sender, MouseButtonEventArgs e)
        {
            TextBox c = sender as TextBox;
            if (c == null) { return; }
            // Starts a Personne-type tooltip on the right-clicked text box, passing the
            // crmp_personne_specificite table value and the agenda user's id.
            _oToolTip.Start(eTypeToolTip.Personne, c, (int)eSchemaTable.crmp_personne_specificite, _oVM.Model.id_user_agenda, null, null, null, "","");
        }

        #endregion

        #endregion
 
    }
}
