/*
 * Abstract view model for editing one restriction record. It creates or loads a single row in a
 * dsRestriction0 dataset through claAppRestriction and copies that row into a
 * modelAdminDetailRestriction for the view. On save it copies the model back and writes the
 * dataset as an insert or an update, depending on the entry mode. Derived classes fill in the
 * empty virtual hooks, which run at fixed points: the catalogue hook when a sub-domain is set,
 * deserialisation at the end of Model_Initialize and serialisation at the end of
 * Model_Sauvegarder. Initialiser must create the dataset before any Action_ method fills it, and
 * the two request events are raised only through protected methods meant for derived classes.
 */
using System;
using System.Collections.Generic;
using System.Windows;

using CalreVo.Kernel;
using CalreVo.Wpf;

using ReflexClient.Common;
using ReflexClient.AppLayer;
using ReflexClient.Models;


namespace ReflexClient.ViewModels
{
    public abstract partial class VM_AdminDetailRestriction : ViewModelBase
    {
        protected eModuleReflex _id_Domaine;
        protected string _lib_Domaine;
        /// <summary>
        /// The key is exposed as id_Sous_domaine, and the value becomes the sub-domain label in
        /// Model_Initialize. Until Charger_Sous_Domaine runs, this holds the default pair: key 0
        /// and a null value.
        /// </summary>
        protected KeyValuePair<byte, string> _item_Sous_domaine;

        public eModuleReflex id_Domaine { get { return _id_Domaine; } }
        public byte id_Sous_domaine { get { return _item_Sous_domaine.Key; } }

        /// <summary>
        /// Does the fill, add and update work on the dataset, and exposes ErrorMsg, which is shown
        /// to the user when an add or update fails.
        /// </summary>
        protected claAppRestriction _App_Restriction;
        protected claAppXmldoc _App_Doc;

        protected dsListeConfig.dtListeChampDataTable _dt_ChampRef;
        public dsListeConfig.dtListeChampDataTable dt_ChampRef
        {
            get { return _dt_ChampRef; }
            set { _dt_ChampRef = value; }
        }
        protected dsListeConfig.dtListeGroupeDataTable _dt_Groupe;
        public dsListeConfig.dtListeGroupeDataTable dt_Groupe
        {
            get { return _dt_Groupe; }
            set { _dt_Groupe = value; }
        }

        protected claSchemaTable _SchemaTable;
        public claSchemaTable SchemaTable { get { return _SchemaTable; } }

        protected modelAdminDetailRestriction _Model;
        protected dsRestriction0 _ds_DetailRestriction;
        /// <summary>
        /// After a new or open action this is always row 0 of crmp_restriction. Saisie_Abandonner
        /// sets it back to null.
        /// </summary>
        protected dsRestriction0.crmp_restrictionRow row_DetailRestriction;
        public dsRestriction0 ds_DetailRestriction { get { return _ds_DetailRestriction; } }

        protected string _LastRequest = "";
        public string LastRequest { get { return _LastRequest; } }

        protected string _Msg_Test_Syntaxe = "";
        public string Msg_Test_Syntaxe { get { return _Msg_Test_Syntaxe; } }

        /// <summary>
        /// Every Action_ method replaces this with a fresh instance before loading, so the view
        /// binds to a new object each time.
        /// </summary>
        public modelAdminDetailRestriction Model
        {
            get { return _Model; }
            set { SetProperty(ref _Model, value); }
        }

        private bool _exp_VISIBILITE_est_visible;
        public bool exp_VISIBILITE_est_visible
        {
            get { return _exp_VISIBILITE_est_visible; }
            set { SetProperty(ref _exp_VISIBILITE_est_visible, value); }
        }

        private byte _id_env_admin;

        public VM_AdminDetailRestriction(
            claBag p_oBag,
            ClaAppLayer p_oBaseCliente,
            byte p_id_env_admin
        ) : base(p_oBag, p_oBaseCliente)
        {
            _id_env_admin = p_id_env_admin;
            // The dataset is not created here, so Initialiser must run before any Action_ method.
            _App_Restriction = new claAppRestriction(_oBag);
        }

        /// <summary>
        /// Sous-domaine de la restriction (choisi dans la liste) et son catalogue de champs
        /// </summary>
        public void Charger_Sous_Domaine(KeyValuePair<byte, string> p_item_Sous_domaine)
        {
            // The sub-domain is stored before the catalogue hook runs, so overrides can already
            // read id_Sous_domaine.
            _item_Sous_domaine = p_item_Sous_domaine;
            f_Charger_Catalogue_Heritage();
        }

