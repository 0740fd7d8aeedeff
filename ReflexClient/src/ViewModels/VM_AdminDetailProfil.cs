/*
 * Drives the profile detail screen: it loads one profile row and its privilege rows into a
 * dsProfil1 dataset through claAppProfil, copies them into a modelAdminDetailProfil of checkbox
 * flags for the view, and writes those flags back before saving. Each public Action_ method first
 * replaces Model, then runs a private fp_ sequence that sets the entry mode, fills or creates the
 * dataset, takes row 0 of crmp_profil as the current profile, applies checkbox defaults and stored
 * values, and raises Model_Charge. Privilege rows are keyed by enum names: eCleProfilRegis names
 * map to the chk_ flags, eClePrivilegeProfilRegis names map to crm_activee and masquer_opport, and
 * "1" means checked. Saisie_Enregistrer copies the model back into the rows, then inserts or
 * updates depending on the entry mode and accepts changes on success. The dataset, the current row
 * and the key counter are shared by all these steps, so a save relies on an earlier Action_ call
 * having set them.
 */
using System;
using System.Collections.Generic;
using ReflexClient.Common;
using ReflexClient.Models;
using ReflexClient.AppLayer;
using System.Windows;
using CalreVo.Kernel;
using CalreVo.Wpf;

namespace ReflexClient.ViewModels
{
    /***************************************************************************
     * Cette classe gère la consultation et la modification d'un profil utilisateur.
     * Un profil permet de regrouper un ensemble de privilèges.
    ***************************************************************************/
    public partial class VM_AdminDetailProfil : ViewModelBase
    {
        /// <summary>
        /// Clés des textes (leur texte est donné à côté), valeurs des privilèges dans le registre du
        /// profil ("1"/"0", que claAppProfil contrôle) et préfixe des privilèges accordés par défaut
        /// (les suppressions, cochées par défaut sur un nouveau profil).
        /// </summary>
        private static class cst
        {
            public const string A_ete_cree_avec_succes = "A_ete_cree_avec_succes";
            public const string Aucune_modification_detectee = "Aucune_modification_detectee";
            public const string De_Profil = "De_Profil";
            public const string Description_Profil = "Description_Profil";
            public const string Duplication = "Duplication";
            public const string Enregistrement_profil = "Enregistrement_profil";
            public const string La_mise_a_jour_du_profil_a_ete_realisee = "La_mise_a_jour_du_profil_a_ete_realisee";
            public const string Modification_Profil = "Modification_Profil";
            public const string Nouveau_Profil = "Nouveau_Profil";
            public const string Une_erreur_est_intervenue_lors_de_la_creation_du_profil = "Une_erreur_est_intervenue_lors_de_la_creation_du_profil";
            public const string Une_erreur_est_intervenue_lors_de_la_modification_du_profil = "Une_erreur_est_intervenue_lors_de_la_modification_du_profil";
            public const string Veuillez_completer_le_libelle_du_profil = "Veuillez_completer_le_libelle_du_profil";
            public const string Voulez_vous_enregistrer_le_profil = "Voulez_vous_enregistrer_le_profil";
            public const string Voulez_vous_reellement_enregistrer_les_modifications_sur_le_profil = "Voulez_vous_reellement_enregistrer_les_modifications_sur_le_profil";
            /// <summary>
            /// Any stored value other than this exact string, including "0", an empty string or
            /// null, reads as unchecked in both fp_Affecter_ setters.
            /// </summary>
            public const string Ok = "1";
            public const string No = "0";
            /// <summary>
            /// Matched with StartsWith against the enum member name, so Priv_Suppr_Client and
            /// Priv_Suppr_Client_Contact both start with "1" while Priv_Creer_Client starts with
            /// "0".
            /// </summary>
            public const string Prefixe_Privilege_Defaut = "Priv_Suppr";
        }

        private WinForm.claWinUser _winUser;
        /// <summary>
        /// Data-access object used for every dataset operation here: creating and filling the
        /// profile, adding privilege rows, handing out new row keys, inserting and updating, and
        /// supplying ErrorMsg when an operation fails.
        /// </summary>
        private AppLayer.claAppProfil appAdmProfil;

        /// <summary>
        /// Replaced by a fresh instance at the start of each public Action_ method, so no checkbox
        /// state from a previously shown profile carries over.
        /// </summary>
        protected modelAdminDetailProfil _Model;
        /// <summary>
        /// Holds the crmp_profil table (one row, the current profile) and the crmp_profil_regis
        /// table (one row per privilege key). It is passed by reference to claAppProfil, so the
        /// instance can change during a New_, Fill_, Add_ or Update_ call.
        /// </summary>
        private dsProfil1 cmp_DetailProfil;
        /***************************************************************************
         * Structure de stockage du profil courant.
        ***************************************************************************/
        private dsProfil1.crmp_profilRow cmp_CurProfil;
        /// <summary>
        /// Key counter for new crmp_profil_regis rows. It starts at -1 and is passed by reference
        /// to New_Profil_Regis and GetNextIdProfilRegis, which leave the key to use in it; each new
        /// or duplicated privilege row takes that value.
        /// </summary>
        private int cmp_iIndexCle;
        public VM_AdminDetailProfil(Common.claBag p_oBag, ReflexClient.AppLayer.ClaAppLayer p_oBaseCliente = null)
            : base(p_oBag, p_oBaseCliente)
        {
            // Only the bag and base client are handed to the user helper; the profile data layer
            // below receives just the bag.
            _winUser = new ReflexClient.WinForm.claWinUser(_oBag     , _oBaseCliente);
            appAdmProfil = new AppLayer.claAppProfil(_oBag);
            _winUser.Definir_Options();
            // Set before any privilege row is created, so the first key request starts from -1.
            this.cmp_iIndexCle = -1;

        }
        /***************************************************************************
         * Réinitialise les données mère de la vue détaillée d'un profil afin de Debuter 
         * une nouvelle opération de lecture/écriture.
        ***************************************************************************/
        public void Initialiser()
        {
            // Discards the rows of any earlier profile. Callers should read ds_DetailProfil after
            // the next Action_ call, because the by-reference calls it makes may swap this
            // instance.
            this.cmp_DetailProfil = new dsProfil1();
        }
        /***************************************************************************
         * Encapsule un dataset permettant à la vue métier de lire les informations 
         * sur une structure de profil.
        ***************************************************************************/
        public dsProfil1 ds_DetailProfil
        {
            // Returns whatever instance cmp_DetailProfil holds at the moment, including one
            // replaced by a by-reference call to claAppProfil.
            get { return this.cmp_DetailProfil; }
        }
        /***************************************************************************
         * Encapsule un modèle de données permettant de permet de gérer la facade métier d'un profil.
         * La facade métier d'un profil est destinée à simplifier l'interface d'interaction 
         * entre nos vues agrégées et notre logique comportementale spécifique à un profil.
         * Ex: A la place de laisser notre vue interagir avec notre dataset, nous y interagissons 
         * avec notre modèle qui hébergera l'ensemble des données nécessaire à la vue.
        ***************************************************************************/
        public modelAdminDetailProfil Model
        {
            get
            {
                return this._Model;
            }
            set
            {
                // Assigned through the base class SetProperty, so setting a new model goes through
                // the same notification path as other view properties and the view rebinds to the
                // fresh instance.
                this.SetProperty(ref this._Model, value);
            }
        }
        /***************************************************************************
         * 
         * Evenemental permettant de declenché l'activation ou non du chkbox des privileges spécifiquers.
         * 
        ***************************************************************************/
        private RequestEventHandler mevt_RefreshChkEnable;
        /// <summary>
        /// Custom accessors make subscription lock-free, so handlers can be added or removed from
        /// any thread without losing a concurrent change.
        /// </summary>
        public event RequestEventHandler RefreshChkEnable 
        {
            add
            {
                // Each pass reads the current delegate, builds a combined one, and installs it
                // only if the field still holds what was read; otherwise it retries with the newer
                // value. For example, if another thread subscribes between the read and
                // CompareExchange, the exchange fails, currHandler returns the other thread's
                // delegate, and the loop combines again on top of it.
                RequestEventHandler handler;
                RequestEventHandler currHandler = mevt_RefreshChkEnable;

                do
                {
                    handler = currHandler;
                    RequestEventHandler newHandler = (RequestEventHandler)Delegate.Combine(handler, value);
                    currHandler = System.Threading.Interlocked.CompareExchange(ref mevt_RefreshChkEnable, newHandler, handler);
                } while (currHandler != handler);
            }
            remove
            {
                // Mirrors the add loop: Delegate.Remove yields null when the last handler leaves,
                // and the compare-and-retry keeps a concurrent add or remove from being
                // overwritten.
                RequestEventHandler handler;
                RequestEventHandler currHandler = mevt_RefreshChkEnable;

                do
                {
                    handler = currHandler;
                    RequestEventHandler newHandler = (RequestEventHandler)Delegate.Remove(handler, value);
                    currHandler = System.Threading.Interlocked.CompareExchange(ref mevt_RefreshChkEnable, newHandler, handler);
                } while (currHandler != handler);
            }
        }

