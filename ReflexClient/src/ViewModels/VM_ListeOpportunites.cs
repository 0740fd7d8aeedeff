/*
 * Drives the opportunity list page: it loads a saved list-configuration document into Model.Config
 * and writes it back, and it builds the SQL filter used to fill the list dataset. On the first
 * active call, Charger_vue runs Initialiser, which creates the application-layer helpers; later
 * calls only redisplay a loaded list. New and Open first try to save pending edits, then create a
 * fresh model and point the config sub-view-model at its Config before the document is loaded.
 * Model_Heritage_Charger fills tList, and Model_Heritage_Decharger later reads and serializes that
 * same object. Liste_Heritage_Charger_Donnees joins quick filters, configured filters and the
 * optional advanced filter with AND before querying.
 */
using System;
using System.Windows;
using CalreVo.Wpf;                             //  Version pour application WPF
using CalreVo.Kernel;                          //  Version pour application WPF et autre
using ReflexClient.Fenetres;
using System.Windows.Controls;
using ReflexClient.Models;                      // Acces aux datasets
using ReflexClient.AppLayer;                    // Acces aux methodes metier
using ReflexClient.Common;                      // Claments communs. Ex: souches des requetes XML

namespace ReflexClient.ViewModels
{
    // ============================================================
    public class VM_ListeOpportunites : VM_ListeDonneesBase
    {
        #region "Membres prives"

        /// <summary>
        /// Parameter object shared by the load and unload steps: Model_Heritage_Charger assigns it,
        /// and Model_Heritage_Decharger edits and serializes it, so unloading relies on a previous
        /// load.
        /// </summary>
        private claXMLListeParamOpportunites tList;
        /// <summary>
        /// Config sub-view-model, created with this view model as its parent; its Model is rebound
        /// to each new Model.Config.
        /// </summary>
        private VM_ListeOpportunitesConfig _VM_Config;

        #endregion

        // ------------------------------------------------------------
        public VM_ListeOpportunites(claBag p_oBag, ClaAppLayer p_oBaseCliente)
            : base(p_oBag, p_oBaseCliente, ePage.Opportunites, eSchemaTable.Opportunite)
        {
            // Created in the constructor because Charger_vue reads _VM_Config.Vue_est_active on
            // its first call.
            _VM_Config = new VM_ListeOpportunitesConfig(_oBag, _oBaseCliente, this);
            _Nom_colonne_Soundex = "";
            _Titre_Domaine_Liste = _oLocal.GetText(Asy.IdRes, "", "");
            _Lib_Watermark_Recherche = _oLocal.GetText(Asy.IdRes, "", "");
        }

        // ------------------------------------------------------------
        public override void Charger_vue()
        {
            // Nothing happens unless both this view and the config sub-view are active.
            if (_Vue_est_active && _VM_Config.Vue_est_active)
            {
                // The first qualifying call only initialises and returns; the list is redisplayed
                // on a later call.
                if (!_ViewModel_est_Initialise)
                {
                    Initialiser();
                    return;
                }
                // Redisplays only when both the model and the list are already loaded; otherwise
                // the call does nothing.
                if (Model_est_Charge && _Liste_est_chargee)
                {
                    Liste_Reafficher();
                }

            }
        }

        // ------------------------------------------------------------
        protected override void Initialiser()
        {
            // The flag is tested after base.Initialiser, so the helpers below are built only once;
            // it is set before the event is raised, so handlers already see the view model as
            // initialised.
            base.Initialiser();
            if (!_ViewModel_est_Initialise)
            {
                _ViewModel_est_Initialise = true;
                Raise_ViewModel_Initialise(EventArgs.Empty);
                // Initialiser must run on the list-parameter object before Get_table_Groupes is
                // called on it.
                _App_ListeParam = new claAppListeParamOpportunites(_oBag, _oBaseCliente);
                _App_ListeParam.Initialiser();

                // -- recuperation table des groupes --
                _dt_Groupe = _App_ListeParam.Get_table_Groupes();

                // This object receives Filtre_DataBase, Id_Unique and InclureAnnules in
                // Liste_Heritage_Charger_Donnees before each query.
                _iAppListeParam = new claAppOpport(_oBag);
                // Document helper tied to the list domain and to this page's id, narrowed to a
                // byte.
                _App_Doc = new claAppXmldoc(_oBag, eDomaineDoc.Liste, (byte)_Id_Page);
            }

        }

        // ------------------------------------------------------------
        public override bool Configuration_est_Modifiee
        {
            // Delegates to the change tracking of Model.Config.
            get { return Model.Config.HasChanges(); }
        }

