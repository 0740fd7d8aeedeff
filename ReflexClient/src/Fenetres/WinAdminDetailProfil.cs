/*
 * Window for creating, viewing or duplicating one profile, with its data and saving handled by a
 * VM_AdminDetailProfil view model that is also its data context. The constructor builds and
 * initialises the view model, then fills the control texts from localized resource keys. Charger
 * is called afterwards to choose between a new, an opened or a duplicated profile. Whenever the
 * view model raises RefreshChkEnable, or the name box gets focus after construction, six routines
 * enable or disable each group of source checkboxes according to its creation flag and clear the
 * flags of a disabled group. OK saves through the view model and closes the window only when the
 * save succeeds.
 */
using ReflexClient.AppLayer;
using ReflexClient.Common;
using ReflexClient.ViewModels;
using System;
using System.Windows;

namespace ReflexClient.Fenetres
{
    public partial class WinAdminDetailProfil : WindowBase 
    {

        #region VARIABLES

        /// <summary>
        /// View model created in the constructor; every handler reads its Model, so none of them
        /// may run before it is assigned.
        /// </summary>
        VM_AdminDetailProfil _oVM;
        /// <summary>
        /// Set to true only as the constructor's last step, so the focus handler skips the checkbox
        /// refresh while the window is still being built.
        /// </summary>
        bool _WinLoaded = false;

        #endregion VARIABLES



        // Texte donné à côté des clés des libellés : il n'est pas dans les sources, GetText montre la clé.
        private const string LibCommun = Asy.Valeur;

        #region CONSTRUCTOR
        /// <summary>
        ///<para>Constructeur de la classe <see cref="WinAdminDetailProfil"/>.</para>
        /// </summary>
        public WinAdminDetailProfil(claBag p_oBag, ClaAppLayer p_oBaseCliente)
            : base(p_oBag, p_oBaseCliente)
        {
            // Must run first: every named control used below is created by the XAML load.
            InitializeComponent();

            _oVM = new VM_AdminDetailProfil(_oBag, _oBaseCliente);

            // Subscribed before Initialiser so that any dialog the view model asks for during
            // initialisation already has a window to show on.
            this.DialogService_Abonner(_oVM);

            // Attached before Initialiser, so if initialisation raises RefreshChkEnable the
            // checkbox states are already brought into line with the loaded flags.
            _oVM.RefreshChkEnable += this.RefreshChkEnable;

            _oVM.Initialiser();

            // The data context is set after initialisation, so the bindings first read the view
            // model once it is filled.
            this.DataContext = _oVM;

            // Length limit and image come before the texts; neither depends on the other, but both
            // need InitializeComponent and the view model.
            PreChargerLibelle();
            ChargerLibelle();

            _WinLoaded = true;
        }
        
        #endregion CONSTRUCTOR



        #region METHODS

        private void PreChargerLibelle()
        {
            // Caps typed input at the length of the lib_profil column of the view model's dataset,
            // so a name cannot be longer than the column allows.
            txt_nom_profil.MaxLength = _oVM.ds_DetailProfil.crmp_profil.lib_profilColumn.MaxLength;

            // Relative pack URI: the icon is read from the resources built into the ReflexClient
            // assembly, not from a file on disk.
            System.Windows.Media.Imaging.BitmapImage bmp = new System.Windows.Media.Imaging.BitmapImage(new System.Uri("/ReflexClient;component/images/fleche_mini.ico", UriKind.Relative));
            img_fleche.Source = bmp;
        }

