/*
 * Backs a contact list whose settings are stored as a serialized XML document. Charger_vue builds
 * the application layers on its first call and redisplays the list on later calls. Opening or
 * creating a document replaces Model and hands Model.Config to the config sub-view-model.
 * Model_Heritage_Charger copies the stored parameters into that config, and
 * Model_Heritage_Decharger writes them back field by field. Liste_Heritage_Charger_Donnees builds
 * the database filter through _iAppListeParam and the sub-view-model before filling the dataset.
 * _OriginalValues_Config holds a snapshot of the config so that leaving the config view reloads
 * the list only when something changed.
 */
using ReflexClient.AppLayer;
using ReflexClient.Common;
using ReflexClient.Models;
using System;
using System.Linq;
using CalreVo.Kernel;
namespace ReflexClient.ViewModels
{
    public class VM_ListeContacts : VM_ListeDonneesBase
    {
        public modelListeContacts Model
        {
            // Casts the shared base field, so this throws if _Model holds a different
            // modelListeBase subtype.
            get => (modelListeContacts)_Model;
            set => base.SetProperty<modelListeBase>(ref _Model, value);
        }
        /// <summary>
        /// Unsaved configuration is judged only by the config model's own change tracking, not by
        /// the list contents.
        /// </summary>
        public override bool Configuration_est_Modifiee => Model.Config.HasChanges();

        #region Héritage

        /// <summary>
        /// Filled by Model_Heritage_Charger and serialized back by Model_Heritage_Decharger, so
        /// unloading needs an earlier load on the same instance.
        /// </summary>
        private claXMLListeParamContacts _ListeParam;
        public VM_ListeContactsConfig SubVM_Config { get => _SubVM_Config; set => SetProperty(ref _SubVM_Config, value); }
        private VM_ListeContactsConfig _SubVM_Config;
        public VM_ListeContacts(claBag p_oBag, ClaAppLayer p_oBaseCliente) : base(p_oBag, p_oBaseCliente, ePage.ListeContacts, eSchemaTable.insight_Contacts)
        {
            // Created here rather than in Initialiser, because Charger_vue reads its
            // Vue_est_active before initialisation has run.
            _SubVM_Config = new VM_ListeContactsConfig(_oBag, p_oBaseCliente, this);

            _Titre_Domaine_Liste = _oLocal.GetText(Asy.IdRes, "F-59495.DOC Contact", "F-59495.DOC Contact");

            _Lib_Watermark_Recherche = _oLocal.GetText(Asy.IdRes, "F-57584.CHC Recherche", "F-57584.CHC Recherche");
            _Nom_colonne_Soundex = "nom_soundex";
            _SubVM_Config.VoirFiltre_SansSociete = true;
        }
        /// <summary>
        /// Goes on only when both this view and the config view are active. The first accepted call
        /// runs Initialiser and stops there. Later calls redisplay only when the model and the list
        /// are both already loaded.
        /// </summary>
        public override void Charger_vue()
        {
            if (!Vue_est_active)
                return;
            if (!_SubVM_Config.Vue_est_active)
                return;
            if (!_ViewModel_est_Initialise)
            {
                Initialiser();
                return;
            }
            if (!Model_est_Charge)
                return;
            if (_Liste_est_chargee)
                Liste_Reafficher();
        }

        /// <summary>Les couches de la liste : ses documents, sa configuration et les contacts.</summary>
        protected override void Initialiser()
        {
            // The base setup runs first, then the document, contact and list-parameter layers are
            // created.
            base.Initialiser();

            _App_Doc = new ReflexClient.AppLayer.claAppXmldoc(_oBag, _Domaine_Doc, (byte)_Id_Page);
            _iAppListeParam = new ReflexClient.AppLayer.claAppContact(_oBag);
            _App_ListeParam = new ReflexClient.AppLayer.claAppListeParamContacts(_oBag, _oBaseCliente);
            // The parameter layer is initialised before its group table is requested.
            _App_ListeParam.Initialiser();
            _dt_Groupe = _App_ListeParam.Get_table_Groupes();
            // The flag is set before the event is raised, so a handler that calls Charger_vue
            // again goes past the initialisation branch.
            _ViewModel_est_Initialise = true;
            Raise_ViewModel_Initialise(new EventArgs());
        }
        public override void Terminer()
        {
            base.Terminer();

            // The sub-view-model is ended before the document is saved with the true argument.
            _SubVM_Config.Terminer();
            Action_Enregistrer_Document(true);
        }

