/*
 * Lets the user pick a local Outlook mailbox and one of its calendars for agenda synchronisation.
 * Charger connects to Outlook through an empty synchronisation config, loads the mailboxes and
 * fills the mailbox combo. Selecting a mailbox reloads the calendar combo, with the principal
 * calendar first under a longer label. On OK, GetSelectionnee maps the chosen entry back to the
 * source's calendar and, when the server demands a unique config, checks uniqueness before closing
 * with DialogResult true. _bDejaSuivis is set only after a full load, and f_Closing uses it to
 * revoke Outlook access when the dialog is not confirmed.
 */
using System;
using System.ComponentModel;
using System.Collections.Generic;
using System.Windows;
using System.Linq;
using ReflexClient.Common;
using ReflexClient.AppLayer;
using CalreVo.Sync;
using CalreVo.Sync.Outlook_Local;


// SYNC -> OUTLOOK

namespace ReflexClient.Fenetres
{
    /// <summary>
    /// Logique d'interaction pour WinConfigSynchroAgendaOutlook.xaml
    /// </summary>
    public partial class WinConfigSynchroAgendaOutlook : WindowBase
    {
        // Common
        private bool _bDejaSuivis = false;

        // Sync Calendrier
        private claAppSynchroAgenda _oAppSync = null;

        // Sync Calendrier
        private claSourceOutlookLocal _Source = null;
        private List<claCompteMailOutlook> _lstComptes;
        /// <summary>
        /// _Calendriers holds the calendars as the source returned them for the selected mailbox;
        /// _CalendriersFormat is the display copy bound to the calendar combo, with relabelled
        /// entries.
        /// </summary>
        private List<claCalend> _Calendriers, _CalendriersFormat;
        private claCompteMailOutlook _CompteEmail;
        private claCalend _Calendrier;
        


        /// <summary>
        /// Holds the reason Charger returned false, for the caller to show; exceptions in Charger
        /// go to ReflexErreurUtilisateur instead and leave this empty.
        /// </summary>
        private String _strErrorMsg = "";
        public String ErrorMsg
        {
            get { return _strErrorMsg; }
            set { _strErrorMsg = value; }
        }

        /// <summary>
        /// Both are written only by GetSelectionnee, so they are meaningful only after the dialog
        /// closes with DialogResult true.
        /// </summary>
        public claCompteMailOutlook CompteEmail { get { return _CompteEmail; } }
        public claCalend Calendrier { get { return _Calendrier; } }


        /// <summary>
        /// Le constructeur
        /// </summary>
        /// <param name="p_oBag"></param>
        /// <param name="p_oBaseCliente"></param>
        public WinConfigSynchroAgendaOutlook(claBag p_oBag, ClaAppLayer p_oBaseCliente) : base (p_oBag, p_oBaseCliente)
        {
            // Must run before _configurerTextes, which writes into the controls this creates.
            InitializeComponent();
            _configurerTextes();
        }


        private void _configurerTextes()
        {
            this.Title = _oLocal.GetText((int)eResApp.COMMUN, (int)eResAppCommun.tMENU_OUTIL, (int)eResAppCommun.tSYNCHRONISATION_CALENDRIER);
            this.lbl_mailbox.Content = _oLocal.GetText((int)eResApp.COMMUN, (int)eResAppCommun.tBOITE_MAIL) + DictionnaryErrorTool.strDeuxPoints;
            this.lbl_calendrier.Content = _oLocal.GetText((int)eResApp.COMMUN, (int)eResAppCommun.tCALENDRIER) + DictionnaryErrorTool.strDeuxPoints;
            // The description joins two localized texts with a full stop between them.
            this.lbl_desc.Text = _oLocal.GetText((int)eResApp.OUTLOOK, (int)eResAppOutlook.tSpecif_Type_Selection) + DictionnaryErrorTool.strPoint;
            this.lbl_desc.Text += _oLocal.GetText((int)eResApp.OUTLOOK, (int)eResAppOutlook.tSpecif_MailBox_Calend);
            this.bar_boutons.btn_Cancel.Content = _oLocal.GetText((int)eResApp.COMMUN, (int)eResAppCommun.tANNULER);
            this.bar_boutons.btn_OK.Content = _oLocal.GetText((int)eResApp.COMMUN, (int)eResAppCommun.tCONTINUER);
        }