        /// <summary>
        /// Raised only at the end of fp_Action_Ouvrir_Profil, after Raise_Model_Charge, so
        /// listeners see the loaded checkbox values when they refresh which boxes are enabled. A
        /// new profile does not raise it.
        /// </summary>
        private void On_RefreshChkEnable(RequestEventArgs e)
        {
            RequestEventHandler x;
            // Copying to a local means a handler removed by another thread after the null check
            // cannot turn the call into a null invocation.
            x = this.mevt_RefreshChkEnable;

            if (x != null)
                x(this, e);
        }

        /***************************************************************************
         * 
         * Méthode servant à passer la facade métier en mode nouveau profil.
         * 
        ***************************************************************************/
        public bool Action_Nouveau_Profil()
        {
            // fp_Action_Nouveau_Profil has a single return of true, so this method returns false
            // only through that path and otherwise true; an exception propagates to the caller.
            this.Model = new modelAdminDetailProfil();

            if (!fp_Action_Nouveau_Profil())
            {
                return false;
            }
            return true;
        }
        /***************************************************************************
         * 
         * Méthode servant à passer la facade métier en mode consultation.
         * 
        ***************************************************************************/
        public bool Action_Ouvrir_Profil(int p_id_profil)
        {
            // Opens in consultation mode with p_bDuplication false, so the model is loaded from
            // the row and missing privilege keys are added. If the fill leaves crmp_profil empty,
            // indexing row 0 throws and nothing here catches it.
            this.Model = new modelAdminDetailProfil();

            if (!fp_Action_Ouvrir_Profil(p_id_profil, false))
            {
                return false;
            }
            return true;
        }
        /***************************************************************************
         * 
         * Méthode servant à passer la facade métier en mode duplication.
         * 
        ***************************************************************************/
        public bool Action_Dupliquer_Profil(int p_id_profil_a_dupliquer)
        {
            // The open runs with p_bDuplication true: it skips loading the model and adding
            // missing keys, because fp_Action_Dupliquer_Profil reloads the model after turning the
            // rows into new ones.
            this.Model = new modelAdminDetailProfil();

            if (!fp_Action_Ouvrir_Profil(p_id_profil_a_dupliquer, true))
            {
                return false;
            }
            // Runs only after the source profile and its privilege rows are in the dataset; it
            // reuses those rows instead of creating fresh defaults.
            fp_Action_Dupliquer_Profil(p_id_profil_a_dupliquer);
            return true;
        }
        /***************************************************************************
         * 
         * Méthode permettant de simplifier les actions lié à la création d'un profil.
         * 
        ***************************************************************************/
        #region Détail d'un profil
        private bool fp_Action_Nouveau_Profil()
        {
            // The mode is set before the rows exist. Saisie_Enregistrer later reads ModeSaisie
            // and, with Insertion, calls Model_Ajouter instead of Model_Modifier.
            Changer_ModeSaisie(eModeSaisie.Insertion);

            //Créer l'enregistrement du profil
            this.appAdmProfil.New_Profil(ref this.cmp_DetailProfil);
            // New_Profil is expected to leave exactly the new row at index 0; every later step
            // writes through cmp_CurProfil, including the id_profil stamped on privilege rows.
            this.cmp_CurProfil = cmp_DetailProfil.crmp_profil[0];
            //Créer l'enregistrement du détail du profil (enregistrement des privilèges)
            fp_Action_InitialiserPrivilegeDefaultDetail();
            // The steps run in this order: rows are created first (one per eCleProfilRegis member,
            // with "1" only for Priv_Suppr names), then the label and status are copied, then the
            // checkbox defaults are set on the model. At save, fp_PrivToOpenApp writes the model
            // back, so the checkbox values win. For example, chk_crea_Suspect is true here while
            // its row was created with "0", so the saved row holds "1" unless the box is
            // unchecked.
            fp_Charger_Model();
            fp_Action_InitialiserPrivilegeDefault();
            fp_Appliquer_ModeSaisie(eModeSaisie.Insertion);
            fp_InitialisationprivilegesDetails_ChkbOption();

            // Raised only after the model holds its final defaults, so handlers see a complete new
            // profile.
            Raise_Model_Charge(new EventArgs());
            ViewTitle = _oLocal.GetText(Asy.IdRes, cst.Nouveau_Profil, "Nouveau Profil");
            return true;
        }
        private bool fp_Action_Ouvrir_Profil(int p_id_profil, bool p_bDuplication)
        {
            // Consultation, not Insertion: without a later switch, a save of this profile goes
            // through Update_Detail_Profil.
            Changer_ModeSaisie(eModeSaisie.Consultation);

            // Passed by reference, so cmp_DetailProfil may be a different instance after the call;
            // cmp_CurProfil is therefore read from it afterwards.
            this.appAdmProfil.Fill_Detail_Profil(ref this.cmp_DetailProfil, p_id_profil);

            //Récupérer l'enregistrement du profil
            this.cmp_CurProfil = cmp_DetailProfil.crmp_profil[0];
            fp_Appliquer_ModeSaisie(eModeSaisie.Consultation);

            if (!p_bDuplication)
            {
                // In duplication, the copy into the model is deferred to
                // fp_Action_Dupliquer_Profil, which runs it after the row status change.
                fp_Charger_Model();
            }
            // The defaults must be set before the stored privileges are applied. Only keys that
            // have a row for this profile are overwritten, so a key with no stored row keeps its
            // default. For example, with no Priv_Client_Fournisseur row the box stays false, while
            // with no Priv_Creer_Client row it stays true.
            fp_InitialisationprivilegesDetails_ChkbNoOption();

            //Charger les privilèges et les applique sur le profil courant.
            fp_Action_Charger_Privilege(ref this.cmp_DetailProfil, p_id_profil);

            if (!p_bDuplication)
            {
                // Adds a row for every eCleProfilRegis key this profile lacks, with the Priv_Suppr
                // default. Because this runs after the model was loaded, these new rows do not
                // change the checkboxes; their values come from the model at save.
                fp_Action_InitialiserPrivilegeDefaultDetail();
            }

            Raise_Model_Charge(new EventArgs());
            On_RefreshChkEnable(new RequestEventArgs());

            // The current row's label is appended after the localized prefix, so the title follows
            // the profile that was just filled.
            ViewTitle = _oLocal.GetText(Asy.IdRes, cst.Description_Profil, "Description du Profil ") + this.cmp_CurProfil.lib_profil;
            ViewTitle = ViewTitle + cst.Duplication + this.cmp_CurProfil.id_profil.ToString() + cst.De_Profil;

            return true;
        }

