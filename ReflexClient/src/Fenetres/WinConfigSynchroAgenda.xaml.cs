/*
 * Edits and saves the agenda synchronization settings held in
 * `_oBaseCliente.Config_Synchro_Agenda`: whose agenda to sync, the source (none, Outlook or
 * Google) with its account and calendar, the event types and the day window. The constructor
 * copies the cached persons into the user combo and sets localized labels, and `Charger` then
 * fills the controls from the stored config. Configuring a source opens a child Outlook or Google
 * dialog, and its result is kept in private fields until the window closes. On closing, account
 * access is revoked if the dialog was not validated and the source changed. `Enregistrer_Config`
 * then runs on every close, whether validated or cancelled, and saves the preferences.
 */
using ReflexClient;
using System;
using System.Windows;
using System.Windows.Controls;
using ReflexClient.Common;
using CalreVo.Sync;
using CalreVo.Sync.Outlook_Local;
using ReflexClient.AppLayer;
using CalreVo.Sync.Google;
using System.Data;
using ReflexClient.WinForm;

namespace ReflexClient.Fenetres
{
	public partial class WinConfigSynchroAgenda : WindowBase
	{
		private claWinUser _oUser;
		/// <summary>
		/// Source read from the stored config by Charger; it only selects the radio button and sets
		/// Source_est_configuree.
		/// </summary>
		private eAgendaSource _Source_En_Cours;
		/// <summary>
		/// Source chosen in this dialog: loaded by Charger, set by Configurer_Source_Outlook or
		/// Configurer_Source_Google, reset to Aucune by Annuler_Acces_Compte; Appliquer_Source and
		/// Enregistrer_Config read it.
		/// </summary>
		private eAgendaSource _Source;
		private claCompteMailOutlook _oCompteMailOutlook;
		/// <summary>
		/// Holds the chosen calendar for both the Outlook and the Google source.
		/// </summary>
		private claCalend _oCalendOutlook;
		/// <summary>
		/// A copy of the cached person dataset, so the sorted view bound to the combo works on that
		/// copy and not on the cache's table.
		/// </summary>
		private dsPersonne _dsPersonneUserDestination;
		private DataView _dv_User;
		/// <summary>
		/// Set to true whenever a source is configured or removed here; it makes Enregistrer_Config
		/// rewrite the source fields and makes closing without validation revoke account access.
		/// </summary>
		public bool Source_est_modifiee;
		public DataView dv_User
		{
			get { return _dv_User; }
			set { _dv_User = value; }
		}
		/// <summary>
		/// Google account email, taken from the stored config or the Google dialog;
		/// Appliquer_Source writes it to Email, and it becomes null after revocation.
		/// </summary>
		private string _NomUser = "";
		/// <summary>
		/// Email of the user selected in the combo, refreshed by Rafraichir_Email_User and passed
		/// to the Google dialog.
		/// </summary>
		private string _NomUserEmail = "";

		public WinConfigSynchroAgenda(claBag p_oBag, claWinUser p_oUser, AppLayer.ClaAppLayer p_oBaseCliente)
			: base(p_oBag, p_oBaseCliente)
		{
			InitializeComponent();

			// Lets the XAML bind to this window's own members, such as Source_est_configuree and
			// dv_User.
			this.DataContext = this;

			this._oUser = p_oUser;

			// The users must be loaded before Charger sets the combo's SelectedValue.
			Charger_Users();

			Rafraichir_Langue();
		}

		/// <summary>Utilisateurs dont l'agenda peut être synchronisé (copie de ceux du cache), par nom</summary>
		private void Charger_Users()
		{
			this._dsPersonneUserDestination = (dsPersonne)this._oBaseCliente.Cache.ds_Personne.Copy();
			this.dv_User = new DataView(this._dsPersonneUserDestination.dtPersonne) { Sort = "nom_prenom" };
			this.cbo_user.ItemsSource = this.dv_User;
		}