        /// <summary>
        /// Fonction d'initialisation
        /// </summary>
        public bool Charger()
        {
            ISourceSyncAgenda oSourceLocal = null;
            string strErrorRef = "";

            // Reset first so that a failed reload does not make f_Closing revoke access.
            _bDejaSuivis = false;

            // The window stays hidden while Outlook is queried; Charger itself does not make it
            // visible again.
            Visibility = Visibility.Hidden;
            lbl_msgErreur.Visibility = Visibility.Collapsed;

            claAppConfigSynchroAgenda oConfigAgenda;

            try
            {

                //------ Attention il faut utiliser une config de synchro a vide car comme c'est l'outlook de l'utilisateur on ne peut pas utiliser la
                //------ config synchronisation présente en base ...

                oConfigAgenda = new claAppConfigSynchroAgenda(_oBaseCliente);

                // Fills oSourceLocal and strErrorRef through ref; on failure the message reads as
                // the localized connection error, a colon, then strErrorRef.
                if (!claAppSynchroAgenda.Initialiser_Source_Syncronisation_Agenda(eAgendaSource.OUTLOOK, oConfigAgenda, ref oSourceLocal, ref strErrorRef, null, null, null, null))
                {
                    ErrorMsg = _oLocal.GetText((int)eResApp.OUTLOOK, (int)eResAppOutlook.tERREUR_CONNEXION_OUTLOOK);
                    ErrorMsg = ErrorMsg + DictionnaryErrorTool.strDeuxPoints + strErrorRef;
                    return false;
                }

                
                // Assumes the OUTLOOK source is a claSourceOutlookLocal; any other type throws
                // InvalidCastException, which the catch below reports.
                _Source = (claSourceOutlookLocal)oSourceLocal;

                // On failure the source's own log, if any, follows the message after a blank line.
                if (!_Source.SeConnecter(true))
                {
                    ErrorMsg = _oLocal.GetText((int)eResApp.COMMUN, (int)eResAppCommun.tMAC_AGENDA_IMPORT_OUTLOOK_MSG_NONINSTALLE_008);
                    if (!string.IsNullOrEmpty(_Source.MsgLog)) ErrorMsg += Environment.NewLine + Environment.NewLine + _Source.MsgLog;
                    return false;
                }

                // Récupération des boites mail
                bool bComptesRecuperes = _Source.RecupererListCompteMailOutlook(out _lstComptes);

                // Checked before bComptesRecuperes, so the notice about root folders that are not
                // mail accounts is set even when retrieval fails.
                if (!string.IsNullOrEmpty(_Source.DossiersRacineOutlookNonCompteEmail))
                {
                    lbl_msgErreur.Text = FormaterMessageDossiersRacine();
                    lbl_msgErreur.Visibility = Visibility.Visible;
                }

                if (!bComptesRecuperes)
                {
                    ErrorMsg = _oLocal.GetText((int)eResApp.OUTLOOK, (int)eResAppOutlook.tERREUR_RECUP_MAILBOX);

                    if (!string.IsNullOrEmpty(_Source.MsgLog)) ErrorMsg += Environment.NewLine + Environment.NewLine + _Source.MsgLog;
                    return false;
                }

                // Contrôler qu'il y a bien au moins une boite mail.
                if (_lstComptes.Count == 0)
                {
                    ErrorMsg = _oLocal.GetText((int)eResApp.COMMUN, (int)eResAppCommun.tDESC_PAS_ACCES_BOITE_MAIL);
                    return false;
                }

                // Created only once Outlook has answered with at least one mailbox;
                // GetSelectionnee needs it for the uniqueness check.
                _oAppSync = new claAppSynchroAgenda(_oBag, _oBaseCliente);

                // Last step of the try, so an exception or early return leaves the flag false and
                // nothing is revoked on close.
                _bDejaSuivis = true;
            }
            catch (Exception e)
            {
                ReflexErreurUtilisateur(e.Message, "");
                return false;
            }

            // Reached only on success, since every failure path above returns false.
            AfficherFormulaire();

            return true;
        }


        /// <summary>Dossiers racine d'Outlook qui ne sont pas des comptes mail (la source les relève)</summary>
        private string FormaterMessageDossiersRacine()
        {
            // Returns the text collected by the source unchanged.
            return _Source.DossiersRacineOutlookNonCompteEmail;
        }

        /// <summary>Indication du calendrier principal, après son nom (comme la configuration Google)</summary>
        private string strIndicationPrincipaleString
        {
            // Builds the suffix for the principal calendar, e.g. " (Principal)" when the resource
            // resolves to that word.
            get { return " (" + _oLocal.GetText(Asy.IdRes, "Synchroniser.principal", "Principal") + ")"; }
        }

        private void AfficherFormulaire()
        {
            // Afficher les boites mails
            cbo_mailbox.ItemsSource = _lstComptes;
            // Moving the selection from none to index 0 raises cbo_mailbox_SelectionChanged, which
            // loads the first mailbox's calendars.
            cbo_mailbox.SelectedIndex = 0;
        }