        private void fp_Action_InitialiserPrivilegeDefault()
        {
        }

        /// <summary>Le profil courant (libellé, actif) dans le modèle affiché</summary>
        private void fp_Charger_Model()
        {
            // Only id, label and active flag come from the profile row; the privilege checkboxes
            // are filled separately from crmp_profil_regis.
            Model.id_profil = this.cmp_CurProfil.id_profil;
            Model.lib_profil = this.cmp_CurProfil.lib_profil;
            Model.actif = this.cmp_CurProfil.actif;
            // Called right after the copy, so the loaded values form the model's starting state
            // rather than pending edits.
            Model.AcceptChanges();
        }

        /// <summary>
        /// Le profil s'édite en création comme en consultation (l'enregistrement le met à jour) :
        /// la saisie et l'activation du CRM restent ouvertes
        /// </summary>
        private void fp_Appliquer_ModeSaisie(eModeSaisie p_ModeSaisie)
        {
            Modification_est_autorisee = true;
            Model.chk_crm_activee_enable = true;
        }

        /// <summary>
        /// Le profil ouvert et ses privilèges deviennent un nouveau profil (nouveaux identifiants de
        /// privilèges ; celui du profil est donné à l'ajout)
        /// </summary>
        private void fp_Action_Dupliquer_Profil(int p_id_profil_a_dupliquer)
        {
            // From here on, saving takes the Model_Ajouter path, so the duplicate is inserted
            // instead of overwriting the source profile.
            Changer_ModeSaisie(eModeSaisie.Insertion);

            this.cmp_CurProfil.Change_status_to_Added();
            // Loops over every row in crmp_profil_regis, not just those with a matching id_profil.
            // Fill_Detail_Profil was called for a single profile, so these are that profile's
            // rows. Each row gets a fresh key so the inserted copies do not reuse the source keys.
            foreach (dsProfil1.crmp_profil_regisRow rdr in this.cmp_DetailProfil.crmp_profil_regis.Rows)
            {
                // The counter is advanced before the status change, and the key is assigned after
                // it, so the row is already in its added state when its id_profil_regis is set.
                this.appAdmProfil.GetNextIdProfilRegis(ref this.cmp_iIndexCle);
                rdr.Change_status_to_Added();
                rdr.id_profil_regis = this.cmp_iIndexCle;
            }

            // The model is loaded here, once the profile row has been switched; the privilege
            // checkboxes were already applied from the source rows during the open.
            fp_Charger_Model();
            fp_Appliquer_ModeSaisie(eModeSaisie.Insertion);
        }

        /// <summary>Le modèle saisi (libellé, actif, privilèges) dans le profil avant son enregistrement</summary>
        private void fp_PrivToOpenApp()
        {
            // Label and status go to the current row first, then each privilege row is rewritten
            // from its checkbox. Saisie_Enregistrer calls this before its change test, so checkbox
            // edits count as dataset changes.
            this.cmp_CurProfil.lib_profil = Model.lib_profil;
            this.cmp_CurProfil.actif = Model.actif;
            // Only rows whose id_profil equals the current profile's id are rewritten; rows for
            // any other id are left as they are.
            fp_Action_Charger_Privilege_To_Dataset(this.cmp_CurProfil.id_profil);
        }

        private bool Model_Ajouter()
        {
            // On failure the dataset is left as it was, with its pending changes, so the user can
            // correct and save again.
            if (!this.appAdmProfil.Add_Detail_Profil(ref this.cmp_DetailProfil))
            {
                string sMsgError, sTitle;
                sTitle = _oLocal.GetText(Asy.IdRes, cst.Modification_Profil, "Modification Profil");
                sMsgError = _oLocal.GetText(Asy.IdRes, cst.Une_erreur_est_intervenue_lors_de_la_creation_du_profil, "Une erreur est intervenu lors de la creation du profil") + " : " + appAdmProfil.ErrorMsg;
                this.MessageBox_Show_Error(sMsgError, sTitle);
                return false;
            }

            // Marking every row unchanged after a successful insert means a second save with no
            // edits finds no changes.
            this.cmp_DetailProfil.AcceptChanges();

            // Accepting on the model too keeps its change state in line with the dataset once the
            // profile is saved.
            this._Model.AcceptChanges();

            // The label is passed as a format argument for the {0} placeholder, so the toast names
            // the profile that was just created.
            Toaster_Send_Success(_oLocal.GetText(Asy.IdRes, cst.A_ete_cree_avec_succes, "Profil {0} a ete cree avec succes", this.cmp_CurProfil.lib_profil));

            return true;
        }
        protected bool Model_Modifier()
        {
            // The update uses the same dataset by reference; a false return leaves the rows with
            // their pending changes and shows ErrorMsg from the data layer.
            if (!this.appAdmProfil.Update_Detail_Profil(ref this.cmp_DetailProfil))
            {
                string sMsgError, sTitle;
                sTitle = _oLocal.GetText(Asy.IdRes, cst.Modification_Profil, "Modification Profil");
                sMsgError = _oLocal.GetText(Asy.IdRes, cst.Une_erreur_est_intervenue_lors_de_la_modification_du_profil, "Une erreur est intervenue lors de la modification du profil") + " : " + appAdmProfil.ErrorMsg;
                this.MessageBox_Show_Error(sMsgError, sTitle);
                return false;
            }
            // The try covers only the steps after a successful update: accepting changes and
            // showing the toast. An exception there is reported with ex.Message and turns the
            // result into false even though Update_Detail_Profil had already returned true.
            try
            {
                this.cmp_DetailProfil.AcceptChanges();
                _Model.AcceptChanges();
                Toaster_Send_Success(_oLocal.GetText(Asy.IdRes, cst.La_mise_a_jour_du_profil_a_ete_realisee, "La mise a jour du profil a ete reailse"));

                return true;
            }
            catch (Exception ex)
            {
                string sMsgError, sTitle;
                sTitle = _oLocal.GetText(Asy.IdRes, cst.Modification_Profil, "Modification Profil");
                sMsgError = _oLocal.GetText(Asy.IdRes, cst.Une_erreur_est_intervenue_lors_de_la_modification_du_profil, "Une erreur est intervenue lors de la modification du profil") + " : " + ex.Message;
                this.MessageBox_Show_Error(sMsgError, sTitle);
                return false;
            }
        }