        public void Initialiser()
        {
            // Replaces any earlier dataset together with the rows it held.
            _ds_DetailRestriction = new dsRestriction0();
        }

        // =============================================================================
        #region Action

        #region Gestion des actions d'interface avec l'utilisateur
        public bool Action_Nouvelle_Restriction()
        {
            Model = new modelAdminDetailRestriction();

            // f_Nouvelle_Restriction returns true on every path, so this only fails if an
            // exception propagates.
            if (f_Nouvelle_Restriction()) return true;
            else return false;
        }

        public bool Action_Ouvrir_Restriction(int p_id_restriction)
        {
            Model = new modelAdminDetailRestriction();

            if (f_Ouvrir_Restriction(p_id_restriction)) return true;
            else return false;
        }

        public bool Action_Dupliquer_Restriction(int p_id_restriction)
        {
            Model = new modelAdminDetailRestriction();

            // Opening switches the mode to Modifier, so the duplicate check inside
            // f_Dupliquer_Restriction passes. Its result is ignored, and true is returned whenever
            // the open succeeded.
            if (f_Ouvrir_Restriction(p_id_restriction)) f_Dupliquer_Restriction();
            else return false;
            return true;
        }

        public bool Action_Tester_Syntaxe(eDemandeRequeteSQL p_Demande_Requete)
        {
            // The base hook always returns false, so only an override can report a successful
            // test.
            return f_Tester_Syntaxe_Heritage(p_Demande_Requete);
        }
        #endregion

        #region Gestion fonctionnelle
        private bool f_Nouvelle_Restriction()
        {
            // The mode is set first because Saisie_Enregistrer later uses it to choose between
            // inserting and updating.
            Changer_ModeSaisie(eModeSaisie.Creer);
            _App_Restriction.New_Detail_Restriction(_ds_DetailRestriction, _id_env_admin);
            // Assumes the previous call left at least one row; if the table is empty, this index
            // throws.
            row_DetailRestriction = _ds_DetailRestriction.crmp_restriction[0];
            Model_Initialize();
            // Raised after Model_Initialize, so listeners see a fully filled model.
            Raise_Model_Charge(new System.EventArgs());
            ViewTitle = _oLocal.GetText(Asy.IdRes, 60886, 62736);
            return true;
        }

        private bool f_Ouvrir_Restriction(int p_id_restriction)
        {
            Changer_ModeSaisie(eModeSaisie.Modifier);
            _App_Restriction.Fill_Detail_Restriction(_ds_DetailRestriction, p_id_restriction);
            row_DetailRestriction = _ds_DetailRestriction.crmp_restriction[0];
            Model_Initialize();
            Raise_Model_Charge(new System.EventArgs());
            // The title is a localized prefix followed by the label of the loaded restriction.
            ViewTitle = _oLocal.GetText(Asy.IdRes, 62704, 63480) + row_DetailRestriction.lib_restriction;
            return true;
        }

        private bool f_Dupliquer_Restriction()
        {
            // Only an existing restriction that was opened for modification can be duplicated;
            // otherwise nothing changes and false is returned.
            if (ModeSaisie != eModeSaisie.Modifier) return false;
            Changer_ModeSaisie(eModeSaisie.Creer);
            row_DetailRestriction.Change_status_to_Added();
            // -1 fails the id > 0 test used in Model_Initialize. Together with mode Creer, this
            // sends the next save through f_ValiderCreation.
            row_DetailRestriction.id_restriction = -1;
            Model.lib_id_restriction = "";
            // Only the model gets the localized suffix; Model_Sauvegarder copies it into the row
            // when saving.
            Model.Lib_restriction += _oLocal.GetText(Asy.IdRes, 60560) + _oLocal.GetText(Asy.IdRes, 62736, 59390) + _oLocal.GetText(Asy.IdRes, 63183);
            // The row still holds the original label here, so the title shows the source name and
            // not the suffixed one.
            ViewTitle = _oLocal.GetText(Asy.IdRes, 60573, 62851) + row_DetailRestriction.lib_restriction;
            return true;
        }

