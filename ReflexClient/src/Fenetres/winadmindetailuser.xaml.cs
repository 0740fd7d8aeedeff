/*
 * Code-behind for the window where an administrator creates, opens or duplicates a user account
 * and edits its identity, rights, CRM and cube permissions and agenda and opportunity groups. The
 * constructor builds a VM_AdminDetailUser, subscribes to its events, makes it the DataContext,
 * then caps text lengths and fills localised captions. Charger must then be called with the
 * requested action: it builds the cube grid, binds the two group slot lists and dispatches to the
 * matching view-model action. The slot lists and the view model exchange selections through the
 * Model_Charge, Model_ReAffiche and Demande_Listes_Partage events. OK runs the password and email
 * checks in order before asking the view model to save.
 */
namespace ReflexClient.Fenetres
{
    using Asy = ReflexClient.Asy;
    using Controles;
    using Common;
    using System;
    using System.Windows;
    using System.Windows.Controls;
    using CalreVo.Kernel;
    using CalreVo.Wpf;
    using AppLayer;
    using ViewModels;
    using ReflexClient;
    using System.Windows.Threading;
    using Microsoft.Win32;
    using System.Windows.Input;

    public partial class WinAdminDetailUser : WindowBase
    {
        /// <summary>
        /// Owned by this window: created in the constructor and used as DataContext, so every
        /// binding and action goes through this instance.
        /// </summary>
        private VM_AdminDetailUser _oVM;

        protected claSoundex _oSoundex;
        protected bool _flag_Afficher_rang;

        /// <summary>
        /// Marker text put into the password box when an existing user is opened;
        /// Controler_Password reads it back as "password unchanged", and it is refused as a new
        /// password.
        /// </summary>
        private const string c_xxxxx = "xxxxx"; // Ne pas traduire ! 

        // ===============================================================================
        //  Creation
        // ===============================================================================
        public WinAdminDetailUser(Common.claBag p_oBag, AppLayer.ClaAppLayer p_oBaseCliente)
            : base(p_oBag, p_oBaseCliente)
        {
            // Must run first, because the named controls used below (txt_Login, lbl_*,
            // bar_boutons…) are only assigned by InitializeComponent.
            InitializeComponent();

            _oSoundex = new claSoundex();
            _oVM = new VM_AdminDetailUser(_oBag, _oBaseCliente);
            this.DialogService_Abonner(_oVM);
            // The handlers are attached before Initialiser runs, so any of these events that
            // Initialiser raises already reaches this window.
            _oVM.Demande_Listes_Partage += new CalreVo.Wpf.RequestEventHandler(_oVM_Demande_Listes_Partage);
            _oVM.Model_Charge += new EventHandler(_oVM_Model_Charge);
            _oVM.Model_ReAffiche += new EventHandler(_oVM_Model_ReAffiche);
            _oVM.Initialiser();

            // Set after Initialiser so the bindings pick up the view model in its initialised
            // state.
            DataContext = _oVM;

            Initialiser_shortcuts();
            Initialiser_aff_liens();
        }

        // ===============================================================================
        //  Initialiser les shortcuts
        // ===============================================================================
        private void Initialiser_shortcuts()
        {
            // Each text box is capped at the MaxLength of its crmp_user column in the view model's
            // dataset, so the user cannot type more than the column can store.
            txt_Login.MaxLength = _oVM.ds_DetailUser.crmp_user.loginColumn.MaxLength;
            txt_Nom.MaxLength = _oVM.ds_DetailUser.crmp_user.nomColumn.MaxLength;
            txt_Prenom.MaxLength = _oVM.ds_DetailUser.crmp_user.prenomColumn.MaxLength;
            txt_Email.MaxLength = _oVM.ds_DetailUser.crmp_user.emailColumn.MaxLength;
            txt_Telephone.MaxLength = _oVM.ds_DetailUser.crmp_user.telephoneColumn.MaxLength;
        }

