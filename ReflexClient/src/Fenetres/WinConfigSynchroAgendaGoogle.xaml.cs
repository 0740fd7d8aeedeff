/*
 * Runs a WPF dialog that links the agenda to a Google account in two stages, both driven by the OK
 * button. In the first stage the user types an email address. On OK it is checked, a Google sync
 * source is created and connected, and that account's calendars fill a combo box with the primary
 * calendar first. Once connected (_bInit true), OK validates the chosen calendar, optionally
 * checks that no other user already uses it, stores the address and closes with DialogResult true.
 * Charger resets the stage and creates the object used by the uniqueness check. Closing without a
 * true result after connecting revokes the account access.
 */
using CalreVo.Sync;
using CalreVo.Kernel;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;

using ReflexClient.Common;

namespace ReflexClient.Fenetres
{
    /// <summary>
    /// Logique d'interaction pour WinConfigSynchroAgendaGoogle.xaml
    /// </summary>
    public partial class WinConfigSynchroAgendaGoogle : WindowBase
    {
        /// <summary>
        /// Created in Charger; used only by Valider for the uniqueness check.
        /// </summary>
        private AppLayer.claAppSynchroAgenda _oAppSynAgenda = null;
        /// <summary>
        /// Set by Seconnecter as soon as initialisation succeeds, even if connecting then fails. It
        /// is used to list calendars and, in f_Closing, to revoke access.
        /// </summary>
        private ISourceSyncAgenda _oSourceSynAgenda = null;
        /// <summary>
        /// Calendars as returned by the source. Valider maps the picked item back to an entry of
        /// this list, so callers get the undecorated calendar rather than the picker copy.
        /// </summary>
        private List<claCalend> _lstCalAll = null;
        /// <summary>
        /// Copies shown in the combo box: the primary calendar first with a decorated label, then
        /// the others.
        /// </summary>
        private List<claCalend> _lstCalPicker = null;
        private claCalend _oCalendSelected = null;
        private string _adrMail;
        private string _ErrorMsg = "";
        /// <summary>
        /// False during the address stage and true once Seconnecter has succeeded. It decides what
        /// btn_OK does and whether closing revokes access.
        /// </summary>
        private bool _bInit = false;

        public string ErrorMsg
        {
            get { return _ErrorMsg; }
            set { _ErrorMsg = value; }
        }

        /// <summary>
        /// The entry of _lstCalAll picked in Valider; null until validation succeeds.
        /// </summary>
        public claCalend Calendrier
        {
            get { return _oCalendSelected; }
        }

        /// <summary>
        /// Filled only when Valider succeeds, so it stays null after a cancel.
        /// </summary>
        public string AdrEmail
        {
            get { return _adrMail; }
        }

        public WinConfigSynchroAgendaGoogle(Common.claBag p_oBag, AppLayer.ClaAppLayer p_oBaseCliente)
            : base(p_oBag, p_oBaseCliente)
        {
            InitializeComponent();

            IDemarrer();
        }

        private void IDemarrer()
        {
            // Every caption is read through _oLocal with a resource key and a default text.
            Title = _oLocal.GetText(Asy.IdRes, "WinPref.ConfigSynchro", "Administrer la configuration de synchronisation de l'agenda avec Google");
            lbl_adrMail.Content = _oLocal.GetText(Asy.IdRes, "WinConfigSynchroContacts.AdrMail", "Adresse de messagerie") + ":";
            lbl_desc.Text = _oLocal.GetText(Asy.IdRes, "WinConfigSynchroAgendaGoogle.lbl_desc", "This settings allow configuration the Reflex Agenda connection to your Google Calendar account.");
            lbl_calendrier.Content = _oLocal.GetText(Asy.IdRes, "WinConfigSynchroAgenda.lbl_cbo_calendrier", "Agendas disponibles") + ":";
            bar_boutons.btn_OK.Content = _oLocal.GetText(Asy.IdRes, "Config.Util.btn_Val", "Validation");
            bar_boutons.btn_Cancel.Content = _oLocal.GetText(Asy.IdRes, "webctl.cnxftp.btnannuler", "Annulation");
        }

