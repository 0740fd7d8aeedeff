/*
 * Drives the groups list page: its settings live in an XML document row that is read into the
 * model on load and written back on save. A configuration view model, created in the constructor,
 * edits Model.Config, and each new or opened document points it at the fresh model's Config.
 * Charger_vue runs Initialiser the first time, and only when both this view and the configuration
 * view are active. Later calls only redisplay a list that is already loaded. Before the base class
 * fills the dataset, the list query's filters are built from the configuration, the
 * cancelled-records flag and an optional advanced filter.
 */
using ReflexClient.AppLayer;
using ReflexClient.Common;
using ReflexClient.Models;
using System;
using CalreVo.Kernel;

namespace ReflexClient.ViewModels
{
    public class VM_ListeGroupes : VM_ListeDonneesBase
    {
        ///**********************************************
        ///
        ///                 VARIABLES
        ///
        ///**********************************************

        private claXMLListeParamGroupes _listeParam;
        /// <summary>
        /// Created once in the constructor; both the new-document and open-document actions
        /// re-point its Model at the current Model.Config.
        /// </summary>
        private VM_ListeGroupesConfig _subVM_Config;

        ///**********************************************
        ///
        ///                 CONSTRUCTEUR
        ///
        ///**********************************************

        public VM_ListeGroupes(
            claBag p_oBag,
            ClaAppLayer p_oBaseCliente) :
            base(p_oBag, p_oBaseCliente, ePage.Groupes, eSchemaTable.groupes)
        {
            // Receives this list view model, so the configuration side is bound to this page.
            _subVM_Config = new VM_ListeGroupesConfig(_oBag, p_oBaseCliente, this);
            _Nom_colonne_Soundex = "groupe_Soundex";
            _Titre_Domaine_Liste = _oLocal.GetText(Asy.IdRes, "NOM_DOMAINE_GROUPES", "Groupes");
            _Lib_Watermark_Recherche = _oLocal.GetText(Asy.IdRes, "WATERMARK_SEARCH_GROUPES", "Search for groups");
        }

        public override void Charger_vue()
        {
            // Nothing loads until both views are active; the first call initialises, and later
            // calls redisplay only a list already loaded into a loaded model.
            if (_Vue_est_active && _subVM_Config.Vue_est_active)
            {
                if (!_ViewModel_est_Initialise)
                {
                    Initialiser();
                }
                else
                {
                    if (Model_est_Charge && _Liste_est_chargee)
                    {
                        Liste_Reafficher();
                    }
                }
            }
        }

        protected override void Initialiser()
        {
            base.Initialiser();

            _App_Doc = new claAppXmldoc(_oBag, eDomaineDoc.Liste, (byte)_Id_Page);
            _iAppListeParam = new claAppGroupe(_oBag);
            _App_ListeParam = new claAppListeParamGroupes(_oBag, _oBaseCliente);
            _App_ListeParam.Initialiser();
            _dt_Groupe = _App_ListeParam.Get_table_Groupes();
            _ViewModel_est_Initialise = true;
            // Raised after the flag is set, so handlers already see an initialised view model.
            Raise_ViewModel_Initialise(new EventArgs());
        }

        public override void Terminer()
        {
            base.Terminer();

            _subVM_Config.Terminer();
            // Saves the current document once both view models have been shut down.
            Action_Enregistrer_Document(true);
        }

        ///**********************************************
        ///
        ///                 PROPRIETES
        ///
        ///**********************************************

        public override bool Configuration_est_Modifiee
        {
            get
            {
                // Only the configuration part of the model counts when reporting modifications.
                return Model.Config.HasChanges();
            }
        }

        public modelListeGroupes Model
        {
            get { return (modelListeGroupes)_Model; }
            // Stored in the base-typed field, so the getter casts; assigning another
            // modelListeBase subtype would make the getter throw InvalidCastException.
            set { SetProperty<modelListeBase>(ref _Model, value, "Model"); }
        }

        public VM_ListeGroupesConfig SubVM_Config
        {
            get { return _subVM_Config; }
            set { SetProperty(ref _subVM_Config, value, "SubVM_Config"); }
        }

        ///**********************************************
        ///
        ///                 METHODES
        ///
        ///**********************************************

        public override bool Action_Nouveau_Document()
        {
            // Pending input is saved first; if that fails, the current document stays and false is
            // returned.
            if (Saisie_Enregistrer(true))
            {
                if (_flag_Sauvegarde_Base_effectuee)
                {
                    // Listeners hear of a changed documents list only when the save actually wrote
                    // to the database.
                    Raise_ListeDocuments_Modifiee(false);
                }

                // The old model is replaced, so the configuration view model must be re-pointed at
                // the new Config before the document is created.
                Model = new modelListeGroupes();
                _subVM_Config.Model = Model.Config;

                if (Document_Nouveau())
                {
                    _subVM_Config.Agencer_vue();
                }
                else
                {
                    return false;
                }

                return true;
            }

            return false;
        }