        // ===============================================================================
        //  Initialiser les libellés
        // ===============================================================================
        private void Initialiser_aff_liens()
        {
            // Captions come from the localisation service for Asy.IdRes; field labels get " :"
            // appended, while separators, check boxes and expander headers are used as returned.
            sep_Id.Text = _oLocal.GetText(Asy.IdRes, "Ident. utilisateur", "Ident._utilisateur_Typage_1");
            lbl_Login.Text = _oLocal.GetText(Asy.IdRes, "Déf001", "Login_Typage_1") + " :";
            lbl_Password.Text = _oLocal.GetText(Asy.IdRes, "Déf002", "Password_Typage_1") + " :";
            lbl_Password_Confirm.Text = _oLocal.GetText(Asy.IdRes, "Déf003", "Password_Confirm_Typage_1") + " :";
            lbl_Nom.Text = _oLocal.GetText(Asy.IdRes, "Déf004", "Nom_Typage_1") + " :";
            lbl_Prenom.Text = _oLocal.GetText(Asy.IdRes, "Déf005", "Prenom_Typage_1") + " :";
            lbl_Email.Text = _oLocal.GetText(Asy.IdRes, "Déf006", "Email_Typage_1") + " :";
            lbl_Telephone.Text = _oLocal.GetText(Asy.IdRes, "Déf007", "Tel._Typage_1") + " :";

            sep_Habilitation.Text = _oLocal.GetText(Asy.IdRes, "Droits particuliers", "Droits_particuliers_Typage_1");
            lbl_Env.Text = _oLocal.GetText(Asy.IdRes, "Déf008", "Environnement_Typage_1") + " :";
            lbl_Profil.Text = _oLocal.GetText(Asy.IdRes, "Déf230", "Profil_Typage_1") + " :";
            chk_super_user.Content = _oLocal.GetText(Asy.IdRes, "Déf231", "Super_Utilisateur_Typage_1");
            chk_admin_user.Content = _oLocal.GetText(Asy.IdRes, "Déf232", "Admin_des_utilisateurs_Typage_1");
            chk_admin_param.Content = _oLocal.GetText(Asy.IdRes, "Déf233", "Admin_des_paramètres_Typage_1");

            exp_crm.Header = _oLocal.GetText(Asy.IdRes, "Déf234", "Restrictions_d'accès_CRM_Typage_1");
            sep_rest_CRM_commercial.Text = _oLocal.GetText(Asy.IdRes, "Déf235", "Commercial_courant_Typage_1");
            lbl_Commercial.Text = _oLocal.GetText(Asy.IdRes, "Déf236", "Commercial_Typage_1") + " :";
            chk_Mes_societes.Content = _oLocal.GetText(Asy.IdRes, "VIE30", "les_clients");
            sep_rest_CRM_complement.Text = _oLocal.GetText(Asy.IdRes, "Déf237", "Complément_(Exemplia)_Typage_1");
            lbl_rest_Societe.Text = _oLocal.GetText(Asy.IdRes, "Déf012", "Société_Typage_1") + " :";
            lbl_rest_Etablis.Text = _oLocal.GetText(Asy.IdRes, "Déf013", "Etablissement_Typage_1") + " :";
            sep_hab_CRM.Text = _oLocal.GetText(Asy.IdRes, "Déf238", "Habilitation_Typage_1");
            chk_CRM_modif_enr.Content = _oLocal.GetText(Asy.IdRes, "Déf239", "Modification_libre_des_enregistrements_crées_par_d'autres_utilisateurs_Typage_1");
            chk_CRM_voir_enr_annules.Content = _oLocal.GetText(Asy.IdRes, "Déf240", "Afficher_les_enregistrements_annulés_Typage_1");
            chk_CRM_reactiver_enr_annules.Content = _oLocal.GetText(Asy.IdRes, "Déf241", "Réactiver_les_enregistrements_annulés_Typage_1");

            sep_Agenda.Text = _oLocal.GetText(Asy.IdRes, "Déf020", "Agenda_Typage_1");
            lbl_desc_Agenda.Text = _oLocal.GetText(Asy.IdRes, "Déf242", "Groupe(s)_des_utilisateurs_dans_l'agenda_:_Typage_1") + " :";
            lbl_Voir_Agenda_Modif.Text = "";

            sep_Opport.Text = _oLocal.GetText(Asy.IdRes, "VIE31", "Opportunités");
            lbl_Voir_Opport.Text = _oLocal.GetText(Asy.IdRes, "Déf335", "Groupe(s)_des_utilisateurs_dans_les_opportunités_:_Typage_1") + " :";

            exp_cubes.Header = _oLocal.GetText(Asy.IdRes, "Déf337", "Cubes_Typage_1");
            sep_rest_Cubes.Text = _oLocal.GetText(Asy.IdRes, "Déf338", "Autorisations_spécifiques_Typage_1");
            sep_hab_Cubes.Text = _oLocal.GetText(Asy.IdRes, "Déf238", "Habilitation_Typage_1");
            chk_admin_cubes.Content = _oLocal.GetText(Asy.IdRes, "Déf339", "Administration_des_cubes_Typage_1");
            chk_modif_cubes.Content = _oLocal.GetText(Asy.IdRes, "Déf340", "Modification_de_la_grille_de_données_des_cubes_Typage_1");
            chk_synchro_sources_conso_cubes.Content = _oLocal.GetText(Asy.IdRes, "Déf341", "Synchronisation_des_sources_de_consolidation_des_cubes_Typage_1");

            chk_actif.Content = _oLocal.GetText(Asy.IdRes, "Déf342", "Actif_dans_Reflex_Typage_1");

            bar_boutons.btn_OK.Content = _oLocal.GetText(Asy.IdRes, "Déf040", "Ok_Typage_1");
            bar_boutons.btn_Cancel.Content = _oLocal.GetText(Asy.IdRes, "Déf045", "Annuler_Typage_1");
        }