        /// <summary>
        /// Returns true when the profile is saved, when there is nothing to save, or when the user
        /// answers No to the confirmation; it returns false only when validation fails or the data
        /// layer reports an error. p_Confirmer true asks Yes/No before writing, while false writes
        /// directly and reports "no changes" with a toast.
        /// </summary>
        public bool Saisie_Enregistrer(bool p_Confirmer)
        {
            string sMsg = "", sTitle = "";

            // In search mode or with no mode, nothing is saved and the call counts as successful.
            if (this.ModeSaisie == eModeSaisie.Recherche || this.ModeSaisie == eModeSaisie.Aucun)
            {
                return true;
            }

            if (!this.fp_PeutEnregistrer())
            {
                return false;
            }

            // The model is copied into the rows before the mode branch, so both the insert and the
            // change test below use the values the user entered.
            this.fp_PrivToOpenApp();

            bool bResultat = false;
            if (this.ModeSaisie == eModeSaisie.Insertion)
            {
                if (p_Confirmer)
                {
                    sTitle = _oLocal.GetText(Asy.IdRes, cst.Nouveau_Profil, "Nouveau Profil");
                    sMsg = _oLocal.GetText(Asy.IdRes, cst.Voulez_vous_enregistrer_le_profil, "Voulez-vous enregistrer le profil [{0} ] ?", this.cmp_CurProfil.lib_profil);
                    // The default button is No, and answering No returns true, so declining counts
                    // as success rather than as an error.
                    if (MessageBox_Show(sMsg, sTitle, MessageBoxImage.Question, MessageBoxButton.YesNo, MessageBoxResult.No) == MessageBoxResult.No)
                    {
                        return true;
                    }
                }
                bResultat = Model_Ajouter();
            }
            else
            {
                //Pas de modif
                if (!DatasetTools.HasChanges(this.cmp_DetailProfil))
                {
                    // The toast appears only on the unconfirmed path; with confirmation requested,
                    // an unchanged profile returns silently.
                    if (!p_Confirmer)
                    {
                        Toaster_Send_Success(_oLocal.GetText(Asy.IdRes, cst.Aucune_modification_detectee, "Aucune modification detectee"));
                    }
                    return true;
                }
                else
                {
                    if (p_Confirmer)
                    {
                        sTitle = _oLocal.GetText(Asy.IdRes, cst.Modification_Profil, "Modification Profil");
                        sMsg = _oLocal.GetText(Asy.IdRes, cst.Voulez_vous_reellement_enregistrer_les_modifications_sur_le_profil, "Voulez-vous reellement enregistrer les modifications sur le profil [{0}]?", this.cmp_CurProfil.lib_profil);
                        // Same rule as for insertion: the default answer is No, and No returns
                        // true without writing anything.
                        if (MessageBox_Show(sMsg, sTitle
                                , MessageBoxImage.Question
                                , MessageBoxButton.YesNo
                                , MessageBoxResult.No) == MessageBoxResult.No)
                        {
                            return true;
                        }
                    }
                    bResultat = Model_Modifier();
                }
            }
            return bResultat;
        }


        /// <summary>
        /// Se charge de la validation et de l'application des contrôles sur les données
        /// saisit dans l'entité métier avant l'enregistrement sur le dataset.
        /// </summary>
        private bool fp_PeutEnregistrer()
        {
            // Only a null or empty label is refused; a label of spaces passes this check.
            if (string.IsNullOrEmpty(this.Model.lib_profil))
            {
                this.MessageBox_Show_Error(_oLocal.GetText(Asy.IdRes, cst.Veuillez_completer_le_libelle_du_profil, "Veuillez completer le libelle du profil."), _oLocal.GetText(Asy.IdRes, cst.Enregistrement_profil, "Enregistrement profil"));
                return false;
            }

            return true;
        }

        /***************************************************************************
         * 
         * Méthode permettant de charger la structure initial des privilèges Détails d'un profil.
         * 
        ***************************************************************************/
        private void fp_Action_InitialiserPrivilegeDefaultDetail()
        {
            // Enum.GetValues returns every member of eCleProfilRegis, so each key gets a row;
            // fp_Ajouter_Privilege skips keys that already have one, and calling this twice
            // creates no duplicates.
            eCleProfilRegis[] lstCles = (eCleProfilRegis[])Enum.GetValues(typeof(eCleProfilRegis));
            for (int i = 0; i < lstCles.Length; i++)
            {
                eCleProfilRegis cle = lstCles[i];
                string sValeur;
                // The default comes from the member name alone. For example, Priv_Suppr_Prospect
                // becomes "1" and Priv_ERP_Prospect becomes "0". eClePrivilegeProfilRegis keys
                // such as crm_activee get no row here.
                if (Enum.GetName(typeof(eCleProfilRegis), cle).StartsWith(cst.Prefixe_Privilege_Defaut))
                {
                    sValeur = cst.Ok;
                }
                else
                {
                    sValeur = cst.No;
                }
                fp_Ajouter_Privilege(cle, sValeur);
            }
        }

        /// <summary>
        /// Ajoute la ligne de privilege dans le dataset si elle n'existe pas encore pour le profil courant.
        /// </summary>
        private void fp_Ajouter_Privilege(Enum p_oCle, string p_sValeur)
        {
            // Takes an Enum so the same helper can store any enum's member name as the row key;
            // the name, not the numeric value, is what gets stored and later parsed back.
            string sCle = Enum.GetName(p_oCle.GetType(), p_oCle);
            // The existence test is per profile and key. Rows already read from the database or
            // added earlier keep their value, and only missing keys get the default.
            if (!this.cmp_DetailProfil.crmp_profil_regis.ExistsCle(this.cmp_CurProfil.id_profil, sCle))
            {
                dsProfil1.crmp_profil_regisRow rdr = null;
                // The data layer creates the row, hands it back through rdr and updates
                // cmp_iIndexCle. If rdr comes back null, no key or value is set and the key is
                // simply not added.
                this.appAdmProfil.New_Profil_Regis(ref this.cmp_DetailProfil, ref rdr, ref this.cmp_iIndexCle);
                if (rdr != null)
                {
                    rdr.id_profil = this.cmp_CurProfil.id_profil;
                    rdr.cle = sCle;
                    rdr.valeur = p_sValeur;
                }
            }
        }