        private void ChargerLibelle()
        {

            // Each text is looked up by key in the Asy.IdRes resources, with LibCommun passed next
            // to the key; the empty array means the text has no values to insert.
            lbl_nom_profil.Content = _oLocal.GetText(Asy.IdRes, "fe_nom_profil", LibCommun, new string[] { });

            sep_action_type_soc.Text = _oLocal.GetText(Asy.IdRes, "fe_action_type_soc", LibCommun, new string[] { });
            lbl_role_suspect.Content = _oLocal.GetText(Asy.IdRes, "struct_04_suspect", LibCommun, new string[] { });
            lbl_role_prospect.Content = _oLocal.GetText(Asy.IdRes, "struct_05_prospect", LibCommun, new string[] { });
            lbl_role_client.Content = _oLocal.GetText(Asy.IdRes, "struct_06_client", LibCommun, new string[] { });
            lbl_role_fournisseur.Content = _oLocal.GetText(Asy.IdRes, "struct_07_fournisseur", LibCommun, new string[] { });
            lbl_role_concurrent.Content = _oLocal.GetText(Asy.IdRes, "struct_08_concurrent", LibCommun, new string[] { });
            lbl_action_prospect.Content = _oLocal.GetText(Asy.IdRes, "fe_passage_en_prospect", LibCommun, new string[] { });
            lbl_action_client.Content = _oLocal.GetText(Asy.IdRes, "fe_passage_en_client", LibCommun, new string[] { });
            lbl_action_fournisseur.Content = _oLocal.GetText(Asy.IdRes, "fe_passage_en_fournisseur", LibCommun, new string[] { });
            lbl_action_concurrent.Content = _oLocal.GetText(Asy.IdRes, "fe_passage_en_concurrent", LibCommun, new string[] { });
            lbl_action_creation.Content = _oLocal.GetText(Asy.IdRes, "fe_creation_nouvelle_soc", LibCommun, new string[] { });
            lbl_role_partenaire.Content = _oLocal.GetText(Asy.IdRes, "struct_09_partenaire", LibCommun, new string[] { });
            lbl_action_partenaire.Content = _oLocal.GetText(Asy.IdRes, "fe_passage_en_partenaire", LibCommun, new string[] { });
            lbl_action_sai_code_erp.Content = _oLocal.GetText(Asy.IdRes, "actiontypesoc_04_sai_code_erp_UI", LibCommun, new string[] { });
            lbl_action_suppr_soc.Content = _oLocal.GetText(Asy.IdRes, "fe_suppr_definitive_soc", LibCommun, new string[] { });
            lbl_action_suppr_contact.Content = _oLocal.GetText(Asy.IdRes, "fe_suppr_definitive_contact", LibCommun, new string[] { });
            lbl_action_suspect.Content = _oLocal.GetText(Asy.IdRes, "fe_passage_en_suspect", LibCommun, new string[] { });
            lbl_transformation.Content = _oLocal.GetText(Asy.IdRes, "fe_transformation", LibCommun, new string[] { });

            chk_crm_active.Content = _oLocal.GetText(Asy.IdRes, "fe_affiche_crm", LibCommun, new string[] { });
            exp_crm.Header = _oLocal.GetText(Asy.IdRes, "fe_config_crm", LibCommun, new string[] { });

            sep_restrict_aff.Text = _oLocal.GetText(Asy.IdRes, "fe_restric_aff", LibCommun, new string[] { });
            chk_crm_masquer_opport.Content = _oLocal.GetText(Asy.IdRes, "struct_16_nb_opport_suspect", LibCommun, new string[] { });

            chk_profil_actif.Content = _oLocal.GetText(Asy.IdRes, "fe_profil_actif", LibCommun, new string[] { });

            btn_habilit_champ.Content = _oLocal.GetText(Asy.IdRes, "opt_detail_habilit", LibCommun, new string[] { });

            // The OK and Cancel buttons belong to the bar_boutons control, so their captions are
            // set through it rather than through fields of this window.
            bar_boutons.btn_OK.Content = _oLocal.GetText(Asy.IdRes, "fe_valider", LibCommun, new string[] { });
            bar_boutons.btn_Cancel.Content = _oLocal.GetText(Asy.IdRes, "fe_bouton_fermer_maj", LibCommun, new string[] { });
        }

        /// <summary>
        /// Call after construction with the action asked for; the Id_Selected of the arguments is
        /// used only for opening and duplicating, and any other action leaves the view model as
        /// Initialiser left it.
        /// </summary>
        public void Charger(ActionRequestEventArgs e)
        {
            switch (e.Action)
            {
                case eActionRequest.NewElement:

                    _oVM.Action_Nouveau_Profil();
                    // Hidden for a new profile; only the open and duplicate cases keep their own
                    // handling of this button, and opening leaves it as the XAML defines it.
                    btn_habilit_champ.Visibility = Visibility.Collapsed;

                    break;

                case eActionRequest.DisplaySelectedElement:

                    _oVM.Action_Ouvrir_Profil(e.Id_Selected);

                    break;

                case eActionRequest.DuplicateSelectedElement:

                    _oVM.Action_Dupliquer_Profil(e.Id_Selected);
                    // Hidden as for a new profile, so the field permissions window is only
                    // reachable from a profile opened with its own id.
                    btn_habilit_champ.Visibility = Visibility.Collapsed;
                    break;

                default:

                    break;
            }
        }