        #region "Propriete : Model (Chargement)"
        // ------------------------------------------------------------
        public modelListeOpportunites Model
        {
            // Cast of the base _Model field; a non-null _Model of another type throws
            // InvalidCastException here.
            get { return (modelListeOpportunites)_Model; }
            set { SetProperty(ref _Model, value, "Model"); }
        }

        #endregion

        #region "Propriete : Dependence"
        // ------------------------------------------------------------
        public VM_ListeOpportunitesConfig SubVM_Config
        {
            get { return _VM_Config; }
            set { SetProperty(ref _VM_Config, value, "SubVM_Config"); }
        }

        #endregion

        #region "Actions : Navigation principale des documents"
        // ------------------------------------------------------------
        // Afface une liste sans document dans l'editeur
        public override bool Action_Nouveau_Document()
        {
            // -- Controle si l'enregistrement est possible
            if (!Saisie_Enregistrer(true)) return false;
            // The change event is raised only when the save actually reached the database, and
            // before the new document replaces the current one.
            if (_flag_Sauvegarde_Base_effectuee)
                Raise_ListeDocuments_Modifiee(false);

            // -- Creation nouveau
            Model = new modelListeOpportunites();
            // The sub-view-model is rebound before Document_Nouveau, so any loading done there,
            // including Model_Heritage_Charger's push through _VM_Config.Model_Charger, targets
            // this new Config.
            _VM_Config.Model = Model.Config;
            if (!Document_Nouveau()) return false;
            // The layout is applied only after the new document succeeded.
            _VM_Config.Agencer_vue();       // applique les changements
            return true;
        }

        // ------------------------------------------------------------
        // Demande : Id_Xmldoc Ouvrir l'enregistrement specifie
        // Retour : false : info non chargee, abandon de l'action.
        public override bool Action_Ouvrir_Document(int p_Id_Xmldoc)
        {
            //  Controle si l'enregistrement est possible
            if (!Saisie_Enregistrer(true)) return false;

            // -- ouvrir le document demande
            Model = new modelListeOpportunites();
            _VM_Config.Model = Model.Config;
            // On failure the method returns false before raising the change event or applying the
            // layout, even if a save already occurred.
            if (!Document_Ouvrir(p_Id_Xmldoc)) return false;

            if (_flag_Sauvegarde_Base_effectuee) Raise_ListeDocuments_Modifiee(false);
            _VM_Config.Agencer_vue();       // applique les changements

            return true;
        }

        // ------------------------------------------------------------
        // Affiche le panneau de config ou le remplace par la liste
        public override void Action_Basculer_Vue_Config(bool p_voir_config)
        {
            // Entering the config panel snapshots the current values. Leaving it applies the
            // filters, unloads the sub-model, and reloads the list only if the values differ from
            // that snapshot. For example, opening and closing the panel without edits causes no
            // reload.
            if (p_voir_config)
            {
                // -- sauvegarde des valeurs pour recharge si besoin
                _OriginalValues_Config = Model.Config.GetActualValues();
            } else
            {
                Model_Initialiser_Filtres_Selection();
                _VM_Config.Model_Decharger();
                if (Model.Config.HasChanges(_OriginalValues_Config)) Action_Recharger_Liste();
            }
        }

        // ------------------------------------------------------------
        public override claXMLListeParamRoot Creer_Document_Debug()
        {
            // Returns an empty parameter object of this list's type.
            return new claXMLListeParamOpportunites();
        }
        #endregion

        #region "Gestion : Datasets"