		private void Rafraichir_Langue()
		{
			this.Title = _oLocal.GetText(Asy.IdRes, "Resynchronisation de l'agenda", "Reload Agenda");

			// The trailing "*" marks a required field, as on the source and email labels.
			lbl_User.Content = _oLocal.GetText(Asy.IdRes, "Synchroniser l'agenda de", "Sync Agenda of") + " " + "*";
			lbl_User_Desc.Content = _oLocal.GetText(Asy.IdRes, "Seules les rendez-vous crées par cet utilisateur seront synchronisés.", "Only meetings created by this user will be synchronized.");
			rad_Source_Aucune.Content = _oLocal.GetText(Asy.IdRes, "Aucune synchronisation", "No Sync");
			// The source radio labels come from the cache's fixed label table rather than from
			// localized text.
			this.rad_Source_Outlook.Content = _oBaseCliente.Cache.LibFix_AgendaSource[eAgendaSource.Outlook];
			this.rad_Source_Google.Content = _oBaseCliente.Cache.LibFix_AgendaSource[eAgendaSource.Google];
			this.btn_Config_Source_text.Text = _oLocal.GetText(Asy.IdRes, "Configurer la source", "Configure the source");
			this.btn_Supprimer_Config_text.Text = _oLocal.GetText(Asy.IdRes, "Supprimer la configuration existante", "Delete the existing configuration");
			this.sep_Options.Text = _oLocal.GetText(Asy.IdRes, "Paramètres ", "Options ");
			this.lbl_NbJours_passe.Text = _oLocal.GetText(Asy.IdRes, "en arrière", "past");
			this.lbl_NbJours_futur.Text = _oLocal.GetText(Asy.IdRes, "en avant", "future");
			this.lbl_Quoi.Content = _oLocal.GetText(Asy.IdRes, "Quoi :", "What :");
			this.sep_Source.Text = _oLocal.GetText(Asy.IdRes, "Source", "Source") + " " + "*";
			this.sep_Destination.Text = _oLocal.GetText(Asy.IdRes, "Destination", "Destination");
			this.lbl_Destination.Content = _oLocal.GetText(Asy.IdRes, "Email", "Email") + " " + "*";
			this.chk_Rdv.Content = _oLocal.GetText(Asy.IdRes, "Les rendez-vous", "Meetings");
			this.chk_Rdv_Rec.Content = _oLocal.GetText(Asy.IdRes, "Les rendez-vous récurrents", "Recurring meetings");
			this.chk_Taches.Content = _oLocal.GetText(Asy.IdRes, "Les tâches", "Tasks");
			this.chk_Annonces.Content = _oLocal.GetText(Asy.IdRes, "Les annonces", "Announcements");
			this.chk_Absences.Content = _oLocal.GetText(Asy.IdRes, "Les absences", "Absences");
			this.lbl_Quand.Content = _oLocal.GetText(Asy.IdRes, "Quand :", "When :");
			bar_boutons.btn_OK.Content = _oLocal.GetText(Asy.IdRes, "Valider", "Validate");
			bar_boutons.btn_Cancel.Content = _oLocal.GetText(Asy.IdRes, "Annuler", "Cancel");
		}

