/*
 * Shows a dialog that lets the user pick a local Outlook mail account for contact synchronization.
 * The constructor only sets the localized texts, and the caller must then call Charger. Charger
 * builds the Outlook contact source, connects to it, reads the mail accounts and fills the combo
 * box, or returns false with a message. OK accepts a selected account, which CompteEmail then
 * exposes. Any other close after a successful load revokes the account access on the source.
 */
using ReflexClient.Common;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows;
using System.Windows.Controls;

using ISourceSyncContact = CalreVo.Sync.ISourceSyncContact;

namespace ReflexClient.Fenetres
{
    public partial  class WinConfigSynchroContactsOutlook : WindowBase
    {
        /// <summary>
        /// Obtained in Charger and used again in f_Closing to revoke access.
        /// </summary>
        private CalreVo.Sync.Outlook_Local.claSourceOutlookLocal _source;
		private List<CalreVo.Sync.Outlook_Local.claCompteMailOutlook> _listComptes;
        /// <summary>
        /// Stays null until OK passes _Valider_Choix.
        /// </summary>
        private CalreVo.Sync.Outlook_Local.claCompteMailOutlook _compteSelectionne;

        /// <summary>
        /// Set by Charger on each failure path except exceptions, so the caller can show it after
        /// Charger returns false.
        /// </summary>
        private string _errorMsg = "";
        public string ErrorMsg{ get { return _errorMsg; } set { _errorMsg = value; } } 

		public CalreVo.Sync.Outlook_Local.claCompteMailOutlook CompteEmail { get { return _compteSelectionne; } }

        public WinConfigSynchroContactsOutlook(claBag p_oBag, AppLayer.ClaAppLayer p_oBaseCliente)
            :base(p_oBag, p_oBaseCliente)
        {
            InitializeComponent();

            _Initialiser_Fenetre();
        }

        /// <summary>
        /// True only after Charger has connected and found at least one account; it guards the
        /// revocation in f_Closing.
        /// </summary>
        private bool _blnChargement_Termine = false;
        
        private void _Initialiser_Fenetre()
        {
            // Mettre les textes selon la langue
            Title = _oLocal.GetText(Asy.IdRes, eLibelle.TXT_SYNCHRO_CONTACT_OUTLOOK_OPTION_IMPORT, eLibelle.MSG_PARAM_21_STANDARD_MINIMIZE);
            lbl_mailbox.Content = _oLocal.GetText(Asy.IdRes, eLibelle.TXT_CALENDRIER_EXCHANGE_MAILBOX, eLibelle.MSG_CALENDRIER_EXCHANGE_MAILBOX) + " :";
            bar_boutons.btn_Cancel.Content = _oLocal.GetText(Asy.IdRes, eLibelle.TXT_IMPORTATION_BUTTON_CANCEL, eLibelle.MSG_MENU_TOOL_REGIONALSET);
            bar_boutons.btn_OK.Content = _oLocal.GetText(Asy.IdRes, eLibelle.TXT_DOSSIER__DATE_DEBUT, eLibelle.MSG_EXCEL_PREVIEW_OK);
        }

