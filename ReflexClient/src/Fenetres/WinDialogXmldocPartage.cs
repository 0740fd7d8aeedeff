/*
 * Dialog that shows, and can edit, the sharing of one or more documents. The constructor loads the
 * groups and users of the current environment into a dataset, and Charger hands that dataset to
 * lst_slots with the owner and the current user list, so Charger must run before the window is
 * shown. On OK the form is validated. RefreshData then turns the radio buttons and the slot count
 * into a sharing level and reads the list back. Callers read niveau_part and list_users_partage
 * afterwards.
 */
using ReflexClient.AppLayer;
using ReflexClient.Common;
using ReflexClient.Controles;
using System;
using System.Collections.Generic;
using System.Windows;

namespace ReflexClient.Fenetres {
    public partial class WinDialogXmldocPartage : WindowBase {
        /// <summary>
        /// Filled once in the constructor and passed to lst_slots on each Charger.
        /// </summary>
        private dsGroupeUser2 _ds_groupes_users;
        private claAppUser _appUser;
        private int _id_user_prop;
        private eNiveauPartageDoc _niveau_part = eNiveauPartageDoc.partage_doc_en_priv;
        /// <summary>
        /// Null until Charger sets it. A validated OK replaces it with lst_slots.Decharger() when
        /// editing is allowed.
        /// </summary>
        private List<Tuple<Int16, Int32>> _liste_users_partage;
        // ------------------------------------------------------------------------------------
        public WinDialogXmldocPartage(claBag p_oBag, ClaAppLayer p_oBaseCliente) : base(p_oBag, p_oBaseCliente){
            InitializeComponent();

            Refresh_colors_if_with_dialog_mode();
            _appUser = new claAppUser(_oBag);
            _ds_groupes_users = new dsGroupeUser2();
            _appUser.Fill_Liste_Groupe_ET_User(_ds_groupes_users, _oBag.UserInfo.Id_Env, false, true);
        }
        /// <summary>
        /// Le partage actuel du document (ou des documents) dans la fenêtre. Sans droit de modification,
        /// la fenêtre ne fait que montrer le partage.
        /// </summary>
        public void Charger(int p_id_user_prop, eNiveauPartageDoc p_niveau_part, List<Tuple<Int16, Int32>> p_list_users_partage, bool p_Modification_est_autorisee, bool p_Plusieurs_Documents) {
            id_user_prop = p_id_user_prop;
            niveau_part = p_niveau_part;
            list_users_partage = p_list_users_partage;
            // RefreshData checks this flag, so when it is false, OK returns the values given here
            // unchanged.
            AllowUpdate = p_Modification_est_autorisee;

            lbl_description.Content = p_Plusieurs_Documents
                ? _oLocal.GetText(Asy.IdRes, "Partage:Documents", "Partage des documents sélectionnés")
                : _oLocal.GetText(Asy.IdRes, "Partage:Document", "Partage du document");
            rad_prive.IsChecked = p_niveau_part == eNiveauPartageDoc.Prive;
            rad_partage.IsChecked = p_niveau_part == eNiveauPartageDoc.Partage;
            rad_reference.IsChecked = p_niveau_part == eNiveauPartageDoc.Reference;
            // Read-only mode locks all three radio buttons, and lst_slots receives the same flag.
            rad_prive.IsEnabled = rad_partage.IsEnabled = rad_reference.IsEnabled = p_Modification_est_autorisee;

            lst_slots.Initialiser(_oBag, p_Modification_est_autorisee, _ds_groupes_users);
            // The owner id is cast to short, so it must fit in Int16.
            lst_slots.Charger((short)p_id_user_prop, p_list_users_partage);
        }

        /// <summary>
        /// Ouverte en dialogue (ShowDialog) : la fenêtre se borde de la couleur d'accent du thème
        /// </summary>
        void Refresh_colors_if_with_dialog_mode() {
            var oAccent = TryFindResource("AccentColorBrush") as System.Windows.Media.Brush;
            // If the theme has no such resource, the window keeps its default border.
            if (oAccent == null) return;
            BorderBrush = oAccent;
            BorderThickness = new Thickness(1);
        }

        /// <summary>
        /// Converts the form back into niveau_part and _liste_users_partage, and does nothing in
        /// read-only mode. For example, rad_reference checked gives document_de_ref_en_vue_effort,
        /// and neither partage nor reference gives partage_doc_en_priv.
        /// </summary>
        void RefreshData() {
            if (AllowUpdate) {
                if (rad_partage.IsChecked == true) {
                    // pour l'instant, comme pas de liste droite user ou lecteurs, liste non vide <=> niveau partage = 1
                    if(lst_slots.Items.Count == 1) {
                        niveau_part = eNiveauPartageDoc.partage_doc_en_priv;
                    } else {
                        // With any slot count other than one, the level becomes peut_lire.
                        niveau_part = eNiveauPartageDoc.peut_lire;
                    }
                } else if(rad_reference.IsChecked == true)
                    niveau_part = eNiveauPartageDoc.document_de_ref_en_vue_effort;
                else
                    niveau_part = eNiveauPartageDoc.partage_doc_en_priv;
                // Replaces the list passed to Charger with the one edited in lst_slots.
                _liste_users_partage = lst_slots.Decharger();
            }
        }

        private bool Verifie_contenu_du_formulaire() {
            // Sharing chosen with only one slot is rejected: a localized message is shown, focus
            // moves to the list and the dialog stays open.
            if (rad_partage.IsChecked == true && lst_slots.Items.Count == 1) {
                string msg = _oLocal.GetText(Asy.IdRes, "a4133_msg_need_one_user");
                ReflexErreurUtilisateur(msg, Title);
                lst_slots.Focus();
                return false;
            }
            return true;
        }
        // ------------------------------------------------------------------------------------
        #region Proprietes
        public Int32 id_user_prop {
            get {
                return _id_user_prop;
            }
            set {
                _id_user_prop = value;
            }
        }
        public eNiveauPartageDoc niveau_part {
            get {
                return _niveau_part;
            }
            set {
                _niveau_part = value;
            }
        }
        public List<Tuple<Int16, Int32>> list_users_partage {
            get {
                return _liste_users_partage;
            }
            set {
                _liste_users_partage = value;
            }
        }
        #endregion
        // ------------------------------------------------------------------------------------
        #region Evenements
        private void btn_OK_Click(Object sender, RoutedEventArgs e) {
            // Validation runs first, so RefreshData only sees a form that passed it. On failure
            // nothing is stored and the window stays open.
            if (Verifie_contenu_du_formulaire()) {
                RefreshData();
                DialogResult = true;
                Close();
            }
        }
        #endregion Evenements
    }
}
