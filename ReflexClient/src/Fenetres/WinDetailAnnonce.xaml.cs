/*
 * Runs the detail window for one agenda announcement, with a VM_DetailAnnonce as its DataContext
 * doing the loading and saving. The constructor wires the button bar, builds and loads the view
 * model, registers the window as DefInstance and translates the labels. The caller then calls
 * Charger to prepare an add, update or duplicate. Each Model_Charge event refreshes the messages
 * and the Cancel caption and rebuilds the tooltip helper used by the info button. Closing sends a
 * deselection message for the announcement's indicators if a selection was sent, then releases the
 * view model.
 */
using ReflexClient.Common;
using ReflexClient.AppLayer;
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using ReflexClient.Controles;
using ReflexClient.ViewModels;
using MahApps.Metro.Controls;

using ReflexClient.Utility;

namespace ReflexClient.Fenetres
{
    public partial class WinDetailAnnonce : WindowBase
    {
        VM_DetailAnnonce _ViewModel;
        /// <summary>
        /// Set to true only by ChargerIndicateurs and never reset, so closing sends the unchecked
        /// selection message only when an update load sent the checked one.
        /// </summary>
        bool _manipinfo;
        /// <summary>
        /// Re-entrancy guard shared by both date-coherence checks, so a date change made by a check
        /// does not start another check.
        /// </summary>
        bool _manipinfo2;
        /// <summary>
        /// Assigned on each Model_Charge; btn_Info_Agenda_Click needs it to be set.
        /// </summary>
        claToolTipAction _util;

        /// <summary>
        /// Holds the most recently constructed window; each new construction overwrites it.
        /// </summary>
        private static WinDetailAnnonce _DefInstance = null;
        public static WinDetailAnnonce DefInstance
        {
            get { return _DefInstance; }
            private set { _DefInstance = value; }
        }

        /// <summary>
        /// Gives -1 while the view model has no Model.
        /// </summary>
        public int Id_Annonce_Courant
        {
            get { return _ViewModel.Model == null ? -1 : _ViewModel.Model.id_annonce ; }
        }

        /// <summary>
        /// Dates the Add case hands to the view model; when null, Charger uses today for both.
        /// </summary>
        private Tuple<DateTime,DateTime> _Init_dates;
        public Tuple<DateTime, DateTime> Init_dates
        {
            get { return _Init_dates;}
            set { _Init_dates = value ; }
        }

        public WinDetailAnnonce(claBag p_oBag, ClaAppLayer p_oBaseCliente, short p_id_user_agenda)
            : base(p_oBag, p_oBaseCliente)
        {

            // Must run first, because the button bar and named controls used below are created
            // here.
            this.InitializeComponent();

            bar_boutons.btn_OK.Click += btn_OK_Click;
            bar_boutons.btn_Cancel.Click += btn_Cancel_Click;
            bar_boutons.btn_Delete.Click += btn_Delete_Click;
            bar_boutons.btn_Restore.Click += btn_Restore_Click;

            _ViewModel = new VM_DetailAnnonce(_oBag, _oBaseCliente, p_id_user_agenda);
            DataContext = _ViewModel;
            _ViewModel.OnLoad();
            DialogService_Abonner(_ViewModel);
            DefInstance = this;
            Init_Location_Window();
            Traduction();
            // Subscribed last, so only Model_Charge events raised after the constructor returns
            // reach the handler.
            _ViewModel.Model_Charge += _ViewModel_Model_Charge;
        }

        /// <summary>
        /// La fiche s'ouvre sans propriétaire (MainViewModel.Annonce_Ouvrir_Detail) : au centre de l'écran
        /// </summary>
        private void Init_Location_Window()
        {
            WindowStartupLocation = WindowStartupLocation.CenterScreen;
        }

        /// <summary>
        /// Returns false for an unknown action or when the view model's initialisation fails, and
        /// true after focusing the title. For example, Update with Id_Selected 12 sends a checked
        /// indicator selection for 12, then loads announcement 12.
        /// </summary>
        public bool Charger(ActionRequestEventArgs e)
        {

            switch (e.Action)
            {
                case eActionRequest.Add:

                    // On transmet les dates a la methode
                    _ViewModel.ValeursDatesAvant = _Init_dates ?? Tuple.Create(DateTime.Today, DateTime.Today);
                    if (!_ViewModel.Initialiser_vers_Model_non_charge())
                        return false;

                    break;

                case eActionRequest.Update:

                    // Sent before initialisation, so it happens even if the load fails; _manipinfo
                    // is then already true.
                    ChargerIndicateurs(e.Id_Selected);

                    if (!_ViewModel.Initialiser_vers_Model(e.Id_Selected))
                        return false;
                    break;

                case eActionRequest.Duplicate:

                    // Duplicate sends no indicator selection, so closing such a window sends no
                    // deselection.
                    if (!_ViewModel.Initialiser_vers_Model_avec_details(e.Id_Selected))
                        return false;

                    break;

                default:
                    return false;
            }

            txt_Titre.Focus();

            return true;
        }