        public bool Charger(string p_email)
        {
            // Puts the window back into the address stage, with the status label and calendar
            // picker hidden.
            _bInit = false;

            _oAppSynAgenda = new AppLayer.claAppSynchroAgenda(_oBag, _oBaseCliente);

            lbl_statut_cnx.Visibility = Visibility.Collapsed;
            txt_adr_mail.Text = p_email;
            lbl_calendrier.Visibility = Visibility.Collapsed;
            cbo_calendrier.Visibility = Visibility.Collapsed;

            return true;
        }

        private bool Valider_Adresse()
        {
            string szErreur;

            bool bReturn = false;

            string szAdr = txt_adr_mail.Text;
            if (StringTools.Est_Adresse_Email(szAdr) == false)
            {
                szErreur = _oLocal.GetText(Asy.IdRes, "ConfigSynchroCourriel.Invalide", "L'adresse de messagerie est incorrecte.");
                ShowMyMessageBoxError(szErreur);
                return bReturn;
            }

            // warning the user if the Gmail mail address is not the official suffix
            if (szAdr.EndsWith("@gmail.com") == false)
            {
                if (_oDialogService.MessageBox_Show(
                            _oLocal.GetText(Asy.IdRes, "WinConfigSynchroAgendaGoogle.ValiderAdr.AdrInhab", "The suffix of the mail address that is provided\nis not the common gmail suffix. Do you want to continue ?"),
                            _oLocal.GetText(Asy.IdRes, "WinConfigSynchroAgendaGoogle.ValiderAdr.Common", "Common address"),
                            MessageBoxImage.Warning, MessageBoxButton.YesNo) != MessageBoxResult.Yes)
                    return false;
            }

            return true;
        }

        private bool Valider()
        {
            string szErreur;

            // The combo box holds picker copies, so the selected item is only used for its
            // IdCalend.
            claCalend o_CalSelected = cbo_calendrier.SelectedItem as claCalend;
            if (o_CalSelected == null)
            {
                ShowMyMessageBoxError("No calendar has been selected or the calendar list is empty.");
                return false;
            }

            // Matching by IdCalend returns the original calendar. For example, picking the primary
            // entry labelled "Nom - Agenda par défaut (agenda usuel)" still yields the calendar
            // named "Nom".
            _oCalendSelected = (from x in _lstCalAll where x.IdCalend == o_CalSelected.IdCalend select x).FirstOrDefault();
            if (_oCalendSelected == null)
            {
                ShowMyMessageBoxError("No calendar has been selected or the calendar list is empty.");
                return false;
            }

            // contrôle si l'agenda est déjà associé à un autre compte email
            if (_oBaseCliente.Pref_Serveur.Agenda_Config_Unique)
            {
                string szEmail = string.Empty;
                if (_oAppSynAgenda.Controler_Unicite_Config_Agenda(_oCalendSelected.IdCalend, ref szEmail) == false)
                {
                    szErreur = _oLocal.GetText(Asy.IdRes, "WinConfigSynchroAgendaGoogle.Controler_Unicite_Config_Agenda.Error", "Your calendar is already configured with the following Reflex server user");

                    szErreur += Environment.NewLine + _oLocal.GetText(Asy.IdRes, "WinConfigSynchroAgenda.LoginReflex", "Reflex username:", szEmail);

                    ShowMyMessageBoxError(szErreur);

                    return false;
                }
            }

            // récupération des paramètres sélectionnés par l'utilisateur
            _adrMail = txt_adr_mail.Text;

            return true;
        }