        public void Charger(ActionRequestEventArgs e)
        {
            // Columns are cleared and rebuilt here, so calling Charger again does not duplicate
            // them.
            Initialiser_Grid();

            // Both slot lists are bound to their group datasets before the user is loaded, so the
            // Model_Charge handler can fill them; only the opportunity list shows the User_NR
            // element.
            lst_slots_Voir_Agenda.Initialiser(_oBag, true, _oVM.ds_ListeGroupeUser_Agenda);
            lst_slots_Voir_Opport.Initialiser(_oBag, true, _oVM.ds_ListeGroupeUser_Opport);
            lst_slots_Voir_Agenda.User_NR_Visible = false;
            lst_slots_Voir_Opport.User_NR_Visible = true;

            // Set after the columns exist, so the rows are shown through the three columns defined
            // in Initialiser_Grid.
            _Grid.ItemsSource = _oVM.dv_ListeCube;

            // Any other action value leaves the window without a loaded user.
            switch (e.Action)
            {
                case eActionRequest.NouveauUser:
                    _oVM.Action_Nouveau_Utilisateur();
                    break;

                case eActionRequest.OuvrirUser:
                    _oVM.Action_Ouvrir_Utilisateur(e.Id_Selected);
                    // The marker makes the password box look filled; unless the user retypes it
                    // and the confirmation, Controler_Password keeps the stored password.
                    this.txt_Password.Password = c_xxxxx;
                    break;

                case eActionRequest.DupliquerUser:
                    _oVM.Action_Dupliquer_Utilisateur(e.Id_Selected);
                    break;
            }
        }

        #region Initialiser_Grid