		/// <summary>
		/// Fills the controls from the stored config. The constructor does not call it, so the
		/// controls show no stored values until it has run.
		/// </summary>
		public void Charger()
		{
			lbl_Email.Content = "";

			short id_User;
			// A stored Id_User of zero or less means no user: Enregistrer_Config writes -1 when
			// there is no source. In that case the logged-in user is used, so a stored -1 selects
			// UserInfo.Id_User.
			if (this._oBaseCliente.Config_Synchro_Agenda.Id_User <= 0)
				id_User = this._oBag.UserInfo.Id_User;
			else
				id_User = this._oBaseCliente.Config_Synchro_Agenda.Id_User;

			// Cast to int to match the combo's values; Enregistrer_Config casts back with
			// (short)(int).
			cbo_user.SelectedValue = (int)id_User;

			// If the id is not in the list, the first row is selected, because
			// Rafraichir_Email_User and Verifier_Email_User read SelectedItem without a null
			// check.
			if (cbo_user.SelectedIndex == -1)
				cbo_user.SelectedIndex = 0;

			this._Source_En_Cours = this._oBaseCliente.Config_Synchro_Agenda.Source;
			if (this._Source_En_Cours == eAgendaSource.Aucune)
				rad_Source_Aucune.IsChecked = true;
			else if (this._Source_En_Cours == eAgendaSource.Outlook)
				rad_Source_Outlook.IsChecked = true;
			else if (this._Source_En_Cours == eAgendaSource.Google)
				rad_Source_Google.IsChecked = true;
			Source_est_configuree = this._Source_En_Cours != eAgendaSource.Aucune;

			if (Source_est_configuree)
			{
				// The summary is shown from the stored email and calendar name.
				Afficher_Config_Source(this._Source_En_Cours, this._oBaseCliente.Config_Synchro_Agenda.Email, this._oBaseCliente.Config_Synchro_Agenda.Nom_Calend);

				this._Source = this._oBaseCliente.Config_Synchro_Agenda.Source;
				// Rebuilds the calendar, and the Outlook account when that is the source, from the
				// stored values, so that Appliquer_Source can describe the existing account if it
				// is later deleted or rewritten.
				this._oCalendOutlook = new claCalend(this._oBaseCliente.Config_Synchro_Agenda.Id_Calend, this._oBaseCliente.Config_Synchro_Agenda.Nom_Calend, this._oBaseCliente.Config_Synchro_Agenda.est_Principal);
				if (this._Source == eAgendaSource.Google)
					this._NomUser = this._oBaseCliente.Config_Synchro_Agenda.Email;
				if (this._Source == eAgendaSource.Outlook)
					this._oCompteMailOutlook = new claCompteMailOutlook(this._oBaseCliente.Config_Synchro_Agenda.Email, this._oBaseCliente.Config_Synchro_Agenda.Id_Mailbox);
			}

			var typeevt = this._oBaseCliente.Config_Synchro_Agenda.TypeEvt;
			// Inconnu acts as the empty flag set, because Enregistrer_Config starts from it and
			// ORs flags in. When nothing is stored, meetings, tasks and absences are checked and
			// announcements are not.
			if (typeevt == eTypeEvt.Inconnu)
				typeevt = eTypeEvt.Rdv | eTypeEvt.Tache | eTypeEvt.Absence;

			chk_Rdv.IsChecked = typeevt.HasFlag(eTypeEvt.Rdv);
			chk_Taches.IsChecked = typeevt.HasFlag(eTypeEvt.Tache);
			chk_Absences.IsChecked = typeevt.HasFlag(eTypeEvt.Absence);
			chk_Annonces.IsChecked = typeevt.HasFlag(eTypeEvt.Annonce);
			chk_Rdv_Rec.IsChecked = this._oBaseCliente.Config_Synchro_Agenda.Synchroniser_Rdv_Rec;

			upd_NbJours_passe.Value = this._oBaseCliente.Config_Synchro_Agenda.Nb_Jours_Passe;
			upd_NbJours_futur.Value = this._oBaseCliente.Config_Synchro_Agenda.Nb_Jours_Futur;
		}