        private bool f_ValiderCreation()
        {
            string titre, txt;

            // On failure the pending dataset changes are kept, so the user can correct the entry
            // and save again.
            if (!_App_Restriction.Add_Detail_Restriction(_ds_DetailRestriction))
            {
                titre = _oLocal.GetText(Asy.IdRes, 61225, 59237);
                txt = _oLocal.GetText(Asy.IdRes, 63061, 57769) + _oLocal.GetText(Asy.IdRes, 58451) + _App_Restriction.ErrorMsg;
                MessageBox_Show_Error(txt, titre);
                return false;
            }

            // Accepting changes on both the dataset and the model makes a later HasChanges check
            // report no changes until the user edits again.
            _ds_DetailRestriction.AcceptChanges();
            _Model.AcceptChanges();
            Toaster_Send_Success(_oLocal.GetText(Asy.IdRes, 58197, 57886, row_DetailRestriction.lib_restriction), "");
            return true;
        }
        #endregion

        #region Gestion du transfert vers/depuis le Model

        #region Model Auto-généré - Initialidation vers Model VIEW
        private void Model_Initialize()
        {
            // Worked example: with id 42, the localized format string is applied to 42; with 0 or
            // -1, for instance after duplication, the label is left empty.
            if (row_DetailRestriction.id_restriction > 0)
            {
                Model.lib_id_restriction = string.Format(_oLocal.GetText(Asy.IdRes, 60535), row_DetailRestriction.id_restriction);
            }
            else Model.lib_id_restriction = "";
            Model.Lib_restriction = row_DetailRestriction.lib_restriction;
            // Uses the stored sub-domain label, which is null if Charger_Sous_Domaine was never
            // called.
            Model.Lib_sous_domaine = _oLocal.GetText(Asy.IdRes, 59578, 60679, _item_Sous_domaine.Value);

            Model.chk_actif = row_DetailRestriction.actif;

            // The hook runs last, so overrides can rely on the model fields above being filled.
            f_Deserialiser_Filtres_Heritage();
        }

        #endregion Model Auto-généré - Initialidation vers Model VIEW

        /// <summary>Recopie le modèle saisi dans la restriction avant son enregistrement</summary>
        private void Model_Sauvegarder()
        {
            // The fields are copied before the serialise hook, so overrides write their filters
            // into a row that is already up to date.
            row_DetailRestriction.lib_restriction = Model.Lib_restriction;
            row_DetailRestriction.actif = Model.chk_actif;

            f_Serialiser_Filtres_Heritage();
        }

        #endregion Gestion du transfert vers/depuis le Model
        #endregion Action

        // =============================================================================
        #region Event

        #region Demande de l'expression avant le test de syntaxe ou l'enregistrement
        public event RequestEventHandler Demande_Expression_Filtres;
        protected void Raise_Demande_Expression_Filtres(RequestEventArgs e)
        {
            // The delegate is copied to a local first, so a handler removed between the null check
            // and the call cannot cause a null invocation.
            RequestEventHandler handler = Demande_Expression_Filtres;
            if (handler != null) handler(this, e);
        }
        #endregion Demande de l'expression avant le test de syntaxe ou l'enregistrement

        #region Demande de la liste des lignes de filtres pour les traiter en Transact SQL..
        public event RequestEventHandler Demande_Liste_Filtres;
        protected void Raise_Demande_Liste_Filtres(RequestEventArgs e)
        {
            RequestEventHandler handler = Demande_Liste_Filtres;
            if (handler != null) handler(this, e);
        }
        #endregion Demande de la liste des lignes de filtres pour les traiter en Transact SQL..
        #endregion Event

        // =============================================================================
        #region Fonctions Héritées
        protected virtual void f_Charger_Catalogue_Heritage() { }
        /// <summary>
        /// Empty by default. Overrides run after the model is filled, when loading, and after the
        /// row is filled, when saving.
        /// </summary>
        protected virtual void f_Deserialiser_Filtres_Heritage() { }
        protected virtual void f_Serialiser_Filtres_Heritage() { }
        /// <summary>
        /// Returning false by default means the test reports failure unless a derived class
        /// overrides it.
        /// </summary>
        protected virtual bool f_Tester_Syntaxe_Heritage(eDemandeRequeteSQL p_Demande_Requet) { return false; }
        #endregion

        #region Fonctions de saisie du Model auto-généré

