/*
 * Drives a configurable list page by turning a saved XML list-settings document into the editable
 * configuration model, writing the edited configuration back into that document, and building the
 * SQL filter used to fill the list. The first Charger_vue call runs Initialiser, which creates the
 * app-layer helpers. Action_Nouveau_Document and Action_Ouvrir_Document each create a fresh model
 * and point the config sub-view-model at the same Model.Config. Model_Heritage_Charger and
 * Model_Heritage_Decharger copy fields between _ListeParam and that shared configuration in
 * opposite directions. Liste_Heritage_Charger_Donnees combines quick filters, selection filters
 * and the optional advanced filter before filling the dataset.
 */
#region Using

using System;
using ReflexClient.Common;
using ReflexClient.Models;
using CalreVo.Kernel;

#endregion

namespace ReflexClient.ViewModels
{
    public class VM_ListeTaches : VM_ListeDonneesBase
    {        
        #region Attributs

        /// <summary>
        /// Holds the deserialized settings from Model_Heritage_Charger until
        /// Model_Heritage_Decharger updates it in place and serializes it, so any fields this class
        /// never copies keep their loaded values.
        /// </summary>
        private claXMLListeParamTaches  _ListeParam;
        /// <summary>
        /// Shares Model.Config with this view-model and builds the quick filters, selection
        /// filters, sort order and column choices used when the list is loaded.
        /// </summary>
        private VM_ListeTachesConfig    _SubVM_Config;
        
        #endregion

        #region Constructeur / Dispose

        public VM_ListeTaches(claBag p_oBag, ReflexClient.AppLayer.ClaAppLayer p_oBaseCliente) : base(p_oBag, p_oBaseCliente, ePage.PageListeTaches, eSchemaTable.ListeTaches)
        {
            // Created with this as its parent before anything else, so Charger_vue and the actions
            // can rely on it existing.
            _SubVM_Config = new VM_ListeTachesConfig(_oBag, p_oBaseCliente, this);

            _Nom_colonne_Soundex             = XalludaNoeud.ftColoneSoundex;
            _Titre_Domaine_Liste             = _oLocal.GetText(Asy.IdRes, "XATY079", XalludaNoeud.ftLabelListeTaches);
            _Lib_Watermark_Recherche         = _oLocal.GetText(Asy.IdRes, "XATY077", XalludaNoeud.ftLibelléChampRecherche);
        }
        
        #endregion

        #region Vue

        public override void Charger_vue()
        {
            // Nothing happens unless both this view and the config sub-view are active.
            if (!(this._Vue_est_active   && _SubVM_Config.Vue_est_active))    return;
            
            // Only the first call initializes; later calls redisplay a list that is already loaded
            // and do not query the data again.
            if (!this._ViewModel_est_Initialise)          this.Initialiser();
            else if (this.Model_est_Charge)
            {
                if (this._Liste_est_chargee)            this.Liste_Reafficher();
            }
        }
        #endregion

        #region Gestion ViewModel

        /// <summary>
        /// Builds the document, list-settings and data helpers, reads the group table, and sets the
        /// initialized flag last so Charger_vue never runs this twice.
        /// </summary>
        protected override void Initialiser()
        {
            base.Initialiser();
            
            _App_Doc        = new AppLayer.claAppXmldoc(_oBag, eDomaineDoc.Liste, (byte)_Id_Page);
            _App_ListeParam = new AppLayer.claAppListeParamTaches(_oBag, _oBaseCliente);
            _iAppListeParam = new AppLayer.claAppTache(_oBag, _oBaseCliente);

            // Must run before Get_table_Groupes, which reads from the same helper.
            _App_ListeParam.Initialiser();
            _dt_Groupe = _App_ListeParam.Get_table_Groupes();

            base.Raise_ViewModel_Initialise(new EventArgs());
            
            // Handlers of the initialized event run before fields outside any group are
            // deactivated in the field table.
            _App_ListeParam.Desactiver_champs_hors_groupe(_App_ListeParam.dsListeConfig.dtListeChamp, _dt_Groupe);
            _ViewModel_est_Initialise = true;
        }
        public override void Terminer()
        {
            // The base is ended first, then the sub-view-model, and the current document is saved
            // last.
            base.Terminer();

            this._SubVM_Config.Terminer();

            this.Action_Enregistrer_Document(true);
        }
        /// <summary>
        /// Reports changes only while Model.Config holds unaccepted edits; Model_Heritage_Charger
        /// calls AcceptChanges, so a freshly loaded document starts unmodified.
        /// </summary>
        public override bool Configuration_est_Modifiee { get { return Model.Config.HasChanges(); } }
        #endregion