        public override bool Action_Ouvrir_Document(int p_Id_Xmldoc)
        {
            if (Saisie_Enregistrer(true))
            {
                Model = new modelListeGroupes();
                _subVM_Config.Model = Model.Config;

                if (!Document_Ouvrir(p_Id_Xmldoc))
                {
                    return false;
                }

                // Unlike Action_Nouveau_Document, the change notice comes only after the document
                // opened successfully.
                if (_flag_Sauvegarde_Base_effectuee)
                {
                    Raise_ListeDocuments_Modifiee(false);
                }

                _subVM_Config.Agencer_vue();

                return true;
            }

            return false;
        }

        public override void Action_Basculer_Vue_Config(bool p_voir_config)
        {
            if (p_voir_config)
            {
                // Snapshot taken when the configuration view opens; on close it decides whether
                // the list must be reloaded.
                _OriginalValues_Config = Model.Config.GetActualValues();
            }
            else
            {
                // Filters are reset and the configuration values unloaded into Model.Config before
                // the comparison, so it sees the edited values.
                Model_Initialiser_Filtres_Selection();
                _subVM_Config.Model_Decharger();
                if (Model.Config.HasChanges(_OriginalValues_Config))
                {
                    Action_Recharger_Liste();
                }
            }
        }

        public override claXMLListeParamRoot Creer_Document_Debug()
        {
            return new claXMLListeParamGroupes();
        }

        protected override void Model_Heritage_Charger()
        {
            // chargement du document xml
            if (String.IsNullOrWhiteSpace(row_DetailDoc.serial))
            {
                // An empty or whitespace serial means no saved settings, so a default parameter
                // set is used.
                _listeParam = (claXMLListeParamGroupes)_App_ListeParam.Get_New_ListeParam();
            }
            else
            {
                var l_claXmlstream = new claXmlStream();

                object l_xml_paramGroupes = new claXMLListeParamGroupes();

                try
                {
                    l_claXmlstream.Deserialiser(row_DetailDoc.serial, ref l_xml_paramGroupes);

                    _listeParam = (claXMLListeParamGroupes)l_xml_paramGroupes;
                }

                catch (Exception ex)
                {
                    // A document that fails to deserialise is replaced by a blank parameter set
                    // after the error is shown, so loading continues.
                    _listeParam = new claXMLListeParamGroupes();
                    MessageBox_Show_Error(ex.Message, "xml_exception");
                }
            }

            // chargement dans le modèle des valeurs
            Model_Charger_elements_commun(Model.Config, _listeParam);

            // dans la page Groupes, la _listeParam.Initialisation.chk_mes correspond au filtre n°1
            if (_oUser.Voir_Toutes_les_Societes)
            {
                Model.Config.chk_init_filtre1 = _listeParam.Initialisation.chk_mes;
            }
            else
            {
                // Without Voir_Toutes_les_Societes, filter 1 starts checked whatever the document
                // holds.
                Model.Config.chk_init_filtre1 = true;
            }

            Model.Config.chk_init_favoris = _listeParam.Initialisation.chk_favoris;
            Model.Config.chk_init_recents = _listeParam.Initialisation.chk_recents;
            Model.Config.chk_init_nouveaux = _listeParam.Initialisation.chk_nouveaux;

            if (_oBag.UserInfo.Voir_Enregistrements_Annules)
            {
                // The saved cancelled-records flag is honoured only for users allowed to see
                // cancelled records; otherwise it is cleared.
                Model.Config.chk_annules = _listeParam.Selection.chk_annules;
            }
            else
            {
                Model.Config.chk_annules = false;
            }

            Model.Config.activer_filtre_avance = _listeParam.Selection.activerfiltreavance;
            Model.Config.filtre_avance = _listeParam.Selection.filtreavance;
            _subVM_Config.Model_Charger();
            // Baseline for detecting configuration changes when the configuration view is closed.
            _OriginalValues_Config = Model.Config.GetActualValues();

            // Accepting here keeps freshly loaded values from counting as modifications.
            Model.AcceptChanges();
        }

