using System;

using MahApps.Metro.IconPacks;

using CalreVo.Kernel;
using CalreVo.Wpf;

using ReflexClient.AppLayer;
using ReflexClient.Common;
using ReflexClient.Fenetres;
using ReflexClient.Models;

using ReflexClient;


namespace ReflexClient.ViewModels
{
    /// <summary>
    /// Liste des notes
    /// </summary>
    public class VM_ListeNotes : VM_ListeDonneesBase
    {
        private VM_ListeNotesConfig _VM_Config;

        /// <summary>
        /// Couche applicative des notes
        /// </summary>
        private claAppMemo _tmp_App_Doc;

        /// <summary>
        /// Paramètres de la liste des notes
        /// </summary>
        private claXMLListeParamNotes _ListeParam_Notes;

        /// <summary>
        /// Liste utilisée
        /// </summary>
        public VM_ListeNotesConfig SubVM_Config
        {
            get { return _VM_Config; }
            set { base.SetProperty(ref _VM_Config, value); }
        }

        #region constructeur

        /// <summary>Constructeur</summary>
        /// <param name="p_oBag">Classe conteneur</param>
        /// <param name="p_oBaseCliente">Base cliente</param>
        public VM_ListeNotes(claBag p_oBag, ClaAppLayer p_oBaseCliente)
            : base(p_oBag, p_oBaseCliente, ePage.Liste_Notes, eSchemaTable.MEMO)
        {
            this._VM_Config = new VM_ListeNotesConfig(_oBag, p_oBaseCliente, this);
            // Initialisation des droits sur les contrôles
            this.Duplication_est_autorisee = false;
            this.Edition_ligne_est_autorisee = false;

            // Ajuster les libellés, titre, tootip, etc ici
            this._Nom_colonne_Soundex = Asy.stESP;
            _Lib_Watermark_Recherche = _oLocal.GetText(Asy.IdRes, "srch", "LIB");

            this._Titre_Domaine_Liste = _oLocal.GetText(Asy.IdRes, "memo", "LIB");
        }
        #endregion

        #region propriétés de base
        /// <summary>
        /// Méthode de chargement de la vue
        /// </summary>
        public override void Charger_vue()
        {
            if (_Vue_est_active == false || _VM_Config.Vue_est_active == false)
                return;

            if (this._ViewModel_est_Initialise == false)
            {
                Initialiser();
                return;
            }

            if (this.Model_est_Charge == false)
                return;

            if (_Liste_est_chargee == true)
                Liste_Reafficher();

            return;

        }

        /// <summary>Les couches de la liste : ses documents, sa configuration et les notes.</summary>
        protected override void Initialiser()
        {
            base.Initialiser();

            _App_Doc = new ReflexClient.AppLayer.claAppXmldoc(_oBag, _Domaine_Doc, (byte)_Id_Page);
            _iAppListeParam = _tmp_App_Doc = new claAppMemo(_oBag, _oBaseCliente, eSchemaTable.none);
            _App_ListeParam = new ReflexClient.AppLayer.claAppListeParamNotes(_oBag, _oBaseCliente);
            _App_ListeParam.Initialiser();
            _dt_Groupe = _App_ListeParam.Get_table_Groupes();
            _ViewModel_est_Initialise = true;
            Raise_ViewModel_Initialise(new EventArgs());
        }
        #endregion

        #region Modèle
        /// <summary>
        /// Accesseur : Modèle 
        /// </summary>
        public ReflexClient.Models.modelListeNotes Model { get { return (ReflexClient.Models.modelListeNotes)this._Model; } set { base.SetProperty(ref this._Model, value); } }
        #endregion

        #region Terminer
        /// <summary>
        /// Terminer
        /// </summary>
        public override void Terminer()
        {
            base.Terminer();

            this._VM_Config.Terminer();

            Action_Enregistrer_Document(true);
        }
        #endregion

        #region Overrides - Création / Chargement / Méthodes d'accès aux données

        /// <summary>
        /// Indique que la configuration a été modifiée par l'utilisateur
        /// </summary>
        public override bool Configuration_est_Modifiee { get { return Model.Config.HasChanges(); } }

        /// <summary>
        /// Appelée par le contrôle parent pour créer un nouveau document
        /// </summary>
        public override bool Action_Nouveau_Document()
        {
            if (Saisie_Enregistrer(true) == false)
                return false;

            if (_flag_Sauvegarde_Base_effectuee == true)
                Raise_ListeDocuments_Modifiee(false);

            this.Model = new modelListeNotes();
            this._VM_Config.Model = this.Model.Config;

            // Tout d'abord, il faut faire l'initialisation des données
            if (Document_Nouveau() == false)
                return false;

            this._VM_Config.Agencer_vue();

            return true;
        }