		private void Enregistrer_Config()
		{
			// When the source changed, every source field is cleared before Appliquer_Source fills
			// it again. A switch from Outlook to Google therefore leaves no old Id_Mailbox behind.
			if (this.Source_est_modifiee)
			{
				this._oBaseCliente.Config_Synchro_Agenda.Source = eAgendaSource.Aucune;
				this._oBaseCliente.Config_Synchro_Agenda.Id_Mailbox = string.Empty;
				this._oBaseCliente.Config_Synchro_Agenda.est_Principal = false;
				this._oBaseCliente.Config_Synchro_Agenda.Nom_Calend = string.Empty;
				this._oBaseCliente.Config_Synchro_Agenda.Id_Calend = string.Empty;
				this._oBaseCliente.Config_Synchro_Agenda.Email = string.Empty;

				// With no source, Id_User becomes -1, which Charger reads as "use the logged-in
				// user".
				if (this._Source == eAgendaSource.Aucune)
					this._oBaseCliente.Config_Synchro_Agenda.Id_User = -1;
				else
				{
					this._oBaseCliente.Config_Synchro_Agenda.Id_User =
						(short)(int)cbo_user.SelectedValue;

					// A property cannot be passed by ref, so the config goes through a local
					// variable.
					claAppConfigSynchroAgenda o_Config = this._oBaseCliente.Config_Synchro_Agenda;
					Appliquer_Source(ref o_Config);

					// Set each time a new source is saved.
					this._oBaseCliente.Config_Synchro_Agenda.Est_Premiere = true;
				}
			}

			// The options are written only when the dialog was validated and a source is
			// configured; on cancel the stored options are left as they are.
			if (base.DialogResult == true && Source_est_configuree)
			{
				eTypeEvt typeevt = eTypeEvt.Inconnu;
				if (chk_Rdv.IsChecked == true)
					typeevt |= eTypeEvt.Rdv;

				if (chk_Taches.IsChecked == true)
					typeevt |= eTypeEvt.Tache;

				if (chk_Absences.IsChecked == true)
					typeevt |= eTypeEvt.Absence;

				if (chk_Annonces.IsChecked == true)
					typeevt |= eTypeEvt.Annonce;

				// For example, with Rdv and Annonce checked, TypeEvt becomes Rdv | Annonce.
				this._oBaseCliente.Config_Synchro_Agenda.TypeEvt = typeevt;
				this._oBaseCliente.Config_Synchro_Agenda.Synchroniser_Rdv_Rec = chk_Rdv_Rec.IsChecked == true;
				// The up-down values are truncated to short when stored.
				this._oBaseCliente.Config_Synchro_Agenda.Nb_Jours_Passe = (short)upd_NbJours_passe.Value;
				this._oBaseCliente.Config_Synchro_Agenda.Nb_Jours_Futur = (short)upd_NbJours_futur.Value;
			}

			//Sauvegarde
			this._oBaseCliente.Config_Synchro_Agenda.Sauvegarder_Preferences_Synchro_Agenda();

		}

		/// <summary>
		/// With no source configured, any input is accepted. Otherwise the selected user needs an
		/// email and at least one event type must be checked; the recurring-meetings box does not
		/// count.
		/// </summary>
		private bool Valider_Saisie()
		{
			if (Source_est_configuree == false)
				return true;

			if (!Verifier_Email_User())
				return false;

			// A box counts as unchecked here only when IsChecked is exactly false.
			if (chk_Rdv.IsChecked == false && chk_Taches.IsChecked == false && chk_Absences.IsChecked == false && chk_Annonces.IsChecked == false)
			{
				string s_Message = _oLocal.GetText(Asy.IdRes, "Vous devez au moins sélectionner un paramére de synchronisation Agenda.", "Agenda Synchronization settings");
				ReflexErreurUtilisateur(s_Message, "");
				chk_Rdv.Focus();
				return false;
			}

			return true;
		}
		/// <summary>
		/// True while a source is set: Charger, Configurer_Source_Outlook and
		/// Configurer_Source_Google set it, and Annuler_Acces_Compte clears it. It gates validation
		/// and the saving of the options.
		/// </summary>
		[System.ComponentModel.Description("Source_est_configuree")]
		[System.ComponentModel.Category("Controle")]
		[System.ComponentModel.Browsable(true)]
		[System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)]
		public bool Source_est_configuree
		{
			get { return (bool)GetValue(Source_est_configureeProperty); }
			set { SetValue(Source_est_configureeProperty, value); }
		}
		/// <summary>
		/// BindsTwoWayByDefault makes XAML bindings write back without an explicit Mode; the
		/// default value is false.
		/// </summary>
		public static readonly DependencyProperty Source_est_configureeProperty =
			DependencyProperty.Register("Source_est_configuree",
			typeof(bool),
			typeof(WinConfigSynchroAgenda),
			new FrameworkPropertyMetadata(false,
				FrameworkPropertyMetadataOptions.AffectsRender
				| FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));
		/// <summary>
		/// Shows the email of the initially selected user once the window has loaded.
		/// </summary>
		private void this__Loaded(object sender, RoutedEventArgs e)
		{
			this.Rafraichir_Email_User();
		}