        /// <summary>
        /// Sender and arguments are ignored, which is why the focus handler can call this directly
        /// with null; each of the six calls handles one target group and none depends on another's
        /// result.
        /// </summary>
        void RefreshChkEnable(object sender, CalreVo.Wpf.RequestEventArgs e)
        {
            RefreshChkCreateSuspect();
            RefreshChkCreateProspect();
            RefreshChkCreateClient();
            RefreshChkCreateFournisseur();
            RefreshChkCreateConcurrent();
            RefreshChkCreatePartenaire();
        }
        
        /// <summary>
        /// Pattern shared by the six refresh routines: the creation flag of one target group
        /// decides whether its ERP checkbox and the checkboxes of the five other groups can be
        /// used. For example, with chk_crea_Client false, the six Client source boxes become
        /// disabled and their six model flags are set to false.
        /// </summary>
        private void RefreshChkCreateClient()
        {
            if (_oVM.Model.chk_crea_Client == true)
            {
                // Rend actif les 'categories sources'
                chk_erp_Client.IsEnabled = true;
                chk_Suspect_Client.IsEnabled = true;
                chk_Prospect_Client.IsEnabled = true;
                chk_Fournisseur_Client.IsEnabled = true;
                chk_Concurrent_Client.IsEnabled = true;
                chk_Partenaire_Client.IsEnabled = true;
            }
            else
            {
                // Rend inactif les 'categories sources'
                chk_erp_Client.IsEnabled = false;

                chk_Suspect_Client.IsEnabled = false;
                chk_Prospect_Client.IsEnabled = false;
                chk_Fournisseur_Client.IsEnabled = false;
                chk_Concurrent_Client.IsEnabled = false;
                chk_Partenaire_Client.IsEnabled = false;

                // Réinit.... des coches des chk_crea
                _oVM.Model.chk_erp_Client = false;
                
                _oVM.Model.chk_Suspect_Client = false;
                _oVM.Model.chk_Prospect_Client = false;
                _oVM.Model.chk_Fournisseur_Client = false;
                _oVM.Model.chk_Concurrent_Client = false;
                _oVM.Model.chk_Partenaire_Client = false;
            }



        }

        /// <summary>
        /// Same rule as for clients, applied to the Concurrent group; its five role sources are
        /// Suspect, Prospect, Fournisseur, Client and Partenaire.
        /// </summary>
        private void RefreshChkCreateConcurrent()
        {
            if (_oVM.Model.chk_crea_Concurrent == true)
            {
                // Rend actif les 'categories sources'
                chk_erp_Concurrent.IsEnabled = true;
                chk_Suspect_Concurrent.IsEnabled = true;
                chk_Prospect_Concurrent.IsEnabled = true;
                chk_Fournisseur_Concurrent.IsEnabled = true;
                chk_Client_Concurrent.IsEnabled = true;
                chk_Partenaire_Concurrent.IsEnabled = true;

            }
            else
            {
                // Rend inactif les 'categories sources'
                chk_erp_Concurrent.IsEnabled = false;
                chk_Suspect_Concurrent.IsEnabled = false;
                chk_Prospect_Concurrent.IsEnabled = false;
                chk_Fournisseur_Concurrent.IsEnabled = false;
                chk_Client_Concurrent.IsEnabled = false;
                chk_Partenaire_Concurrent.IsEnabled = false;

                // Réinit.... des coches des chk_crea
                _oVM.Model.chk_erp_Concurrent = false;
                _oVM.Model.chk_Suspect_Concurrent = false;
                _oVM.Model.chk_Prospect_Concurrent = false;
                _oVM.Model.chk_Fournisseur_Concurrent = false;
                _oVM.Model.chk_Client_Concurrent = false;
                _oVM.Model.chk_Partenaire_Concurrent = false;

            }



        }


