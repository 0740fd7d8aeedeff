using System;
using System.Collections.Generic;
using System.Data;
using System.Windows;

using CalreVo.Kernel;
using ReflexClient.Common;
using ReflexClient.Models;
using ReflexClient.AppLayer;

namespace ReflexClient.ViewModels
{
    /// <summary>
    /// CONTROLEUR de VM_AdminDetailGroupeUser
    /// </summary>
    public partial class VM_AdminDetailGroupeUser : ViewModelBase
    {

        // Colonne (hors base) des utilisateurs choisis dans la liste des utilisateurs, et filtre des choisis
        private const string C_COLNAME_USER_CdIsSelect = "cd_is_selected";
        private const string C_FILTRE_LISTE_SELECT = C_COLNAME_USER_CdIsSelect + " = true";

        /// <summary>Colonnes de la liste des utilisateurs et clé du titre des erreurs de saisie.</summary>
        private static class ClaTools
        {
            public const string C_COLNAME_USER_NomPrenom = "nom_prenom_user";
            public const string C_COLNAME_USER_CdIsSelect = VM_AdminDetailGroupeUser.C_COLNAME_USER_CdIsSelect;
            public const string C_MB_CAPTION_SAISIE_ERROR = "C_MB_CAPTION_SAISIE_ERROR";
        }

        byte id_env;
        claAppUser oUser;

        protected modelAdminDetailGroupeUser _Model;

        private dsGroupeUser0 dsGroupeUser;
        private dsGroupeUser0.crmp_groupe_userRow drEdit;
        private dsUser1 dsUser;
        private DataView dvUser_dispo;
        private DataView dvUser_select;
        private string _Lib_Groupe = String.Empty;

        public VM_AdminDetailGroupeUser(claBag p_oBag, ClaAppLayer p_oBaseCliente, byte p_id_env_admin)
            : base(p_oBag, p_oBaseCliente)
        {
            this.oUser = new claAppUser(this._oBag);
            this.id_env = p_id_env_admin;
        }

        public void Initialiser()
        {
            //  initialiser a vide
            this.dsGroupeUser = new dsGroupeUser0();
            this.dsUser = new dsUser1();
            this.oUser.Fill_Liste_User_ByIdEnv(this.dsUser, this.id_env, false, false);
            //  Ajout "on the fly" dans la table "crmp_user" d'une colonne
            //  indiquant "si un utilisateur est sélectionné"
            this.creer_ColIsSelected_InTable_crmp_user();
            //  Initialisation datagrid "user dispo"
            this.dvUser_dispo = new DataView(this.dsUser.crmp_user);
            this.dvUser_dispo.Sort = ClaTools.C_COLNAME_USER_NomPrenom;
            //  Initialisation datagrid "user sélectionés"
            this.dvUser_select = new DataView(this.dsUser.crmp_user);
            this.dvUser_select.RowFilter = C_FILTRE_LISTE_SELECT;
            this.dvUser_select.Sort = ClaTools.C_COLNAME_USER_NomPrenom;
        }

        /// <summary>
        /// Création de la colonne "cd_is_selected", mode unbound dans la table "crmp_user"
        /// </summary>
        private void creer_ColIsSelected_InTable_crmp_user()
        {
            DataColumn oDc;
            oDc = new DataColumn(C_COLNAME_USER_CdIsSelect, Type.GetType("System.Boolean"));
            oDc.DefaultValue = false;
            this.dsUser.crmp_user.Columns.Add(oDc);
        }

        public dsUser1 ds_Liste
        {
            get { return this.dsUser; }
            set { this.dsUser = value; }
        }

        public DataView dv_Liste_Dispo
        {
            get { return this.dvUser_dispo; }
            set { this.dvUser_dispo = value; }
        }

        public DataView dv_Liste_Select
        {
            get { return this.dvUser_select; }
            set { this.dvUser_select = value; }
        }

        #region Model

        /// <summary>
        /// Gets the Model.
        /// </summary>
        public modelAdminDetailGroupeUser Model
        {
            get { return _Model; }
            set { SetProperty(ref _Model, value); }
        }

        public string Lib_Groupe
        {
            get { return this._Lib_Groupe; }
            set { SetProperty(ref _Lib_Groupe, value); }
        }
        #endregion

        //  actions
        //  --------------------------------------------

        //  Creer un nouveau groupe
        public bool Action_Nouveau_Groupe()
        {
            //  initialisation modèle
            this.Model = new modelAdminDetailGroupeUser();

            if (!this.SaisieNouveau_Initialiser())
            {
                return false;
            }
            return true;
        }

        //  Ouvrir un groupe existant
        public bool Action_Ouvrir_Groupe(int p_id_groupe_user)
        {
            this.Model = new modelAdminDetailGroupeUser();

            if (!this.SaisieMAJ_Initialiser(p_id_groupe_user))
            {
                return false;
            }
            return true;
        }