		private void cbo_user_SelectionChanged(object sender, SelectionChangedEventArgs e)
		{
			// Selection changes are ignored until the base flag _Fenetre_est_Initialisee is set;
			// the Loaded handler covers the first display.
			if (this._Fenetre_est_Initialisee)
				this.Rafraichir_Email_User();
		}

		private void btn_Config_Source_Click(object sender, RoutedEventArgs e)
		{
			// A source can be configured only for a selected user who has an email.
			if (!this.Verifier_Email_User())
				return;

			// When "no sync" is checked, nothing happens.
			if (this.rad_Source_Outlook.IsChecked == true)
				this.Configurer_Source_Outlook();
			else if (this.rad_Source_Google.IsChecked == true)
				this.Configurer_Source_Google();
		}

		private bool Configurer_Source_Outlook()
		{
			var w = new WinConfigSynchroAgendaOutlook(this._oBag, this._oBaseCliente);
			// If the child fails to load, its error is shown and the current settings stay
			// untouched.
			if (!w.Charger())
			{
				ReflexErreurUtilisateur(w.ErrorMsg, w.Title);
				return false;
			};

			w.WindowStartupLocation = WindowStartupLocation.CenterOwner;
			w.Owner = this;
			// The fields are replaced only when the child dialog returns OK; cancelling it keeps
			// the previous source.
			if (w.ShowDialog() == true)
			{
				this._Source = eAgendaSource.Outlook;
				this._oCompteMailOutlook = w.CompteEmail;
				this._oCalendOutlook = w.Calendrier;
				this.Afficher_Config_Source(this._Source, this._oCompteMailOutlook.AdrEmail, this._oCalendOutlook.Nom);
				// From here on, closing either saves this source or revokes access to it.
				Source_est_modifiee = true;
				Source_est_configuree = true;
				return true;
			}
			return false;
		}
		private bool Configurer_Source_Google()
		{
			WinConfigSynchroAgendaGoogle w = new WinConfigSynchroAgendaGoogle(this._oBag, this._oBaseCliente);
			// The Google dialog receives the selected user's email.
			if (!w.Charger(this._NomUserEmail))
			{
				ReflexErreurUtilisateur(w.ErrorMsg, w.Title);
				return false;
			};

			w.Owner = this;
			w.WindowStartupLocation = WindowStartupLocation.CenterOwner;
			if (w.ShowDialog() == true)
			{
				this._Source = eAgendaSource.Google;
				this._NomUser = w.AdrEmail;
				this._oCalendOutlook = w.Calendrier;
				// An empty email hides the mailbox lines, which are labelled as Outlook.
				this.Afficher_Config_Source(this._Source, string.Empty, this._oCalendOutlook.Nom);
				Source_est_modifiee = true;
				Source_est_configuree = true;
				return true;
			}
			return false;
		}