        /// <summary>
        /// Same rule for the Fournisseur group, whose role sources are every other group except
        /// Fournisseur itself.
        /// </summary>
        private void RefreshChkCreateFournisseur()
        {
            if (_oVM.Model.chk_crea_Fournisseur == true)
            {
                // Rend actif les 'categories sources'
                chk_erp_Fournisseur.IsEnabled = true;
                chk_Suspect_Fournisseur.IsEnabled = true;
                chk_Prospect_Fournisseur.IsEnabled = true;
                chk_Concurrent_Fournisseur.IsEnabled = true;
                chk_Client_Fournisseur.IsEnabled = true;
                chk_Partenaire_Fournisseur.IsEnabled = true;

            }
            else
            {
                // Rend inactif les 'categories sources'
                chk_erp_Fournisseur.IsEnabled = false;
                chk_Suspect_Fournisseur.IsEnabled = false;
                chk_Prospect_Fournisseur.IsEnabled = false;
                chk_Concurrent_Fournisseur.IsEnabled = false;
                chk_Client_Fournisseur.IsEnabled = false;
                chk_Partenaire_Fournisseur.IsEnabled = false;

                // Réinit.... des coches des chk_crea
                _oVM.Model.chk_erp_Fournisseur = false;
                _oVM.Model.chk_Suspect_Fournisseur = false;
                _oVM.Model.chk_Prospect_Fournisseur = false;
                _oVM.Model.chk_Concurrent_Fournisseur = false;
                _oVM.Model.chk_Client_Fournisseur = false;
                _oVM.Model.chk_Partenaire_Fournisseur = false;
            }



        }


        /// <summary>
        /// Same rule for the Partenaire group; here Fournisseur is among the sources and Partenaire
        /// is not.
        /// </summary>
        private void RefreshChkCreatePartenaire()
        {
            if (_oVM.Model.chk_crea_Partenaire == true)
            {
                // Rend actif les 'categories sources'
                chk_erp_Partenaire.IsEnabled = true;
                chk_Suspect_Partenaire.IsEnabled = true;
                chk_Prospect_Partenaire.IsEnabled = true;
                chk_Concurrent_Partenaire.IsEnabled = true;
                chk_Client_Partenaire.IsEnabled = true;
                chk_Fournisseur_Partenaire.IsEnabled = true;

            }
            else
            {
                // Rend inactif les 'categories sources'
                chk_erp_Partenaire.IsEnabled = false;
                chk_Suspect_Partenaire.IsEnabled = false;
                chk_Prospect_Partenaire.IsEnabled = false;
                chk_Concurrent_Partenaire.IsEnabled = false;
                chk_Client_Partenaire.IsEnabled = false;
                chk_Fournisseur_Partenaire.IsEnabled = false;

                // Réinit.... des coches des chk_crea
                _oVM.Model.chk_erp_Partenaire = false;
                _oVM.Model.chk_Suspect_Partenaire = false;
                _oVM.Model.chk_Prospect_Partenaire = false;
                _oVM.Model.chk_Concurrent_Partenaire = false;
                _oVM.Model.chk_Client_Partenaire = false;
                _oVM.Model.chk_Fournisseur_Partenaire = false;
            }
        }


        /// <summary>
        /// Same rule for the Prospect group, with Suspect, Client, Fournisseur, Concurrent and
        /// Partenaire as role sources next to the ERP one.
        /// </summary>
        private void RefreshChkCreateProspect()
        {
            if (_oVM.Model.chk_crea_Prospect == true)
            {
                // Rend actif les 'categories sources'
                chk_erp_Prospect.IsEnabled = true;
                chk_Suspect_Prospect.IsEnabled = true;
                chk_Client_Prospect.IsEnabled = true;
                chk_Fournisseur_Prospect.IsEnabled = true;
                chk_Concurrent_Prospect.IsEnabled = true;
                chk_Partenaire_Prospect.IsEnabled = true;

            }
            else
            {
                // Rend inactif les 'categories sources'
                chk_erp_Prospect.IsEnabled = false;
                chk_Suspect_Prospect.IsEnabled = false;
                chk_Client_Prospect.IsEnabled = false;
                chk_Fournisseur_Prospect.IsEnabled = false;
                chk_Concurrent_Prospect.IsEnabled = false;
                chk_Partenaire_Prospect.IsEnabled = false;

                // Réinit.... des coches des chk_crea
                _oVM.Model.chk_erp_Prospect = false;
                _oVM.Model.chk_Suspect_Prospect = false;
                _oVM.Model.chk_Client_Prospect = false;
                _oVM.Model.chk_Fournisseur_Prospect = false;
                _oVM.Model.chk_Concurrent_Prospect = false;
                _oVM.Model.chk_Partenaire_Prospect = false;
            }



        }