        private void cbo_mailbox_SelectionChanged(object sender, System.Windows.Controls.SelectionChangedEventArgs e)
        {
            // Null when the selection is cleared, in which case the calendar list is left as it
            // is.
            var oCompteEmail = cbo_mailbox.SelectedItem as claCompteMailOutlook;
            if (oCompteEmail == null) return;

            // Cleared before the fetch so a failed fetch leaves an empty calendar combo rather
            // than the previous mailbox's calendars.
            cbo_calendrier.ItemsSource = null;

            try
            {
                // If this throws, _Calendriers keeps its previous value, but the combo stays
                // empty, so GetSelectionnee refuses to continue.
                _Calendriers = _Source.RecupererListCalend(oCompteEmail.IdMailbox);
            }
            catch (Exception exp)
            {
                ReflexErreurUtilisateur(exp.Message, "");
                return;
            }

            _CalendriersFormat = new List<claCalend>();
            // Only the first calendar flagged principal is kept; the loop below takes only
            // non-principal calendars, so any further principal ones are not listed.
            var calendDectectionPrincipal = _Calendriers.FirstOrDefault(t => t.EstPrincipal == true);
            if(calendDectectionPrincipal != null)
            {
                // The parts are joined with no separator: a principal calendar named "Work"
                // becomes "Work", then the localized agenda word, then " (Principal)".
                var strFormatage = (calendDectectionPrincipal.Nom + "" + _oLocal.GetText((int)eResApp.COMMUN, (int)eResAppCommun.tAGENDA));
                strFormatage = strFormatage + "" + strIndicationPrincipaleString + "";
                _CalendriersFormat.Add(new claCalend(calendDectectionPrincipal.IdCalend, strFormatage, calendDectectionPrincipal.EstPrincipal));
            }

            // Other calendars keep their own name, in the source's order.
            foreach (claCalend oCalendrier in _Calendriers.Where(t => t.EstPrincipal == false))
            {
                _CalendriersFormat.Add(new claCalend(oCalendrier.IdCalend, oCalendrier.Nom, oCalendrier.EstPrincipal));
            }

            // Afficher les Calendriers associés au machin.
            cbo_calendrier.ItemsSource = _CalendriersFormat;
            // Selects the principal calendar when there is one, otherwise the first other
            // calendar; an empty list leaves nothing selected.
            cbo_calendrier.SelectedIndex = 0;
            
        }


        /// <summary>
        /// Bouton OK -> enregistrement
        /// </summary>
        private void btn_OK_Click(object sender, RoutedEventArgs e)
        {
            bool bReturn = GetSelectionnee();

            if (!bReturn) return;

            Enregistrer();
            // DialogResult is set before Close so f_Closing sees a confirmed dialog and keeps
            // Outlook access.
            DialogResult = true;
            Close(); // See also Window_Closing
        }

        private bool GetSelectionnee()
        {
            // Stored even if a later check fails; callers should rely on it only after
            // DialogResult is true.
            _CompteEmail = cbo_mailbox.SelectedItem as claCompteMailOutlook;
            if (_CompteEmail == null)
            {
                ReflexErreurUtilisateur(_oLocal.GetText((int)eResApp.COMMUN, (int)eResAppCommun.tMSG_ERROR_DATA_LIEN_AGENDA), "");
                return false;
            }

            var oCalendSelect = cbo_calendrier.SelectedItem as claCalend;
            if (oCalendSelect == null)
            {
                ReflexErreurUtilisateur(_oLocal.GetText((int)eResApp.COMMUN, (int)eResAppCommun.tDESC_AUCUN_CALENDRIER_DISP), "");
                return false;
            }

            // Combo entries are relabelled copies, so the calendar is looked up again by IdCalend
            // to return the source's object with its real name.
            _Calendrier = _Calendriers.FirstOrDefault(x => x.IdCalend == oCalendSelect.IdCalend);
            if (_Calendrier == null)
            {
                ReflexErreurUtilisateur(_oLocal.GetText((int)eResApp.COMMUN, (int)eResAppCommun.tDESC_AUCUN_CALENDRIER_DISP), "");
                return false;
            }

            // Contrôler qu'il n'existe pas déjà une config autre que la config actuelle (unicité de la conf).

            if (_oBaseCliente.Pref_Serveur.Agenda_Config_Unique)
                {
                    // Si la config doit être unique et qu'il existe déjà une config différente alors pas possible d'enregistrer.
                    string	strConfigExistante = "";
                    String _strMsgErreur;

                    // Returns false when another config already exists; its name comes back in
                    // strConfigExistante and is put into the second line of the message.
                    if (!_oAppSync.Controler_Unicite_Config_Agenda(_Calendrier.IdCalend, ref strConfigExistante))
                    {
                        _strMsgErreur = _oLocal.GetText((int)eResApp.COMMUN, (int)eResAppCommun.tMSG_WARNING_CONFIGSYNC_UNIQUE);
                        _strMsgErreur = _strMsgErreur + Environment.NewLine + _oLocal.GetText((int)eResApp.COMMUN, (int)eResAppCommun.tMSG_WARNING_CONFIGSYNC_UNIQUE_AVECNOM, strConfigExistante);
                        ReflexErreurUtilisateur(_strMsgErreur, "");
                        return false;
                    }
                }

            return true;
        }

        private void Enregistrer()
        {

        }

        private void btn_Cancel_Click(object sender, RoutedEventArgs e)
        {
            // DialogResult stays unset here, so f_Closing revokes access if Charger had succeeded.
            Close();    // See also Window_Closing
        }

        private void f_Closing(object sender, CancelEventArgs e)
        {
            // Covers every close that is not a confirmed OK, including the window's own close
            // button, but only after a complete load.
            if (DialogResult!= true && _bDejaSuivis)
                // Merci de revoquer l'accès outlook
                _Source.RevoquerAccesCompte();
        }
        
    }
}