        private void ChargerIndicateurs(int Id_annonce)
        {
            _manipinfo = true;

            // The message names the agenda_announcement table and the id, flagged as checked, and
            // goes to the SelectionIndicateurs context.
            claMessengerSelection msg = new claMessengerSelection(eSchemaTable.agenda_annonce, Id_annonce);
            msg.Checked = true;
            CalreVo.Wpf.Messenger.Default.Send(msg, eMessengerContext.SelectionIndicateurs);
        }

        // Messenger d'un indicateur non selectionné
        private void MessengerIndicateurNeg()
        {
            if (_manipinfo)
            {
                // Uses Id_Annonce_Courant, so it sends -1 when the view model has no model.
                claMessengerSelection msg = new claMessengerSelection(eSchemaTable.agenda_annonce, Id_Annonce_Courant);
                msg.Checked = false;
                CalreVo.Wpf.Messenger.Default.Send(msg, eMessengerContext.SelectionIndicateurs);
            }
        }

        private void Traduction()
        {
            // This label and the checkbox below each join two lookups: a picker text followed by
            // the same shared control text, 143.
            lbl_annonce_groupe_user.Text = _oLocal.GetText(Asy.SurLaLigne, 33, eLibelleObjet.PICKER) + _oLocal.GetText(Asy.IdRes, 143, eLibelleObjet.CTL, eLibelleRubrique.Unused);
            chk_planifie.Content = _oLocal.GetText(Asy.SurLaLigne, 35, eLibelleObjet.PICKER) + _oLocal.GetText(Asy.IdRes, 143, eLibelleObjet.CTL, eLibelleRubrique.Unused);
            lbl_Date_debut.Text = _oLocal.GetText(Asy.SurLaLigne, 36, eLibelleObjet.PICKER);
            MahApps.Metro.Controls.TextBoxHelper.SetWatermark(txt_Description, _oLocal.GetText(Asy.SurLaLigne, 1, eLibelleObjet.CTL));
            MahApps.Metro.Controls.TextBoxHelper.SetWatermark(txt_Titre, _oLocal.GetText(Asy.SurLaLigne, 28, eLibelleObjet.PICKER));
            lbl_Date_fin.Text = _oLocal.GetText(Asy.SurLaLigne, 31, eLibelleObjet.PICKER);
            txt_annule.Text = _oLocal.GetText(Asy.SurLaLigne, 19, eLibelleObjet.CTL, eLibelleRubrique.Unused);
            bar_boutons.btn_Delete_Text.Text = _oLocal.GetText(Asy.SurLaLigne, 38, eLibelleObjet.PICKER);
            bar_boutons.btn_Restore_Text.Text = _oLocal.GetText(Asy.SurLaLigne, 27, eLibelleObjet.CTL, eLibelleRubrique.Unused);
            bar_boutons.btn_Cancel.Content = _oLocal.GetText(Asy.SurLaLigne, 16, eLibelleObjet.CTL, eLibelleRubrique.Unused);
            bar_boutons.btn_OK.Content = _oLocal.GetText(Asy.SurLaLigne, 29, eLibelleObjet.CTL, eLibelleRubrique.Unused);
            // The synchronisation source label is passed as an argument to fill the looked-up
            // text.
            txt_agenda_est_synchro.Text = _oLocal.GetText(Asy.SurLaLigne, 40, eLibelleObjet.PICKER, eLibelleRubrique.Unused, new string[] { _oBaseCliente.Config_Synchro_Agenda.Libelle_Source });
        }

        private void Controler_Cohesion_Debut()
        {
            // Returns while a check is running, so a date the end control changes during the check
            // does not call back into it.
            if (_manipinfo2)
                return;

            _manipinfo2 = true;
            dat_Date_fin.Controler_Cohesion_Modif_Debut();
            _manipinfo2 = false;
        }

        private void Controler_Cohesion_Fin()
        {
            if (_manipinfo2)
                return;

            _manipinfo2 = true;
            dat_Date_fin.Controler_Cohesion_Modif_Fin();
            _manipinfo2 = false;
        }