        /// <summary>
        /// Used only for a new profile. It checks creating a Suspect, every Suppr and Suppr contact
        /// box, and leaves all creation of other types, ERP and transition boxes unchecked.
        /// </summary>
        private void fp_InitialisationprivilegesDetails_ChkbOption()
        {
            //Gestion des coches pour le Privileges Créer de contact
            Model.chk_crea_Suspect = true;
            Model.chk_crea_Prospect = false;
            Model.chk_crea_Client = false;
            Model.chk_crea_Fournisseur = false;
            Model.chk_crea_Partenaire = false;
            Model.chk_crea_Concurrent = false;

            //Gestion des coches pour le Privileges ERP.
            Model.chk_erp_Suspect = false;
            Model.chk_erp_Prospect = false;
            Model.chk_erp_Client = false;
            Model.chk_erp_Fournisseur = false;
            Model.chk_erp_Partenaire = false;
            Model.chk_erp_Concurrent = false;

            //Gestion des coches pour le Privileges ERP Passage
            Model.chk_Suspect_Prospect = false;
            Model.chk_Suspect_Client = false;
            Model.chk_Suspect_Fournisseur = false;
            Model.chk_Suspect_Partenaire = false;
            Model.chk_Suspect_Concurrent = false;

            Model.chk_Prospect_Suspect = false;
            Model.chk_Prospect_Client = false;
            Model.chk_Prospect_Fournisseur = false;
            Model.chk_Prospect_Partenaire = false;
            Model.chk_Prospect_Concurrent = false;

            Model.chk_Client_Suspect = false;
            Model.chk_Client_Prospect = false;
            Model.chk_Client_Fournisseur = false;
            Model.chk_Client_Partenaire = false;
            Model.chk_Client_Concurrent = false;

            Model.chk_Fournisseur_Suspect = false;
            Model.chk_Fournisseur_Prospect = false;
            Model.chk_Fournisseur_Client = false;
            Model.chk_Fournisseur_Partenaire = false;
            Model.chk_Fournisseur_Concurrent = false;

            Model.chk_Partenaire_Suspect = false;
            Model.chk_Partenaire_Prospect = false;
            Model.chk_Partenaire_Client = false;
            Model.chk_Partenaire_Fournisseur = false;
            Model.chk_Partenaire_Concurrent = false;

            Model.chk_Concurrent_Suspect = false;
            Model.chk_Concurrent_Prospect = false;
            Model.chk_Concurrent_Client = false;
            Model.chk_Concurrent_Fournisseur = false;
            Model.chk_Concurrent_Partenaire = false;

            //Gestion des coches pour le Privileges Suppr
            Model.chk_sup_Suspect = true;
            Model.chk_sup_Prospect = true;
            Model.chk_sup_Client = true;
            Model.chk_sup_Fournisseur = true;
            Model.chk_sup_Partenaire = true;
            Model.chk_sup_Concurrent = true;


            //Gestion des coches pour le Privileges Suppr Contact
            Model.chk_sup_contact_Suspect = true;
            Model.chk_sup_contact_Prospect = true;
            Model.chk_sup_contact_Client = true;
            Model.chk_sup_contact_Fournisseur = true;
            Model.chk_sup_contact_Partenaire = true;
            Model.chk_sup_contact_Concurrent = true;
        }

        /// <summary>
        /// Defaults for an opened profile, applied before its stored rows. Any key with a stored
        /// row overrides these, so they matter only for keys the profile lacks. Compared with the
        /// new-profile defaults, all creation boxes, ERP for every type but Suspect, and the
        /// transitions from Suspect, from Prospect and from Client to Suspect or Prospect are
        /// checked.
        /// </summary>
        private void fp_InitialisationprivilegesDetails_ChkbNoOption()
        {
            //Gestion des coches pour le Privileges Créer de contact
            Model.chk_crea_Suspect = true;
            Model.chk_crea_Prospect = true;
            Model.chk_crea_Client = true;
            Model.chk_crea_Fournisseur = true;
            Model.chk_crea_Partenaire = true;
            Model.chk_crea_Concurrent = true;

            //Gestion des coches pour le Privileges ERP.
            Model.chk_erp_Suspect = false;
            Model.chk_erp_Prospect = true;
            Model.chk_erp_Client = true;
            Model.chk_erp_Fournisseur = true;
            Model.chk_erp_Partenaire = true;
            Model.chk_erp_Concurrent = true;

            //Gestion des coches pour le Privileges ERP Passage
            Model.chk_Suspect_Prospect = true;
            Model.chk_Suspect_Client = true;
            Model.chk_Suspect_Fournisseur = true;
            Model.chk_Suspect_Partenaire = true;
            Model.chk_Suspect_Concurrent = true;

            Model.chk_Prospect_Suspect = true;
            Model.chk_Prospect_Client = true;
            Model.chk_Prospect_Fournisseur = true;
            Model.chk_Prospect_Partenaire = true;
            Model.chk_Prospect_Concurrent = true;

            Model.chk_Client_Suspect = true;
            Model.chk_Client_Prospect = true;
            Model.chk_Client_Fournisseur = false;
            Model.chk_Client_Partenaire = false;
            Model.chk_Client_Concurrent = false;

            Model.chk_Fournisseur_Suspect = false;
            Model.chk_Fournisseur_Prospect = false;
            Model.chk_Fournisseur_Client = false;
            Model.chk_Fournisseur_Partenaire = false;
            Model.chk_Fournisseur_Concurrent = false;

            Model.chk_Partenaire_Suspect = false;
            Model.chk_Partenaire_Prospect = false;
            Model.chk_Partenaire_Client = false;
            Model.chk_Partenaire_Fournisseur = false;
            Model.chk_Partenaire_Concurrent = false;

            Model.chk_Concurrent_Suspect = false;
            Model.chk_Concurrent_Prospect = false;
            Model.chk_Concurrent_Client = false;
            Model.chk_Concurrent_Fournisseur = false;
            Model.chk_Concurrent_Partenaire = false;

            //Gestion des coches pour le Privileges Suppr
            Model.chk_sup_Suspect = true;
            Model.chk_sup_Prospect = true;
            Model.chk_sup_Client = true;
            Model.chk_sup_Fournisseur = true;
            Model.chk_sup_Partenaire = true;
            Model.chk_sup_Concurrent = true;


            //Gestion des coches pour le Privileges Suppr Contact
            Model.chk_sup_contact_Suspect = true;
            Model.chk_sup_contact_Prospect = true;
            Model.chk_sup_contact_Client = true;
            Model.chk_sup_contact_Fournisseur = true;
            Model.chk_sup_contact_Partenaire = true;
            Model.chk_sup_contact_Concurrent = true;
        }