        public override void Action_Basculer_Vue_Config(bool p_voir_config)
        {
            if (p_voir_config)
            {
                // Entering the config view records the current values as the baseline for the
                // comparison made on leaving it.
                _OriginalValues_Config = Model.Config.GetActualValues();
            }
            else
            {
                // On leaving the config view, filters are reset and the sub-view-model is unloaded
                // into Model.Config before comparing. The list is reloaded only if a value differs
                // from the snapshot.
                Model_Initialiser_Filtres_Selection();
                _SubVM_Config.Model_Decharger();
                if (Model.Config.HasChanges(_OriginalValues_Config))
                    Action_Recharger_Liste();
            }
        }

        #endregion

        #region Fichier

        public override bool Action_Nouveau_Document()
        {
            // If saving the current entry fails, the current model is left as it is.
            if (!Saisie_Enregistrer(true))
                return false;
            if (_flag_Sauvegarde_Base_effectuee)
            {
                // Here the event is raised before the new document is created, while opening
                // raises it only after Document_Ouvrir succeeds.
                Raise_ListeDocuments_Modifiee(false);
            }
            Model = new modelListeContacts();
            // The new config is handed to the sub-view-model before the document is created, so
            // loading fills the same instance it displays.
            _SubVM_Config.Model = Model.Config;
            if (!Document_Nouveau())
                return false;
            _SubVM_Config.Agencer_vue();
            return true;
        }

        public override bool Action_Ouvrir_Document(int p_Id_Xmldoc)
        {
            if (!Saisie_Enregistrer(true))
                return false;

            Model = new modelListeContacts();
            _SubVM_Config.Model = Model.Config;
            if (!Document_Ouvrir(p_Id_Xmldoc))
                return false;
            if (_flag_Sauvegarde_Base_effectuee)
                Raise_ListeDocuments_Modifiee(false);

            _SubVM_Config.Agencer_vue();
            return true;
        }

        #endregion

        #region Héritage Fichier

        protected override void Saisie_Supprimer()
        {
            // Deletion is refused when contact synchronisation has a source and uses this very
            // document. An error naming the list is shown and the base deletion is skipped.
            if (_oBaseCliente.Config_Synchro_Contacts.Source != eContactSource.Aucune)
            {
                if (_oBaseCliente.Config_Synchro_Contacts.Id_XmlDoc == row_DetailDoc.id_xmldoc)
                {
                    string text = _oLocal.GetText(Asy.IdRes, "F-51204.CHC Impossible", "F-51204.CHC Impossible");
                    string str = _oLocal.GetText(Asy.IdRes, "F-57741.DOC Attention, la liste suivante sert peut-être pour la synchronisation des contacts :\n {0}", "F-57741.DOC Attention, la liste suivante sert peut-être pour la synchronisation des contacts :\n {0}", row_DetailDoc.lib_xmldoc);
                    StringTools.ConcatNewLine(ref str, _oLocal.GetText(Asy.IdRes, "F-57660.DOC Cette liste est utilisée pour la synchronisation des contacts avec votre base Contacts", "F-57660.DOC Cette liste est utilisée pour la synchronisation des contacts avec votre base Contacts"));
                    MessageBox_Show_Error(str, text);
                    return;
                }
            }
            base.Saisie_Supprimer();
        }

        public override claXMLListeParamRoot Creer_Document_Debug() => new claXMLListeParamContacts();

        #endregion

        #region Héritage claXmlActions