        /// <summary>
        /// Each call resets the loaded flag and hides the error label before trying again.
        /// </summary>
        public bool Charger()
        {
			_blnChargement_Termine = false;
            lbl_msgErreur.Visibility = Visibility.Collapsed;

			// Connecter à Outlook
            try
            {
				AppLayer.claAppConfigSynchroContacts appConfig = new AppLayer.claAppConfigSynchroContacts(_oBaseCliente);

				ISourceSyncContact oSource = null;
				string strErrMsg = "";
                // The helper fills oSource and strErrMsg by reference, and its message is appended
                // after two line breaks.
                if (AppLayer.claAppSynchroContact.Initialiser_Source_Syncronisation_Contact(eContactSource.OUTLOOK_LOCAL, appConfig, ref oSource, ref strErrMsg) == false)
                {
					ErrorMsg = _oLocal.GetText(Asy.IdRes, eLibelle.TXT_SYNCHRO_OUTLOOK_CONNEXION_KO, eLibelle.MSG_EXCEL_ALIGN_RIGHT);
					ErrorMsg += System.Environment.NewLine + System.Environment.NewLine + "Error SIP: " + strErrMsg;
					return false;
				}
				// If the source is not a claSourceOutlookLocal, the cast throws
				// InvalidCastException and the catch below handles it.
				_source = (CalreVo.Sync.Outlook_Local.claSourceOutlookLocal)oSource;

				if (_source.SeConnecter(true) == false)
				{
					ErrorMsg = _oLocal.GetText(Asy.IdRes, eLibelle.TXT_SYNCHRO_OUTLOOK_CONNEXION_KO, eLibelle.MSG_SYNCHRO_OUTLOOK_CONNEXION_KO);
					ErrorMsg += System.Environment.NewLine + System.Environment.NewLine + _source.MsgLog;
					return false;
				}

				// Récupérer les comptes mail Outlook
				if (_source.RecupererListCompteMailOutlook(out _listComptes) == false)
				{
					ErrorMsg = _oLocal.GetText(Asy.IdRes, eLibelle.TXT_SYNCHRO_OUTLOOK_CONNEXION_KO, eLibelle.MSG_SYNCHRO_OUTLOOK_GET_PST_KO);
					ErrorMsg += System.Environment.NewLine + System.Environment.NewLine + _source.MsgLog;
					return false;
				}

				// An empty account list counts as a failure, so the flag stays false and the combo
				// box is never filled.
				if (_listComptes.Count == 0)
				{
					ErrorMsg = _oLocal.GetText(Asy.IdRes, eLibelle.TXT_SYNCHRO_OUTLOOK_PAS_CMPTE_MAIL, eLibelle.MSG_SYNCHRO_OUTLOOK_PAS_CMPTE_MAIL);
					return false;
				}

				_blnChargement_Termine = true;

            }
            catch (Exception ex)
            {
                // Exceptions go straight to the user and do not set ErrorMsg.
                ReflexErreurUtilisateur(ex.Message, "");
                return false;
            }

            // Afficher les listes à choix
            _Afficher_Listes();

			return true;
        }

        bool _Valider_Choix()
        {
			// The as cast yields null when nothing is selected, which blocks validation.
			_compteSelectionne = cbo_mailbox.SelectedItem as CalreVo.Sync.Outlook_Local.claCompteMailOutlook;
			if (_compteSelectionne == null)
			{
				ReflexErreurUtilisateur("Veuillez choisir une boîte mail.", "");
				return false;
			}

			return true;
        }

		private void _Selectionner_Compte_Mail(object sender, SelectionChangedEventArgs e)
		{
			var compte = cbo_mailbox.SelectedItem as CalreVo.Sync.Outlook_Local.claCompteMailOutlook;
		}


		private void btn_OK_Click(object sender, RoutedEventArgs e)
        {

            // An invalid choice leaves the dialog open.
            if (_Valider_Choix() == false)
                return;

            _Sauver_Config();

			// A true DialogResult tells f_Closing to keep the account access.
			DialogResult = true;
            Close();
        }

        private void btn_Cancel_Click(object sender, RoutedEventArgs e)
        {
            // DialogResult is left unset, so f_Closing revokes access if loading had succeeded.
            Close();
        }

		/// <summary>
		/// Afficher les listes à choix
		/// </summary>
		private void _Afficher_Listes()
		{
			cbo_mailbox.ItemsSource = _listComptes;
			// Index 0 always exists here because Charger rejects an empty account list.
			cbo_mailbox.SelectedIndex = 0;
		}

		private void _Sauver_Config()
		{ 
		}

		private void f_Closing(object sender, CancelEventArgs e)
        {
            // Fermer la connexion si on n'a pas sauvé: Configuration précédente restituée
            if (DialogResult != true)
            {
                // Skipped when Charger failed or never ran, since _source may then be null or only
                // partly connected.
                if (_blnChargement_Termine == true)
                {
					_source.RevoquerAccesCompte();
				}
            }
        }

    }
}