        /// <summary>
        /// Méthode permettant de charger les données de privilèges pour un profil donnée.
        /// </summary>
        private void fp_Action_Charger_Privilege(ref dsProfil1 p_dsProfil, int Profil_Courant)
        {
            // The tables are filtered by id_profil, so rows for another profile in the same
            // dataset are ignored. The dataset is taken by reference although this method only
            // reads it.
            foreach (dsProfil1.crmp_profil_regisRow rdr in p_dsProfil.crmp_profil_regis.Rows)
            {
                if (rdr.id_profil == Profil_Courant)
                {
                    try
                    {
                        eCleProfilRegis x;
                        // Enum.Parse throws when the key names no member, and the catch below then
                        // tries the second enum. Any exception from the model setter inside this
                        // try also leads to that fallback.
                        x = (eCleProfilRegis)Enum.Parse(typeof(eCleProfilRegis), rdr.cle);
                        fp_Affecter_cmp_Enregis(x, rdr.valeur);
                    }
                    catch (Exception)
                    {
                        try
                        {
                            eClePrivilegeProfilRegis priv;
                            // Second chance for keys such as crm_activee or masquer_opport. A key
                            // that matches neither enum is skipped, leaving its checkbox at the
                            // default set earlier.
                            priv = (eClePrivilegeProfilRegis)Enum.Parse(typeof(eClePrivilegeProfilRegis), rdr.cle);
                            fp_Affecter_cmp_Privilege(priv, rdr.valeur);
                        }
                        catch (Exception)
                        {
                            //Pas de privilege
                        }
                    }

                }
            }
        }

        private void fp_Action_Charger_Privilege_To_Dataset(int Profil_Courant)
        {
            foreach (dsProfil1.crmp_profil_regisRow rdr in this.cmp_DetailProfil.crmp_profil_regis.Rows)
            {
                if (rdr.id_profil == Profil_Courant)
                {
                    // Starts empty: a key that parses as neither enum keeps this value, so its
                    // row's value is replaced by an empty string when it differs.
                    string newVal = string.Empty;
                    try
                    {
                        eCleProfilRegis x;
                        x = (eCleProfilRegis)Enum.Parse(typeof(eCleProfilRegis), rdr.cle);
                        // The getter returns "0" for an eCleProfilRegis member not listed in its
                        // switch, so such a row is saved as unchecked.
                        newVal = fp_Affecter_cmp_Enregis(x);
                    }
                    catch (Exception)
                    {
                        try
                        {

                            eClePrivilegeProfilRegis priv;
                            priv = (eClePrivilegeProfilRegis)Enum.Parse(typeof(eClePrivilegeProfilRegis), rdr.cle);
                            newVal = fp_Affecter_cmp_Privilege(priv);
                        }
                        catch (Exception)
                        {
                            //Pas de privilege
                        }
                    }

                    // Writes only when the value differs, so rows matching their checkbox stay
                    // untouched for the DatasetTools.HasChanges test in Saisie_Enregistrer.
                    if (rdr.valeur != newVal)
                    {
                        rdr.valeur = newVal;
                    }
                }
            }
        }

        private void fp_Affecter_cmp_Enregis(eCleProfilRegis p_oCleProfilRegis, string p_sVal1)
        {
            // Turns the stored text into a checkbox state: "1" gives true and anything else gives
            // false. For example, "0", "" or null all leave the box unchecked.
            bool bVal1 = p_sVal1==cst.Ok;
            switch (p_oCleProfilRegis)
            {
                //Privilege de Création
                case eCleProfilRegis.Priv_Creer_Suspect:
                    Model.chk_crea_Suspect = bVal1;
                    break;
                case eCleProfilRegis.Priv_Creer_Prospect:
                    Model.chk_crea_Prospect = bVal1;
                    break;
                case eCleProfilRegis.Priv_Creer_Client:
                    Model.chk_crea_Client = bVal1;
                    break;
                case eCleProfilRegis.Priv_Creer_Fournisseur:
                    Model.chk_crea_Fournisseur = bVal1;
                    break;
                case eCleProfilRegis.Priv_Creer_Partenaire:
                    Model.chk_crea_Partenaire = bVal1;
                    break;
                case eCleProfilRegis.Priv_Creer_Concurrent:
                    Model.chk_crea_Concurrent = bVal1;
                    break;
                
                //Privilege d'Erp.
                case eCleProfilRegis.Priv_ERP_Suspect:
                    Model.chk_erp_Suspect = bVal1;
                    break;
                case eCleProfilRegis.Priv_ERP_Prospect:
                    Model.chk_erp_Prospect = bVal1;
                    break;
                case eCleProfilRegis.Priv_ERP_Client:
                    Model.chk_erp_Client = bVal1;
                    break;
                case eCleProfilRegis.Priv_ERP_Fournisseur:
                    Model.chk_erp_Fournisseur = bVal1;
                    break;
                case eCleProfilRegis.Priv_ERP_Partenaire:
                    Model.chk_erp_Partenaire = bVal1;
                    break;
                case eCleProfilRegis.Priv_ERP_Concurrent:
                    Model.chk_erp_Concurrent = bVal1;
                    break;

                //Privilege d'Actio nSuspect
                case eCleProfilRegis.Priv_Suspect_Prospect:
                    Model.chk_Suspect_Prospect = bVal1;
                    break;
                case eCleProfilRegis.Priv_Suspect_Client:
                    Model.chk_Suspect_Client = bVal1;
                    break;
                case eCleProfilRegis.Priv_Suspect_Fournisseur:
                    Model.chk_Suspect_Fournisseur = bVal1;
                    break;
                case eCleProfilRegis.Priv_Suspect_Partenaire:
                    Model.chk_Suspect_Partenaire = bVal1;
                    break;
                case eCleProfilRegis.Priv_Suspect_Concurrent:
                    Model.chk_Suspect_Concurrent = bVal1;
                    break;

                //Privilege d'action Prospect
                case eCleProfilRegis.Priv_Prospect_Suspect:
                    Model.chk_Prospect_Suspect = bVal1;
                    break;
                case eCleProfilRegis.Priv_Prospect_Client:
                    Model.chk_Prospect_Client = bVal1;
                    break;
                case eCleProfilRegis.Priv_Prospect_Fournisseur:
                    Model.chk_Prospect_Fournisseur = bVal1;
                    break;
                case eCleProfilRegis.Priv_Prospect_Partenaire:
                    Model.chk_Prospect_Partenaire = bVal1;
                    break;
                case eCleProfilRegis.Priv_Prospect_Concurrent:
                    Model.chk_Prospect_Concurrent = bVal1;
                    break;

                //Privilege d'action Client
                case eCleProfilRegis.Priv_Client_Suspect:
                    Model.chk_Client_Suspect = bVal1;
                    break;
                case eCleProfilRegis.Priv_Client_Prospect:
                    Model.chk_Client_Prospect = bVal1;
                    break;
                case eCleProfilRegis.Priv_Client_Fournisseur:
                    Model.chk_Client_Fournisseur = bVal1;
                    break;
                case eCleProfilRegis.Priv_Client_Partenaire:
                    Model.chk_Client_Partenaire = bVal1;
                    break;
                case eCleProfilRegis.Priv_Client_Concurrent:
                    Model.chk_Client_Concurrent = bVal1;
                    break;

                //Privilege d'action Fournisseur
                case eCleProfilRegis.Priv_Fournisseur_Suspect:
                    Model.chk_Fournisseur_Suspect = bVal1;
                    break;
                case eCleProfilRegis.Priv_Fournisseur_Prospect:
                    Model.chk_Fournisseur_Prospect = bVal1;
                    break;
                case eCleProfilRegis.Priv_Fournisseur_Client:
                    Model.chk_Fournisseur_Client = bVal1;
                    break;
                case eCleProfilRegis.Priv_Fournisseur_Partenaire:
                    Model.chk_Fournisseur_Partenaire = bVal1;
                    break;
                case eCleProfilRegis.Priv_Fournisseur_Concurrent:
                    Model.chk_Fournisseur_Concurrent = bVal1;
                    break;
               //Privilege d'action Partenaire
                case eCleProfilRegis.Priv_Partenaire_Suspect:
                    Model.chk_Partenaire_Suspect = bVal1;
                    break;
                case eCleProfilRegis.Priv_Partenaire_Prospect:
                    Model.chk_Partenaire_Prospect = bVal1;
                    break;
                case eCleProfilRegis.Priv_Partenaire_Client:
                    Model.chk_Partenaire_Client = bVal1;
                    break;
                case eCleProfilRegis.Priv_Partenaire_Fournisseur:
                    Model.chk_Partenaire_Fournisseur = bVal1;
                    break;
                case eCleProfilRegis.Priv_Partenaire_Concurrent:
                    Model.chk_Partenaire_Concurrent = bVal1;
                    break;
                //Privilege d'action Concurrent
                case eCleProfilRegis.Priv_Concurrent_Suspect:
                    Model.chk_Concurrent_Suspect = bVal1;
                    break;
                case eCleProfilRegis.Priv_Concurrent_Prospect:
                    Model.chk_Concurrent_Prospect = bVal1;
                    break;
                case eCleProfilRegis.Priv_Concurrent_Client:
                    Model.chk_Concurrent_Client = bVal1;
                    break;
                case eCleProfilRegis.Priv_Concurrent_Fournisseur:
                    Model.chk_Concurrent_Fournisseur = bVal1;
                    break;
                case eCleProfilRegis.Priv_Concurrent_Partenaire:
                    Model.chk_Concurrent_Partenaire = bVal1;
                    break;
                
                //Privilege d'action sur suppr Suspect
                case eCleProfilRegis.Priv_Suppr_Suspect:
                    Model.chk_sup_Suspect = bVal1;
                    break;
                case eCleProfilRegis.Priv_Suppr_Prospect:
                    Model.chk_sup_Prospect = bVal1;
                    break;
                case eCleProfilRegis.Priv_Suppr_Client:
                    Model.chk_sup_Client = bVal1;
                    break;
                case eCleProfilRegis.Priv_Suppr_Fournisseur:
                    Model.chk_sup_Fournisseur = bVal1;
                    break;
                case eCleProfilRegis.Priv_Suppr_Partenaire:
                    Model.chk_sup_Partenaire = bVal1;
                    break;
                case eCleProfilRegis.Priv_Suppr_Concurrent:
                    Model.chk_sup_Concurrent = bVal1;
                    break;
                
                //Privilege d'action sur suppr contact
                case eCleProfilRegis.Priv_Suppr_Suspect_Contact:
                    Model.chk_sup_contact_Suspect = bVal1;
                    break;
                case eCleProfilRegis.Priv_Suppr_Prospect_Contact:
                    Model.chk_sup_contact_Prospect = bVal1;
                    break;
                case eCleProfilRegis.Priv_Suppr_Client_Contact:
                    Model.chk_sup_contact_Client = bVal1;
                    break;
                case eCleProfilRegis.Priv_Suppr_Fournisseur_Contact:
                    Model.chk_sup_contact_Fournisseur = bVal1;
                    break;
                case eCleProfilRegis.Priv_Suppr_Partenaire_Contact:
                    Model.chk_sup_contact_Partenaire = bVal1;
                    break;
                case eCleProfilRegis.Priv_Suppr_Concurrent_Contact:
                    Model.chk_sup_contact_Concurrent = bVal1;
                    break;
                
               

                // A member without a case here leaves the model untouched, so its checkbox keeps
                // the default applied before loading.
                default:
                    break;
            }
        }