        /// <summary>
        /// Builds a config object holding the email and asks claAppSynchroAgenda to create a Google
        /// source, then connects with SeConnecter(true). A refused initialisation, a failed
        /// connection or an exception each show a message and return false. On a failed connection,
        /// the source's MsgLog is appended to the message.
        /// </summary>
        private bool Seconnecter(string p_email)
        {
            bool bReturn = false;
            try
            {
                ReflexClient.AppLayer.claAppConfigSynchroAgenda o_AppSynAgenda = new ReflexClient.AppLayer.claAppConfigSynchroAgenda(_oBaseCliente);

                ISourceSyncAgenda o_SynSourceAgenda = null;
                // Filled by the initialisation call and shown in the message when initialisation
                // is refused.
                string szSource = "";

                o_AppSynAgenda.Email = p_email;

                if (AppLayer.claAppSynchroAgenda.Initialiser_Source_Syncronisation_Agenda(eAgendaSource.Google, o_AppSynAgenda, ref o_SynSourceAgenda, ref szSource, null, null, null, null))
                {
                    _oSourceSynAgenda = o_SynSourceAgenda;

                    bReturn = _oSourceSynAgenda.SeConnecter(true);
                    if (bReturn == false)
                    {
                        string szErreur = _oLocal.GetText(Asy.IdRes, "ConfigSynchroAgendaGoogle.ConfigSynchro", "La configuration de synchronisation de votre agenda est invalide");
                        szErreur = szErreur + ": " + _oSourceSynAgenda.MsgLog;
                        ShowMyMessageBoxError(szErreur);
                    }
                }
                else
                {
                    string szErreur = _oLocal.GetText(Asy.IdRes, "ConfigSynchroAgendaGoogle.Init_Source_Syncronisation.Error", "Vous n'avez pas configurer le paramètre de synchronisation avec ");
                    szErreur = szErreur + ": " + szSource;
                    ShowMyMessageBoxError(szErreur);
                }
            }
            catch (Exception ex)
            {
                bReturn = false;

                string szErreur = _oLocal.GetText(Asy.IdRes, "WinConfigSynchroAgendaGoogle.Seconnecter.Erreur", "Erreur dans la connexion à Google");
                szErreur = szErreur + ": " + ex.Message;
                ShowMyMessageBoxError(szErreur);
            }

            return bReturn;
        }

        /// <summary>
        /// Returns early when retrieval fails. The picker then stays hidden, although _bInit is
        /// already true.
        /// </summary>
        private void _Charger_Cbo_Calendrier()
        {
            if (_Recuperer_Calendriers() == false)
            {
                return;
            }

            cbo_calendrier.ItemsSource = null;
            lbl_calendrier.Visibility = Visibility.Visible;
            _Construire_Liste_Picker_Calend();
            cbo_calendrier.Visibility = Visibility.Visible;
            cbo_calendrier.ItemsSource = _lstCalPicker;
            // Index 0 preselects the first picker entry, which is the primary calendar when one
            // exists.
            cbo_calendrier.SelectedIndex = 0;
            // The OK caption and the description change to show that the next OK validates the
            // calendar choice.
            bar_boutons.btn_OK.Content = _oLocal.GetText(Asy.IdRes, "Config.Util.Valider", "Valider"); ;
            lbl_desc.Text = _oLocal.GetText(Asy.IdRes, "ConfigSynchroAgendaGoogle.Select_Calend", "Vous devez désormais choisir dans votre liste de calendrier lequel sera synchronisé avec Reflex. Le calendrier principal est le calendrier par défaut pour une personne et peut être désactivé.");
        }