        private void Initialiser_Grid()
        {
            _Grid.Columns.Clear();

            // The name column is read-only; the check and label columns are template columns whose
            // cell templates are resources keyed by the column names. TryFindResource returns null
            // when the key is missing, which leaves that column without a template.
            DataGridColumn col_3 = _Grid.AddTextColumn(VM_AdminDetailUser.ColNom);
            col_3.Width = new DataGridLength(50, DataGridLengthUnitType.Auto);
            col_3.IsReadOnly = true;

            // Colonne check
            DataGridColumn col = _Grid.AddTemplateColumn(VM_AdminDetailUser.ColCheck);
            col.Header = _oLocal.GetText(Asy.IdRes, "Déf171", "Autoriser_Typage_1");
            col.Width = new DataGridLength(50, DataGridLengthUnitType.Auto);
            ((CalreVo.Wpf.vswDataGridTemplateColumn)col).CellTemplate = (DataTemplate)_Grid.TryFindResource(VM_AdminDetailUser.ColCheck);

            // Colonne description
            col = _Grid.AddTemplateColumn(VM_AdminDetailUser.ColLibelle);
            col.Header = _oLocal.GetText(Asy.IdRes, "Déf243", "Libellé_Typage_1");
            col.Width = new DataGridLength(50, DataGridLengthUnitType.Auto);
            ((CalreVo.Wpf.vswDataGridTemplateColumn)col).CellTemplate = (DataTemplate)_Grid.TryFindResource(VM_AdminDetailUser.ColLibelle);
        }

        #endregion Initialiser_Grid

        /// <summary>
        /// Unlike Model_Charge, this handler first rebinds both lists to their datasets, in case
        /// the view model replaced them, and then reloads the user's selections into them.
        /// </summary>
        private void _oVM_Model_ReAffiche(object sender, EventArgs e)
        {
            lst_slots_Voir_Agenda.Initialiser(_oBag, true, _oVM.ds_ListeGroupeUser_Agenda);
            lst_slots_Voir_Opport.Initialiser(_oBag, true, _oVM.ds_ListeGroupeUser_Opport);
            lst_slots_Voir_Agenda.Charger(_oVM.Model.id_user, _oVM.list_users_agenda);
            lst_slots_Voir_Opport.Charger(_oVM.Model.id_user, _oVM.list_users_opport);
        }

        /// <summary>
        /// Pushes the loaded user's id and the group selections held by the view model into both
        /// slot lists.
        /// </summary>
        private void _oVM_Model_Charge(object sender, EventArgs e)
        {
            lst_slots_Voir_Agenda.Charger(_oVM.Model.id_user, _oVM.list_users_agenda);
            lst_slots_Voir_Opport.Charger(_oVM.Model.id_user, _oVM.list_users_opport);
        }

        /// <summary>
        /// Answers the view model's request by copying the current selections out of the slot lists
        /// into its lists; Completed = true tells the requester the lists are now up to date.
        /// </summary>
        private void _oVM_Demande_Listes_Partage(object sender, CalreVo.Wpf.RequestEventArgs e)
        {
            _oVM.list_users_agenda = lst_slots_Voir_Agenda.Decharger();
            _oVM.list_users_opport = lst_slots_Voir_Opport.Decharger();
            e.Completed = true;
        }

        private void this__SizeChanged(object sender, SizeChangedEventArgs e)
        {
            Recadrer();
        }

        private void cbo_Env_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // Selection changes fired while the window is still loading its combos are ignored, so
            // the view model only reacts to changes made once initialisation is over.
            if (this._Fenetre_est_Initialisee == false)
                return;

            _oVM.Action_Changer_Environnement();
        }

        private void cbo_Profil_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            if (this._Fenetre_est_Initialisee == false)
                return;