        // =============================================================================
        #region Saisie Models Auto-généré
        protected bool Saisie_Valider()
        {
            #region Vérification de la présence du filtre
            // This is the only rule checked: a label that is empty or only whitespace, such as "
            // ", blocks the save.
            if (string.IsNullOrWhiteSpace(Model.Lib_restriction))
            {
                String stTitle = _oLocal.GetText(Asy.IdRes, 61225, 62380);
                string message = _oLocal.GetText(Asy.IdRes, 59988, 60288);
                MessageBox_Show_Error(message, stTitle);
                return false;
            }
            #endregion

            return true;
        }

        public bool Saisie_Enregistrer(bool p_Confirmer)
        {
            string txt, titre;

            #region Gestion de la couche Model VIEW - PASSIVE - Model et DB
            // In these modes there is nothing to write, and true is returned so callers treat it
            // as success.
            if (ModeSaisie == eModeSaisie.Consulter || ModeSaisie == eModeSaisie.Aucun) return true;
            // Validation comes before Model_Sauvegarder, so a rejected label never reaches the
            // row.
            if (!Saisie_Valider()) return false;
            Model_Sauvegarder();
            #endregion

            // In creation mode the HasChanges test is skipped, because the new row must always be
            // inserted.
            if (ModeSaisie == eModeSaisie.Creer)
            {
                if (p_Confirmer)
                {
                    titre = _oLocal.GetText(Asy.IdRes, 63563, 58294);
                    txt = _oLocal.GetText(Asy.IdRes, 60929, 57442, row_DetailRestriction.lib_restriction);

                    // Answering No returns true without writing. The row has already received the
                    // model values, so those changes stay pending in the dataset.
                    if (MessageBox_Show(txt, titre, MessageBoxImage.Question, MessageBoxButton.YesNo, MessageBoxResult.No,
                        MessageBoxOptions.None) == MessageBoxResult.No) return true;
                }
                return f_ValiderCreation();
            }

            // When nothing changed, the toast appears only if no confirmation was requested, and
            // the call counts as success.
            if (!DatasetTools.HasChanges(_ds_DetailRestriction))
            {
                if (!p_Confirmer) Toaster_Send_Success(_oLocal.GetText(Asy.IdRes, 63004, 57694), "");
                return true;
            }

            if (p_Confirmer)
            {
                titre = _oLocal.GetText(Asy.IdRes, 59903, 57770);
                txt = _oLocal.GetText(Asy.IdRes, 57575, 60439, row_DetailRestriction.lib_restriction);

                if (MessageBox_Show(txt, titre, MessageBoxImage.Question, MessageBoxButton.YesNo, MessageBoxResult.No,
                    MessageBoxOptions.None) == MessageBoxResult.No) return true;
            }
            // Reached only in modes other than Creer, Consulter and Aucun, with pending changes
            // and confirmation granted or not requested.
            return Model_Modifier();
        }

        protected void Saisie_Abandonner()
        {
            // on décharge la fiche au lieu de la recharger
            // elle ne sera rechargée qu'en cas de consultation ou modification du filtre
            row_DetailRestriction = null;
            // After clearing, the mode becomes Consulter, so a following Saisie_Enregistrer
            // returns early and never touches the null row.
            _ds_DetailRestriction.crmp_restriction.Clear();
            Model_est_Charge = false;
            Changer_ModeSaisie(eModeSaisie.Consulter);
        }
        #endregion

        // =============================================================================
        #region Auto Généré - GetHashCode of Model
        protected bool Model_Modifier()
{
    string msg = "";
    string msg2 = "";

    bool bRes = true;

    // Same pattern as f_ValiderCreation: on failure the changes stay pending and ErrorMsg is
    // shown; on success both the dataset and the model accept their changes.
    if (!_App_Restriction.Update_Detail_Restriction(_ds_DetailRestriction))
    {
        msg = _oLocal.GetText(Asy.IdRes, 62661, 61860);
        msg2 = _oLocal.GetText(Asy.IdRes, 60781, 59842) + _oLocal.GetText(Asy.IdRes, 57451) + _App_Restriction.ErrorMsg;
        MessageBox_Show_Error(msg2, msg);
        bRes = false;
    }
    else
    {
        _ds_DetailRestriction.AcceptChanges();
        _Model.AcceptChanges();
        Toaster_Send_Success(_oLocal.GetText(Asy.IdRes, 62449, 60611), "");
    }

    return bRes;
}
        #endregion

        #endregion Fonctions de saisie Models Auto-généré

    }
}