        void _ViewModel_Model_Charge(object sender, EventArgs e)
        {
            // Cleared first so a message from an earlier load does not remain.
            TextBlock txt = txt_message1;
            txt.Text = "";

            if (_ViewModel.Model.chk_uid_non_trouve)
            {
                txt_message1.Text = _oLocal.GetText(Asy.SurLaLigne, 41, eLibelleObjet.PICKER, eLibelleRubrique.Unused, new string[] { _oBaseCliente.Config_Synchro_Agenda.Libelle_Source });
            }
            // The Cancel caption depends on whether modification is allowed, and it replaces the
            // caption Traduction set.
            if (!_ViewModel.Modification_est_autorisee)
            {
                bar_boutons.btn_Cancel.Content = _oLocal.GetText(Asy.SurLaLigne, 37, eLibelleObjet.PICKER, eLibelleRubrique.Unused);
            }
            else
            {
                bar_boutons.btn_Cancel.Content = _oLocal.GetText(Asy.SurLaLigne, 25, eLibelleObjet.CTL, eLibelleRubrique.Unused);
            }

            // Rebuilt on every load so the tooltip helper refers to the current Model.
            _util = new claToolTipAction(_oBag, _oBaseCliente, this, _ViewModel.Model, AnnonceToolTip, popupToolTip);
        }

        private void this__Loaded(object sender, RoutedEventArgs e)
        {
            dat_Date_debut.Activer();
            dat_Date_fin.Activer();
        }

        private void this__Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {
            // Must run before _ViewModel is set to null, because Id_Annonce_Courant reads it.
            MessengerIndicateurNeg();
            _ViewModel.Messenger_Desabonner();
            _ViewModel = null;
        }

        private void dat_Date_debut_ChangementValeur(object sender, EventArgs e)
        {
            // _Fenetre_est_Initialisee comes from the base class; while it is false, date changes
            // run no coherence check.
            if (_Fenetre_est_Initialisee)
                Controler_Cohesion_Debut();
        }

        private void dat_Date_Fin_ChangementValeur(object sender, EventArgs e)
        {
            if (_Fenetre_est_Initialisee)
                Controler_Cohesion_Fin();
        }

        private void btn_OK_Click(object sender, RoutedEventArgs e)
        {
            // The window stays open when the save returns false.
            if (_ViewModel.OnPost(false))
                Close();
        }

        private void btn_Cancel_Click(object sender, RoutedEventArgs e)
        {
            Close();
        }

        private void btn_Delete_Click(object sender, RoutedEventArgs e)
        {
            if (_ViewModel.OnDelete())
                Close();
        }

        private void btn_Restore_Click(object sender, RoutedEventArgs e)
        {
            if (_ViewModel.OnReactivate())
                Close();
        }

        private void chk_planifie_Click(object sender, RoutedEventArgs e)
        {
            _ViewModel.PlanifierAuto();
        }

        private void lbl_Info_Creation_Annonce_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {
            // Acts only when the external agenda UID was not found. It marks the model to recreate
            // the external entry, shows the confirmation text, and removes the underline and
            // cursor so the message no longer looks clickable.
            if (_ViewModel.Model.chk_uid_non_trouve)
            {
                _ViewModel.Model.chk_recreer_agenda_externe = true;
                txt_message1.Text = _oLocal.GetText(Asy.SurLaLigne, 39, eLibelleObjet.PICKER, eLibelleRubrique.Unused, new string[] { _oBaseCliente.Config_Synchro_Agenda.Libelle_Source });
                txt_message1.TextDecorations.Clear();
                txt_message1.Cursor = null;
            }
        }

        private void ev_keydown_window(object sender, KeyEventArgs e)
        {
            // Escape is consumed only while the tooltip popup is open; otherwise it is left for
            // other handlers.
            if (e != null && e.Key == Key.Escape && popupToolTip.IsOpen)
            {
                popupToolTip.IsOpen = false;
                e.Handled = true;
            }
        }

        private void ClosePopup_Executed(object sender, ExecutedRoutedEventArgs e)
        {
            popupToolTip.IsOpen = false;
        }

        private void AnnonceToolTip_RequestToClose(object sender, EventArgs e)
        {
            AnnonceToolTip.MainPanel = null;
        }

        private void btn_Info_Agenda_Click(object sender, RoutedEventArgs e)
        {
            Button btn = sender as Button;
            if (btn == null)
                return;

            // Builds the info text with the model's agenda UID as its only argument, then shows it
            // through the tooltip helper anchored on the clicked button, with the current
            // announcement id.
            string texte = _oLocal.GetText(Asy.IdRes, "", "", new string[] { _ViewModel.Model.agenda_uid });
            _util.Start(eTypeToolTip.Info_Agenda, btn, -1, _ViewModel.Model.id_annonce, null, null, null, texte, "");
        }
    }
}