        private string fp_Affecter_cmp_Enregis(eCleProfilRegis p_oCleProfilRegis)
        {
            // Starts false, so a member with no case below is returned as "0".
            bool bVal1 = false;
            switch (p_oCleProfilRegis)
            {
                //Privilege de Création
                case eCleProfilRegis.Priv_Creer_Suspect:
                    bVal1 = Model.chk_crea_Suspect;
                    break;
                case eCleProfilRegis.Priv_Creer_Prospect:
                    bVal1 = Model.chk_crea_Prospect;
                    break;
                case eCleProfilRegis.Priv_Creer_Client:
                    bVal1 = Model.chk_crea_Client;
                    break;
                case eCleProfilRegis.Priv_Creer_Fournisseur:
                    bVal1 = Model.chk_crea_Fournisseur;
                    break;
                case eCleProfilRegis.Priv_Creer_Partenaire:
                    bVal1 = Model.chk_crea_Partenaire;
                    break;
                case eCleProfilRegis.Priv_Creer_Concurrent:
                    bVal1 = Model.chk_crea_Concurrent;
                    break;

                //Privilege d'Erp.
                case eCleProfilRegis.Priv_ERP_Suspect:
                    bVal1 = Model.chk_erp_Suspect;
                    break;
                case eCleProfilRegis.Priv_ERP_Prospect:
                    bVal1 = Model.chk_erp_Prospect;
                    break;
                case eCleProfilRegis.Priv_ERP_Client:
                    bVal1 = Model.chk_erp_Client;
                    break;
                case eCleProfilRegis.Priv_ERP_Fournisseur:
                    bVal1 = Model.chk_erp_Fournisseur;
                    break;
                case eCleProfilRegis.Priv_ERP_Partenaire:
                    bVal1 = Model.chk_erp_Partenaire;
                    break;
                case eCleProfilRegis.Priv_ERP_Concurrent:
                    bVal1 = Model.chk_erp_Concurrent;
                    break;

                //Privilege d'Action Suspect
                case eCleProfilRegis.Priv_Suspect_Prospect:
                    bVal1 = Model.chk_Suspect_Prospect;
                    break;
                case eCleProfilRegis.Priv_Suspect_Client:
                    bVal1 = Model.chk_Suspect_Client;
                    break;
                case eCleProfilRegis.Priv_Suspect_Fournisseur:
                    bVal1 = Model.chk_Suspect_Fournisseur;
                    break;
                case eCleProfilRegis.Priv_Suspect_Partenaire:
                    bVal1 = Model.chk_Suspect_Partenaire;
                    break;
                case eCleProfilRegis.Priv_Suspect_Concurrent:
                    bVal1 = Model.chk_Suspect_Concurrent;
                    break;

                //Privilege d'action Prospect
                case eCleProfilRegis.Priv_Prospect_Suspect:
                    bVal1 = Model.chk_Prospect_Suspect;
                    break;
                case eCleProfilRegis.Priv_Prospect_Client:
                    bVal1 = Model.chk_Prospect_Client;
                    break;
                case eCleProfilRegis.Priv_Prospect_Fournisseur:
                    bVal1 = Model.chk_Prospect_Fournisseur;
                    break;
                case eCleProfilRegis.Priv_Prospect_Partenaire:
                    bVal1 = Model.chk_Prospect_Partenaire;
                    break;
                case eCleProfilRegis.Priv_Prospect_Concurrent:
                    bVal1 = Model.chk_Prospect_Concurrent;
                    break;

                //Privilege d'action Client
                case eCleProfilRegis.Priv_Client_Suspect:
                    bVal1 = Model.chk_Client_Suspect;
                    break;
                case eCleProfilRegis.Priv_Client_Prospect:
                    bVal1 = Model.chk_Client_Prospect;
                    break;
                case eCleProfilRegis.Priv_Client_Fournisseur:
                    bVal1 = Model.chk_Client_Fournisseur;
                    break;
                case eCleProfilRegis.Priv_Client_Partenaire:
                    bVal1 = Model.chk_Client_Partenaire;
                    break;
                case eCleProfilRegis.Priv_Client_Concurrent:
                    bVal1 = Model.chk_Client_Concurrent;
                    break;

                //Privilege d'action Fournisseur
                case eCleProfilRegis.Priv_Fournisseur_Suspect:
                    bVal1 = Model.chk_Fournisseur_Suspect;
                    break;
                case eCleProfilRegis.Priv_Fournisseur_Prospect:
                    bVal1 = Model.chk_Fournisseur_Prospect;
                    break;
                case eCleProfilRegis.Priv_Fournisseur_Client:
                    bVal1 = Model.chk_Fournisseur_Client;
                    break;
                case eCleProfilRegis.Priv_Fournisseur_Partenaire:
                    bVal1 = Model.chk_Fournisseur_Partenaire;
                    break;
                case eCleProfilRegis.Priv_Fournisseur_Concurrent:
                    bVal1 = Model.chk_Fournisseur_Concurrent;
                    break;
                //Privilege d'action Partenaire
                case eCleProfilRegis.Priv_Partenaire_Suspect:
                    bVal1 = Model.chk_Partenaire_Suspect;
                    break;
                case eCleProfilRegis.Priv_Partenaire_Prospect:
                    bVal1 = Model.chk_Partenaire_Prospect;
                    break;
                case eCleProfilRegis.Priv_Partenaire_Client:
                    bVal1 = Model.chk_Partenaire_Client;
                    break;
                case eCleProfilRegis.Priv_Partenaire_Fournisseur:
                    bVal1 = Model.chk_Partenaire_Fournisseur;
                    break;
                case eCleProfilRegis.Priv_Partenaire_Concurrent:
                    bVal1 = Model.chk_Partenaire_Concurrent;
                    break;
                //Privilege d'action Concurrent
                case eCleProfilRegis.Priv_Concurrent_Suspect:
                    bVal1 = Model.chk_Concurrent_Suspect;
                    break;
                case eCleProfilRegis.Priv_Concurrent_Prospect:
                    bVal1 = Model.chk_Concurrent_Prospect;
                    break;
                case eCleProfilRegis.Priv_Concurrent_Client:
                    bVal1 = Model.chk_Concurrent_Client;
                    break;
                case eCleProfilRegis.Priv_Concurrent_Fournisseur:
                    bVal1 = Model.chk_Concurrent_Fournisseur;
                    break;
                case eCleProfilRegis.Priv_Concurrent_Partenaire:
                    bVal1 = Model.chk_Concurrent_Partenaire;
                    break;

                //Privilege d'action sur suppr Suspect
                case eCleProfilRegis.Priv_Suppr_Suspect:
                    bVal1 = Model.chk_sup_Suspect;
                    break;
                case eCleProfilRegis.Priv_Suppr_Prospect:
                    bVal1 = Model.chk_sup_Prospect;
                    break;
                case eCleProfilRegis.Priv_Suppr_Client:
                    bVal1 = Model.chk_sup_Client;
                    break;
                case eCleProfilRegis.Priv_Suppr_Fournisseur:
                    bVal1 = Model.chk_sup_Fournisseur;
                    break;
                case eCleProfilRegis.Priv_Suppr_Partenaire:
                    bVal1 = Model.chk_sup_Partenaire;
                    break;
                case eCleProfilRegis.Priv_Suppr_Concurrent:
                    bVal1 = Model.chk_sup_Concurrent;
                    break;

                //Privilege d'action sur suppr contact
                case eCleProfilRegis.Priv_Suppr_Suspect_Contact:
                    bVal1 = Model.chk_sup_contact_Suspect;
                    break;
                case eCleProfilRegis.Priv_Suppr_Prospect_Contact:
                    bVal1 = Model.chk_sup_contact_Prospect;
                    break;
                case eCleProfilRegis.Priv_Suppr_Client_Contact:
                    bVal1 = Model.chk_sup_contact_Client;
                    break;
                case eCleProfilRegis.Priv_Suppr_Fournisseur_Contact:
                    bVal1 = Model.chk_sup_contact_Fournisseur;
                    break;
                case eCleProfilRegis.Priv_Suppr_Partenaire_Contact:
                    bVal1 = Model.chk_sup_contact_Partenaire;
                    break;
                case eCleProfilRegis.Priv_Suppr_Concurrent_Contact:
                    bVal1 = Model.chk_sup_contact_Concurrent;
                    break;
            }
            // Mapped back to the same "1"/"0" strings the setter reads, so a load then save of an
            // untouched checkbox leaves the stored value as it was.
            return (bVal1?cst.Ok:cst.No);
        }
     