		private void btn_supprimer_config_Click(object sender, RoutedEventArgs e)
		{
			string s = _oLocal.GetText(Asy.IdRes, "ATTENTION !" + Environment.NewLine + "Vous êtes sur le point de supprimer la configuration actuelle.",
										"WARNING!" + Environment.NewLine + "You are about to remove the current configuration.");
			s = s + Environment.NewLine + _oLocal.GetText(Asy.IdRes, "La synchronisation ne sera plus possible.", "Synchronization will no longer be possible.");
			s = s + Environment.NewLine + _oLocal.GetText(Asy.IdRes, "Êtes-vous sûr(e) de vouloir continuer ?", "Do you want to continue ?");

			// "No" is the default button, and answering it aborts the deletion.
			if (_oDialogService.MessageBox_Show(s, this.Title, MessageBoxImage.Exclamation, MessageBoxButton.YesNo, MessageBoxResult.No, MessageBoxOptions.None) == MessageBoxResult.No)
				return;

			// Access is revoked first, using the source currently held in memory; the stored
			// config is then reset through claAppSynchroAgenda, and "no sync" is checked.
			this.Annuler_Acces_Compte();

			claAppSynchroAgenda o_appsyncagenda = new claAppSynchroAgenda(_oBag, _oBaseCliente);
			o_appsyncagenda.RAZ_Config_Agenda();
			rad_Source_Aucune.IsChecked = true;
		}

		private void Annuler_Acces_Compte()
		{
			try
			{
				// A fresh config object filled from the in-memory source, so revocation targets
				// the account chosen in this dialog.
				claAppConfigSynchroAgenda o = new ReflexClient.AppLayer.claAppConfigSynchroAgenda(this._oBaseCliente);
				// Appliquer_Source reads _oCalendOutlook without a null check, and any exception
				// lands in the catch below, where it is reported.
				Appliquer_Source(ref o);

				ISourceSyncAgenda s = null;
				string s_Message;

				string s_MsgLog = "";

				// When initialization fails, s_MsgLog holds the reason that is shown below.
				if (claAppSynchroAgenda.Initialiser_Source_Syncronisation_Agenda(o.Source, o, ref s, ref s_MsgLog, null, null, null, null))
				{
					// Access is revoked only after a successful connection; otherwise the source's
					// MsgLog is reported.
					if (s.SeConnecter(false))
					{
						s.RevoquerAccesCompte();
						return;
					}

					s_Message = _oLocal.GetText(Asy.IdRes, "Impossible d'accéder au compte '", "Failed accessing account '");
					s_Message = s_Message + Environment.NewLine + "Message : " + s.MsgLog;
					ReflexErreurUtilisateur(s_Message, "");
				}
				else
				{
					s_MsgLog = _oLocal.GetText(Asy.IdRes, "Erreur récupération messages logs : ", "Error retrieving messages logs : ") + Environment.NewLine + "Message : " + s_MsgLog;
					ReflexErreurUtilisateur(s_MsgLog, "");
				}

			}

			catch (Exception ex)
			{

				string s_Message = _oLocal.GetText(Asy.IdRes, "Erreur lors de la suppression la configuration actuelle.", "Error removing current settings.");

				s_Message = s_Message + Environment.NewLine + "Message : " + ex.Message;
				ReflexErreurUtilisateur(s_Message, "");
			}
			finally
			{
				// Runs whether revocation succeeded, failed or threw, so the dialog always ends
				// with no source and the modified flag set. Closing then saves the cleared
				// configuration.
				this._Source = eAgendaSource.Aucune;
				this._oCompteMailOutlook = null;
				this._oCalendOutlook = null;
				this._NomUser = null;
				Source_est_modifiee = true;
				Source_est_configuree = false;
			}
		}
		/// <summary>
		/// Copies the in-memory choice into a config object. Outlook writes the mailbox id and the
		/// email, Google writes only the email, and the calendar fields are written for every
		/// source, so _oCalendOutlook must not be null here.
		/// </summary>
		private void Appliquer_Source(ref claAppConfigSynchroAgenda p_oConfig)
		{
			switch (this._Source)
			{
				case eAgendaSource.Outlook:
					{
						claAppConfigSynchroAgenda o = p_oConfig;
						string id_mailbox = this._oCompteMailOutlook.IdMailbox;
						o.Id_Mailbox = id_mailbox;
						p_oConfig.Email = this._oCompteMailOutlook.AdrEmail;
						break;
					}
				case eAgendaSource.Google:
					{
						p_oConfig.Email = this._NomUser;
						break;
					}
			}
			p_oConfig.Source = this._Source;
			p_oConfig.Id_Calend = this._oCalendOutlook.IdCalend;
			p_oConfig.Nom_Calend = this._oCalendOutlook.Nom;
			p_oConfig.est_Principal = this._oCalendOutlook.EstPrincipal;
		}
		private void btn_OK_Click(object sender, RoutedEventArgs e)
		{
			// DialogResult is set before Close, so that the Closing handler saves the options
			// instead of revoking access.
			if (Valider_Saisie())
			{
				this.DialogResult = true;
				this.Close();
			}
		}