        /// <summary>
        /// Unlike the other five groups, the ERP source of Suspect stays disabled and unticked even
        /// when creation is on: with chk_crea_Suspect true, only the five role boxes become usable
        /// and chk_erp_Suspect is forced to false.
        /// </summary>
        private void RefreshChkCreateSuspect()
        {
            if (_oVM.Model.chk_crea_Suspect == true)
            {
                // Rend actif les 'categories sources'
                chk_erp_Suspect.IsEnabled = false;
                chk_Prospect_Suspect.IsEnabled = true;
                chk_Client_Suspect.IsEnabled = true;
                chk_Fournisseur_Suspect.IsEnabled = true;
                chk_Concurrent_Suspect.IsEnabled = true;
                chk_Partenaire_Suspect.IsEnabled = true;

                _oVM.Model.chk_erp_Suspect = false;
            }
            else
            {
                // Rend inactif les 'categories sources'
                chk_erp_Suspect.IsEnabled = false;
                chk_Prospect_Suspect.IsEnabled = false;
                chk_Client_Suspect.IsEnabled = false;
                chk_Fournisseur_Suspect.IsEnabled = false;
                chk_Concurrent_Suspect.IsEnabled = false;
                chk_Partenaire_Suspect.IsEnabled = false;

                // Réinit.... des coches des chk_crea
                _oVM.Model.chk_erp_Suspect = false;
                _oVM.Model.chk_Prospect_Suspect = false;
                _oVM.Model.chk_Client_Suspect = false;
                _oVM.Model.chk_Fournisseur_Suspect = false;
                _oVM.Model.chk_Concurrent_Suspect = false;
                _oVM.Model.chk_Partenaire_Suspect = false;
            }
        }


        /// <summary>
        /// Refreshes the checkbox states each time the name box gets focus; during construction
        /// _WinLoaded is still false, so nothing runs before the view model is ready.
        /// </summary>
        void txt_nom_profil_GotFocus(object sender, RoutedEventArgs e)
        {
            if ( _WinLoaded )
            RefreshChkEnable(null, new CalreVo.Wpf.RequestEventArgs());
        }

        private void btn_habilit_champ_Click(object sender, RoutedEventArgs e)
        {
            // The child window gets the same bag and client layer as this one, and its owner is
            // this window's owner, centred on that owner.
            WinAdminListeProfilChamp win = new WinAdminListeProfilChamp(_oBag, _oBaseCliente);
            win.Owner = this.Owner;
            win.WindowStartupLocation = WindowStartupLocation.CenterOwner;

            // Reads the id of the profile currently in the model; Charger hides this button for
            // new and duplicated profiles, so the id comes from an opened profile.
            int id = _oVM.Model.id_profil;
            win.Charger(id);
            // Modal: this window waits until the field permissions window closes, and its result
            // is not used.
            win.ShowDialog();
        }

        #endregion METHODS

        

        #region EVENTS MANAGEMENT

        /// <summary>
        /// A save that returns false leaves the window open with its input, so the user can correct
        /// it and try again.
        /// </summary>
        private void btn_OK_Click(object sender, RoutedEventArgs e)
        {
            // Sauvegarde
            if (_oVM.Saisie_Enregistrer(false) == true)
            {
                // Setting DialogResult requires the window to have been shown with ShowDialog; the
                // true result lets the caller know the profile was saved.
                this.DialogResult = true;
                this.Close();
            }
        }

        #endregion EVENT MANAGEMENT
    }
}