        /// <summary>
        /// Encapsule la valeur de la prise en compte impacte du choix du privilege saisie
        /// dans la vue métier des privilèges vers le dataset générique .
        /// 
        /// Cette méthode est utilisé lors du mode modification d'un profil tandis que pour 
        /// l'ajout la méthode est appliqué directement aux venues et non l'instance du dataset.
        ///     
        ///     Nouveau profil => Model => DataSet
        ///     Modification profil => DataSet <= Model <=-> Vue graphique
        /// </summary>
        private void fp_Affecter_cmp_Privilege(eClePrivilegeProfilRegis p_oPrivilegeProfil, string p_sVal1)
        { 
            // Same "1" test as for the privilege keys; only crm_activee and masquer_opport are
            // mapped, and any other member leaves the model unchanged.
            bool bVal1 = p_sVal1==cst.Ok;
            switch (p_oPrivilegeProfil)
            {
                case eClePrivilegeProfilRegis.crm_activee:
                    Model.crm_activee = bVal1;
                    break;
                case eClePrivilegeProfilRegis.masquer_opport:
                    Model.masquer_opport = bVal1;
                    break;
                default:
                    break;
            }
        }

        private string fp_Affecter_cmp_Privilege(eClePrivilegeProfilRegis p_oPrivilegeProfil)
        {
            // Starts false, so an eClePrivilegeProfilRegis member other than the two handled below
            // is saved as "0".
            bool bVal1 = false;
            switch (p_oPrivilegeProfil)
            {
                case eClePrivilegeProfilRegis.crm_activee:
                    bVal1 = Model.crm_activee;
                    break;
                case eClePrivilegeProfilRegis.masquer_opport:
                    bVal1 = Model.masquer_opport;
                    break;
            }
            // Returns the same "1"/"0" strings read by the loading overload, so the round trip
            // through the model keeps these two flags as stored.
            return (bVal1 ? cst.Ok : cst.No);
        }
        #endregion
    }
}