        // ------------------------------------------------------------
        /// <summary>
        /// Definit le modele contenant les informations a afficher
        /// </summary>
        protected override void Model_Heritage_Charger()
        {
            // A null, empty or whitespace serial means no stored configuration, so default
            // parameters come from the application layer; otherwise the stored XML is
            // deserialized.
            if (string.IsNullOrWhiteSpace(row_DetailDoc.serial))
                tList = (claXMLListeParamOpportunites)_App_ListeParam.Get_New_ListeParam();
            else
            {
                claXmlStream oStream = new claXmlStream();
                object oListeParam = new claXMLListeParamOpportunites();

                // A deserialization failure does not stop the load: tList falls back to a new
                // default object after the error is shown.
                try
                {
                    oStream.Deserialiser(row_DetailDoc.serial, ref oListeParam);
                    tList = (claXMLListeParamOpportunites)oListeParam;
                }
                catch (Exception ex)
                {
                    tList = new claXMLListeParamOpportunites();
                    MessageBox_Show_Error(ex.Message, "Erreur sur la desérialisation du document.");
                }
            }

            // Fields shared by all lists are copied first, then the opportunity-specific ones.
            Model_Charger_elements_commun(Model.Config, tList);
            Model.Config.chk_init_filtre1 = tList.Initialisation.chk_mes;
            // Users who cannot see all companies always get chk_init_filtre2 set to true, whatever
            // the document holds.
            if (_oUser.Voir_Toutes_les_Societes)
                Model.Config.chk_init_filtre2 = tList.Initialisation.chk_mes_societes;
            else
                Model.Config.chk_init_filtre2 = true;
            Model.Config.chk_init_favoris = tList.Initialisation.chk_favoris;
            Model.Config.chk_init_recents = tList.Initialisation.chk_recents;
            Model.Config.id_user_resp = tList.Selection.id_user_resp;
            Model.Config.chk_priorite_basse = tList.Selection.chk_priorite_basse;
            Model.Config.chk_priorite_haute = tList.Selection.chk_priorite_haute;
            Model.Config.etape_vente_min = tList.Selection.etape_vente_min;
            Model.Config.chk_clotures = tList.Selection.chk_clotures;
            // Users without rights on cancelled records always get chk_annules set to false.
            if (_oBag.UserInfo.Voir_Enregistrements_Annules)
                Model.Config.chk_annules = tList.Selection.chk_annules;
            else
                Model.Config.chk_annules = false;
            Model.Config.chk_priorite_normale = tList.Selection.chk_priorite_normale;
            Model.Config.chk_init_nouveaux = tList.Initialisation.chk_nouveaux;
            Model.Config.sld_probabilite_min = tList.Selection.probabilite_min;
            // Horizons are stored as values but shown as slider positions; tab_Slider_Horizon maps
            // a value to its index, and Model_Heritage_Decharger maps it back.
            Model.Config.sld_horizon_sign_min = WpfHelper.Convert_Value_To_Slider_Index(tList.Selection.horizon_sign_min, _VM_Config.tab_Slider_Horizon);
            Model.Config.sld_probabilite_max = tList.Selection.probabilite_max;
            Model.Config.sld_horizon_sign_max = WpfHelper.Convert_Value_To_Slider_Index(tList.Selection.horizon_sign_max, _VM_Config.tab_Slider_Horizon);
            Model.Config.activer_filtre_avance = tList.Selection.activerfiltreavance;
            Model.Config.filtre_avance = tList.Selection.filtreavance;
            // The sub-model is loaded only after every Config field is set.
            _VM_Config.Model_Charger();            // propager vers le sous-modele.

            // The snapshot and AcceptChanges come last, so the values just loaded become the
            // baseline for later change checks.
            _OriginalValues_Config = Model.Config.GetActualValues();
            Model.AcceptChanges();

        }


        // ------------------------------------------------------------
        protected override void Model_Heritage_Decharger()
        {
            // Raised first, so handlers act before Tableau_Champs is rebuilt below.
            Raise_Demande_Liste_Colonnes(EventArgs.Empty);

            // The sub-view-model is unloaded first so its edits are already in Model.Config when
            // the fields are copied.
            _VM_Config.Model_Decharger();            // propager vers le sous-modele.
            // The header version set here matches the row version written after serialization.
            tList.Header.Version = 4;

            tList.Initialisation.chk_mes = Model.Config.chk_init_filtre1;
            // A value forced to true at load time for restricted users is written back as true.
            tList.Initialisation.chk_mes_societes = Model.Config.chk_init_filtre2;

            tList.Initialisation.chk_favoris = Model.Config.chk_init_favoris;
            tList.Initialisation.chk_recents = Model.Config.chk_init_recents;

            tList.Initialisation.chk_nouveaux = Model.Config.chk_init_nouveaux;
            // The responsible-user id is narrowed to short for the document.
            tList.Selection.id_user_resp = (short)Model.Config.id_user_resp;

            tList.Selection.etape_vente_min = Model.Config.etape_vente_min;

            tList.Selection.chk_priorite_basse = Model.Config.chk_priorite_basse;
            tList.Selection.chk_priorite_normale = Model.Config.chk_priorite_normale;
            tList.Selection.chk_priorite_haute = Model.Config.chk_priorite_haute;

            tList.Selection.chk_clotures = Model.Config.chk_clotures;
            tList.Selection.chk_annules = Model.Config.chk_annules;

            tList.Selection.probabilite_min = Model.Config.sld_probabilite_min;
            tList.Selection.horizon_sign_min = WpfHelper.Convert_Slider_Index_To_Value(Model.Config.sld_horizon_sign_min, _VM_Config.tab_Slider_Horizon);
            tList.Selection.probabilite_max = Model.Config.sld_probabilite_max;
            tList.Selection.horizon_sign_max = WpfHelper.Convert_Slider_Index_To_Value(Model.Config.sld_horizon_sign_max, _VM_Config.tab_Slider_Horizon);
            tList.Selection.activerfiltreavance = Model.Config.activer_filtre_avance;
            tList.Selection.filtreavance = Model.Config.filtre_avance;

            // Records whether the column fields differ, based on dt_ChampRef and the document's
            // field table.
            _Colonnes_sont_Modifiees = _App_ListeParam.Liste_Recuperer_Champs(dt_ChampRef, tList.Tableau_Champs);
            Model_Decharger_elements_commun(Model.Config, tList);

            //Serialisation apres creation complete de la v4  !!!
            claXmlStream x1 = new claXmlStream();
            // The new serial string replaces the stored one in the detail row.
            row_DetailDoc.serial = x1.Serialiser_brut(tList);
            row_DetailDoc.version = 4;
            // Writes the sharing users from the model into the detail dataset.
            _App_Doc.Update_Datatable_Detail_Partage(_ds_DetailDoc, Model.list_users_partage);

        }