        #region Properties

        public modelListeTaches Model
        {
            // Reads the shared _Model field as the list-specific model; the setter goes through
            // SetProperty so bound views are notified.
            get { return (modelListeTaches)this._Model; }
            set { SetProperty(ref this._Model, value); }
        }

        public VM_ListeTachesConfig SubVM_Config
        {
            get { return _SubVM_Config; }
            set { SetProperty(ref _SubVM_Config, value); }
        }
        
        #endregion

        #region Actions

        //# NOUVEAU
        public override bool Action_Nouveau_Document()
        {
            // Pending input is saved first, and a failed save aborts before the current model is
            // replaced.
            if (!Saisie_Enregistrer(true))                  return false;

            // The document list is refreshed only when that save actually wrote to the database.
            if (_flag_Sauvegarde_Base_effectuee)            Raise_ListeDocuments_Modifiee(false);

            Model = new modelListeTaches();
            // Points the sub-view-model at the new configuration so both edit the same object.
            _SubVM_Config.Model = Model.Config;

            if (!Document_Nouveau())                        return false;
            
            // Layout is rebuilt only after the new document was created successfully.
            _SubVM_Config.Agencer_vue();
            return true;
        }

        public override bool Action_Ouvrir_Document(int p_Id_Xmldoc)
        {
            if (!Saisie_Enregistrer(true))                  return false;
            
            Model = new modelListeTaches();
            _SubVM_Config.Model = Model.Config;

            // Unlike Action_Nouveau_Document, the save flag is checked only after the document has
            // opened, so a failed open skips the refresh.
            if (!Document_Ouvrir(p_Id_Xmldoc))              return false;

            if (_flag_Sauvegarde_Base_effectuee)            Raise_ListeDocuments_Modifiee(false);

            _SubVM_Config.Agencer_vue();
            return true;
        }
        
        /// <summary>
        /// Entering the config view snapshots the current values; leaving it resets the selection
        /// filters, lets the sub-view-model write its controls back into Model.Config, and reloads
        /// the list only if the values differ from the snapshot. Closing the config view without
        /// edits therefore keeps the list as it is.
        /// </summary>
        public override void Action_Basculer_Vue_Config(bool p_voir_config)
        {
            if (p_voir_config)
                _OriginalValues_Config = this.Model.Config.GetActualValues();
            else
            {
                this.Model_Initialiser_Filtres_Selection();
                _SubVM_Config.Model_Decharger();
                if (Model.Config.HasChanges(_OriginalValues_Config))
                    this.Action_Recharger_Liste();
            }
        }
        
        public override claXMLListeParamRoot Creer_Document_Debug()
        {
            return new claXMLListeParamTaches();
        }
        
        #endregion

        #region Maj Model - Document