        /// <summary>
        /// Appelée par le contrôle parent pour ouvrir un document spécifique
        /// </summary>
        public override bool Action_Ouvrir_Document(int p_Id_Xmldoc)
        {
            if (Saisie_Enregistrer(true) == false)
                return false;

            this.Model = new modelListeNotes();
            this._VM_Config.Model = this.Model.Config;

            if (Document_Ouvrir(p_Id_Xmldoc) == false)
                return false;

            if (_flag_Sauvegarde_Base_effectuee == true)
                Raise_ListeDocuments_Modifiee(false);

            this._VM_Config.Agencer_vue();

            return true;
        }

        /// <summary>
        /// A la bascule entre la configuration et la liste
        /// </summary>
        /// <param name="p_voir_config">Voir la configuration</param>
        public override void Action_Basculer_Vue_Config(bool p_voir_config)
        {

            if (p_voir_config == true)
            {
                _OriginalValues_Config = Model.Config.GetActualValues();
                return;
            }
            else
            {
                Model_Initialiser_Filtres_Selection();
                _VM_Config.Model_Decharger();

                // Recharger la liste uniquement si la configuration a été modifiée
                if (Model.Config.HasChanges(_OriginalValues_Config))
                    Action_Recharger_Liste();
            }
        }

        /// <summary>
        /// Retourner un document vierge pour le debug
        /// </summary>
        /// <returns>Objet spécifique</returns>
        public override claXMLListeParamRoot Creer_Document_Debug()
        {
            return new claXMLListeParamNotes();
        }
        #endregion

        #region Overrides - Méthodes spécifiques du Modèle
        /// <summary>
        /// Modèle - Charger les données du modèle -> vue
        /// </summary>
        protected override void Model_Heritage_Charger()
        {
            if (string.IsNullOrWhiteSpace(row_DetailDoc.serial) == true)
                _ListeParam_Notes = (claXMLListeParamNotes)_App_ListeParam.Get_New_ListeParam();//clas d'uneliste
            else
            {
                var l_oStream = new claXmlStream();
                object l_ListeParam = new claXMLListeParamNotes(); // Initialisation avec le type correct
                try
                {
                    l_oStream.Deserialiser(row_DetailDoc.serial, ref l_ListeParam);
                    _ListeParam_Notes = (claXMLListeParamNotes)l_ListeParam; // Récupérer l'objet désérialisé
                }
                catch (Exception ex)
                {
                    _ListeParam_Notes = new claXMLListeParamNotes();
                    MessageBox_Show_Error(ex.Message, "ReflexWinClient.Models.modelListeNotes.Model_Heritage_Charger");
                }
            }

            // Remplir les données pour les contrôles (Types - Etats)
            Model_Charger_elements_commun(Model.Config, _ListeParam_Notes);

            // Valeurs initales
            Model.Config.chk_init_filtre1 = _ListeParam_Notes.Initialisation.chk_mes;
            Model.Config.chk_init_filtre2 = _ListeParam_Notes.Initialisation.chk_concerne;
            Model.Config.chk_init_recents = _ListeParam_Notes.Initialisation.chk_recents;
            Model.Config.chk_init_nouveaux = _ListeParam_Notes.Initialisation.chk_nouveaux;

            // Remplir les données pour les contrôles (Filtres - Sélection)
            Model.Config.txt_rechercher_notes = _ListeParam_Notes.Selection.txt_rechercher_notes;
            Model.Config.txt_rechercher_fiches = _ListeParam_Notes.Selection.txt_rechercher_fiches;
            Model.Config.id_user = _ListeParam_Notes.Selection.id_user;
            Model.Config.id_categorie_memo = _ListeParam_Notes.Selection.id_categorie_memo;
            Model.Config.chk_pj_uniquement = _ListeParam_Notes.Selection.chk_pj_uniquement;
            Model.Config.chk_fiche_societe = _ListeParam_Notes.Selection.chk_fiche_societe;
            Model.Config.chk_fiche_groupe = _ListeParam_Notes.Selection.chk_fiche_groupe;
            Model.Config.chk_fiche_contact = _ListeParam_Notes.Selection.chk_fiche_contact;
            Model.Config.chk_fiche_opport = _ListeParam_Notes.Selection.chk_fiche_opport;
            Model.Config.chk_fiche_activite = _ListeParam_Notes.Selection.chk_fiche_activite;
            Model.Config.sld_horizon_creation_min = WpfHelper.Convert_Value_To_Slider_Index(_ListeParam_Notes.Selection.horizon_creation_min, _VM_Config.tab_Slider_Horizon);
            Model.Config.sld_horizon_creation_max = WpfHelper.Convert_Value_To_Slider_Index(_ListeParam_Notes.Selection.horizon_creation_max, _VM_Config.tab_Slider_Horizon);
            Model.Config.activer_filtre_avance = _ListeParam_Notes.Selection.activerfiltreavance;
            Model.Config.filtre_avance = _ListeParam_Notes.Selection.filtreavance;
            _VM_Config.Model_Charger();

            // Si l'utilisateur ne touche rien, il n'y aura pas de nouveau document à sauver
            _OriginalValues_Config = Model.Config.GetActualValues();

            Model.AcceptChanges();
        }

