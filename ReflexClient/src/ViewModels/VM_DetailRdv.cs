/*
 * Backs an appointment detail screen. It fills the typed dataset dsRdv0 through claAppRdv, copies
 * the appointment row into a bindable modelDetailRdv and works out which fields and buttons the
 * connected user may use. Before an insert or update, it copies the model back into the rows.
 * _rowRdv, _rowComplement and, for invitations, the organiser row are set by a load method and
 * then read by the mapping, permission and save steps, so a load must come first. Participants
 * exist both as dataset rows and as Model.List_Particip items, and the two are reconciled at save
 * time. Attachments go to the claRfxPJ sub view model, and changes are broadcast through the
 * Messenger.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Linq;
using System.Windows;
using System.Windows.Input;

using ReflexClient.AppLayer;
using ReflexClient.Common;
using ReflexClient.Models;
using CalreVo.Kernel;
using CalreVo.Wpf;


namespace ReflexClient.ViewModels
{
	public partial class VM_DetailRdv : ViewModelBase
	{

		#region Membres IHM
		/// <summary>
		/// Exposes the dataset that the loads and saves of this screen fill and read. The field
		/// behind it is created with the instance.
		/// </summary>
		public dsRdv0 ds_DetailRdv { get { return _dsDetailRdv; } }
		/// <summary>
		/// Returns the table's DefaultView, which a DataTable keeps as one shared instance. A sort
		/// or filter set through this binding therefore applies to every other user of that cached
		/// view.
		/// </summary>
		public System.Data.DataView dv_ListeFamRdv { get { return _oBaseCliente.Cache.ds_FamRdv.crmp_fam_rdv.DefaultView; } }
		#endregion Membres IHM


		#region Initialisations
		/// <summary>
		/// Application-layer service that reads, creates, updates, removes and reactivates
		/// appointments. After a failed call, its ErrorMsg is shown in the error box.
		/// </summary>
		private claAppRdv _oAppRdv;

        /// <summary>
        /// p_id_user_page_agenda is the agenda owner of the page that opened the screen. 0 means no
        /// specific agenda: new appointments then go to the connected user, and super users get
        /// modification rights whatever the owner.
        /// </summary>
        public VM_DetailRdv(claBag p_oBag, ClaAppLayer p_oBaseCliente, short p_id_user_page_agenda)
							: base(p_oBag, p_oBaseCliente)
		{
			this._Id_User_Page_Agenda = p_id_user_page_agenda;

			//——— 1 ——— Service
			_SubVM_PJ = new claRfxPJ(this._oBag, this._oBaseCliente, this, eSchemaTable.crmd_rdv);
			// Both services receive the same bag and client layer that the base class keeps. The
			// attachment service is tied to the appointment table, and its lists are later loaded
			// by appointment id.
			_oAppRdv = new claAppRdv(this._oBag, this._oBaseCliente);

			//——— 2 ——— Initialisation
			this._ViewModel_est_Initialise = true;

			//——— 3 ——— Abonnements messenger
			this.Messenger_Abonner();
		}


		/// <summary>
		/// Bindable copy of the appointment. Each public load action replaces it with a fresh
		/// instance, and SetProperty notifies the bindings of the swap.
		/// </summary>
		protected modelDetailRdv _Model;
		public modelDetailRdv Model
		{
			get { return _Model; }
			set { this.SetProperty(ref _Model, value, "Model"); }
		}


		/// <summary>
		/// Holds the appointment being edited, its complement row and its participant rows. Every
		/// load refills this same dataset.
		/// </summary>
		private dsRdv0 _dsDetailRdv = new dsRdv0();
		/// <summary>
		/// Holds the appointments that share the loaded appointment's agenda uid. m_Lire_Rendezvous
		/// refills it, and it is used to find the organiser and the other invitees of an
		/// invitation.
		/// </summary>
		private dsRdv0 _dsListeRdvUid = new dsRdv0();
		/// <summary>
		/// First appointment row of _dsDetailRdv after a load. Saisie_Abandonner sets it to null,
		/// so any method that reads it must wait for the next load.
		/// </summary>
		private dsRdv0.crmd_rdvRow _rowRdv;
		/// <summary>
		/// Organiser's appointment among those sharing the uid. It is set only when the loaded
		/// appointment is an invitation and Find_Rdv_Organisateur finds one; a new appointment
		/// resets it to null.
		/// </summary>
		private dsRdv0.crmd_rdvRow _rowRdvOrga;
		/// <summary>
		/// First row of the complement table. It carries display labels, such as the company name
		/// and the opportunity subject, that mapping copies into the model.
		/// </summary>
		private dsRdv0.complementRow _rowComplement;

        /// <summary>
        /// Agenda owner of the calling page, compared with the row's owner in the rights rules. 0
        /// stands for no page agenda.
        /// </summary>
        protected short _Id_User_Page_Agenda;

        #endregion Initialisations


        #region Propriétés
        /// <summary>
        /// Together with the next Init_ values, this seeds a new appointment. They must be set
        /// before Action_Nouveau_Rendezvous, because Init_societe, Init_opport, Init_dates and
        /// Init_contact are dereferenced there with no null check.
        /// </summary>
        private claElementSociete _Init_societe;
        private claElement _Init_contact;
        private claElement _Init_opport;
        private string _Init_email;
        /// <summary>
        /// Item1 and Item2 are the selected start and end and may come in either order. All-day
        /// creation swaps them when reversed, and timed creation uses only Item1.
        /// </summary>
        private Tuple<DateTime, DateTime> _Init_dates;
        private bool _Init_journee_entiere;
        /// <summary>
        /// Duration in minutes that is added to the computed start of a timed new appointment.
        /// </summary>
        private int _Init_Duree;
        /// <summary>
        /// When true, the participant loaders also list the agenda owner of an invitation, ahead of
        /// the others.
        /// </summary>
        private bool _Charger_Participant_User_Agenda;
        /// <summary>
        /// Records which participant-loading path m_Mapper_Rendezvous took for the current
        /// appointment.
        /// </summary>
        private eTypeRechListParticip _TypeRechListParticip;

        public claElementSociete Init_societe
        {
            get { return this._Init_societe; }
            set { this._Init_societe = value; }
        }
        public claElement Init_contact
        {
            get { return this._Init_contact; }
            set { this._Init_contact = value; }
        }
        public claElement Init_opport
        {
            get { return this._Init_opport; }
            set { this._Init_opport = value; }
        }
        public string Init_email
        {
            get { return this._Init_email; }
            set { this._Init_email = value; }
        }
        public Tuple<DateTime, DateTime> Init_dates
        {
            get { return this._Init_dates; }
            set { this._Init_dates = value; }
        }
        public bool Init_journee_entiere
        {
            get { return this._Init_journee_entiere; }
            set { this._Init_journee_entiere = value; }
        }
        public int Init_Duree
        {
            get { return this._Init_Duree; }
            set { this._Init_Duree = value; }
        }
        public bool Charger_Participant_User_Agenda
        {
            get { return this._Charger_Participant_User_Agenda; }
            set { this._Charger_Participant_User_Agenda = value; }
        }
        public eTypeRechListParticip TypeRechListParticip
        {
            get { return this._TypeRechListParticip; }
            set { this._TypeRechListParticip = value; }
        }

        /// <summary>
        /// Aucun is the value before a path is chosen. Vue_Organisateur means the appointment is
        /// not an invitation. The two Vue_Invite values mean an invitation whose organiser row was
        /// found among the same-uid appointments, or was not.
        /// </summary>
        public enum eTypeRechListParticip
        {
            Aucun,
            Vue_Organisateur,
            Vue_Invite_Orga_Autre_User,
            Vue_Invite_Orga_Inconnu,
        }


        /// <summary>
        /// Attachment sub view model, created in the constructor and never null afterwards in this
        /// class. The attachment commands, the loads and the saves all go through it.
        /// </summary>
        private claRfxPJ _SubVM_PJ;
        public claRfxPJ SubVM_PJ
        {
            get { return this._SubVM_PJ; }
            set { this.SetProperty(ref _SubVM_PJ, value, "SubVM_PJ"); }
        }



        /// <summary>
        /// Like the flags below, it is reset to false and recomputed by m_Autoriser_Actions after
        /// each load. It becomes true only for an invitation sitting in the connected user's own
        /// agenda.
        /// </summary>
        private bool _User_Connecte_Est_participant;
        public bool User_Connecte_Est_participant
        {
            get { return this._User_Connecte_Est_participant; }
            set { this.SetProperty(ref _User_Connecte_Est_participant, value, "User_Connecte_Est_participant"); }
        }

        /// <summary>
        /// Set for an invitation when the user is its participant, is a super user, or shares the
        /// owner's agenda. Also set for a non-invitation that sits in another user's agenda.
        /// </summary>
        private bool _Bandeau_invit_est_visible;
        public bool Bandeau_invit_est_visible
        {
            get { return this._Bandeau_invit_est_visible; }
            set { this.SetProperty(ref _Bandeau_invit_est_visible, value, "Bandeau_invit_est_visible"); }
        }

        /// <summary>
        /// True only when the user may modify and the appointment is not an invitation.
        /// </summary>
        private bool _TitreLieu_est_Modifiable;
        public bool TitreLieu_est_Modifiable
        {
            get { return this._TitreLieu_est_Modifiable; }
            set { this.SetProperty(ref _TitreLieu_est_Modifiable, value, "TitreLieu_est_Modifiable"); }
        }

        /// <summary>
        /// True only in Creation mode. An existing appointment's description is never made editable
        /// by m_Autoriser_Actions.
        /// </summary>
        private bool _Description_est_Modifiable;
        public bool Description_est_Modifiable
        {
            get { return this._Description_est_Modifiable; }
            set { this.SetProperty(ref _Description_est_Modifiable, value, "Description_est_Modifiable"); }
        }

        /// <summary>
        /// True only for a plain appointment, neither invitation nor occurrence, that sits in the
        /// connected user's own agenda and that the user may modify.
        /// </summary>
        private bool _Dates_Sont_Modifiable;
        public bool Dates_Sont_Modifiable
        {
            get { return this._Dates_Sont_Modifiable; }
            set { this.SetProperty(ref _Dates_Sont_Modifiable, value, "Dates_Sont_Modifiable"); }
        }

        private bool _Particip_Bouton_Menu_est_visible;
        public bool Particip_Bouton_Menu_est_visible
        {
            get { return this._Particip_Bouton_Menu_est_visible; }
            set { this.SetProperty(ref _Particip_Bouton_Menu_est_visible, value, "Particip_Bouton_Menu_est_visible"); }
        }

        private bool _Particip_Est_Modifiable;
        public bool Particip_Est_Modifiable
        {
            get { return this._Particip_Est_Modifiable; }
            set { this.SetProperty(ref _Particip_Est_Modifiable, value, "Particip_Est_Modifiable"); }
        }

        /// <summary>
        /// Granted to anyone with modification rights, and also to the invited user in their own
        /// agenda even without those rights.
        /// </summary>
        private bool _PJ_Peut_etre_ajoutee;
        public bool PJ_Peut_etre_ajoutee
        {
            get { return this._PJ_Peut_etre_ajoutee; }
            set { this.SetProperty(ref _PJ_Peut_etre_ajoutee, value, "PJ_Peut_etre_ajoutee"); }
        }

        private bool _Particip_Est_Visible;
        public bool Particip_Est_Visible
        {
            get { return this._Particip_Est_Visible; }
            set { this.SetProperty(ref _Particip_Est_Visible, value, "Particip_Est_Visible"); }
        }

        /// <summary>
        /// Follows the profile's access to the opportunity module. It is computed before the early
        /// return for cancelled appointments, so it holds for them as well.
        /// </summary>
        private bool _Opport_Est_Visible;
        public bool Opport_Est_Visible
        {
            get { return this._Opport_Est_Visible; }
            set { this.SetProperty(ref _Opport_Est_Visible, value, "Opport_Est_Visible"); }
        }

        /// <summary>
        /// True whenever the appointment is in the connected user's own agenda, unless the
        /// appointment is cancelled, because cancelled appointments return before this flag is set.
        /// </summary>
        private bool _TimeZone_Est_Actif;
        public bool TimeZone_Est_Actif
        {
            get { return this._TimeZone_Est_Actif; }
            set { this.SetProperty(ref _TimeZone_Est_Actif, value, "TimeZone_Est_Actif"); }
        }

        /// <summary>
        /// See the synchronisation rule in m_Autoriser_Actions: it requires a configured agenda
        /// source, the user's own agenda, id_origine_creation 0 and no uid yet.
        /// </summary>
        private bool _Tsw_A_Synchroniser_Est_Visible;
        public bool Tsw_A_Synchroniser_Est_Visible
        {
            get { return this._Tsw_A_Synchroniser_Est_Visible; }
            set { this.SetProperty(ref _Tsw_A_Synchroniser_Est_Visible, value, "Tsw_A_Synchroniser_Est_Visible"); }
        }

        /// <summary>
        /// Numeric value of eSchemaTable.dt_user. m_Ajouter_Participant compares a person's
        /// id_table with this same value to tell users from contacts.
        /// </summary>
        public int IdTableUser
        {
            get { return (int)(eSchemaTable.dt_user); }
        }
        #endregion Propriétés


        #region Commandes
        /// <summary>
        /// Backing fields for the commands. Each is created on first read, so a property keeps
        /// returning the same RelayCommand instance.
        /// </summary>
        protected ICommand _cmd_Visualiser_PJ;
        protected ICommand _cmd_Synchroniser_PJ;
        protected ICommand _cmd_Supprimer_PJ;
        protected ICommand _cmd_Supprimer_Participant;

        public ICommand cmd_Visualiser_PJ
        {
            get
            {
                if (this._cmd_Visualiser_PJ == null)
                    this._cmd_Visualiser_PJ = new RelayCommand(new Action<object>(this.m_Visualiser_PJ));
                return this._cmd_Visualiser_PJ;
            }
        }
        public ICommand cmd_Synchroniser_PJ
        {
            get
            {
                if (this._cmd_Synchroniser_PJ == null)
                    this._cmd_Synchroniser_PJ = new RelayCommand(new Action<object>(this.m_Synchroniser_PJ));
                return this._cmd_Synchroniser_PJ;
            }
        }
        public ICommand cmd_Supprimer_PJ
        {
            get
            {
                if (this._cmd_Supprimer_PJ == null)
                    this._cmd_Supprimer_PJ = new RelayCommand(new Action<object>(this.m_Supprimer_PJ));
                return this._cmd_Supprimer_PJ;
            }
        }
        public ICommand cmd_Supprimer_Participant
        {
            get
            {
                if (this._cmd_Supprimer_Participant == null)
                    this._cmd_Supprimer_Participant = new RelayCommand(new Action<object>(this.m_Cmd_Supprimer_Participant));
                return this._cmd_Supprimer_Participant;
            }
        }

        /// <summary>
        /// The command parameter must be a boxed int attachment id. Any other type makes the cast
        /// throw InvalidCastException.
        /// </summary>
        private void m_Visualiser_PJ(object p_param)
        {
            this._SubVM_PJ.Action_Visualiser_PJ((int)p_param);
        }

        private void m_Synchroniser_PJ(object p_param)
        {
            // Asks the attachment service for a one-off synchronisation of the single attachment
            // whose id is the boxed int parameter.
            this._SubVM_PJ.Action_Synchro_Ponctuelle_PJ((int)p_param);
        }

        /// <summary>
        /// Accepts either a modelPJ item or a boxed int id. The as-cast gives null for anything
        /// that is not a modelPJ, and the else branch then unboxes the parameter as int.
        /// </summary>
        private void m_Supprimer_PJ(object p_param)
        {
            int id_doc = -1;
            modelPJ item = p_param as modelPJ;
            if (item != null)
                id_doc = item.Id_doc;
            else
                id_doc = (int)p_param;

            this._SubVM_PJ.Action_Supprimer_PJ(id_doc);
        }

        private void m_Cmd_Supprimer_Participant(object p_param)
        {
            // The parameter must be the participant's email as a string. Matching trims it and
            // ignores case, and an email that matches nothing changes no item.
            this.Action_Supprimer_Participant_By_Email((string)p_param);
        }
        #endregion Commandes




        #region Méthodes Publiques

        /// <summary> Prépare les pièces jointes avant la lecture d'un rendez-vous </summary>
        public void Initialiser()
        {
            // Only the attachment sub view model needs preparing here. The appointment itself is
            // loaded by the Action_ methods.
            this._SubVM_PJ.Initialiser();
        }

        public bool Action_Nouveau_Rendezvous()
        {
            // A fresh model discards any data mapped by a previous load before the rows are read.
            this.Model = new modelDetailRdv();

            // False only when no appointment family exists, and in that case the error box has
            // already been shown.
            if (!this.m_Charger_Nouveau_Rendezvous())
                return false;

            return true;
        }

        public bool Action_Ouvrir_Rendezvous(int p_id_rdv)
        {
            this.Model = new modelDetailRdv();

            // False when the detail fill or the same-uid list fill fails. The model then stays the
            // empty instance created above.
            if (!this.m_Charger_Rendezvous(p_id_rdv))
                return false;

            return true;
        }

        public bool Action_Dupliquer_Rendezvous(int p_id_rdv)
        {
            this.Model = new modelDetailRdv();

            // The load sets Modification mode, which m_Preparer_Duplication requires before it
            // switches to Creation. Its boolean result is ignored here.
            if (!this.m_Charger_Rendezvous(p_id_rdv))
                return false;

            this.m_Preparer_Duplication();

            return true;
        }

        /// <summary>
        /// After an insert, switches the screen to modification so that a later save takes the
        /// update path. The id is copied from _rowRdv into the model and its label is rebuilt.
        /// </summary>
        protected void Action_Basculer_Creation_Modification()
        {
            this.Changer_ModeSaisie(eModeSaisie.Modification);
            this.Model.id_rdv = this._rowRdv.id_rdv;
            this.Model.lib_id_rdv = string.Format("NzfkQgHZXJkYDhRhA/GBhpCaQI4v7KctDPmUQn/hLuQTJAMv4uVH2UXizjo8+/x1/uslSYrnS5BK6ohhphhU4hWMTB1Cu2HhkaSYJKlyEDJ62WvPCvLIusWmQNdYyKbx", this._rowRdv.id_rdv);
        }


        public void Action_Ajouter_Participant(dsPersonne.dtPersonneRow p_row_personne)
        {

            // The empty email makes m_Ajouter_Participant fall back to the person's email and then
            // to email2.
            string email = "";
            this.m_Ajouter_Participant(p_row_personne, email);
        }

        public void Action_Supprimer_Participant(dsPersonne.dtPersonneRow p_row_personne)
        {
            // Removal matches the person by table and record id, not by email.
            this.m_Supprimer_Participant(p_row_personne);
        }

        public void Action_Supprimer_Participant_By_Email(string p_email_particip)
        {
            this.m_Supprimer_Participant_By_Email(p_email_particip);
        }

        public void Action_Ajouter_PJ(string p_chemin_fichier)
        {
            // The file path is handed unchanged to the attachment sub view model, which handles
            // the upload at save time through Add_Liste_PJ or Update_Liste_PJ.
            this._SubVM_PJ.Action_Ajouter_Nouveau_Fichier(p_chemin_fichier);
        }

        public void Action_Ajouter_PJ_Mail_Outlook(IDataObject p_data)
        {
            // Dropped mail data is passed unchanged to the attachment sub view model.
            this._SubVM_PJ.Action_Ajouter_Nouveau_Mail_Outlook(p_data);
        }

        public void Action_Visualiser_PJ(int p_id_doc)
        {
            this._SubVM_PJ.Action_Visualiser_PJ(p_id_doc);
        }

        /// <summary>
        /// Fills the model for a hover preview. It reads and maps the appointment and computes the
        /// flags, but skips attachments, the consultation signal and the title. It then
        /// unsubscribes from the Messenger; when the read fails, it returns before unsubscribing.
        /// </summary>
        public void Action_Afficher_ToolTip(int p_id_rdv)
        {
            this.Model = new modelDetailRdv();

            if (!m_Lire_Rendezvous(p_id_rdv))
                return;

            this.m_Mapper_Rendezvous();
            this.m_Autoriser_Actions();

            this.Messenger_Desabonner();
        }

        #endregion Méthodes Publiques



        #region Messenger

        /// <summary> Messenger : abonnements des messages </summary>
        public void Messenger_Abonner()
        {
            // Registers the new-contact handler under the VM_DetailRDV_Nouv_Contact context.
            // m_Signaler_Modification sends on the same context with crmd_rdv as table, and the
            // handler's table check ignores those messages.
            Messenger.Default.Register<claMessengerSelection>(this, Messenger_Raffraichir_Nouv_Contact, eMessengerContext.VM_DetailRDV_Nouv_Contact);
        }

        /// <summary> Messenger: message NouveauContact </summary>
        public void Messenger_Raffraichir_Nouv_Contact(claMessengerSelection p_Selection)
        {
            // Messages are ignored until the constructor has run and an appointment has been
            // mapped, because the handler reads _rowRdv and the model.
            if (!this._ViewModel_est_Initialise) return;
            if (!this.Model_est_Charge) return;
            if (p_Selection is null) return;

            //——— 1 ——— Contrôle
            if (p_Selection.Id_Table != eSchemaTable.dt_contact_ou_prospect) return;
            // Only a selection of exactly one item is handled; empty or multi-item selections are
            // ignored.
            if (p_Selection.ItemList is null || p_Selection.ItemList.Count == 0 || p_Selection.ItemList.Count > 1) return;
            int id_contact = p_Selection.ItemList[0].Id;

            //——— 2 ——— Chargement de l'invitation
            if (this._Model.Est_Invitation)
            {
                // For an invitation whose inviter is still unknown, the invitation email is looked
                // up again in the cache, so the new contact is matched by email rather than by the
                // received id. This branch returns in every case, so participants are not
                // refreshed by the same message.
                if (!this.Model.Personne_Invitation_Est_Identifie)
                {
                    dsPersonne.dtPersonneRow personne_par_email = this._oBaseCliente.Cache.Get_Personne_par_email(this._rowRdv.email_invitation);
                    if (personne_par_email is null)
                        return;

                    this.Model.Personne_Invitation_Est_Identifie = true;
                    this.Model.Nom_Personne_Invitation = personne_par_email.nom_prenom;
                    this.Model.Id_Personne_Invitation = personne_par_email.id_enreg;
                    this.Model.Id_Table_Personne_Invitation = personne_par_email.id_table;
                    this.Model.Image_Personne_Invitation = ReflexHelper.Get_Avatar_Defaut();
                    return;
                }
            }


            //——— 3 ——— Mise à jour des listes de participants
            if (this.Model.List_Particip != null && this.Model.List_Particip.Count > 0)
            {
                // The filter runs on a copy of the list, but the items are shared. Updating them
                // changes the entries shown in Model.List_Particip without altering the collection
                // itself.
                List<modelDetailRdvParticip> non_identifies = new List<modelDetailRdvParticip>(this.Model.List_Particip).FindAll(p => !p.Est_Identifie);
                if (non_identifies is null || non_identifies.Count <= 0)
                    return;

                foreach (modelDetailRdvParticip particip in non_identifies)
                {
                    dsPersonne.dtPersonneRow personne_par_email = this._oBaseCliente.Cache.Get_Personne_par_email(particip.Email);
                    // "is object" is a non-null test. Matched participants take the person's
                    // identity and the default avatar; unmatched ones stay unidentified until a
                    // later message.
                    if (personne_par_email is object)
                    {
                        particip.Est_Identifie = true;
                        particip.Id_enreg = personne_par_email.id_enreg;
                        particip.Nom_prenom = personne_par_email.nom_prenom;
                        particip.Id_table = personne_par_email.id_table;
                        particip.Image_personne = ReflexHelper.Get_Avatar_Defaut();
                    }
                }
            }
        }
        #endregion Messenger





        #region Actions Par Défaut


        /// <summary>
        /// Creation path. The order matters: the new rows must exist before _rowRdv is taken, they
        /// must be seeded before mapping, and mapping must fill the model lists before the
        /// attachment list and the initial participant use them.
        /// </summary>
        private bool m_Charger_Nouveau_Rendezvous()
        {
            //——— 1 ——— Vérification de l'existence des familles de rendez-vous 
            int count_family = this._oBaseCliente.Cache.ds_FamRdv.crmp_fam_rdv.Count<dsFamRdv0.crmp_fam_rdvRow>();
            // With no family, the default family in m_Initialiser_Nouveau_Rendezvous could not be
            // chosen, since First throws on an empty table. Creation therefore stops here with an
            // error.
            if (count_family == 0)
            {
                string erreur = this._oLocal.GetText(Asy.IdRes, "8014", "Tableaux de cratères terrestres");
                string titre = erreur + "41816fcf";
                titre += this._oLocal.GetText(Asy.IdRes, "7268", "Accueil du client lourd");
                MessageBox_Show_Error(titre, erreur);
                return false;
            }

            //——— 2 ——— Mode saisie
            this.Changer_ModeSaisie(eModeSaisie.Creation);

            //——— 3 ——— Chargement initial Detail_Rdv
            _oAppRdv.New_Detail_Rendezvous(_dsDetailRdv);

            //——— 4 ——— Mapping entités
            _rowRdv = ds_DetailRdv.crmd_rdv[0];
            // New_Detail_Rendezvous is expected to leave one appointment row and one complement
            // row. Index 0 throws if either table is empty.
            _rowComplement = ds_DetailRdv.complement[0];
            // A new appointment has no organiser, and resetting the field drops one kept from an
            // earlier load.
            this._rowRdvOrga = null;

            //——— 5 ——— Initialisation nouveau rendez-vous
            this.m_Initialiser_Nouveau_Rendezvous();
            // Mapping reads the freshly seeded rows, so the model shows the Init_ values, and it
            // sets Model_est_Charge.
            this.m_Mapper_Rendezvous();

            //——— 6 ——— Initialisation ViewModel enfant
            this._SubVM_PJ.Initialiser_Liste_PJ(this.Model.List_PJ);

            //——— 7 ——— Participant initial
            if (Init_contact.Id > 0)
            {
                // A positive Init_contact.Id adds that contact as a participant, using Init_email
                // when given. A contact missing from the cache is skipped without a message.
                dsPersonne.dtPersonneRow personne = this._oBaseCliente.Cache.Get_Contact(Init_contact.Id);
                if (personne is object)
                    this.m_Ajouter_Participant(personne, Init_email);
            }
            // Runs after the participant was added, because participant visibility and attachment
            // flags read the model lists.
            this.m_Autoriser_Actions();

            //——— 8 ——— Signal charge
            this.Raise_Model_Charge(new EventArgs());

            //——— 9 ——— Titre
            this.ViewTitle = _oLocal.GetText(Asy.IdRes, "4203", "Nouveau rendez-vous");
            return true;
        }

        /// <summary>
        /// Opening path. The mode is set first, so that m_Autoriser_Actions sees Modification and
        /// can grant deletion.
        /// </summary>
        private bool m_Charger_Rendezvous(int p_id_rdv)
        {
            //——— 1 ——— Mode saisie
            this.Changer_ModeSaisie(eModeSaisie.Modification);

            //——— 2 ——— Chargement initial Detail_Rdv
            if (!this.m_Lire_Rendezvous(p_id_rdv))
                return false;

            //——— 3 ——— Mapping des données dans le Model
            this.m_Mapper_Rendezvous();

            //——— 4 ——— Chargement des PJ
            this._SubVM_PJ.Charger_Liste_PJ_By_Id_Entite(this._rowRdv.id_rdv, this.Model.List_PJ);

            //——— 5 ——— Autorisations
            this.m_Autoriser_Actions();

            //——— 6 ——— Date de consultation
            this.m_Signaler_Consultation(p_id_rdv);

            //——— 7 ——— Signal charge
            this.Raise_Model_Charge(new EventArgs());

            //——— 8 ——— Titre
            if (this._rowRdv.occurrence)
                this.ViewTitle = _oLocal.GetText(Asy.IdRes, "4206", "Occurrence de rendez-vous");
            else
                this.ViewTitle = _oLocal.GetText(Asy.IdRes, "4207", "Rendez-vous");
            // The title depends on the occurrence flag: occurrences get their own localized
            // caption.
            return true;
        }

        /// <summary>
        /// Turns a loaded appointment into a new one. Participant rows are cleared and the row is
        /// marked Added, so saving goes through m_Ajouter_Rendezvous. Items mapped from former rows
        /// keep a positive Id_rdv_particip, so m_Updater_crmd_rdv_particip creates no row for them.
        /// </summary>
        private bool m_Preparer_Duplication()
        {
            // Any mode other than Modification returns false without changing anything.
            if (this.ModeSaisie != eModeSaisie.Modification)
                return false;

            //——— 1 ——— Mode saisie
            this.Changer_ModeSaisie(eModeSaisie.Creation);

            //——— 2 ——— Les participants ne sont pas repris
            this._dsDetailRdv.crmd_rdv_particip.Clear();

            //——— 3 ——— Le rendez-vous devient une création
            this._rowRdv.Change_status_to_Added();
            // Appends the localized copy marker in parentheses. With the default text, the title
            // "Meeting" becomes "Meeting (copie)", and the row receives it at save time through
            // m_Updater_crmd_rdv.
            this.Model.Titre = this.Model.Titre + " (" + _oLocal.GetText(Asy.IdRes, "4205", "copie") + ")";

            //——— 4 ——— Titre
            this.ViewTitle = _oLocal.GetText(Asy.IdRes, "4204", "Duplication du rendez-vous");
            return true;
        }

        /// <summary>
        /// Reads without touching the model. It fills the detail dataset, takes its first rows,
        /// then fills _dsListeRdvUid with the appointments for the chosen uid, so that the
        /// organiser and the other invitees can be found.
        /// </summary>
        private bool m_Lire_Rendezvous(int p_id_rdv)
        {
            //——— 1 ——— Chargement initial Detail_Rdv
            if (!_oAppRdv.Fill_Detail_Rendezvous(_dsDetailRdv, p_id_rdv))
            {
                this.MessageBox_Show_Error(this._oAppRdv.ErrorMsg, "8043");
                return false;
            }

            //——— 2 ——— Mapping entités
            _rowRdv = ds_DetailRdv.crmd_rdv[0];
            _rowComplement = ds_DetailRdv.complement[0];

            //——— 3 ——— Chargement initial Liste_Rdv_Par_Uid
            string _uid;
            // The organiser uid wins when it is not blank; otherwise the appointment's own
            // agenda_uid is passed to the uid fill.
            if (string.IsNullOrWhiteSpace(this._rowRdv.agenda_uid_orga))
                _uid = this._rowRdv.agenda_uid;
            else
                _uid = this._rowRdv.agenda_uid_orga;

            if (!_oAppRdv.Fill_Liste_Rdv_Par_Uid(_dsListeRdvUid, p_id_rdv, _uid))
            {
                this.MessageBox_Show_Error(this._oAppRdv.ErrorMsg, "8043");
                return false;
            }

            //——— 4 ——— Mapping du Rendez-vous Organisateur
            if (_rowRdv.invitation)
                this._rowRdvOrga = this._dsListeRdvUid.crmd_rdv.Find_Rdv_Organisateur();
            else
                this._rowRdvOrga = null;

            return true;
        }

        /// <summary>
        /// Copies _rowRdv and _rowComplement into the model and resolves names for the agenda owner
        /// and the inviter from the cache. It then fills the participant list by one of two paths
        /// and finally marks the model as loaded.
        /// </summary>
        private void m_Mapper_Rendezvous()
        {
            //——— 1 ——— Mapping des données dans le Model             
            this.Model.id_rdv = this._rowRdv.id_rdv;
            // Only an id above 0 gets a formatted label; a new row, with an id of 0 or less,
            // leaves the label empty.
            if (this._rowRdv.id_rdv > 0)
                this.Model.lib_id_rdv = string.Format("0mjJajF2oEX4S0GeEgzVla5gTH6GSML7abELMo64d/nPG0Oa1htxgA==", this._rowRdv.id_rdv);
            else
                this.Model.lib_id_rdv = "";
            this.Model.id_Opport = this._rowRdv.id_opport;
            this.Model.lib_Opport = this._rowComplement.objet_opport;
            this.Model.Titre = this._rowRdv.titre;
            this.Model.Description = this._rowRdv.description;

            this.Model.Id_user_agenda = this._rowRdv.id_user_agenda;
            // True when the agenda owner is the connected user.
            this.Model.Est_User_Connecte = this._rowRdv.id_user_agenda == this._oBag.UserInfo.Id_User;
            this.Model.Id_user_creation = this._rowRdv.id_user_creation;
            this.Model.Date_creation = this._rowRdv.date_creation;
            this.Model.Id_user_modif = this._rowRdv.id_user_modif;
            this.Model.Date_modif = this._rowRdv.date_modif;

            this.Model.Id_origine_creation = this._rowRdv.id_origine_creation;
            this.Model.id_Societe = this._rowRdv.id_societe;
            this.Model.lib_Societe = this._rowComplement.lib_societe;
            this.Model.Lieu = this._rowRdv.lieu;
            this.Model.Note = this._rowRdv.note;

            this.Model.chk_Journee_entiere = this._rowRdv.journee_entiere;
            this.Model.Date_debut = this._rowRdv.date_debut;
            this.Model.Date_fin = this._rowRdv.date_fin;
            // The date range text is built from the stored start, end and all-day flag.
            this.Model.TextDatesDebFin = ReflexHelper.GetTextRangeDate(this._oBag, this._rowRdv.date_debut, this._rowRdv.date_fin, this._rowRdv.journee_entiere);

            // A blank stored time zone falls back to the machine's local zone id, so the model
            // never holds an empty zone after mapping.
            if (string.IsNullOrWhiteSpace(this._rowRdv.timezone))
                this.Model.TimeZone = System.TimeZoneInfo.Local.Id;
            else
                this.Model.TimeZone = this._rowRdv.timezone;

            this.Model.agenda_uid = this._rowRdv.agenda_uid;
            this.Model.agenda_uid_orga = this._rowRdv.agenda_uid_orga;

            this.Model.chk_Agenda_a_synchroniser = this._rowRdv.agenda_a_synchroniser;
            this.Model.chk_uid_non_trouve = this._rowRdv.sync_uid_non_trouve;
            // Re-creation in the external agenda always starts unticked. Only when the user ticks
            // it does m_Updater_crmd_rdv clear the uid.
            this.Model.chk_recreer_agenda_externe = false;

            this.Model.Est_Invitation = this._rowRdv.invitation;
            this.Model.chk_Confirme = this._rowRdv.confirme;
            this.Model.Annule = this._rowRdv.annule;
            // The reply is stored as a number, cast to eReponseRdv, and its label is read from the
            // cached fixed labels.
            this.Model.Reponse = (eReponseRdv)this._rowRdv.reponse;
            this.Model.LibReponse = this.m_Get_Lib_Fix_Reponse_Rdv((eReponseRdv)this._rowRdv.reponse);

            this.Model.id_fam_rdv = this._rowRdv.id_fam_rdv;

            this.Model.Est_Occurrence = this._rowRdv.occurrence;
            // For an occurrence, the planned date is appended only when it differs from the actual
            // start. All-day appointments compare dates only; timed ones compare exact values and
            // convert the planned time from UTC to local before display.
            if (this._rowRdv.occurrence)
            {
                this.Model.Lib_Occurrence = _oLocal.GetText(Asy.IdRes, "4293", "Occurrence généré à partir d'un modèle ");

                if (!this._rowRdv.Isdate_prevue_occurrenceNull())
                {
                    if (this._rowRdv.journee_entiere)
                    {
                        if (_rowRdv.date_prevue_occurrence.Date != _rowRdv.date_debut.Date)
                            this.Model.Lib_Occurrence += (" " + _oLocal.GetText(Asy.IdRes, "813", "le {0}", DateTimeTools.DateToLocalString(_rowRdv.date_prevue_occurrence.Date)));
                    }
                    else
                    {
                        if (_rowRdv.date_prevue_occurrence != _rowRdv.date_debut)
                        {
                            var _td = DateTimeTools.UTC_To_Local(_rowRdv.date_prevue_occurrence);
                            this.Model.Lib_Occurrence += (" " + _oLocal.GetText(Asy.IdRes, "813", "le {0}", DateTimeTools.DateTimeInMinutesToLocalString(_td)));
                        }
                    }
                }
            }


            // The connected user's own name, email and avatar come from the bag. Other owners are
            // looked up in the user cache.
            if (_rowRdv.id_user_agenda == this._oBag.UserInfo.Id_User)
            {
                this.Model.Nom_user_agenda = this._oBag.UserInfo.Nom_Prenom;
                this.Model.Email_user_agenda = this._oBag.UserInfo.Email;
                this.Model.Image_user_agenda = ReflexHelper.Get_Avatar_Defaut();
            }
            else
            {
                dsPersonne.dtPersonneRow _p = this._oBaseCliente.Cache.Get_User(_rowRdv.id_user_agenda);
                if (_p is null)
                {
                    // An owner missing from the user cache is shown with the localized generic
                    // user label inside the fixed wrapper strings, and with no email.
                    this.Model.Nom_user_agenda = "8oMO/fLn0Yb8k+3w" + this._oLocal.GetText(Asy.IdRes, "5490", "Utilisateur") + "5f1b2061";
                    this.Model.Email_user_agenda = "";
                    this.Model.Image_user_agenda = ReflexHelper.Get_Avatar_Defaut();
                }
                else
                {
                    this.Model.Nom_user_agenda = _p.nom_prenom;
                    this.Model.Email_user_agenda = _p.email;
                    this.Model.Image_user_agenda = ReflexHelper.Get_Avatar_Defaut();
                }
            }

            // For an invitation, the inviter is resolved by invitation email. An unknown email
            // gives placeholder text and ids of -1, which the new-contact handler can fill in
            // later.
            if (this._rowRdv.invitation)
            {
                this.Model.Email_Invitation = this._rowRdv.email_invitation;
                dsPersonne.dtPersonneRow _p = this._oBaseCliente.Cache.Get_Personne_par_email(this._rowRdv.email_invitation);
                if (_p is null)
                {
                    this.Model.Personne_Invitation_Est_Identifie = false;
                    this.Model.Nom_Personne_Invitation = "8oMO/fLn0Yb8k+3w" + _oLocal.GetText(Asy.IdRes, "6734", "Contact inconnu") + "5f1b2061";
                    this.Model.Id_Personne_Invitation = -1;
                    this.Model.Id_Table_Personne_Invitation = -1;
                    this.Model.Image_Personne_Invitation = ReflexHelper.Get_Avatar_Defaut();
                }
                else
                {
                    this.Model.Personne_Invitation_Est_Identifie = true;
                    this.Model.Nom_Personne_Invitation = _p.nom_prenom;
                    this.Model.Id_Personne_Invitation = _p.id_enreg;
                    this.Model.Id_Table_Personne_Invitation = _p.id_table;
                    this.Model.Image_Personne_Invitation = ReflexHelper.Get_Avatar_Defaut();
                }
            }

            // Reset before choosing a path; each loader sets its own value.
            this.TypeRechListParticip = eTypeRechListParticip.Aucun;
            if (_rowRdv.invitation)
                this.m_Charger_Detail_Par_Invitation();
            else
                this.m_Charger_Detail_Par_Organisateur();

            // Set last, so that the new-contact handler acts only on a fully mapped model.
            Model_est_Charge = true;
        }

        /// <summary>
        /// Seeds the new row from the Init_ values. The agenda owner is the page's agenda user, or
        /// the connected user when that id is 0.
        /// </summary>
        private void m_Initialiser_Nouveau_Rendezvous()
        {
            //——— 1 ——— Agenda
            if (this._Id_User_Page_Agenda == 0)
                this._rowRdv.id_user_agenda = this._oBag.UserInfo.Id_User;
            else
                this._rowRdv.id_user_agenda = this._Id_User_Page_Agenda;

            //——— 2 ——— Famille par défaut
            this._rowRdv.id_fam_rdv = this._oBaseCliente.Cache.ds_FamRdv.crmp_fam_rdv.First<dsFamRdv0.crmp_fam_rdvRow>().id_fam_rdv;

            //——— 3 ——— Société et opportunité
            this._rowRdv.id_societe = this.Init_societe.Id;
            this._rowComplement.lib_societe = this.Init_societe.Libelle;
            // The company name also becomes the initial title, and its town becomes the place.
            this._rowRdv.titre = this.Init_societe.Libelle;
            this._rowRdv.lieu = this.Init_societe.Ville;
            this._rowRdv.id_opport = this.Init_opport.Id;
            this._rowComplement.objet_opport = this.Init_opport.Libelle;

            //——— 4 ——— Dates
            this._rowRdv.journee_entiere = this.Init_journee_entiere;
            // All-day ranges keep dates only and are swapped when reversed. A single day is
            // widened to end on the next day, so a start and end both on the 10th give the 10th to
            // the 11th.
            if (this.Init_journee_entiere)
            {
                if (this.Init_dates.Item2 >= this.Init_dates.Item1)
                {
                    this._rowRdv.date_debut = this.Init_dates.Item1.Date;
                    this._rowRdv.date_fin = this.Init_dates.Item2.Date;
                }
                else
                {
                    this._rowRdv.date_debut = this.Init_dates.Item2.Date;
                    this._rowRdv.date_fin = this.Init_dates.Item1.Date;
                }

                if (this._rowRdv.date_debut == this._rowRdv.date_fin)
                    this._rowRdv.date_fin = this._rowRdv.date_fin.AddDays(1);
            }
            else
            {
                // A timed start is Item1's date plus the user's working-day start hour, converted
                // to UTC; ConvertTimeToUtc treats Local or Unspecified values as local time. For
                // example, 09:00 local with Init_Duree 30 ends at 09:30 local.
                TimeSpan heure_debut = this._oBaseCliente.UserBaseSettings.Pref_Agenda_Heure_Debut_Travail;
                DateTime debut = this.Init_dates.Item1.Date.Add(heure_debut);
                this._rowRdv.date_debut = System.TimeZoneInfo.ConvertTimeToUtc(debut);
                this._rowRdv.date_fin = this._rowRdv.date_debut.AddMinutes(this.Init_Duree);
            }
        }


        /// <summary>
        /// Insert path. Changes are accepted only after a successful insert, so a failure leaves
        /// the rows pending for another try. Attachments are then added with the row's id, and the
        /// refresh and invitation messages follow.
        /// </summary>
        private bool m_Ajouter_Rendezvous()
        {
            //——— 1 ——— Initialisation
            bool ok = this._oAppRdv.Add_Detail_Rendezvous(this._dsDetailRdv);
            if (!ok)
            {
                string erreur = this._oLocal.GetText(Asy.IdRes, "7899", "Erreur lors de l'ajout du rendez-vous dans la base de données");
                string titre = this._oLocal.GetText(Asy.IdRes, "7268", "Accueil du client lourd");
                this.MessageBox_Show_Error(titre + "41816fcf" + this._oAppRdv.ErrorMsg, erreur);
                return false;
            }

            //——— 2 ——— AcceptChanges
            this._dsDetailRdv.AcceptChanges();
            // Both the dataset and the model are reset to unchanged, so the next save compares
            // against the state that was just written.
            this._Model.AcceptChanges();

            //——— 3 ——— Upload PJ
            this._SubVM_PJ.Add_Liste_PJ(this._rowRdv.id_rdv, 0);

            //——— 4 ——— Signaux
            this.m_Signaler_Modification(this._rowRdv.id_rdv);
            // Invitation sending is requested through the Messenger after each successful insert,
            // update, deletion and reactivation, with the appointment id as the only item.
            this.m_Envoyer_Invitation(this._rowRdv.id_rdv);

            //——— 5 ——— Message de confirmation
            this.Toaster_Send_Success(this._oLocal.GetText(Asy.IdRes, "7230", "Rendez-vous {0} ajouté.", this._rowRdv.titre), "");
            return true;
        }

        /// <summary>
        /// Update path. It follows the insert sequence, but sends attachments through
        /// Update_Liste_PJ, which works on the list already bound to the entity.
        /// </summary>
        private bool m_Modifier_Rendezvous()
        {
            //——— 1 ——— Mise à jour
            bool ok = this._oAppRdv.Update_Detail_Rendezvous(this._dsDetailRdv);
            if (!ok)
            {
                string erreur = this._oLocal.GetText(Asy.IdRes, "8028", "Erreur lors de la mise à jour du rendez-vous dans la base de données");
                string titre = this._oLocal.GetText(Asy.IdRes, "7268", "Accueil du client lourd");
                this.MessageBox_Show_Error(titre + "41816fcf" + this._oAppRdv.ErrorMsg, erreur);
                return false;
            }

            //——— 2 ——— AcceptChanges
            this._dsDetailRdv.AcceptChanges();
            this._Model.AcceptChanges();

            //——— 3 ——— Upload PJ
            this._SubVM_PJ.Update_Liste_PJ();

            //——— 4 ——— Signaux
            this.m_Signaler_Modification(this._rowRdv.id_rdv);
            this.m_Envoyer_Invitation(this._rowRdv.id_rdv);

            //——— 5 ——— Message de confirmation
            this.Toaster_Send_Success(this._oLocal.GetText(Asy.IdRes, "8033", "Rendez-vous {0} modifié"), "");
            return true;
        }

        /// <summary>
        /// Removes the appointment through the service, passing false through. The dataset rows are
        /// left untouched here; Saisie_Supprimer clears them afterwards.
        /// </summary>
        private bool m_Supprimer_Rendezvous(int p_id_rdv)
        {
            //——— 1 ——— Suppression de la base de données
            bool ok = this._oAppRdv.Remove_Rendezvous(p_id_rdv, false);
            if (!ok)
            {
                string erreur = this._oLocal.GetText(Asy.IdRes, "7551", "Erreur lors de la destruction du rendez-vous");
                string titre = this._oLocal.GetText(Asy.IdRes, "7268", "Accueil du client lourd");
                this.MessageBox_Show_Error(titre + "41816fcf" + this._oAppRdv.ErrorMsg, erreur);
                return false;
            }

            //——— 2 ——— Signaux
            this.m_Signaler_Modification(p_id_rdv);
            this.m_Envoyer_Invitation(p_id_rdv);

            //——— 3 ——— Message de confirmation
            this.Toaster_Send_Success(this._oLocal.GetText(Asy.IdRes, "8855", "Rendez-vous {0} supprimé"), "");
            return true;
        }

        /// <summary>
        /// Mirrors m_Supprimer_Rendezvous through the service's reactivation. The loaded row's
        /// annule value is not refreshed by this method.
        /// </summary>
        private bool m_Reactiver_Rendezvous(int p_id_rdv)
        {
            //——— 1 ——— Réactivation dans la base de données
            bool ok = this._oAppRdv.Reactivate_Rendezvous(p_id_rdv, false);
            if (!ok)
            {
                string erreur = this._oLocal.GetText(Asy.IdRes, "7101", "Erreur lors de la réactivation du rendez-vous");
                string titre = this._oLocal.GetText(Asy.IdRes, "7268", "Accueil du client lourd");
                this.MessageBox_Show_Error(titre + "41816fcf" + this._oAppRdv.ErrorMsg, erreur);
                return false;
            }

            //——— 2 ——— Signaux
            this.m_Signaler_Modification(p_id_rdv);
            this.m_Envoyer_Invitation(p_id_rdv);

            //——— 3 ——— Message de confirmation
            this.Toaster_Send_Success(this._oLocal.GetText(Asy.IdRes, "5791", "Rendez-vous {0} réactivé"), "");
            return true;
        }


        /// <summary>
        /// A reply value missing from the cached label dictionary falls back to a fixed string, so
        /// the label is never null.
        /// </summary>
        private string m_Get_Lib_Fix_Reponse_Rdv(eReponseRdv p_reponse)
        {
            //——— 1 ——— Initialisation
            string lib = "";

            //——— 2 ——— Réponse
            if (!this._oBaseCliente.Cache.LibFix_ReponseRdv.TryGetValue(p_reponse, out lib))
                lib = "2120ffc8";

            //——— 3 ——— Return
            return lib;
        }


        /// <summary>
        /// Recomputes every permission flag from the row, the connected user and the mode. All
        /// flags start false. A cancelled appointment can only gain reactivation and returns early,
        /// leaving the later flags false and the attachment items unchanged.
        /// </summary>
        private void m_Autoriser_Actions()
        {
            //——— 1 ——— Initialisation des variables
            this.Modification_est_autorisee = false;
            this.Suppression_est_autorisee = false;
            this.Reactivation_est_autorisee = false;


            this.PJ_Peut_etre_ajoutee = false;
            this.Opport_Est_Visible = false;
            this.Tsw_A_Synchroniser_Est_Visible = false;
            this.User_Connecte_Est_participant = false;
            this.Bandeau_invit_est_visible = false;
            this.TitreLieu_est_Modifiable = false;
            this.Description_est_Modifiable = false;
            this.Dates_Sont_Modifiable = false;
            this.Particip_Est_Visible = false;
            this.Particip_Bouton_Menu_est_visible = false;
            this.Particip_Est_Modifiable = false;
            this.TimeZone_Est_Actif = false;

            //——— Autorisation : Description en création
            if (this.ModeSaisie == eModeSaisie.Creation)
                this.Description_est_Modifiable = true;

            //——— Visibilité : Opport  
            this.Opport_Est_Visible = this._oBag.UserInfo.Profil_Autorise_Acces_Module(eModuleCRM.crmd_opport);

            //——— Visibilité : Particip  
            this.Particip_Est_Visible = true;
            // An invitation with no listed participants hides the participant area; any other
            // appointment always shows it.
            if (this._rowRdv.invitation)
            {
                if (this.Model.List_Particip.Count == 0)
                    this.Particip_Est_Visible = false;
            }

            //——— Autorisation : Réactivation si annulé
            if (this._rowRdv.annule)
            {
                // && binds tighter than ||. Access is granted by CRM modification rights on one's
                // own agenda, by a super user viewing the row owner's page agenda, or by a super
                // user with page agenda 0.
                if (this._oBag.UserInfo.Modification_CRM_Autorisee && this._rowRdv.id_user_agenda == this._oBag.UserInfo.Id_User
                    || this._oBag.UserInfo.SuperUser && this._rowRdv.id_user_agenda == this._Id_User_Page_Agenda
                    || this._oBag.UserInfo.SuperUser && this._Id_User_Page_Agenda == 0)
                    this.Reactivation_est_autorisee = true;
                return;
            }

            //——— Autorisation : Modifier si...
            if (this._oBag.UserInfo.Modification_CRM_Autorisee && this._rowRdv.id_user_agenda == this._oBag.UserInfo.Id_User
                || this._oBag.UserInfo.SuperUser && this._rowRdv.id_user_agenda == this._Id_User_Page_Agenda
                || this._oBag.UserInfo.SuperUser && this._Id_User_Page_Agenda == 0)
            {
                //——— Autorisation : Modifier Titre et Lieu 
                this.Modification_est_autorisee = true;
                // Any user allowed to modify may add attachments. Title and place stay locked for
                // invitations.
                this.PJ_Peut_etre_ajoutee = true;
                if (!this._rowRdv.invitation)
                    this.TitreLieu_est_Modifiable = true;

                //——— Autorisation : Suppression si...
                if (this.ModeSaisie == eModeSaisie.Modification)
                {
                    // Deletion requires Modification mode plus one of three cases: a plain
                    // appointment that is neither invitation nor occurrence, a blank external uid,
                    // or a uid the synchronisation could not find.
                    if ((!this._rowRdv.invitation && !this._rowRdv.occurrence)
                        || string.IsNullOrWhiteSpace(this._rowRdv.agenda_uid)
                        || this._rowRdv.sync_uid_non_trouve)
                        this.Suppression_est_autorisee = true;
                }

                //——— Autorisation : Si c'est mon agenda...
                if (this._rowRdv.id_user_agenda == this._oBag.UserInfo.Id_User)
                {
                    // Dates and participants are editable only for a plain appointment in the
                    // connected user's own agenda, even for super users.
                    if (!this._rowRdv.invitation && !this._rowRdv.occurrence)
                    {
                        this.Dates_Sont_Modifiable = true;
                        this.Particip_Est_Modifiable = true;
                        this.Particip_Bouton_Menu_est_visible = true;
                    }
                }
            }

            //——— Autorisation : Fuseau horaire si c'est mon agenda
            if (this._rowRdv.id_user_agenda == this._oBag.UserInfo.Id_User)
                this.TimeZone_Est_Actif = true;

            //——— Visibilité : Flag synchro si c'est mon agenda 
            if (this._oBaseCliente.Config_Synchro_Agenda.Source != eAgendaSource.Aucune && this._rowRdv.id_user_agenda == _oBag.UserInfo.Id_User)
            {
                // The synchronisation toggle appears only when its outer conditions hold,
                // id_origine_creation is 0 and no external uid exists yet.
                if (this._rowRdv.id_origine_creation == 0)
                {
                    if (string.IsNullOrEmpty(this._rowRdv.agenda_uid))
                        this.Tsw_A_Synchroniser_Est_Visible = true;
                }
            }

            //——— Autorisation : Réponse si invitation dans mon agenda
            if (this._rowRdv.id_user_agenda == this._oBag.UserInfo.Id_User)
            {
                // Replying is possible only on an invitation in the user's own agenda. The model's
                // reply and its label are refreshed from the row here.
                if (this._rowRdv.invitation)
                {
                    this.User_Connecte_Est_participant = true;
                    this.PJ_Peut_etre_ajoutee = true;
                    this.Model.Reponse = (eReponseRdv)this._rowRdv.reponse;
                    this.Model.LibReponse = this.m_Get_Lib_Fix_Reponse_Rdv((eReponseRdv)this._rowRdv.reponse);
                }
            }

            //——— Visibilité : Bandeau d'invitation
            if (this._rowRdv.invitation && this.User_Connecte_Est_participant
                || this._rowRdv.invitation && this._oBag.UserInfo.SuperUser
                || this._rowRdv.invitation && this._oBag.UserInfo.Liste_Users_Partage_Agenda.Contains(this._rowRdv.id_user_agenda)
                || !this._rowRdv.invitation && this._rowRdv.id_user_agenda != this._oBag.UserInfo.Id_User)
                this.Bandeau_invit_est_visible = true;

            //——— Autorisation : PJ
            foreach (var pj in Model.List_PJ)
            {
                // Every attachment is viewable. Deletion is allowed in one's own agenda, for super
                // users, or for the attachment's creator when the page shows that creator's own
                // agenda.
                pj.Est_Consultable = true;
                pj.Bouton_Menu_est_visible = true;
                pj.Est_Supprimable = false;

                if (_rowRdv.id_user_agenda == this._oBag.UserInfo.Id_User)
                {
                    pj.Est_Supprimable = true;
                }
                else
                {
                    if (this._oBag.UserInfo.SuperUser)
                        pj.Est_Supprimable = true;
                    else
                    {
                        if (pj.Id_user_creation == this._oBag.UserInfo.Id_User && this._oBag.UserInfo.Id_User == this._Id_User_Page_Agenda)
                            pj.Est_Supprimable = true;
                    }
                }
            }
        }


        /// <summary> Contrôles de la saisie </summary>
        protected bool Saisie_Valider()
        {
            //——— 1 ——— Contrôles fonctionnels
            if (this.Modification_est_autorisee)
            {
                //——— Validation - Titre
                if (!this.m_Verifier_Titre())
                    return false;

                //——— Validation - Date
                if (!this.m_Verifier_Dates())
                    return false;
            }
            else
            {
                string erreur = this._oLocal.GetText(Asy.IdRes, "5231", "Modification impossible");
                this.MessageBox_Show_Error("b8eb3cc4", erreur);
                return false;
            }

            // Reached only when the user may modify, the title is not empty and the start is not
            // after the end. Each failure shows its own message and returns false.
            return true;
        }

        /// <summary> Enregistrer le rendez-vous </summary>
        public bool Saisie_Enregistrer(bool p_Confirmer)
        {
            string erreur = "";
            string message = "";
            // Visualisation and Sélection modes have nothing to save and report success.
            if (this.ModeSaisie == eModeSaisie.Visualisation || this.ModeSaisie == eModeSaisie.Sélection)
                return true;

            // Rights are checked here, before Saisie_Valider, so a user without rights gets this
            // message.
            if (!this.Modification_est_autorisee)
            {
                erreur = this._oLocal.GetText(Asy.IdRes, "4926", "Modification impossible");
                this.MessageBox_Show_Error("40a16de9", erreur);
                return false;
            }

            //——— 2 ——— Contrôles fonctionnels
            if (!this.Saisie_Valider())
                return false;

            //——— 3 ——— Formatage des données
            this.m_Updater_crmd_rdv();

            //——— 4 ——— Enregistrer
            bool resultat;
            // Creation inserts; any other mode updates. The model has already been copied into the
            // rows, so a No answer returns true without saving and leaves those changes pending in
            // the dataset.
            if (this.ModeSaisie == eModeSaisie.Creation)
            {
                if (p_Confirmer)
                {
                    erreur = this._oLocal.GetText(Asy.IdRes, "4481", "Confirmation");
                    message = this._oLocal.GetText(Asy.IdRes, "8414", "Voulez-vous valider la création du rendez-vous ''{0}'' ?", this._rowRdv.titre);
                    MessageBoxResult answer = this.MessageBox_Show(message, erreur, MessageBoxImage.Question, MessageBoxButton.YesNo, MessageBoxResult.No, MessageBoxOptions.None);
                    if (answer == MessageBoxResult.No)
                        return true;
                }

                resultat = this.m_Ajouter_Rendezvous();
            }
            else
            {
                // When neither the dataset nor the attachments changed, nothing is saved. The
                // no-change toast appears only for saves requested without confirmation.
                if (!CalreVo.Kernel.DatasetTools.HasChanges(this._dsDetailRdv))
                {
                    if (!this._SubVM_PJ.HasChanges)
                    {
                        if (!p_Confirmer)
                            this.Toaster_Send_Success(this._oLocal.GetText(Asy.IdRes, "38", "Pas de modification"), "");
                        return true;
                    }
                }

                if (p_Confirmer)
                {
                    erreur = this._oLocal.GetText(Asy.IdRes, "4926", "Modification impossible");
                    message = this._oLocal.GetText(Asy.IdRes, "7731", "Voulez-vous valider l'enregistrement du rendez-vous ''{0}'' ?", this._rowRdv.titre);
                    MessageBoxResult answer = this.MessageBox_Show(message, erreur, MessageBoxImage.Question, MessageBoxButton.YesNo, MessageBoxResult.No, MessageBoxOptions.None);
                    if (answer == MessageBoxResult.No)
                        return true;
                }

                resultat = this.m_Modifier_Rendezvous();
            }

            return resultat;
        }

        /// <summary> Supprimer le rendez-vous </summary>
        public bool Saisie_Supprimer()
        {
            //——— 1 ——— Controles
            if (!this.Suppression_est_autorisee)
            {
                // Without deletion rights, an error is shown and nothing is removed.
                string erreur = this._oLocal.GetText(Asy.IdRes, "3089", "Suppression impossible");
                this.MessageBox_Show_Error(
                    this._oLocal.GetText(Asy.IdRes, "7268", "Accueil du client lourd"), erreur);
                return false;
            }


            //——— 2 ——— Confirmation de suppression 
            string titre = this._oLocal.GetText(Asy.IdRes, "3089", "Suppression impossible");
            string message = this._oLocal.GetText(Asy.IdRes, "3175", "Souhaitez-vous vraiment supprimer le rendez-vous ''{0}'' ?", this._rowRdv.titre);

            // The question gains a line about losing the opportunity link. A No answer returns
            // false.
            message += System.Environment.NewLine + this._oLocal.GetText(Asy.IdRes, "8802", "Si ce rendez-vous est associé à un Opportunité, \nil ne sera plus associé.");

            if (this.MessageBox_Show(message, titre, MessageBoxImage.Exclamation, MessageBoxButton.YesNo, MessageBoxResult.No, MessageBoxOptions.None) == MessageBoxResult.No)
                return false;

            //——— 3 ——— Suppression 
            if (!this.m_Supprimer_Rendezvous(this._rowRdv.id_rdv))
                return false;

            // After deletion, the appointment rows are cleared and the screen returns to
            // visualisation, so _rowRdv is null until the next load.
            this.Saisie_Abandonner();
            return true;
        }

        /// <summary> Réactiver le rendez-vous </summary>
        public bool Saisie_Reactiver()
        {
            //——— 1 ——— Controles
            if (!this.Reactivation_est_autorisee)
            {
                // Without reactivation rights, only an error box is shown.
                string erreur = this._oLocal.GetText(Asy.IdRes, "6916", "Réactivation impossible");
                this.MessageBox_Show_Error(
                    this._oLocal.GetText(Asy.IdRes, "7268", "Accueil du client lourd"), erreur);
                return false;
            }

            //——— 2 ——— Confirmation de réactivation 
            string titre = this._oLocal.GetText(Asy.IdRes, "6916", "Réactivation impossible");
            string message = this._oLocal.GetText(Asy.IdRes, "7115", "Souhaitez-vous vraiment réactiver le rendez-vous ''{0}'' ?", this._rowRdv.titre);
            message += System.Environment.NewLine + this._oLocal.GetText(Asy.IdRes, "5322", "Il ne sera plus associé à une Opportunité.");

            if (this.MessageBox_Show(message, titre, MessageBoxImage.Exclamation, MessageBoxButton.YesNo, MessageBoxResult.No, MessageBoxOptions.None) == MessageBoxResult.No)
                return false;

            //——— 3 ——— Réactivation 
            if (!this.m_Reactiver_Rendezvous(this._rowRdv.id_rdv))
                return false;

            // Unlike deletion, reactivation keeps the loaded rows and the mode.
            return true;
        }

        /// <summary> Action "Abandonner une saisie" </summary>
        protected void Saisie_Abandonner()
        {
            // Only the appointment table is cleared here; participant and complement rows stay in
            // the dataset. Model_est_Charge is reset so the new-contact handler stops acting.
            this._rowRdv = null;
            this.ds_DetailRdv.crmd_rdv.Clear();
            this.Model_est_Charge = false;

            //——— 1 ——— Mode visualisation 
            this.Changer_ModeSaisie(eModeSaisie.Visualisation);
        }
        #endregion Actions


        #region Charges Metiers

        /// <summary>
        /// Used when the appointment is not an invitation. Participants come from the detail
        /// dataset's own participant rows.
        /// </summary>
        private void m_Charger_Detail_Par_Organisateur()
        {
            this.TypeRechListParticip = eTypeRechListParticip.Vue_Organisateur;

            //——— 1 ——— Initialisation
            this.Model.List_Particip.Clear();

            //——— 2 ——— Chargement des participants
            this.m_Charger_Detail_Particip_Par_Organisateur(ds_DetailRdv);
        }

        /// <summary>
        /// Participants of an invitation come from _dsListeRdvUid. With a known organiser row, its
        /// participant rows are used; otherwise each other same-uid appointment stands for one
        /// participant, its agenda owner.
        /// </summary>
        private void m_Charger_Detail_Par_Invitation()
        {
            var _list = this.Model.List_Particip;
            _list.Clear();

            dsRdv0.crmd_rdvRow rdv_orga = this._rowRdvOrga;
            if (rdv_orga == null)
            {
                this.m_Charger_Detail_Particip_Par_Invitation(_dsListeRdvUid);
                this.TypeRechListParticip = eTypeRechListParticip.Vue_Invite_Orga_Inconnu;
            }
            else
            {
                this.m_Charger_Detail_Particip_Par_Organisateur(_dsListeRdvUid);
                this.TypeRechListParticip = eTypeRechListParticip.Vue_Invite_Orga_Autre_User;
            }
        }


        private void m_Charger_Detail_Particip_Par_Organisateur(dsRdv0 p_ds)
        {
            dsPersonne.dtPersonneRow _p = null;

            // The agenda owner goes first only for an invitation with
            // Charger_Participant_User_Agenda set, and only when both its participant row and its
            // cached user exist.
            if (this._rowRdv.invitation && this.Charger_Participant_User_Agenda)
            {
                dsRdv0.crmd_rdv_participRow pr_user = p_ds.crmd_rdv_particip.FindBy_Id_User(this._rowRdv.id_user_agenda);
                _p = this._oBaseCliente.Cache.Get_User(this._rowRdv.id_user_agenda);
                if (pr_user is object && _p is object)
                    this.m_Ajouter_Item_Particip(pr_user, _p);
            }

            foreach (dsRdv0.crmd_rdv_participRow pr in p_ds.crmd_rdv_particip.Rows)
            {
                // The agenda owner is skipped in this loop, so the owner appears at most once in
                // the list.
                if (pr.id_user == this._rowRdv.id_user_agenda)
                    continue;

                // A user participant missing from the user cache is dropped. An external
                // participant is looked up by email and added even when unknown, with the
                // unknown-person defaults.
                if (pr.id_user > 0)
                {
                    _p = this._oBaseCliente.Cache.Get_User(pr.id_user);
                    if (_p is null)
                        continue;
                    this.m_Ajouter_Item_Particip(pr, _p);
                }
                else
                {
                    _p = this._oBaseCliente.Cache.Get_Contact_par_email(pr.email);
                    this.m_Ajouter_Item_Particip(pr, _p);
                }
            }
        }

        private void m_Charger_Detail_Particip_Par_Invitation(dsRdv0 p_ds)
        {
            dsPersonne.dtPersonneRow _p = null;

            // The owner is added from the loaded appointment itself, so its reply is the owner's
            // own reply.
            if (this.Charger_Participant_User_Agenda)
            {
                dsPersonne.dtPersonneRow _pu = this._oBaseCliente.Cache.Get_User(this._rowRdv.id_user_agenda);
                if (_pu is object)
                    this.m_Ajouter_Item_Particip(this._rowRdv, _pu);
            }

            // Each appointment other than the loaded one stands for its agenda owner; owners
            // missing from the user cache are skipped.
            foreach (dsRdv0.crmd_rdvRow pr in p_ds.crmd_rdv.Rows)
            {
                if (pr.id_rdv == this._rowRdv.id_rdv)
                    continue;

                _p = this._oBaseCliente.Cache.Get_User(pr.id_user_agenda);
                if (_p is null)
                    continue;

                this.m_Ajouter_Item_Particip(pr, _p);
            }
        }







        private modelDetailRdvParticip m_Get_Itm_Particip_External_Id(dsPersonne.dtPersonneRow p_row_personne)
        {
            // Matches by table and record id together, so the same id in the contact and user
            // tables stays distinct.
            return this.Model.List_Particip.FirstOrDefault(p => p.Id_table == p_row_personne.id_table && p.Id_enreg == p_row_personne.id_enreg);
        }

        private modelDetailRdvParticip m_Get_Itm_Particip_Id(int p_id_rdv_particip)
        {
            return this.Model.List_Particip.FirstOrDefault(p => p.Id_rdv_particip == p_id_rdv_particip);
        }

        private modelDetailRdvParticip m_Get_Itm_Particip_Email(string p_email)
        {
            // Matching trims and ignores case, and items without an email never match. A null
            // p_email throws at Trim.
            string email = p_email.Trim().ToLower();
            return this.Model.List_Particip.FirstOrDefault(p => p.Email?.Trim().ToLower() == email);
        }







        private void m_Ajouter_Item_Particip(dsRdv0.crmd_rdv_participRow p_row_particip, dsPersonne.dtPersonneRow p_row_personne)
        {
            //——— 1 ——— Création d'un item
            modelDetailRdvParticip item = new modelDetailRdvParticip();
            // Keeps the participant row id, which m_Updater_crmd_rdv_particip later uses to tell
            // existing rows from removed ones.
            item.Id_rdv_particip = p_row_particip.id_rdv_particip;
            if (p_row_personne == null)
            {
                this.m_Personne_Par_Defaut(ref item);
            }
            else
            {
                item.Est_Identifie = true;
                item.Id_table = p_row_personne.id_table;
                item.Id_enreg = p_row_personne.id_enreg;
                item.Nom_prenom = p_row_personne.nom_prenom;
                item.Image_personne = ReflexHelper.Get_Avatar_Defaut();
            }

            item.Email = p_row_particip.email;
            item.Reponse = (eReponseRdv)p_row_particip.reponse;
            // Only the item added to an empty list is flagged first; the removal methods re-flag
            // index 0 afterwards.
            item.IsFirstItem = Model.List_Particip.Count == 0 ? true : false;

            //——— Ajouter à la ComboBox -----» onglet  
            Model.List_Particip.Add(item);
        }

        private void m_Ajouter_Item_Particip(dsRdv0.crmd_rdvRow p_row_rdv, dsPersonne.dtPersonneRow p_row_personne)
        {
            //——— 1 ——— Création d'un item
            modelDetailRdvParticip item = new modelDetailRdvParticip();
            // The participant here is another appointment, so there is no participant row and the
            // id is -1. m_Updater_crmd_rdv_particip treats any id of 0 or less as an item that
            // needs a new row.
            item.Id_rdv_particip = -1;
            item.Est_Identifie = true;
            item.Id_table = p_row_personne.id_table;
            item.Id_enreg = p_row_personne.id_enreg;
            item.Nom_prenom = p_row_personne.nom_prenom;
            item.Image_personne = ReflexHelper.Get_Avatar_Defaut();

            item.Email = p_row_personne.email;
            item.Reponse = (eReponseRdv)p_row_rdv.reponse;
            item.IsFirstItem = Model.List_Particip.Count == 0 ? true : false;

            //——— Ajouter à la ComboBox -----» onglet  
            Model.List_Particip.Add(item);
        }


        /// <summary>
        /// Unknown person: ids of 0 and a localized placeholder name inside fixed wrapper strings.
        /// The caller sets the email and the reply.
        /// </summary>
        private void m_Personne_Par_Defaut(ref modelDetailRdvParticip p_Particip)
        {
            p_Particip.Est_Identifie = false;

            p_Particip.Id_table = 0;
            p_Particip.Id_enreg = 0;
            p_Particip.Nom_prenom = "8oMO/fLn0Yb8k+3w" + this._oLocal.GetText(Asy.IdRes, "6190", "Personne inconnu") + "5f1b2061";
            p_Particip.Image_personne = ReflexHelper.Get_Avatar_Defaut();
        }


        private void m_Ajouter_Participant(dsPersonne.dtPersonneRow p_row_personne, string p_mail_personne)
        {
            // Adds to List_Particip only; rows are created at save time. A person already listed
            // by table and record id is ignored without a message.
            modelDetailRdvParticip _Item_Part = this.m_Get_Itm_Particip_External_Id(p_row_personne);
            if (_Item_Part != null)
                return;

            //——— 1 ——— L'utilisateur de l'agenda n'est pas un participant
            int _ref_id_table = p_row_personne.id_table;
            if (_ref_id_table == (int)eSchemaTable.dt_user)
            {
                // The agenda owner is never added as a participant of its own appointment.
                if (p_row_personne.id_enreg == this._rowRdv.id_user_agenda)
                    return;
            }

            //——— 2 ——— Email
            if (string.IsNullOrWhiteSpace(p_mail_personne))
                p_mail_personne = p_row_personne.email;
            // The email is chosen in order: the given address, then email, then email2. For
            // example, an empty given address and an empty email with email2 set uses email2; all
            // three blank adds nothing.
            if (string.IsNullOrWhiteSpace(p_mail_personne))
                p_mail_personne = p_row_personne.email2;
            if (string.IsNullOrWhiteSpace(p_mail_personne))
                return;

            //——— 3 ——— Contrôle de doublon à l'aide de l'email
            modelDetailRdvParticip _doublon = this.m_Get_Itm_Particip_Email(p_mail_personne);
            // A duplicate email, compared trimmed and case-insensitive, shows an error naming the
            // address and adds nothing.
            if (_doublon != null)
            {
                string e = this._oLocal.GetText(Asy.IdRes, "3610", "Actions invalides");
                string t = this._oLocal.GetText(Asy.IdRes, "7268", "Accueil du client lourd", p_row_personne.nom_prenom) + "41816fcf" + System.Environment.NewLine;
                t += this._oLocal.GetText(Asy.IdRes, "3793", "L'email {0} est déjà inscrit dans la liste des participants.", p_mail_personne);

                this.MessageBox_Show_Error(t, e);
                return;
            }

            _doublon = new modelDetailRdvParticip();
            // id_enreg 0 marks a person with no record, who is added as unknown with just the
            // email. New items in both branches start awaiting a reply.
            if (p_row_personne.id_enreg == 0)
            {
                this.m_Personne_Par_Defaut(ref _doublon);

                _doublon.Email = p_mail_personne;
                _doublon.Reponse = eReponseRdv.AttenteReponses;

                _doublon.IsFirstItem = this.Model.List_Particip.Count == 0 ? true : false;
            }
            else
            {
                _doublon.Id_table = p_row_personne.id_table;
                _doublon.Id_enreg = p_row_personne.id_enreg;
                _doublon.Nom_prenom = p_row_personne.nom_prenom;
                _doublon.Email = p_mail_personne;
                _doublon.Image_personne = ReflexHelper.Get_Avatar_Defaut();
                _doublon.Reponse = eReponseRdv.AttenteReponses;
                _doublon.IsFirstItem = this.Model.List_Particip.Count == 0 ? true : false;

                _doublon.Est_Identifie = true;
            }

            //——— Ajouter à la ComboBox -----» onglet  
            this.Model.List_Particip.Add(_doublon);
        }

        private void m_Supprimer_Participant(dsPersonne.dtPersonneRow p_row_personne)
        {
            modelDetailRdvParticip itemagenda = this.m_Get_Itm_Particip_External_Id(p_row_personne);
            // If no item matches, the list is unchanged and only the first-item flag is refreshed.
            if (itemagenda != null)
                Model.List_Particip.Remove(itemagenda);

            if (Model.List_Particip.Count <= 0)
                return;

            // After a removal, index 0 is flagged first again; earlier flags on other items are
            // not cleared.
            Model.List_Particip[0].IsFirstItem = true;
        }

        private void m_Supprimer_Participant_By_Email(string p_email_personne)
        {
            modelDetailRdvParticip itemagenda = this.m_Get_Itm_Particip_Email(p_email_personne);
            if (itemagenda != null)
                Model.List_Particip.Remove(itemagenda);

            if (Model.List_Particip.Count <= 0)
                return;

            // Same re-flagging as the removal by person, after matching by email.
            Model.List_Particip[0].IsFirstItem = true;
        }
        #endregion Charges Metiers


        #region Updates Metiers

        private bool m_Verifier_Titre()
        {
            // Only null or empty titles are refused; a title made of spaces passes.
            if (string.IsNullOrEmpty(this.Model.Titre))
            {
                string erreur = this._oLocal.GetText(Asy.IdRes, "4618", "Titre incorrect");
                this.MessageBox_Show_Error(
                    this._oLocal.GetText(Asy.IdRes, "6415", "Le titre doit être renseigné."), erreur);
                return false;
            }
            return true;
        }

        private bool m_Verifier_Dates()
        {
            // Equal start and end pass: 10:00 to 10:00 is accepted, while 11:00 to 10:00 is
            // refused.
            if (this.Model.Date_debut > this.Model.Date_fin)
            {
                string erreur = this._oLocal.GetText(Asy.IdRes, "7825", "Erreur de date");
                this.MessageBox_Show_Error(
                    this._oLocal.GetText(Asy.IdRes, "3500", "Incohérence : La date-heure début est postérieure à la date-heure fin."), erreur);
                return false;
            }
            return true;
        }

        /// <summary>Recopie le modèle saisi dans le rendez-vous et ses participants avant l'enregistrement</summary>
        private void m_Updater_crmd_rdv()
        {
            // Null model texts become empty strings before they are written to the row.
            this._rowRdv.titre = this.Model.Titre ?? "";
            this._rowRdv.lieu = this.Model.Lieu ?? "";
            this._rowRdv.description = this.Model.Description ?? "";
            this._rowRdv.note = this.Model.Note ?? "";

            // The owner, family, company, opportunity and confirmation are copied from the model
            // as it stands.
            this._rowRdv.id_user_agenda = this.Model.Id_user_agenda;
            this._rowRdv.id_fam_rdv = this.Model.id_fam_rdv;
            this._rowRdv.id_societe = this.Model.id_Societe;
            this._rowRdv.id_opport = this.Model.id_Opport;
            this._rowRdv.confirme = this.Model.chk_Confirme;

            // The dates are copied as held by the model, which mapping filled straight from the
            // row.
            this._rowRdv.journee_entiere = this.Model.chk_Journee_entiere;
            this._rowRdv.date_debut = this.Model.Date_debut;
            this._rowRdv.date_fin = this.Model.Date_fin;
            this._rowRdv.timezone = this.Model.TimeZone ?? "";

            this._rowRdv.agenda_a_synchroniser = this.Model.chk_Agenda_a_synchroniser;

            // Le rendez-vous introuvable dans l'agenda externe y sera recréé : il perd son identifiant
            if (this.Model.chk_recreer_agenda_externe)
            {
                this._rowRdv.agenda_uid = "";
                this._rowRdv.sync_uid_non_trouve = false;
            }

            // Participants are reconciled last, after the appointment row itself has been updated.
            this.m_Updater_crmd_rdv_particip();
        }

        /// <summary>
        /// Reconciles the rows with List_Particip. Rows whose id is no longer listed are flagged
        /// annule instead of deleted, and items with Id_rdv_particip of 0 or less get a new row.
        /// </summary>
        private void m_Updater_crmd_rdv_particip()
        {
            //——— 1 ——— Participants retirés de la liste
            foreach (dsRdv0.crmd_rdv_participRow pr in this._dsDetailRdv.crmd_rdv_particip.Rows)
            {
                // This step runs before step 2 adds rows, so only rows loaded earlier are compared
                // with the list.
                modelDetailRdvParticip item = this.m_Get_Itm_Particip_Id(pr.id_rdv_particip);
                if (item is null)
                    pr.annule = true;
            }

            //——— 2 ——— Nouveaux participants
            foreach (modelDetailRdvParticip item in this.Model.List_Particip.Where(p => p.Id_rdv_particip <= 0))
            {
                // The new row takes the appointment's id_env and id_rdv. Only user participants
                // receive id_user, cast to short, so external participants are kept by email
                // alone.
                dsRdv0.crmd_rdv_participRow pr = this._dsDetailRdv.crmd_rdv_particip.AddNewRow(this._rowRdv.id_env);
                pr.id_rdv = this._rowRdv.id_rdv;
                pr.email = item.Email;
                if (item.Id_table != (int)eSchemaTable.dt_user)
                    continue;
                pr.id_user = (short)item.Id_enreg;
            }
        }


        /// <summary>
        /// Sends the appointment id on the VM_DetailRDV_Nouv_Contact context with table crmd_rdv.
        /// This instance's own handler ignores it, since it accepts only dt_contact_ou_prospect.
        /// </summary>
        private void m_Signaler_Modification(int p_id_rdv)
        {
            claMessengerSelection selection = new claMessengerSelection(eSchemaTable.Aucun, -1);
            selection.Id_Table = eSchemaTable.crmd_rdv;
            selection.ItemList.Add(p_id_rdv, "", false);
            Messenger.Default.Send(selection, eMessengerContext.VM_DetailRDV_Nouv_Contact);
        }

        /// <summary>
        /// Requests invitation sending for the given appointment id on the
        /// Request_Send_Invitation_Rdv context.
        /// </summary>
        private void m_Envoyer_Invitation(int p_id_rdv)
        {
            claMessengerSelection selection = new claMessengerSelection(eSchemaTable.Aucun, -1);
            selection.Id_Table = eSchemaTable.crmd_rdv;
            selection.ItemList.Add(p_id_rdv, "", false);
            Messenger.Default.Send(selection, eMessengerContext.Request_Send_Invitation_Rdv);
        }

        /// <summary>
        /// Records the consultation date through the service, then broadcasts Rdv_Consulte with
        /// Checked set. It is called from m_Charger_Rendezvous, so opening and duplicating record a
        /// consultation, while tooltips and new appointments do not.
        /// </summary>
        private void m_Signaler_Consultation(int p_id_rdv)
        {
            this._oAppRdv.Update_Date_consultation(p_id_rdv);

            claMessengerSelection selection = new claMessengerSelection(eSchemaTable.Aucun, -1);
            selection.Id_Table = eSchemaTable.crmd_rdv;
            selection.Checked = true;
            selection.ItemList.Add(p_id_rdv, "", false);
            Messenger.Default.Send(selection, eMessengerContext.Rdv_Consulte);
        }

        #endregion Updates Metiers


    }
}
