/*
 * Dialog that links a Google Calendar account to the agenda synchronisation in two steps. The
 * first OK click validates the typed email, builds a Google sync source and connects, then loads
 * the account's calendars into a combo box. Once connected, the next OK click checks the chosen
 * calendar and closes with DialogResult true, leaving the result in Calendrier and AdrEmail.
 * _bEstConnecter decides which step OK runs and whether closing revokes the account access.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using MahApps.Metro.Controls;
using CalreVo.Kernel;
using CalreVo.Sync;
using ReflexClient.AppLayer;
using ReflexClient.Common;

namespace ReflexClient.Fenetres
{
	public partial class WinConfigSynchroGoogle : WindowBase
	{
		#region Constructeur
		public WinConfigSynchroGoogle(claBag p_oBag, ClaAppLayer p_oBaseCliente) : base(p_oBag, p_oBaseCliente)
		{
			InitializeComponent();

			// Kept for the per-user uniqueness check done when a calendar is confirmed.
			_oAppCourante = new claAppSynchroAgenda(_oBag, _oBaseCliente);
			_Initialiser();
		}
		#endregion

		#region Properties
		private string _sErrorMsg = "";
		public string ErrorMsg
		{
			get => _sErrorMsg;
			set => _sErrorMsg = value;
		}
		/// <summary>
		/// AdrEmail is assigned only when _Est_Calendrier_Valide passes every check, so read both
		/// properties after a true DialogResult.
		/// </summary>
		public claCalend Calendrier => _oCalendSelect;
		public string AdrEmail => _sAdrMail;
		#endregion

		#region Private fields
		private claAppSynchroAgenda _oAppCourante;
		private ISourceSyncAgenda _oSource = null;
		/// <summary>
		/// Calendars returned by the source; the combo shows copies from _lstCalend2, and the
		/// selection is mapped back here by IdCalend so callers get the object without the display
		/// suffix.
		/// </summary>
		List<claCalend> _lstCalend;
		List<claCalend> _lstCalend2;
		claCalend _oCalendSelect;
		string _sAdrMail;
		/// <summary>
		/// Set only after a successful connection; never reset, so a connected dialog stays in the
		/// confirmation step.
		/// </summary>
		bool _bEstConnecter;
		#endregion

		#region Méthodes privées
		void _Initialiser()
		{
			Title = _oLocal.GetText(Asy.IdRes, "Synchroniser.licence_google", "licence_google:Licence Google");
			lbl_adrMail.Content = $"{_oLocal.GetText(Asy.IdRes, "Synchroniser.adresse_mail", "adresse_mail:Adresse email")}:";
			lbl_desc.Text = _oLocal.GetText(Asy.IdRes, "Synchroniser.desc_saisie_mail", "desc_saisie_mail:Saisissez votre adresse mail dans la zone de saisie puis" + Environment.NewLine +
				"cliquez sur le bouton OK pour sélectionner le calendrier à synchroniser.");
			bar_boutons.btn_OK.Content = _oLocal.GetText(Asy.IdRes, "Common.ok", "ok:OK");
			bar_boutons.btn_Cancel.Content = _oLocal.GetText(Asy.IdRes, "Common.Cancel", "Cancel:Annuler");
			lbl_calendrier.Content = $"{_oLocal.GetText(Asy.IdRes, "Synchroniser.calendrier", "calendrier:Calendrier")}:";
		}
		bool _Est_Saisie_Valide()
		{
			var sMsg = "";
			var sTitre = "";

			string sMail = txt_adr_mail.Text;

			//	- Format de l'adresse
			if (!StringTools.Est_Adresse_Email(sMail))
			{
				sMsg = _oLocal.GetText(Asy.IdRes, "Synchroniser.err_adr_mail_invalide", "err_adr_mail_invalide:L'adresse éléctronique saisie n'est pas au bon format.");
				ShowMyMessageBoxError(sMsg);
				return false;
			}

			//- Google calendar, il faut un gmail
			if (!sMail.EndsWith("@gmail.com"))
			{
				sTitre = _oLocal.GetText(Asy.IdRes, "Synchroniser.ctrl_suite", "ctrl_suite:Poursuivre la connexion ?");

				sMsg = _oLocal.GetText(Asy.IdRes, "Synchroniser.err_adr_mail_pas_gmail", "err_adr_mail_pas_gmail:L'adresse mail saisie n'est pas 'gmail', elle risque de ne pas fonctionner.");

				if (_oDialogService.MessageBox_Show(sMsg, sTitre, MessageBoxImage.Warning, MessageBoxButton.YesNo) != MessageBoxResult.Yes)
					return false;
			}

			return true;
		}
		bool _Est_Calendrier_Valide()
		{
			var oCalendSelect = cbo_calendrier.SelectedItem as claCalend;

			if (oCalendSelect == null)
			{
				ShowMyMessageBoxError("Vous devez sélectionner un calendrier.");
				return false;
			}

			// A selection without a matching IdCalend in the fetched list is refused.
			_oCalendSelect = _lstCalend.FirstOrDefault(x => x.IdCalend == oCalendSelect.IdCalend);
			if (_oCalendSelect == null)
			{
				ShowMyMessageBoxError("Le calendrier selectionné n'est plus accessible.");
				return false;
			}

			// Uniqueness is enforced only when the server preference asks for it; the callee fills
			// sStatut, which is shown as the user already synchronised.
			if (_oBaseCliente.Pref_Serveur.Agenda_Config_Unique)
			{
				string sStatut = string.Empty;
				if (!_oAppCourante.Controler_Unicite_Config_Agenda(_oCalendSelect.IdCalend, ref sStatut))
				{
					string sMsg2 = _oLocal.GetText(Asy.IdRes, "Synchroniser.err_calend_deja_selectione", "err_calend_deja_selectione:Ce calendrier est déjà actif pour un autre compte utilisateur.");

					sMsg2 += Environment.NewLine + _oLocal.GetText(Asy.IdRes, "Synchroniser.user_synchro", "user_synchro:Utilisateur déjà synchronisé : {0}", sStatut);

					ShowMyMessageBoxError(sMsg2);

					return false;
				}
			}

			// The email box is disabled after connecting, so this is the address used to
			// authenticate.
			_sAdrMail = txt_adr_mail.Text;
			return true;
		}
		/// <summary>
		/// Returns true only when the source is created and SeConnecter succeeds; each failure
		/// path, including exceptions, shows its own message and returns false.
		/// </summary>
		bool _InitialiserAuthentification(string p_sEmail)
		{
			bool bRet = false;

			string sMsg = "";

			try
			{
				var oAgendaConfig = new claAppConfigSynchroAgenda(_oBaseCliente);
				ISourceSyncAgenda oSource = null;
				oAgendaConfig.Email = p_sEmail;

				if (claAppSynchroAgenda.Initialiser_Source_Syncronisation_Agenda(eAgendaSource.GoogleCalendar, oAgendaConfig, ref oSource, ref sMsg))
				{
					//Création de la source de synchro
					_oSource = oSource;
					// _oSource is kept even when the connection fails, but _bEstConnecter then
					// stays false, so closing does not revoke.
					bRet = _oSource.SeConnecter(true);

					var sMsg2 = "";
					if (!bRet)
					{
						sMsg2 = _oLocal.GetText(Asy.IdRes, "Synchroniser.err_connex_erreur", "err_connex_erreur:Erreur lors de la connexion.");
						sMsg2 += $"{Environment.NewLine}{_oSource.MsgLog}";
						ShowMyMessageBoxError(sMsg2);
					}
				}
				else
				{
					var sMsg2 = _oLocal.GetText(Asy.IdRes, "Synchroniser.err_connex_erreur3", "err_connex_erreur3:Erreur lors de l'initialisation du service de synchronisation.");
					sMsg2 += $"{Environment.NewLine}{sMsg}";

					ShowMyMessageBoxError(sMsg2);
				}
			}
			catch (Exception excep)
			{
				bRet = false;
				var sMsg2 = _oLocal.GetText(Asy.IdRes, "Synchroniser.err_connexion", "err_connexion:Erreur lors de la connexion à Google Calendar.");

				sMsg2 += $"{Environment.NewLine}{excep.Message}";

				ShowMyMessageBoxError(sMsg2);
			}

			return bRet;
		}
		void _PopulerCalendrier()
		{
			// Stops with the combo still hidden when fetching fails or returns no calendar.
			bool bReussi = _RecupererAgendas();
			if (!bReussi)
				return;

			cbo_calendrier.ItemsSource = null;

			lbl_calendrier.Visibility = Visibility.Visible;
			cbo_calendrier.Visibility = Visibility.Visible;
			lbl_desc.Text = _oLocal.GetText(Asy.IdRes, "Synchroniser.desc_choix_calend", "desc_choix_calend:Sélectionnez le calendrier à synchroniser puis" + Environment.NewLine +
				"cliquez sur le bouton OK pour confirmer la sélection.");

			_CreerCalendrierList();

			cbo_calendrier.ItemsSource = _lstCalend2;
			// _RecupererAgendas guarantees at least one calendar here, so index 0 always exists.
			cbo_calendrier.SelectedIndex = 0;

			bar_boutons.btn_OK.Content = _oLocal.GetText(Asy.IdRes, "Common.Valider", "Valider:Valider");
		}
		/// <summary>
		/// Fetches nothing unless connected; an empty list counts as failure so the combo is never
		/// shown empty.
		/// </summary>
		bool _RecupererAgendas()
		{
			var bRet = false;
			if (_bEstConnecter)
			{
				try
				{
					_lstCalend = _oSource.RecupererListCalend(null);

					bRet = true;

					if (_lstCalend.Count <= 0)
					{
						var sMsg = _oLocal.GetText(Asy.IdRes, "Synchroniser.recup_calend_zero", "recup_calend_zero:Le compte Google utilisé ne semble pas comporter de calendrier.");

						ShowMyMessageBoxError(sMsg);

						bRet = false;
					}
				}
				catch (Exception excep)
				{
					bRet = false;
					var sMsg = _oLocal.GetText(Asy.IdRes, "Synchroniser.recup_calend_erreur", "recup_calend_erreur:Erreur lors de la récupératon des calendriers.");

					sMsg = sMsg + Environment.NewLine + excep.Message + Environment.NewLine + _oSource.MsgLog;

					ShowMyMessageBoxError(sMsg);
				}
			}

			return bRet;
		}
		/// <summary>
		/// Copies every calendar and renames only the first primary copy; with the default texts a
		/// primary "Travail" is shown as "Travail (Principal Compte courant)".
		/// </summary>
		void _CreerCalendrierList()
		{
			_lstCalend2 = new List<claCalend>();
			foreach (var oCalend in _lstCalend)
			{
				_lstCalend2.Add(new claCalend(oCalend.IdCalend, oCalend.Nom, oCalend.EstPrincipal));
			}

			//Indique que le calendrier principal est le compte courant
			var oCalendCourant = _lstCalend2.FirstOrDefault(x => x.EstPrincipal);
			if (oCalendCourant != null)
			{
				oCalendCourant.Nom += " (" + _oLocal.GetText(Asy.IdRes, "Synchroniser.principal", "principal:Principal");

				oCalendCourant.Nom += " " + _oLocal.GetText(Asy.IdRes, "Synchroniser.compte_courant", "compte_courant:Compte courant") + ")";
			}
		}
		/// <summary>
		/// The address box is locked while connecting and unlocked again only on failure, so the
		/// address cannot change after authentication.
		/// </summary>
		void _Choisir_Calendrier()
		{
			var bRet = _Est_Saisie_Valide();
			if (!bRet)
				return;

			string sMail = txt_adr_mail.Text;
			txt_adr_mail.IsEnabled = false;
			lbl_statut_cnx.Text = _oLocal.GetText(Asy.IdRes, "Synchroniser.stat1", "stat1:Connexion à {0}", "Google Calendar");
			lbl_statut_cnx.Visibility = Visibility.Visible;
			bRet = _InitialiserAuthentification(sMail);
			if (bRet)
			{
				// Must be set before _PopulerCalendrier, because _RecupererAgendas returns false
				// while it is false.
				_bEstConnecter = true;
				lbl_statut_cnx.Visibility = Visibility.Collapsed;
				_PopulerCalendrier();
			}
			else
			{
				lbl_statut_cnx.Visibility = Visibility.Collapsed;
				txt_adr_mail.IsEnabled = true;
			}
		}
		#endregion

		#region Evénements XAML
		/// <summary>
		/// Until connected, OK runs the connection step; after it, OK confirms the selection. If
		/// fetching calendars failed after connecting, later clicks land in confirmation and report
		/// that no calendar is selected.
		/// </summary>
		private void btn_OK_Click(object sender, RoutedEventArgs e)
		{
			//Si la connexion n'a pas encore été établie
			if (!_bEstConnecter)
			{
				_Choisir_Calendrier();
				return;
			}

			//Si la connexion a déjà été établie
			bool bRet = _Est_Calendrier_Valide();
			if (bRet)
			{
				// DialogResult is set before Close so f_Closing sees a confirmed result and keeps
				// the access.
				DialogResult = true;
				base.Close();
			}
		}
		private void btn_Cancel_Click(object sender, RoutedEventArgs e)
		{
			base.Close();
		}
		/// <summary>
		/// Leaving by Cancel or the window's close button after connecting revokes the access
		/// granted during the connection step.
		/// </summary>
		private void f_Closing(object sender, System.ComponentModel.CancelEventArgs e)
		{
			if (DialogResult != true && _bEstConnecter)
				_oSource.RevoquerAccesCompte();
		}
		#endregion
	}
}