        //  Dupliquer un groupe existant
        public bool Action_Dupliquer_Groupe(int p_id_groupe_user)
        {
            this.Model = new modelAdminDetailGroupeUser();
            if (this.SaisieMAJ_Initialiser(p_id_groupe_user))
            {
                this.SaisieDuplication_Initialiser();
            }
            else
            {
                return false;
            }

            return true;
        }

        /// <summary>Texte d'une clé (son texte n'est pas dans les sources : GetText montre la clé).</summary>
        private string GetText(string p_Cle, params object[] p_Parametres)
        {
            return _oLocal.GetText(Asy.IdRes, p_Cle, "", p_Parametres);
        }

        /// <summary>Un nouveau groupe de l'environnement, sans utilisateur</summary>
        private bool SaisieNouveau_Initialiser()
        {
            this.Changer_ModeSaisie(eModeSaisie.Saisie_Nouveau);

            this.dsGroupeUser.Clear();
            this.drEdit = this.dsGroupeUser.crmp_groupe_user.Newcrmp_groupe_userRow();
            this.drEdit.id_groupe_user = 0;
            this.drEdit.lib_groupe_user = "";
            this.drEdit[this.dsGroupeUser.crmp_groupe_user.id_envColumn] = this.id_env;
            this.drEdit[this.dsGroupeUser.crmp_groupe_user.annuleColumn] = false;
            this.dsGroupeUser.crmp_groupe_user.Addcrmp_groupe_userRow(this.drEdit);

            this.MAJ_dsListeUser();
            this.Raise_Model_Charge(new EventArgs());
            return true;
        }

        /// <summary>Le groupe lu avec ses utilisateurs, cochés dans la liste</summary>
        private bool SaisieMAJ_Initialiser(int p_id_groupe_user)
        {
            this.Changer_ModeSaisie(eModeSaisie.Saisie_MAJ);

            if (!this.oUser.Fill_Detail_Groupe_User(this.dsGroupeUser, p_id_groupe_user) || this.dsGroupeUser.crmp_groupe_user.Count == 0)
            {
                MessageBox_Show_Error(this.oUser.ErrorMsg, this.GetText("cr_anonym"));
                return false;
            }
            this.drEdit = this.dsGroupeUser.crmp_groupe_user[0];

            this.MAJ_dsListeUser();
            this.Raise_Model_Charge(new EventArgs());
            return true;
        }

        private bool SaisieDuplication_Initialiser()
        {

            if (this.ModeSaisie == eModeSaisie.Saisie_MAJ)
            {
                this.Changer_ModeSaisie(eModeSaisie.Saisie_Nouveau);
            }
            else
            {
                return false;
            }
            //  changer l'état des lignes en "AJOUTE"
            //  pour les INSERT dans la base de données
            this.drEdit.Change_status_to_Added();
            //  changer lib_groupe ->  générer un nouveau groupe
            this.dsGroupeUser.crmp_groupe_user_det.Clear();
            this.Model.Lib_groupe_user = this.Model.Lib_groupe_user +
                " - " + this.GetText("editaires") + " - ";
            return true;
        }

        private void MAJ_dsListeUser()
        {
            this.Model.Lib_groupe_user = this.drEdit.lib_groupe_user;

            //  mettre à jour la colonne "cd_is_selected" pour indiquer
            //  qu'aucun utilisateur n'est sélectionné
            foreach (dsUser1.crmp_userRow drView in this.dsUser.crmp_user.Rows)
            {
                drView[ClaTools.C_COLNAME_USER_CdIsSelect] = false;
            }

            //  Mettre à jour la colonne "cd_is_selected" pour indiquer
            //  que certains utilisateurs sont sélectionnées
            //  Parcourir les détails groupe sélectionnées
            foreach (dsGroupeUser0.crmp_groupe_user_detRow drVueSelected in this.dsGroupeUser.crmp_groupe_user_det.Rows)
            {
                // Rechercher l'utilisateur dans la table "crmp_user" à l'aide de la PK
                dsUser1.crmp_userRow drUser = dsUser.crmp_user.FindByid_user(drVueSelected.id_user);
                if (drUser != null)
                {
                    //  L'utilisateur existe
                    if (drUser.actif)
                    {
                        drUser[ClaTools.C_COLNAME_USER_CdIsSelect] = true;
                    }
                }
            }

        }

        private void MAJ_ListeGroupeParUser()
        {
            //  mettre à jour les détails group 
            //  cad ajouter les utilisateurs sélectionnés dans les détails groupe

            List<int> arrID_user = new List<int>();

            //  Mettre à jour le groupe avec le libellé renseigné par l'utilisateur
            this.drEdit.lib_groupe_user = this.Model.Lib_groupe_user;
            //  Parcourir les utilisateurs cochés sélectionnées
            foreach (DataRowView drView in this.dvUser_select)
            {
                dsUser1.crmp_userRow drUserSelected = (dsUser1.crmp_userRow)drView.Row;
                //  Ajouter l'id user dans le tableau des id user sélectionnées
                arrID_user.Add(drUserSelected.id_user);
            }
            //  Envoyer les IDs des utilisateurs sélectionnées
            this.oUser.Set_Users_Groupe(this.dsGroupeUser, arrID_user);
        }