        protected override void Model_Heritage_Charger()
        {
            // An empty or whitespace serial means a fresh document, so default parameters come
            // from the parameter layer.
            if (string.IsNullOrWhiteSpace(row_DetailDoc.serial))
            {
                _ListeParam = (claXMLListeParamContacts)this._App_ListeParam.Get_New_ListeParam();
            }
            else
            {
                var v_Stream = new claXmlStream();
                object v_Param = new claXMLListeParamContacts();
                try
                {
                    v_Stream.Deserialiser(row_DetailDoc.serial, ref v_Param);
                    _ListeParam = (claXMLListeParamContacts)v_Param;
                }
                catch (Exception ex)
                {
                    // If deserialisation fails, loading goes on with empty parameters after
                    // showing the exception message.
                    _ListeParam = new claXMLListeParamContacts();
                    MessageBox_Show_Error(ex.Message, "");
                }
            }
            Model_Charger_elements_commun(Model.Config, _ListeParam);
            // Users without access to all companies always get the first filter checked, whatever
            // value is stored.
            if (this._oUser.Voir_Toutes_les_Societes)
                this.Model.Config.chk_init_filtre1 = this._ListeParam.Initialisation.chk_mes;
            else
                this.Model.Config.chk_init_filtre1 = true;
            this.Model.Config.chk_init_favoris = this._ListeParam.Initialisation.chk_favoris;
            this.Model.Config.chk_fournisseurs = this._ListeParam.Selection.chk_fournisseurs;
            this.Model.Config.chk_partenaires = this._ListeParam.Selection.chk_partenaires;
            this.Model.Config.chk_sans_societe = this._ListeParam.Selection.chk_sans_societe;
            this.Model.Config.chk_concurrents = this._ListeParam.Selection.chk_concurrents;
            // A stored "cancelled" choice is kept only for users allowed to see cancelled records.
            // Otherwise it is forced off.
            this.Model.Config.chk_annules = this._oBag.UserInfo.Voir_Enregistrements_Annules ? this._ListeParam.Selection.chk_annules : false;
            this.Model.Config.chk_init_nouveaux = this._ListeParam.Initialisation.chk_nouveaux;
            this.Model.Config.chk_init_recents = this._ListeParam.Initialisation.chk_recents;
            this.Model.Config.chk_prospects = this._ListeParam.Selection.chk_prospects;
            this.Model.Config.chk_clients = this._ListeParam.Selection.chk_clients;
            this.Model.Config.chk_suspects = this._ListeParam.Selection.chk_suspects;
            this.Model.Config.activer_filtre_avance = this._ListeParam.Selection.activerfiltreavance;
            this.Model.Config.filtre_avance = this._ListeParam.Selection.filtreavance;
            // The sub-view-model loads after the config is filled. The snapshot and AcceptChanges
            // then mark these values as unchanged.
            this._SubVM_Config.Model_Charger();
            _OriginalValues_Config = Model.Config.GetActualValues();
            this.Model.AcceptChanges();
        }

        protected override void Model_Heritage_Decharger()
        {
            // Column information is requested before reading dt_ChampRef further down, so the
            // field list is current.
            this.Raise_Demande_Liste_Colonnes(new EventArgs());
            this._SubVM_Config.Model_Decharger();
            // Version 4 is written both in the parameter header and in the document row.
            this._ListeParam.Header.Version = 4;
            this._ListeParam.Initialisation.chk_mes = this.Model.Config.chk_init_filtre1;
            this._ListeParam.Initialisation.chk_favoris = this.Model.Config.chk_init_favoris;
            this._ListeParam.Initialisation.chk_recents = this.Model.Config.chk_init_recents;
            this._ListeParam.Initialisation.chk_nouveaux = this.Model.Config.chk_init_nouveaux;
            this._ListeParam.Selection.chk_suspects = this.Model.Config.chk_suspects;
            this._ListeParam.Selection.chk_prospects = this.Model.Config.chk_prospects;
            this._ListeParam.Selection.chk_clients = this.Model.Config.chk_clients;
            this._ListeParam.Selection.chk_fournisseurs = this.Model.Config.chk_fournisseurs;
            this._ListeParam.Selection.chk_partenaires = this.Model.Config.chk_partenaires;
            this._ListeParam.Selection.chk_concurrents = this.Model.Config.chk_concurrents;
            this._ListeParam.Selection.chk_sans_societe = this.Model.Config.chk_sans_societe;
            this._ListeParam.Selection.chk_annules = this.Model.Config.chk_annules;
            this._ListeParam.Selection.activerfiltreavance = this.Model.Config.activer_filtre_avance;
            this._ListeParam.Selection.filtreavance = this.Model.Config.filtre_avance;
            // Records whether the visible columns differ from those stored in the parameters.
            this._Colonnes_sont_Modifiees = this._App_ListeParam.Liste_Recuperer_Champs(this.dt_ChampRef, this._ListeParam.Tableau_Champs);
            this.Model_Decharger_elements_commun(this.Model.Config, this._ListeParam);
            this.row_DetailDoc.serial = new claXmlStream().Serialiser_brut(this._ListeParam);
            this.row_DetailDoc.version = (byte)4;
            // Sharing users from the model are written into the document's detail dataset.
            this._App_Doc.Update_Datatable_Detail_Partage(this._ds_DetailDoc, this.Model.list_users_partage);
        }