        protected override void Model_Heritage_Charger()
        {
            // An empty or whitespace-only serial starts from the default settings provided by the
            // app layer.
            if (string.IsNullOrWhiteSpace(row_DetailDoc.serial))
                this._ListeParam = (claXMLListeParamTaches)_App_ListeParam.Get_New_ListeParam();
            else
            {
                claXmlStream oCtlXml = new claXmlStream();
                object oBjXml = new claXMLListeParamTaches();
                try
                {
                    // Deserializes into the object passed by ref, which is then cast back to the
                    // settings type.
                    oCtlXml.Deserialiser(this.row_DetailDoc.serial, ref oBjXml);
                    this._ListeParam = (claXMLListeParamTaches)oBjXml;
                }
                catch (Exception oErr)
                {
                    // A document that fails to deserialize falls back to an empty settings object
                    // after an error message, so loading continues with defaults.
                    this._ListeParam = new claXMLListeParamTaches();
                    this.MessageBox_Show_Error(oErr.Message, VueText.msgDocCorrompuXML);
                }
            }

            Model_Charger_elements_commun(Model.Config, _ListeParam);
            
            Model.Config.chk_priorite_1         = this._ListeParam.Selection.chk_priorite_1;
            Model.Config.chk_priorite_2         = this._ListeParam.Selection.chk_priorite_2;
            Model.Config.chk_priorite_3         = this._ListeParam.Selection.chk_priorite_3;
            Model.Config.chk_priorite_4         = this._ListeParam.Selection.chk_priorite_4;
            Model.Config.chk_priorite_5         = this._ListeParam.Selection.chk_priorite_5;
            
            // A stored 999 is shown as slider position 53, and Model_Heritage_Decharger maps 53
            // back to 999; any other value passes through unchanged, e.g. 12 stays 12.
            if (this._ListeParam.Selection.horizon_echeance == 999)    Model.Config.sld_horizon_echeance     = 53;
            else                                                       Model.Config.sld_horizon_echeance     = this._ListeParam.Selection.horizon_echeance;
            
            Model.Config.chk_sans_echeance      = this._ListeParam.Selection.chk_sans_echeance;
            Model.Config.chk_non_planifie       = this._ListeParam.Selection.chk_non_planifie;

            if (this._ListeParam.Selection.horizon_planif == 999)    Model.Config.sld_horizon_planif     = 53;
            else                                                     Model.Config.sld_horizon_planif     = this._ListeParam.Selection.horizon_planif;

            Model.Config.chk_statut_non_commence= this._ListeParam.Selection.chk_statut_non_commence;
            Model.Config.chk_statut_en_cours    = this._ListeParam.Selection.chk_statut_en_cours;
            Model.Config.chk_statut_en_attente  = this._ListeParam.Selection.chk_statut_en_attente;
            Model.Config.chk_statut_termine     = this._ListeParam.Selection.chk_statut_termine;
            Model.Config.chk_statut_abandonne   = this._ListeParam.Selection.chk_statut_abandonne;
            
            // Forced to false when the user may not see cancelled records, so saving then writes
            // false whatever the document held.
            Model.Config.chk_annules            = _oBag.UserInfo.Voir_Enregistrements_Annules ? this._ListeParam.Selection.chk_annules : false;

            Model.Config.id_type_tache          = this._ListeParam.Selection.id_type_tache;
            Model.Config.chk_prop_moi_cree_moi  = this._ListeParam.Selection.chk_prop_moi_cree_moi;
            Model.Config.chk_prop_moi_cree_autre= this._ListeParam.Selection.chk_prop_moi_cree_autre;
            Model.Config.chk_prop_autre_cree_moi= this._ListeParam.Selection.chk_prop_autre_cree_moi;
            Model.Config.chk_prop_autre_cree_autre= this._ListeParam.Selection.chk_prop_autre_cree_autre;
            Model.Config.chk_non_consulte       = this._ListeParam.Selection.chk_non_consulte;
            Model.Config.id_user_agenda         = this._ListeParam.Selection.id_user_agenda;
            Model.Config.id_user_creation       = this._ListeParam.Selection.id_user_creation;
            
            Model.Config.chk_init_filtre1       = this._ListeParam.Initialisation.chk_mes;
            Model.Config.chk_init_filtre2       = this._ListeParam.Initialisation.chk_mes_societes;
            Model.Config.chk_init_recents       = this._ListeParam.Initialisation.chk_recents;
            Model.Config.chk_init_nouveaux      = this._ListeParam.Initialisation.chk_nouveaux;

            Model.Config.activer_filtre_avance  = this._ListeParam.Selection.activerfiltreavance;
            Model.Config.filtre_avance          = this._ListeParam.Selection.filtreavance;

            // The sub-view-model loads only after every Config field is set, and the snapshot and
            // AcceptChanges come after it so both start from the loaded state.
            _SubVM_Config.Model_Charger();
            _OriginalValues_Config = this.Model.Config.GetActualValues();
            Model.AcceptChanges();

        }
        protected override void Model_Heritage_Decharger()
        {
            // Column-list handlers run first, and the sub-view-model writes its controls into
            // Model.Config before those values are copied below.
            Raise_Demande_Liste_Colonnes(new EventArgs());

            _SubVM_Config.Model_Decharger();
            // The header version and the detail row version are both written as 4.
            this._ListeParam.Header.Version                 = 4;
            
            _ListeParam.Selection.chk_priorite_1       = Model.Config.chk_priorite_1;
            _ListeParam.Selection.chk_priorite_2       = Model.Config.chk_priorite_2;
            _ListeParam.Selection.chk_priorite_3       = Model.Config.chk_priorite_3;
            _ListeParam.Selection.chk_priorite_4       = Model.Config.chk_priorite_4;
            _ListeParam.Selection.chk_priorite_5       = Model.Config.chk_priorite_5;

            // Reverse of the loading rule: slider position 53 is stored as 999, any other position
            // as is.
            if (Model.Config.sld_horizon_echeance==53)
                _ListeParam.Selection.horizon_echeance       = 999;
            else
                _ListeParam.Selection.horizon_echeance       = Model.Config.sld_horizon_echeance;
            
            _ListeParam.Selection.chk_sans_echeance      = Model.Config.chk_sans_echeance;
            _ListeParam.Selection.chk_non_planifie       = Model.Config.chk_non_planifie;
            
            if (Model.Config.sld_horizon_planif==53)
                _ListeParam.Selection.horizon_planif       = 999;
            else
                _ListeParam.Selection.horizon_planif       = Model.Config.sld_horizon_planif;

            _ListeParam.Selection.chk_statut_non_commence= Model.Config.chk_statut_non_commence;
            _ListeParam.Selection.chk_statut_en_cours    = Model.Config.chk_statut_en_cours;
            _ListeParam.Selection.chk_statut_en_attente  = Model.Config.chk_statut_en_attente;
            _ListeParam.Selection.chk_statut_termine     = Model.Config.chk_statut_termine;
            _ListeParam.Selection.chk_statut_abandonne   = Model.Config.chk_statut_abandonne;
            
            _ListeParam.Selection.chk_annules            = Model.Config.chk_annules;

            _ListeParam.Selection.id_type_tache          = Model.Config.id_type_tache;
            _ListeParam.Selection.chk_prop_moi_cree_moi  = Model.Config.chk_prop_moi_cree_moi;
            _ListeParam.Selection.chk_prop_moi_cree_autre= Model.Config.chk_prop_moi_cree_autre;
            _ListeParam.Selection.chk_prop_autre_cree_moi= Model.Config.chk_prop_autre_cree_moi;
            _ListeParam.Selection.chk_prop_autre_cree_autre= Model.Config.chk_prop_autre_cree_autre;
            _ListeParam.Selection.chk_non_consulte       = Model.Config.chk_non_consulte;
            _ListeParam.Selection.id_user_agenda         = (short)Model.Config.id_user_agenda;
            _ListeParam.Selection.id_user_creation       = (short)Model.Config.id_user_creation;
            
            _ListeParam.Initialisation.chk_mes           = Model.Config.chk_init_filtre1;
            _ListeParam.Initialisation.chk_mes_societes  = Model.Config.chk_init_filtre2;
            _ListeParam.Initialisation.chk_recents       = Model.Config.chk_init_recents;
            _ListeParam.Initialisation.chk_nouveaux      = Model.Config.chk_init_nouveaux;

            _ListeParam.Selection.activerfiltreavance  = this.Model.Config.activer_filtre_avance;
            _ListeParam.Selection.filtreavance         = this.Model.Config.filtre_avance;

            // Keeps the flag returned while the column table is written into the document's field
            // array.
            _Colonnes_sont_Modifiees = _App_ListeParam.Liste_Recuperer_Champs(this.dt_ChampRef, this._ListeParam.Tableau_Champs);
            Model_Decharger_elements_commun(Model.Config, _ListeParam);

            // Serialization comes after every field is written, since anything set later would not
            // reach the stored serial.
            claXmlStream oCtlXml                            = new claXmlStream();
            this.row_DetailDoc.serial                       = oCtlXml.Serialiser_brut(this._ListeParam);
            this.row_DetailDoc.version                      = 4;
            
            // Writes the sharing users of the model into the detail dataset.
            _App_Doc.Update_Datatable_Detail_Partage(_ds_DetailDoc, Model.list_users_partage);

        }