        public bool Model_Creer()
        {
            if (this.oUser.Add_Detail_Groupe_User(this.dsGroupeUser))
            {
                //  Rafraichir le dataset
                this.dsGroupeUser.AcceptChanges();
                this._Model.AcceptChanges();

                return true;
            }
            string sCaption = this.GetText("cr_anonym");
            string sMessage = this.GetText("msg_err_creation") + "\n" + this.oUser.ErrorMsg;
            MessageBox_Show_Error(sMessage, sCaption);
            return false;
        }

        protected bool Model_Modifier()
        {
            if (this.oUser.Update_Detail_Groupe_User(this.dsGroupeUser))
            {
                //  Rafraichir le dataset
                this.dsGroupeUser.AcceptChanges();
                this._Model.AcceptChanges();

                Toaster_Send_Success(this.GetText("crm_tbr_udNotebook"));
                return true;
            }
            string sCaption = this.GetText("crm_rqs_1def");
            string sMessage = this.GetText("msg_err_modification") + "\n" + this.oUser.ErrorMsg;
            MessageBox_Show_Error(sMessage, sCaption);
            return false;
        }

        //  Set nouveau filtre sur la Grid des users
        public string Construire_Filtre_Users_Dispo(claSoundex p_oSoundex, string p_Texte_saisi)
        {

            string sFiltre = "";
            //  Construire la condition 
            String Condition = "";

            SqlTools.addLikeMidFilter(ref Condition, p_oSoundex.Ref_Exactly, "UPPER(U.LIB_PRENOM_USER)", "UPPER(U.LIB_COURT_USER)");

            SqlTools.addAnd(ref sFiltre, Condition);

            return sFiltre;
        }


        //  MODE SAISIE ET MODIFICATION
        //  --------------------------------------------
        protected bool Saisie_Valider()
        {
            if (string.IsNullOrWhiteSpace(this.Model.Lib_groupe_user))
            {
                String sCaption = this.GetText(ClaTools.C_MB_CAPTION_SAISIE_ERROR);
                this.MessageBox_Show_Error(this.GetText("msg_923"), sCaption);
                return false;
            }
            return true;
        }

        public bool Saisie_Enregistrer(bool p_Confirmer)
        {
            string sMessage = "";
            bool Resultat;
            String sCaption;

            if (this.ModeSaisie == eModeSaisie.Affichage)
            {
                return true;
            }

            if (!this.Saisie_Valider())
            {
                return false;
            }
            //  contenu des widgets ET mise a jour groupe
            this.MAJ_ListeGroupeParUser();

            //  en mode saisie d'un nouveau groupe
            if (this.ModeSaisie == eModeSaisie.Saisie_Nouveau)
            {
                if (p_Confirmer)
                {
                    sCaption = this.GetText("cr_accEdit");
                    sMessage = this.GetText("msg_924", this.drEdit.lib_groupe_user);
                    if (MessageBox_Show(sMessage, sCaption, MessageBoxImage.Question,MessageBoxButton.YesNo, MessageBoxResult.No,
                            MessageBoxOptions.None) == MessageBoxResult.No)
                    {
                        return true;
                    }
                }

                Resultat = this.Model_Creer();
            }
            else
            {
                //  MODE SAISIE_MAJ
                //  Vérifier les changements
                if (!DatasetTools.HasChanges(this.dsGroupeUser))
                {
                    //  Aucun changement -> Sortir
                    if (!p_Confirmer)
                    {
                        Toaster_Send_Success(this.GetText("msg_29"));
                    }
                    return true;
                }

                if (p_Confirmer)
                {
                    sCaption = this.GetText("mut_Memo");
                    sMessage = this.GetText("msg_925", this.drEdit.lib_groupe_user);
                    if (MessageBox_Show(sMessage, sCaption, MessageBoxImage.Question, MessageBoxButton.YesNo, MessageBoxResult.No,
                            MessageBoxOptions.None) == MessageBoxResult.No)
                    {
                        return true;
                    }
                }

                Resultat = this.Model_Modifier();
            }

            return Resultat;
        }

        //  event des buttons en mode SAISIE-MISE A JOUR
        protected void Saisie_Abandonner()
        {
            this.Model.Lib_groupe_user = "";

            this.drEdit = null;
            this.dsGroupeUser.crmp_groupe_user.Clear();
            this.dsGroupeUser.crmp_groupe_user_det.Clear();
            this.Model_est_Charge = false;
            this.Changer_ModeSaisie(eModeSaisie.Aucun);
        }


    }
}