        protected override bool Model_Controler_version()
        {
            // No version check is made, so every stored version is accepted.
            return true;
        }

        #endregion

        public override ConvXmldocRoot Get_New_Convertisseur_XmlDoc()
        {
            return new ConvXmldocListeContacts(dt_ChampRef);
        }

        public override string Construire_Filtre_Specifique(bool p_filtre1_IsChecked, bool p_filtre2_IsChecked)
        {
            // When the first filter is checked, this returns a format string with a {0}
            // placeholder. Otherwise it returns an empty string.
            string empty = string.Empty;
            if (p_filtre1_IsChecked)
                empty = "id_entitypriv={0}";
            return empty;
        }



        #region Héritage claXmlActions : Filtres et tris

        public override bool Liste_Heritage_Charger_Donnees(bool p_ChargerListeVide, eDemandeRequeteSQL p_Demande_Requete)
        {
            // The filter and unique id are reset on every call, so no condition from an earlier
            // query carries over.
            this._Msg_Test_Syntaxe = "";

            _iAppListeParam.Filtre_DataBase = "";
            _iAppListeParam.Id_Unique = -1;
            _dt_ChampRef.ClearRequired();
            if (p_ChargerListeVide)
            {
                string v_filtre = _iAppListeParam.Filtre_DataBase;
                // "1=0" matches no row, so an empty list still runs the query and gets its
                // columns.
                SqlTools.addAnd(ref v_filtre, "1=0");
                _iAppListeParam.Filtre_DataBase = v_filtre;
            }

            string v_expr = _iAppListeParam.Filtre_DataBase;
            _SubVM_Config.Construire_SQL_TypeRelation(ref v_expr);
            _iAppListeParam.Filtre_DataBase = v_expr;

            _iAppListeParam.InclureAnnules = Model.Config.chk_annules;

            if (ListeChamps != null && ListeChamps.Count > 0)
                _iAppListeParam.ListeParam_Select = string.Join(",", ListeChamps.Select(c => c.FieldName)) + ",";

            // If the sub-view-model cannot build its filters, a warning is shown and no query
            // runs.
            if (_SubVM_Config.Filtres_Construire_SQL_Filtres() == false)
            {
                MessageBox_Show_Stop(
                    this._oLocal.GetText(Asy.IdRes, "F-59432.CHC Attention", "F-59432.CHC Attention"),
                    "");
                return false;
            }
            if (_SubVM_Config.Model.activer_filtre_avance)
            {
                v_expr = _iAppListeParam.Filtre_DataBase;
                // Lines starting with "--" are removed from the advanced filter before it is ANDed
                // onto the existing conditions.
                SqlTools.addAnd(ref v_expr, StringTools.Retirer_Lignes_Commentaire(_SubVM_Config.Model.filtre_avance, "--"));
                _iAppListeParam.Filtre_DataBase = v_expr;
            }

            // Sort columns are chosen before the dataset is filled, so the query uses them.
            _SubVM_Config.Selectionner_Colonnes_Tri();

            return Liste_Remplir_Dataset(p_Demande_Requete);
        }
        public override string Construire_SQL_Tri()
        {
            // Sorting comes entirely from the config sub-view-model.
            return _SubVM_Config.Construire_SQL_Tri();
        }
        public override void Agencer_vue_Config()
        {
            _SubVM_Config.Agencer_vue();
        }



        #endregion
    }
}