        protected override bool Model_Controler_version()
        {
            // Every stored version is accepted as is.
            return true;
        }

        public override ConvXmldocRoot Get_New_Convertisseur_XmlDoc()
        {
            return new ConvXmldocListeTaches(dt_ChampRef);
        }
        #endregion

        #region Accès Données - Base

        public override string Construire_Filtre_Specifique(bool p_filtre1_IsChecked, bool p_filtre2_IsChecked)
        {
            string sSQL = string.Empty;
            
            if (p_filtre1_IsChecked)     SqlTools.addAnd(ref sSQL, "(idUserCreation = @idUser or idUserAgenda = @idUser)");
            if (p_filtre2_IsChecked)     SqlTools.addAnd(ref sSQL, "idSocieteEx = @idSociete");

            return sSQL;
        }

        public override bool Liste_Heritage_Charger_Donnees(bool p_ChargerListeVide, eDemandeRequeteSQL p_Demande_Requete)
        {
            // Clears the syntax message, the database filter and the required marks on the
            // reference columns so nothing carries over from the previous load.
            _Msg_Test_Syntaxe = "";

            _iAppListeParam.Filtre_DataBase = "";

            _dt_ChampRef.ClearRequired();

            // Asking for an empty list sets the unique id to -1 before the query is built.
            if (p_ChargerListeVide)     _iAppListeParam.Id_Unique = -1;

            // Copied to a local because a property cannot be passed by ref; the result is written
            // back right after.
            string Filtre_DataBase = _iAppListeParam.Filtre_DataBase;
            
            {
                _SubVM_Config.Construire_SQL_Filtres_rapides(ref Filtre_DataBase);
                _iAppListeParam.Filtre_DataBase = Filtre_DataBase;
                _iAppListeParam.InclureAnnules = Model.Config.chk_annules;
                // An invalid selection filter shows a stop message and returns false without
                // querying.
                if (!_SubVM_Config.Filtres_Construire_SQL_Filtres())
                {
                    MessageBox_Show_Stop(_oLocal.GetText(Asy.IdRes, "XATY078", "Le filtre de sélection de la liste est invalide."), "");
                    return false;
                }
            }

            // When enabled, the advanced filter has its comment lines removed and is appended to
            // the existing filter with AND.
            if (_SubVM_Config.Model.activer_filtre_avance)
            {
                string filtreSql = _iAppListeParam.Filtre_DataBase;
                SqlTools.addAnd(ref filtreSql, StringTools.Retirer_Lignes_Commentaire(_SubVM_Config.Model.filtre_avance));
                _iAppListeParam.Filtre_DataBase = filtreSql;
            }

            // Sort columns are chosen before the dataset is filled.
            _SubVM_Config.Selectionner_Colonnes_Tri();

            return Liste_Remplir_Dataset(p_Demande_Requete);
        }

        public override string Construire_SQL_Tri()
        {
            // Sorting is built entirely by the config sub-view-model.
            return _SubVM_Config.Construire_SQL_Tri();
        }
        
        #endregion
        
        #region Vues 
        
        public override void Agencer_vue_Config()
        {
            // Layout of the config view is delegated to the sub-view-model.
            _SubVM_Config.Agencer_vue();
        }
        
        #endregion
    }
}