        // ------------------------------------------------------------
        protected override bool Model_Controler_version()
        {
            // Always returns true, so no version check ever blocks loading.
            return true;
        }
        #endregion

        #region "Conversion : XmlDoc"
        // ------------------------------------------------------------
        public override ConvXmldocRoot Get_New_Convertisseur_XmlDoc()
        {
            // The converter is built on the current field reference table.
            return new ConvXmldocListeOpportunites(dt_ChampRef);
        }
        #endregion

        #region "Gestion : Filtres utilisateurs"
        // -----------------------------------------------------------------------
        /// <summary>
        /// Construit le filtre des parametres specifiques a la liste des Opportunites
        /// </summary>
        public override string Construire_Filtre_Specifique(bool p_filtre1_IsChecked, bool p_filtre2_IsChecked)
        {
            // Each checked flag ANDs one fragment onto res; with neither flag checked the result
            // stays string.Empty.
            string res = string.Empty;

            if (p_filtre1_IsChecked)
                SqlTools.addAnd(ref res, "");

            if (p_filtre2_IsChecked)
                SqlTools.addAnd(ref res, "");

            return res;
        }

        #endregion

        #region "Gestion : Datasets"
        // ------------------------------------------------------------
        public override bool Liste_Heritage_Charger_Donnees(bool p_ChargerListeVide, eDemandeRequeteSQL p_Demande_Requete)
        {
            // Filter state is reset at every load, so conditions from a previous query do not
            // build up.
            _Msg_Test_Syntaxe = "";

            _iAppListeParam.Filtre_DataBase = "";
            _iAppListeParam.Id_Unique = -1;
            _dt_ChampRef.ClearRequired();

            // When an empty list is requested, only rows whose historique column is 0 are kept.
            if (p_ChargerListeVide)
            {
                string strFiltre = _iAppListeParam.Filtre_DataBase;

                SqlTools.addAnd(ref strFiltre, " Opportunite.historique=0");

                _iAppListeParam.Filtre_DataBase = strFiltre;
            }

            // Quick filters are appended through the ref parameter and then written back to the
            // helper.
            string sFiltre = _iAppListeParam.Filtre_DataBase;

            _VM_Config.Construire_SQL_Filtres_rapides(ref sFiltre);
            _iAppListeParam.Filtre_DataBase = sFiltre;
            // Whether cancelled records are included follows the checkbox in the config.
            _iAppListeParam.InclureAnnules = Model.Config.chk_annules;

            // If the configured filters cannot be built, a stop message is shown and no query
            // runs.
            if (!_VM_Config.Filtres_Construire_SQL_Filtres())
            {
                MessageBox_Show_Stop(_oLocal.GetText(Asy.IdRes, "1950", "Une erreur empêche l'utilisation des filtres.\n" + "Aucune donnée disponnible"), "");
                return false;
            }

            // The advanced filter is ANDed last, after its comment lines are removed, and only
            // when enabled in the sub-view-model's model.
            if (_VM_Config.Model.activer_filtre_avance)
            {
                var strFiltre = _iAppListeParam.Filtre_DataBase;
                SqlTools.addAnd(ref strFiltre, StringTools.Retirer_Lignes_Commentaire(_VM_Config.Model.filtre_avance, ""));
                _iAppListeParam.Filtre_DataBase = strFiltre;
            }

            // Sort columns are selected before the dataset is filled, since the query runs in the
            // next step.
            _VM_Config.Selectionner_Colonnes_Tri();

            return Liste_Remplir_Dataset(p_Demande_Requete);
        }

        // ------------------------------------------------------------
        public override string Construire_SQL_Tri()
        {
            // Sort SQL comes entirely from the config sub-view-model.
            return _VM_Config.Construire_SQL_Tri();
        }

        // ------------------------------------------------------------
        public override void Agencer_vue_Config()
        {
            // Layout is handled entirely by the config sub-view-model.
            _VM_Config.Agencer_vue();
        }

        #endregion

    }
}