        protected override void Model_Heritage_Decharger()
        {
            // déchargement du modèle dans les valeurs
            Raise_Demande_Liste_Colonnes(new EventArgs());
            // Columns are requested from the view and configuration values unloaded first, so the
            // values copied below are current.
            _subVM_Config.Model_Decharger();

            // mise à jour des infos spécifiques au document
            _listeParam.Header.Version = 4;

            // dans la page Groupes, la _listeParam.Initialisation.chk_mes correspond au filtre n°1
            _listeParam.Initialisation.chk_mes = Model.Config.chk_init_filtre1;
            _listeParam.Initialisation.chk_favoris = Model.Config.chk_init_favoris;
            _listeParam.Initialisation.chk_recents = Model.Config.chk_init_recents;
            _listeParam.Initialisation.chk_nouveaux = Model.Config.chk_init_nouveaux;
            _listeParam.Selection.chk_annules = Model.Config.chk_annules;
            _listeParam.Selection.activerfiltreavance = Model.Config.activer_filtre_avance;
            _listeParam.Selection.filtreavance = Model.Config.filtre_avance;

            // Records whether the column selection differs from the one the document held.
            _Colonnes_sont_Modifiees = _App_ListeParam.Liste_Recuperer_Champs(dt_ChampRef, _listeParam.Tableau_Champs);

            // déchargement dans le document xml
            Model_Decharger_elements_commun(Model.Config, _listeParam);

            // chargement du document xml dans le datatable
            var l_claXmlstream = new claXmlStream();
            // Both the XML header and the row carry version 4; Model_Controler_version accepts any
            // stored version.
            row_DetailDoc.serial = l_claXmlstream.Serialiser_brut(_listeParam);
            row_DetailDoc.version = 4;

            // Sharing users are written into the detail dataset along with the serialised row.
            _App_Doc.Update_Datatable_Detail_Partage(_ds_DetailDoc, Model.list_users_partage);
        }

        protected override bool Model_Controler_version()
        {
            // No version check is made: every stored document is accepted.
            return true;
        }

        public override ConvXmldocRoot Get_New_Convertisseur_XmlDoc()
        {
            return new ConvXmldocListeGroupes(dt_ChampRef);
        }

        public override string Construire_Filtre_Specifique(bool p_filtre1_IsChecked, bool p_filtre2_IsChecked)
        {
            string Text_Filtre = string.Empty;

            if (p_filtre1_IsChecked)
            {
                // Only filter 1 adds a condition; filter 2 is ignored, and with filter 1 unchecked
                // the result is an empty string.
                Text_Filtre = "domain_groupe_kval=NULL";
            }

            return Text_Filtre;
        }

        public override bool Liste_Heritage_Charger_Donnees(bool p_ChargerListeVide, eDemandeRequeteSQL p_Demande_Requete)
        {
            _Msg_Test_Syntaxe = "";

            // Recycler l'objet résultat idCont (qui actuellement appartient à la liste) sans exécuter la requête
            _iAppListeParam.Id_Unique = -1;

            // On reconstruit tout le SQL à partir de la feuille attachée à la liste
            _dt_ChampRef.ClearRequired();

            // on construit le filtre WHERE
            if (p_ChargerListeVide)
            {
                // For an empty-list load, the groups restriction is combined with the existing
                // database filter through SqlTools.addAnd.
                string l_filtre = _iAppListeParam.Filtre_DataBase;
                SqlTools.addAnd(ref l_filtre, SQL_Filtre_Restreindre_Aux_Groupes);
                _iAppListeParam.Filtre_DataBase = l_filtre;
            }

            // Cancelled records are included only when the configuration asks for them.
            _iAppListeParam.InclureAnnules = Model.Config.chk_annules;

            // If the configuration filters can't be turned into SQL, a message is shown and false
            // is returned before any query runs.
            if (!_subVM_Config.Filtres_Construire_SQL_Filtres())
            {
                MessageBox_Show_Stop(_oLocal.GetText(Asy.IdRes, "MSG_TROP_DE_FILTRES_DETAILS", "Trop de détails dans les filtres, retirez-en un peu pour réessayer."), "");
                return false;
            }

            if (_subVM_Config.Model.activer_filtre_avance)
            {
                string l_filtre = _iAppListeParam.Filtre_DataBase;
                // The advanced filter text passes through Retirer_Lignes_Commentaire with ';'
                // before being added to the database filter.
                SqlTools.addAnd(ref l_filtre, StringTools.Retirer_Lignes_Commentaire(_subVM_Config.Model.filtre_avance, ";"));
                _iAppListeParam.Filtre_DataBase = l_filtre;
            }

            // Sort columns are chosen after every filter is in place and just before the dataset
            // is filled.
            _subVM_Config.Selectionner_Colonnes_Tri();

            return Liste_Remplir_Dataset(p_Demande_Requete);
        }

        public override string Construire_SQL_Tri()
        {
            // Sorting is wholly delegated to the configuration view model.
            return _subVM_Config.Construire_SQL_Tri();
        }

        public override void Agencer_vue_Config()
        {
            _subVM_Config.Agencer_vue();
        }
    }
}