		private void btn_Cancel_Click(object sender, RoutedEventArgs e)
		{
			// Leaves DialogResult unset: closing then revokes access if the source changed, and
			// Enregistrer_Config still runs.
			this.Close();
		}

		private void this__Closing(object sender, System.ComponentModel.CancelEventArgs e)
		{
			// After the delete button, _Source is already Aucune, so access is not revoked a
			// second time.
			if (!(DialogResult == true) && (Source_est_modifiee))
			{
				//Annuler l'accès au compte provoqué par la synchronisation
				if (_Source != eAgendaSource.Aucune)
				{
					this.Annuler_Acces_Compte();
				}
			}

			// Runs on every close, including cancel and the title-bar button.
			this.Enregistrer_Config();

		}

		private void Afficher_Config_Source(eAgendaSource p_Source, string p_Email, string p_NomCalend)
		{
			string s = this._oBaseCliente.Cache.LibFix_AgendaSource[p_Source];
			// The {0} placeholder receives the source's fixed label.
			this.txt_config_00.Text = _oLocal.GetText(Asy.IdRes, "Configuration de la source d'agenda '{0}' :", "Configuración de la fuente de la agenda '{0}' :",
				s);
			// A blank email hides the mailbox lines; the Google path always passes an empty string
			// here.
			if (string.IsNullOrWhiteSpace(p_Email))
			{
				this.txt_config_1a.Text = "";
				this.txt_config_1b.Text = "";
			}
			else
			{
				this.txt_config_1a.Text = _oLocal.GetText(Asy.IdRes, "Boite aux lettres", "Mailbox") + " " + "'Outlook'";
				this.txt_config_1b.Text = p_Email;
			}
			this.txt_config_2a.Text = _oLocal.GetText(Asy.IdRes, "Calendrier", "Calendar");
			this.txt_config_2b.Text = p_NomCalend;
		}

		private void Rafraichir_Email_User()
		{
			this.lbl_Email.Content = "";
			// Assumes the combo has a selected row; Charger guarantees this whenever the list is
			// not empty.
			ReflexClient.Common.dsPersonne.dtPersonneRow o = (ReflexClient.Common.dsPersonne.dtPersonneRow)((System.Data.DataRowView)this.cbo_user.SelectedItem).Row;
			if (string.IsNullOrWhiteSpace(o.email))
			{
				this._NomUserEmail = "";
				this.lbl_Email.Content = _oLocal.GetText(Asy.IdRes, "Aucun email défini sur l'utilisateur sélectionné.", "No email set for selected user.");
			}
			else
			{
				this._NomUserEmail = o.email;
				this.lbl_Email.Content =
					_oLocal.GetText(Asy.IdRes, "Email", "Email") + " : " + o.email;
			}
		}

		private bool Verifier_Email_User()
		{
			// Same email test as Rafraichir_Email_User, but it reports an error and moves focus
			// back to the combo.
			if (string.IsNullOrWhiteSpace(((ReflexClient.Common.dsPersonne.dtPersonneRow)((System.Data.DataRowView)this.cbo_user.SelectedItem).Row).email))
			{
				string s = _oLocal.GetText(Asy.IdRes, "Aucun email défini sur l'utilisateur sélectionné.", "No email set for selected user.");

				ReflexErreurUtilisateur(s, "");
				this.cbo_user.Focus();

				return false;
			}

			return true;
		}
	}
}