            _oVM.Action_Changer_Profil();
        }

        private void cbo_Commercial_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            if (this._Fenetre_est_Initialisee == false)
                return;

            _oVM.Action_Changer_Commercial();
        }

        /// <summary>
        /// Order matters: the password check writes Model.Password before saving, and each failed
        /// check returns early with focus on the faulty field. The window closes with DialogResult
        /// true only when Saisie_Enregistrer reports success; otherwise it stays open for
        /// correction.
        /// </summary>
        private void btn_OK_Click(object sender, RoutedEventArgs e)
        {
            if (Controler_Password() == false)
                return;

            if (Controler_Courriel() == false)
                return;

            if (_oVM.Saisie_Enregistrer(false))
            {
                this.DialogResult = true;
                this.Close();
            }
        }

        /// <summary>
        /// Returns true without touching Model.Password in two cases: in Modification mode when the
        /// box holds the marker or is empty and the confirmation is empty, and in any mode other
        /// than Modification or Creation. Creation, or a Modification where something was typed,
        /// must pass every check below.
        /// </summary>
        private bool Controler_Password()
        {
            // - On s'occupe ici des mots de passes.
            //   Si changement, et le nouveau mot de passe fait moins de 3 caractères, 
            //   on force la saisie.
            //   Si pas de saisie chez l'utilisateur, on retient "xxxxx" comme étant 
            //   aucun changement.
            ////////////////////////////////////////////////////////////////////////
            if (this._oVM.ModeSaisie == eModeSaisie.Modification)
            {
                if ((txt_Password.Password == c_xxxxx || txt_Password.Password.Length == 0) && txt_Password_Confirm.Password.Length == 0)
                    return true;
            }
            else if (this._oVM.ModeSaisie != eModeSaisie.Creation)
            {
                return true;
            }

            // A new password must be 3 to 10 characters long and differ from the marker. For
            // example, "ab" and an 11-character entry are both rejected. In Modification mode, the
            // marker with a non-empty confirmation also ends up here and is rejected.
            if (txt_Password.Password == c_xxxxx || txt_Password.Password.Length < 3 || txt_Password.Password.Length > 10)
            {
                ReflexAvertissementUtilisateur(_oLocal.GetText(Asy.IdRes, "Déf187", "Vous_devez_obligatoirement_saisir_un_mot_de_passe_sécurisé_(3_caractères_minimums)"), "");
                txt_Password.Focus();

                return false;
            }
            if (txt_Password_Confirm.Password.Length == 0)
            {
                ReflexAvertissementUtilisateur(_oLocal.GetText(Asy.IdRes, "Déf186", "Vous_devez_obligatoirement_saisir_un_mot_de_passe_et_le_confirmer"), "");
                txt_Password_Confirm.Focus();

                return false;
            }
            // Si les mots de passe ne sont pas identiques
            if (txt_Password.Password != txt_Password_Confirm.Password)
            {
                ReflexAvertissementUtilisateur(_oLocal.GetText(Asy.IdRes, "Déf188", "Les_mots_de_passe_ne_correspondent_pas"), "");
                txt_Password_Confirm.Focus();

                return false;
            }
            // Reached only after every check passes; this is the only point where the typed
            // password is handed to the model.
            _oVM.Model.Password = txt_Password.Password;

            return true;
        }

        /// <summary>
        /// Email is optional: an empty or whitespace-only entry passes, and only a non-blank entry
        /// must pass StringTools.Est_Adresse_Email.
        /// </summary>
        private bool Controler_Courriel()
        {
            if (string.IsNullOrWhiteSpace(txt_Email.Text))
                return true;

            if (StringTools.Est_Adresse_Email(txt_Email.Text) == false)
            {
                ReflexAvertissementUtilisateur(_oLocal.GetText(Asy.IdRes, "Déf189", "L'adresse_email_que_vous_avez_saisi_ne_semble_pas_valide"), "");
                txt_Email.Focus();
                return false;
            }
            return true;
        }

        /// <summary>
        /// When focus leaves the grid for an element whose parent is not a DataGridCell, the cell
        /// selection is cleared. If there is no focused Control in the window's focus scope, or it
        /// has no parent, the selection is kept.
        /// </summary>
        private void _Grid_LostFocus(object sender, RoutedEventArgs e)
        {
            Control c = FocusManager.GetFocusedElement(this) as Control;
            if (c == null || c.Parent == null)
                return;

            if (c.Parent.GetType() != typeof(DataGridCell))
                _Grid.SelectedCells.Clear();
        }
    }
}