        /// <summary>
        /// Acts only once connected and otherwise returns false. An empty calendar list counts as a
        /// failure and shows a message. An exception is reported together with the source's MsgLog.
        /// </summary>
        private bool _Recuperer_Calendriers()
        {
            bool bReturn = false;

            if (_bInit)
            {
                try
                {
                    _lstCalAll = _oSourceSynAgenda.RecupererListCalend(null);
                    if (_lstCalAll.Count <= 0)
                    {
                        string szErreur = _oLocal.GetText(Asy.IdRes, "ConfigSynchroAgendaGoogle.NoCal", "Aucun calendrier n'a été trouvé pour cette personne");
                        ShowMyMessageBoxError(szErreur);
                    }
                    else
                    {
                        bReturn = true;
                    }
                }
                catch (Exception ex)
                {
                    bReturn = false;

                    string szErreur = _oLocal.GetText(Asy.IdRes, "ConfigSynchroAgendaGoogle.RecupCal.Erreur", "Erreur dans la récupération des calendriers");
                    szErreur = szErreur + ": " + ex.Message;
                    szErreur = szErreur + ": " + _oSourceSynAgenda.MsgLog;
                    ShowMyMessageBoxError(szErreur);
                }
            }

            return bReturn;
        }

        private void _Construire_Liste_Picker_Calend()
        {
            _lstCalPicker = new List<claCalend>();

            // Only the first primary calendar is taken. The loop below keeps only non-primary
            // ones, so any further primary calendar is left out of the picker.
            claCalend o_DefaultCal = _lstCalAll.Where(x => x.EstPrincipal == true).FirstOrDefault();

            if (o_DefaultCal != null)
            {
                // The label joins the name with two localised suffixes, for example "Nom - Agenda
                // par défaut (agenda usuel)" with the default texts.
                string szNomPicker = o_DefaultCal.Nom + " - " + _oLocal.GetText(Asy.IdRes, "ConfigSynchroAgendaGoogle.CalendDefaut", "Agenda par défaut");
                szNomPicker = szNomPicker + " (" + _oLocal.GetText(Asy.IdRes, "ConfigSynchroAgendaGoogle.CalendUtilAgenda", "agenda usuel") + ")";
                _lstCalPicker.Add(new claCalend(o_DefaultCal.IdCalend, szNomPicker, o_DefaultCal.EstPrincipal));
            }

            // Non-primary calendars follow in the order the source returned them, with their names
            // unchanged.
            foreach (claCalend o_Cal in _lstCalAll.Where(x => x.EstPrincipal == false))
            {
                _lstCalPicker.Add(new claCalend(o_Cal.IdCalend, o_Cal.Nom, o_Cal.EstPrincipal));
            }
        }

        /// <summary>
        /// Dispatches on the stage. Once connected, OK validates the choice and closes. Before
        /// that, OK checks the address and attempts the connection.
        /// </summary>
        private void btn_OK_Click(object sender, RoutedEventArgs e)
        {
            if (_bInit)
            {
                if (Valider())
                {
                    DialogResult = true;
                    Close();
                }
                return;
            }

            if (this.Valider_Adresse())
            {
                string szAdr = txt_adr_mail.Text;
                // The address is locked while connecting and unlocked again on failure, so the
                // address later stored is the one that was connected.
                txt_adr_mail.IsEnabled = false;
                lbl_statut_cnx.Text = _oLocal.GetText(Asy.IdRes, "Synchroagenda.Connexion", "Vous êtes connecté au compte \"{0}\"", "Google");
                // The status label is shown during the connection attempt and hidden again
                // whatever the outcome.
                lbl_statut_cnx.Visibility = Visibility.Visible;

                if (Seconnecter(szAdr))
                {
                    _bInit = true;
                    lbl_statut_cnx.Visibility = Visibility.Collapsed;

                    _Charger_Cbo_Calendrier();
                }
                else
                {
                    lbl_statut_cnx.Visibility = Visibility.Collapsed;
                    txt_adr_mail.IsEnabled = true;
                }
            }
        }

        private void btn_Cancel_Click(object sender, RoutedEventArgs e)
        {
            Close();
        }

        private void f_Closing(object sender, CancelEventArgs e)
        {
            // Runs on every close, including OK. Access is revoked only when a source has been
            // connected and the dialog was not accepted. _bInit being true means Seconnecter
            // already set _oSourceSynAgenda.
            if ((DialogResult != true) && (_bInit == true))
            {
                _oSourceSynAgenda.RevoquerAccesCompte();
            }
        }
    }
}