        /// <summary>
        /// Modèle - Décharger les données depuis la vue -> modèle 
        /// </summary>
        protected override void Model_Heritage_Decharger()
        {
            // ATTENTION : asynchrone -> Il faut terminer la transaction d'entrée de texte en cours par SelectedCellsChanged
            Raise_Demande_Liste_Colonnes(new EventArgs());

            _VM_Config.Model_Decharger();
            _ListeParam_Notes.Header.Version = 4;

            // Remplir les données initialisation
            _ListeParam_Notes.Initialisation.chk_mes = Model.Config.chk_init_filtre1;
            _ListeParam_Notes.Initialisation.chk_concerne = Model.Config.chk_init_filtre2;
            _ListeParam_Notes.Initialisation.chk_recents = Model.Config.chk_init_recents;
            _ListeParam_Notes.Initialisation.chk_nouveaux = Model.Config.chk_init_nouveaux;

            // Remplir les données sélection
            _ListeParam_Notes.Selection.chk_annules = false;
            _ListeParam_Notes.Selection.txt_rechercher_notes = Model.Config.txt_rechercher_notes;
            _ListeParam_Notes.Selection.txt_rechercher_fiches = Model.Config.txt_rechercher_fiches;
            _ListeParam_Notes.Selection.id_user = (short)Model.Config.id_user;
            _ListeParam_Notes.Selection.id_categorie_memo = Model.Config.id_categorie_memo;
            _ListeParam_Notes.Selection.chk_pj_uniquement = Model.Config.chk_pj_uniquement;
            _ListeParam_Notes.Selection.chk_fiche_societe = Model.Config.chk_fiche_societe;
            _ListeParam_Notes.Selection.chk_fiche_groupe = Model.Config.chk_fiche_groupe;
            _ListeParam_Notes.Selection.chk_fiche_contact = Model.Config.chk_fiche_contact;
            _ListeParam_Notes.Selection.chk_fiche_opport = Model.Config.chk_fiche_opport;
            _ListeParam_Notes.Selection.chk_fiche_activite = Model.Config.chk_fiche_activite;
            _ListeParam_Notes.Selection.horizon_creation_min = WpfHelper.Convert_Slider_Index_To_Value(Model.Config.sld_horizon_creation_min, _VM_Config.tab_Slider_Horizon);
            _ListeParam_Notes.Selection.horizon_creation_max = WpfHelper.Convert_Slider_Index_To_Value(Model.Config.sld_horizon_creation_max, _VM_Config.tab_Slider_Horizon);
            _ListeParam_Notes.Selection.activerfiltreavance = Model.Config.activer_filtre_avance;
            _ListeParam_Notes.Selection.filtreavance = Model.Config.filtre_avance;

            // Colonnes déjà agencées par swap
            _Colonnes_sont_Modifiees = _App_ListeParam.Liste_Recuperer_Champs(dt_ChampRef, _ListeParam_Notes.Tableau_Champs);

            Model_Decharger_elements_commun(Model.Config, _ListeParam_Notes);

            var l_oStream = new claXmlStream();

            // Toujours sauvegarder au format brut
            row_DetailDoc.serial = l_oStream.Serialiser_brut(_ListeParam_Notes);
            row_DetailDoc.version = 4;

            _App_Doc.Update_Datatable_Detail_Partage(_ds_DetailDoc, Model.list_users_partage);
        }

        /// <summary>
        /// Adapter la structure et le contrôle de version
        /// </summary>
        /// <returns>Succès</returns>
        protected override bool Model_Controler_version()
        {
            return true;
        }

        /// <summary>
        /// Renvoie le convertisseur de document
        /// </summary>
        /// <returns>Objet spécifique</returns>
        public override ConvXmldocRoot Get_New_Convertisseur_XmlDoc()
        {
            return new ConvXmldocListeNotes(dt_ChampRef);
        }

        /// <summary>
        /// Construit les conditions SQL par rapport aux critères spécifiques à une liste
        /// </summary>
        /// <param name="p_filtre1_IsChecked"></param>
        /// <param name="p_filtre2_IsChecked"></param>
        /// <returns>Condition SQL</returns>
        public override string Construire_Filtre_Specifique(bool p_filtre1_IsChecked, bool p_filtre2_IsChecked)
        {
            string l_critSQL = string.Empty;

            if (p_filtre1_IsChecked == true)
                SqlTools.addAnd(ref l_critSQL, @"{PI}.id_user_respons = '$_USER_Reflex_id'");
            if (p_filtre2_IsChecked == true)
                SqlTools.addAnd(ref l_critSQL, @"{PI}.full_name_user = '$_USER_Reflex_name'");

            return l_critSQL;

        }

        /// <summary>
        /// Construire l'expression SQL pour complèter la clause ORDER BY (clause de tri)
        /// </summary>
        public override string Construire_SQL_Tri()
        {
            return _VM_Config.Construire_SQL_Tri();

        }

        /// <summary>
        /// Agencer la vue pour renforcer les groupes fonctionnels
        /// </summary>
        public override void Agencer_vue_Config()
        {
            _VM_Config.Agencer_vue();
        }

        #endregion
    }
}
