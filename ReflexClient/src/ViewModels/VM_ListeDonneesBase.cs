/*
 * Abstract base view model for configurable lists. It keeps one list document, a crmd_xmldoc row
 * with its sharing rows in a dsXmldoc0, copies it to and from a model, and saves, duplicates or
 * deletes it. Opening or creating a list runs Document_Ouvrir or Document_Nouveau, then
 * Model_Charger, then Liste_Charger, then Liste_Heritage_Charger_Donnees, then
 * Liste_Remplir_Dataset. That last step hands the built filter to _iAppListeParam.Filtre_DataBase
 * before reading rows into _ds_Liste. Derived classes supply the entity-specific parts through the
 * abstract members. Initialiser must run before any document call, and _App_Doc, _App_ListeParam,
 * _iAppListeParam and _Model must be set, because the methods here read them without null checks.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Data;
using System.Linq;
using System.Windows;
using System.Windows.Input;
using CalreVo.Kernel;
using CalreVo.Wpf;
using ReflexClient.AppLayer;
using ReflexClient.Common;
using ReflexClient.Models;

namespace ReflexClient.ViewModels
{
    /// <summary>
    /// Base des listes paramétrables (sociétés, contacts, groupes, opportunités, notes, rendez-vous,
    /// tâches, absences, annonces) : le document (crmd_xmldoc) qui décrit la liste, son chargement,
    /// son enregistrement et le remplissage des données.
    /// </summary>
    public abstract class VM_ListeDonneesBase : ViewModelBase
    {
        #region Variables

        protected ePage _Id_Page;
        protected claSchemaTable _oSchemaTable;
        protected claUserInfo _oUser;
        protected eDomaineDoc _Domaine_Doc = eDomaineDoc.Liste;

        // Couches applicatives : le document, la configuration de la liste et l'entité listée
        protected claAppXmldoc _App_Doc;
        /// <summary>
        /// _App_ListeParam supplies the column reference table read in Model_Charger;
        /// _iAppListeParam receives the filter, runs the query and reports LastRequest.
        /// </summary>
        protected claAppListeParamRoot _App_ListeParam;
        protected IAppListeParam _iAppListeParam;

        // Le document et la liste
        protected dsXmldoc0 _ds_DetailDoc;
        /// <summary>
        /// Row 0 of _ds_DetailDoc.crmd_xmldoc once a document is open, and null after
        /// Saisie_Supprimer; a RowState of Added marks a document not yet written to the database.
        /// </summary>
        protected dsXmldoc0.crmd_xmldocRow row_DetailDoc;
        protected modelListeBase _Model;
        /// <summary>
        /// All columns the entity can show; Model_Charger_elements_commun marks those of the
        /// current list through Checked and Order.
        /// </summary>
        protected dsListeConfig.dtListeChampDataTable _dt_ChampRef;
        protected dsListeConfig.dtListeGroupeDataTable _dt_Groupe;
        protected DataSet _ds_Liste;
        /// <summary>
        /// Created once and never replaced; Liste_Remplir_Dataset only swaps its Table, so anything
        /// bound to dv_Liste keeps the same object across reloads.
        /// </summary>
        protected DataView _dv_Liste = new DataView();

        // Libellés de la page
        protected string _Lib_Watermark_Recherche = "";
        protected string _Titre_Domaine_Liste = "";
        protected string _Nom_colonne_Soundex = "";
        protected string _Titre_Page = "";
        protected ePage _Entrepot;
        protected int _Priorite_Page;
        protected int _Regroupement_Page;

        // Etats
        protected bool _Liste_est_chargee;
        /// <summary>
        /// When true, Liste_Reafficher rereads the data instead of only redisplaying it;
        /// Liste_Charger clears it.
        /// </summary>
        protected bool _Liste_doit_etre_raffraichie;
        /// <summary>
        /// True only when the last Saisie_Enregistrer call wrote to the database; callers use it to
        /// tell a real save from the many paths that return true without writing.
        /// </summary>
        protected bool _flag_Sauvegarde_Base_effectuee;
        /// <summary>
        /// When true, Saisie_Enregistrer saves even if the model and data set report no change; it
        /// is reset on load and after a save.
        /// </summary>
        protected bool _Colonnes_sont_Modifiees;
        /// <summary>
        /// Snapshot of the configuration values, taken after each successful save.
        /// </summary>
        protected Dictionary<string, object> _OriginalValues_Config = new Dictionary<string, object>();
        protected string _Msg_Test_Syntaxe = "";
        /// <summary>
        /// Row count above which a read asks the user first; after a confirmation it is raised to
        /// 110% of that count, e.g. 12000 accepted rows lift it to 13200.
        /// </summary>
        protected int _Max_Rows_Accepte = 10000;
        private bool _back_Edition_ligne_est_autorisee = true;
        private ICommand _cmd_Recharger_Liste;

        #endregion

        #region Constructeur

        /// <summary>
        /// The null-conditional chain leaves _oSchemaTable null when p_oBaseCliente or its Schema
        /// is null; p_oBag itself is dereferenced and must not be null.
        /// </summary>
        public VM_ListeDonneesBase(claBag p_oBag, ClaAppLayer p_oBaseCliente, ePage p_Id_Page, eSchemaTable p_Id_SchemaTable)
            : base(p_oBag, p_oBaseCliente)
        {
            _Id_Page = p_Id_Page;
            _oUser = p_oBag.UserInfo;
            _oSchemaTable = p_oBaseCliente?.Schema?.Find_Schema(p_Id_SchemaTable);
        }

        #endregion

        #region Propriétés

        public ePage Id_Page => _Id_Page;

        /// <summary>Sous-domaine du document de la liste : le numéro de la page.</summary>
        public byte int_cId_Page => (byte)_Id_Page;

        public claSchemaTable SchemaTable => _oSchemaTable;

        public claAppXmldoc App_Doc => _App_Doc;

        /// <summary>La couche de l'entité listée, qui reçoit les filtres et lance la requête.</summary>
        public IAppListeParam App_ListeParam => _iAppListeParam;

        public modelListeBase Model
        {
            get { return _Model; }
            set { SetProperty(ref _Model, value); }
        }

        public dsListeConfig.dtListeChampDataTable dt_ChampRef => _dt_ChampRef;

        public dsListeConfig.dtListeGroupeDataTable dt_Groupe => _dt_Groupe;

        public DataSet ds_Liste => _ds_Liste;

        public DataView dv_Liste => _dv_Liste;

        /// <summary>
        /// Empty string until a list layer is set.
        /// </summary>
        public string LastRequest => _iAppListeParam == null ? "" : _iAppListeParam.LastRequest;

        public string Serial => row_DetailDoc == null ? "" : row_DetailDoc.serial;

        public string Msg_Test_Syntaxe => _Msg_Test_Syntaxe;

        public string Lib_Watermark_Recherche => _Lib_Watermark_Recherche;

        public string Titre_Domaine_Liste => _Titre_Domaine_Liste;

        public string Nom_colonne_Soundex => _Nom_colonne_Soundex;

        public bool Liste_doit_etre_raffraichie
        {
            get { return _Liste_doit_etre_raffraichie; }
            set { _Liste_doit_etre_raffraichie = value; }
        }

        public bool Edition_ligne_est_autorisee
        {
            get { return _back_Edition_ligne_est_autorisee; }
            set { SetProperty(ref _back_Edition_ligne_est_autorisee, value); }
        }

        /// <summary>Ne charger que les groupes de l'utilisateur (liste vide des groupes).</summary>
        protected string SQL_Filtre_Restreindre_Aux_Groupes => "1=0";

        /// <summary>
        /// Created on first access; its CanExecute follows Model_est_Charge, so the reload command
        /// is disabled until a document is loaded.
        /// </summary>
        public ICommand cmd_Recharger_Liste
        {
            get
            {
                if (_cmd_Recharger_Liste == null)
                    _cmd_Recharger_Liste = new RelayCommand(a => Action_Recharger_Liste(), a => Model_est_Charge);
                return _cmd_Recharger_Liste;
            }
        }

        #endregion

        #region Evénements

        /// <summary>Les documents de la liste ont changé (true : sélectionner à nouveau le premier).</summary>
        public event EventHandler<GenericEventArgs<bool>> ListeDocuments_Modifiee;

        /// <summary>Le document entre (true) ou sort (false) du mode création.</summary>
        public event EventHandler<GenericEventArgs<bool>> ModeCreation_Change;

        /// <summary>La vue doit mémoriser les colonnes de la grille dans la configuration.</summary>
        public event EventHandler Demande_Liste_Colonnes;

        /// <summary>
        /// Liste_Remplir_Dataset raises Actualisation before it replaces the data set and
        /// Actualisee afterwards, even on failure; Liste_Reafficher raises Raffraichie when it
        /// redisplays without reading.
        /// </summary>
        public event EventHandler ListeDonnees_Actualisation;
        public event EventHandler ListeDonnees_Actualisee;
        public event EventHandler ListeDonnees_Raffraichie;

        protected void Raise_ListeDocuments_Modifiee(bool p_Selectionner_Premier)
        {
            ListeDocuments_Modifiee?.Invoke(this, new GenericEventArgs<bool>(p_Selectionner_Premier));
        }

        protected void Raise_ModeCreation_Change(bool p_Creation)
        {
            ModeCreation_Change?.Invoke(this, new GenericEventArgs<bool>(p_Creation));
        }

        protected void Raise_Demande_Liste_Colonnes(EventArgs e)
        {
            Demande_Liste_Colonnes?.Invoke(this, e);
        }

        #endregion

        #region Méthodes propres à chaque liste

        /// <summary>
        /// Members each derived list provides: Model_Heritage_Charger and Model_Heritage_Decharger
        /// copy the entity-specific configuration between the document and the model, and
        /// Construire_Filtre_Specifique returns filter text from the two checkbox states.
        /// </summary>
        public abstract void Charger_vue();
        public abstract bool Action_Nouveau_Document();
        public abstract bool Action_Ouvrir_Document(int p_Id_Xmldoc);
        public abstract void Action_Basculer_Vue_Config(bool p_voir_config);
        public abstract claXMLListeParamRoot Creer_Document_Debug();
        protected abstract void Model_Heritage_Charger();
        protected abstract void Model_Heritage_Decharger();
        protected abstract bool Model_Controler_version();
        public abstract ConvXmldocRoot Get_New_Convertisseur_XmlDoc();
        public abstract string Construire_Filtre_Specifique(bool p_filtre1_IsChecked, bool p_filtre2_IsChecked);
        public abstract string Construire_SQL_Tri();
        public abstract void Agencer_vue_Config();

        #endregion

        #region Initialisation

        /// <summary>
        /// Sans vue ni message (la synchronisation des contacts lit ainsi une liste enregistrée) :
        /// la liste est lue avec les seules colonnes de ListeChamps.
        /// </summary>
        public void Initialiser_mode_autonome()
        {
            // The flag is set before Initialiser, so it is already in effect during
            // initialisation.
            _ModeAutonome = true;
            Initialiser();
        }

        /// <summary>Les colonnes lues en mode autonome.</summary>
        public List<claXMLListeParamChamp> ListeChamps { get; set; }

        /// <summary>
        /// Creates the empty document data set that every document method reads; overrides need to
        /// call it before any document is opened.
        /// </summary>
        protected virtual void Initialiser()
        {
            _ds_DetailDoc = new dsXmldoc0();
            _ds_DetailDoc.crmd_xmldoc.IdentifyColumns();
            _ds_DetailDoc.crmd_xmldoc_part.IdentifyColumns();
        }

        public override void Terminer()
        {
            // Base clean-up runs first, then the messenger subscriptions are dropped.
            base.Terminer();
            Messenger_Desabonner();
        }

        #endregion

        #region Documents

        /// <summary>Un document vide : la liste par défaut, en création.</summary>
        protected bool Document_Nouveau()
        {
            _App_Doc.New_Detail_Document(_ds_DetailDoc);
            // The row is read back right away, so New_Detail_Document must leave at least one row.
            row_DetailDoc = _ds_DetailDoc.crmd_xmldoc[0];
            row_DetailDoc.lib_xmldoc = _oLocal.GetText(Asy.IdRes, "Liste:Nouvelle", "Nouvelle liste");
            row_DetailDoc.niveau_part = (int)eNiveauPartageDoc.Prive;

            // The mode is set before the model is loaded, and the model before the list, because
            // the filter reads _Model; the row is Added, so Liste_Charger asks for an empty list
            // through 1=0.
            Changer_ModeSaisie(eModeSaisie.Creation);
            Model_Charger();
            Raise_ModeCreation_Change(true);
            return Liste_Charger();
        }

        /// <summary>Lire le document et charger la liste qu'il décrit.</summary>
        protected bool Document_Ouvrir(int p_Id_Xmldoc)
        {
            string v_Titre = _oLocal.GetText(Asy.IdRes, "Liste:Ouverture", "Echec à l'ouverture de la liste");
            if (!_App_Doc.Fill_Detail_Document(_ds_DetailDoc, p_Id_Xmldoc))
            {
                Model_est_Charge = false;
                MessageBox_Show_Error(_App_Doc.ErrorMsg, v_Titre);
                return false;
            }
            // A fill can succeed and still return no row; the requested id is then shown as the
            // error text.
            if (_ds_DetailDoc.crmd_xmldoc.Rows.Count == 0)
            {
                Model_est_Charge = false;
                MessageBox_Show_Error(p_Id_Xmldoc.ToString(), v_Titre);
                return false;
            }
            row_DetailDoc = _ds_DetailDoc.crmd_xmldoc[0];
            // No message is shown here when the version check fails; any message is left to the
            // override.
            if (!Model_Controler_version())
            {
                Model_est_Charge = false;
                return false;
            }

            // The list opens read-only (ModificationRefusee) when the owner and sharing level do
            // not let the user modify it.
            Changer_ModeSaisie(_App_Doc.Peut_modifier_document(row_DetailDoc.id_user_prop, (eNiveauPartageDoc)row_DetailDoc.niveau_part_enum)
                ? eModeSaisie.Modification : eModeSaisie.ModificationRefusee);
            Model_Charger();
            // Remembers this list as the page's selection, so it can be reopened for the same
            // page.
            _oBaseCliente.UserBaseSettings.Page_Selection[_Id_Page] = p_Id_Xmldoc;
            return Liste_Charger();
        }

        /// <summary>Le document en cours vers le modèle, puis les filtres de départ.</summary>
        private void Model_Charger()
        {
            // Taken again from the list layer at each load, before Model_Heritage_Charger, which
            // may mark its rows through Model_Charger_elements_commun.
            _dt_ChampRef = _App_ListeParam.dsListeConfig.dtListeChamp;
            // -1 stands for a list not yet stored in the database.
            _Model.Id_liste = row_DetailDoc.RowState == DataRowState.Added ? -1 : row_DetailDoc.id_xmldoc;
            _Model.Nom_liste = row_DetailDoc.lib_xmldoc;
            _Model.Id_user_prop = row_DetailDoc.id_user_prop;
            _Model.EstProprietaire = row_DetailDoc.id_user_prop == _oUser.Id_User;
            _Model.Nom_user_prop = _oBaseCliente.Cache.Get_Nom_User(row_DetailDoc.id_user_prop);
            _Model.niveau_part = (eNiveauPartageDoc)row_DetailDoc.niveau_part;
            // Only sharing rows that are neither deleted nor cancelled are kept, as (id_table,
            // id_enreg) pairs.
            _Model.list_users_partage = _ds_DetailDoc.crmd_xmldoc_part
                .Where(r => r.RowState != DataRowState.Deleted && !r.annule)
                .Select(r => Tuple.Create(r.id_table, r.id_enreg)).ToList();

            Model_Heritage_Charger();
            Model_Initialiser_Filtres_Selection();
            // Changes are accepted after every loading step, so values set while loading do not
            // count as user edits in Saisie_Enregistrer.
            _Model.AcceptChanges();
            _Colonnes_sont_Modifiees = false;
            Model_est_Charge = true;
            Raise_Model_Charge(EventArgs.Empty);
        }

        /// <summary>Les éléments communs du document : colonnes, filtres et tris.</summary>
        protected void Model_Charger_elements_commun(modelListeConfigBase p_Config, claXMLListeParamRoot p_ListeParam)
        {
            // With no stored columns, the reference table keeps its current marks; otherwise all
            // rows are reset and the stored columns are renumbered from 0, skipping unknown names,
            // e.g. A, X (unknown), B gives A=0 and B=1.
            if (p_ListeParam.Tableau_Champs.Count > 0)
            {
                foreach (dsListeConfig.dtListeChampRow v_Row in _dt_ChampRef)
                {
                    v_Row.Checked = false;
                    v_Row.Order = -1;
                }
                short v_Ordre = 0;
                foreach (claXMLListeParamChamp v_Champ in p_ListeParam.Tableau_Champs)
                {
                    dsListeConfig.dtListeChampRow v_Row = _dt_ChampRef.FindByFieldName(v_Champ.FieldName);
                    if (v_Row == null) continue;
                    v_Row.Checked = true;
                    v_Row.Order = v_Ordre++;
                    // A zero or negative stored width keeps the reference width.
                    if (v_Champ.Width > 0) v_Row.Width = v_Champ.Width;
                }
            }

            p_Config.list_filtres = new ObservableCollection<claXMLListeFiltre>(p_ListeParam.Tableau_Filtres);

            // Three sort slots are matched by Ordre; a slot with no sort or an unknown field gets
            // an empty field and label and ascending order, and FirstOrDefault keeps the first
            // sort when two share an Ordre.
            for (int i = 0; i < 3; i++)
            {
                claXMLListeParamTri v_Tri = p_ListeParam.Tableau_Tri.FirstOrDefault(t => t.Ordre == i);
                dsListeConfig.dtListeChampRow v_Row = v_Tri == null ? null : _dt_ChampRef.FindByFieldName(v_Tri.FieldName);
                string v_Field = v_Row == null ? "" : v_Row.FieldName;
                string v_Label = v_Row == null ? "" : v_Row.LongName;
                bool v_Asc = v_Tri == null || v_Tri.Ascendant;
                switch (i)
                {
                    case 0: p_Config.sort_field0 = v_Field; p_Config.sort_label0 = v_Label; p_Config.sort_asc0 = v_Asc; break;
                    case 1: p_Config.sort_field1 = v_Field; p_Config.sort_label1 = v_Label; p_Config.sort_asc1 = v_Asc; break;
                    default: p_Config.sort_field2 = v_Field; p_Config.sort_label2 = v_Label; p_Config.sort_asc2 = v_Asc; break;
                }
            }
        }

        /// <summary>Les éléments communs du modèle vers le document : filtres et tris.</summary>
        protected void Model_Decharger_elements_commun(modelListeConfigBase p_Config, claXMLListeParamRoot p_ListeParam)
        {
            // Blank sort slots are skipped, but each kept sort gets its slot index as Ordre, e.g.
            // fields in slots 0 and 2 give Ordre 0 and 2, which Model_Charger_elements_commun
            // reads back into the same slots.
            p_ListeParam.Tableau_Filtres = p_Config.list_filtres.ToList();
            p_ListeParam.Tableau_Tri = new List<claXMLListeParamTri>();
            for (int i = 0; i < 3; i++)
            {
                if (string.IsNullOrWhiteSpace(p_Config.sort_field[i])) continue;
                p_ListeParam.Tableau_Tri.Add(new claXMLListeParamTri { FieldName = p_Config.sort_field[i], Ordre = i, Ascendant = p_Config.sort_asc[i] });
            }
            row_DetailDoc.lib_xmldoc = _Model.Nom_liste;
        }

        /// <summary>Les filtres de la liste reprennent ceux de départ de la configuration.</summary>
        protected void Model_Initialiser_Filtres_Selection()
        {
            // The search text is cleared, and each selection checkbox takes the initial value from
            // the configuration.
            modelListeConfigBase v_Config = _Model.ConfigBase;
            _Model.txt_rechercher = "";
            _Model.chk_filtre1 = v_Config.chk_init_filtre1;
            _Model.chk_filtre2 = v_Config.chk_init_filtre2;
            _Model.chk_favoris = v_Config.chk_init_favoris;
            _Model.chk_recents = v_Config.chk_init_recents;
            _Model.chk_nouveaux = v_Config.chk_init_nouveaux;
        }

        /// <summary>
        /// Enregistrer le document en cours s'il a changé (avec confirmation si demandé).
        /// False quand l'enregistrement a échoué.
        /// </summary>
        protected bool Saisie_Enregistrer(bool p_Confirmer = false)
        {
            // Cleared first, so every return that does not write leaves it false.
            _flag_Sauvegarde_Base_effectuee = false;
            // No document, or no right to modify it, counts as success: only a failed write
            // returns false.
            if (!Model_est_Charge || row_DetailDoc == null) return true;
            if (!Modification_est_autorisee) return true;

            // The model is copied into the document before the change test, so
            // DatasetTools.HasChanges sees the edits.
            Model_Heritage_Decharger();

            // A new document is always saved; an existing one only when columns, model,
            // configuration or data set changed.
            bool v_Creation = row_DetailDoc.RowState == DataRowState.Added;
            if (!v_Creation && !_Colonnes_sont_Modifiees && !_Model.HasChanges() && !Configuration_est_Modifiee
                && !DatasetTools.HasChanges(_ds_DetailDoc))
                return true;

            string v_Titre = _oLocal.GetText(Asy.IdRes, "Liste:Enregistrer", "Enregistrer la liste");
            // Answering No returns true without saving.
            if (p_Confirmer && !ModeSilencieux)
            {
                string v_Message = _oLocal.GetText(Asy.IdRes, "Liste:Enregistrer_Question", "Voulez-vous enregistrer la liste ''{0}'' ?", _Model.Nom_liste);
                if (MessageBox_Show(v_Message, v_Titre, MessageBoxImage.Question, MessageBoxButton.YesNo, MessageBoxResult.No) == MessageBoxResult.No)
                    return true;
            }

            bool v_Ok = v_Creation ? _App_Doc.Add_Detail_Document(_ds_DetailDoc) : _App_Doc.Update_Detail_Document(_ds_DetailDoc);
            if (!v_Ok)
            {
                MessageBox_Show_Error(_App_Doc.ErrorMsg, v_Titre);
                return false;
            }
            // After a successful write the data set, model and configuration accept their changes,
            // and a new configuration snapshot is taken.
            _ds_DetailDoc.AcceptChanges();
            _Model.Id_liste = row_DetailDoc.id_xmldoc;
            _Model.AcceptChanges();
            _Model.ConfigBase.AcceptChanges();
            _OriginalValues_Config = _Model.ConfigBase.GetActualValues();
            _Colonnes_sont_Modifiees = false;
            _flag_Sauvegarde_Base_effectuee = true;
            // A saved new document leaves creation mode and can then be modified.
            if (v_Creation)
            {
                Changer_ModeSaisie(eModeSaisie.Modification);
                Raise_ModeCreation_Change(false);
            }
            return true;
        }

        /// <summary>Enregistrer le document en cours (à la sortie de la page : sans question).</summary>
        public void Action_Enregistrer_Document(bool p_Silencieux = false)
        {
            bool v_Mode = _ModeAutonome;
            // In silent mode _ModeAutonome is set for the call only; the finally block restores it
            // even if the save throws.
            _ModeAutonome = _ModeAutonome || p_Silencieux;
            try
            {
                // Listeners are notified only when the database was written.
                if (Saisie_Enregistrer(false) && _flag_Sauvegarde_Base_effectuee)
                    Raise_ListeDocuments_Modifiee(false);
            }
            finally
            {
                _ModeAutonome = v_Mode;
            }
        }

        /// <summary>Copie du document en cours, à son utilisateur et privée.</summary>
        public void Action_Dupliquer_Document()
        {
            // The current document is saved first, with a question; answering No still returns
            // true, so the copy is made from the current unsaved model.
            if (!Model_est_Charge || !Saisie_Enregistrer(true)) return;

            Model_Heritage_Decharger();
            // The row is marked as added, given to the current user as private, named with the
            // localized copy suffix and stripped of its sharing rows before insertion.
            row_DetailDoc.Change_status_to_Added();
            row_DetailDoc.id_user_prop = _oUser.Id_User;
            row_DetailDoc.niveau_part = (int)eNiveauPartageDoc.Prive;
            row_DetailDoc.lib_xmldoc += " " + _oLocal.GetText(Asy.IdRes, "Liste:Copie", "Copie");
            _ds_DetailDoc.crmd_xmldoc_part.Clear();

            if (!_App_Doc.Add_Detail_Document(_ds_DetailDoc))
            {
                MessageBox_Show_Error(_App_Doc.ErrorMsg, _oLocal.GetText(Asy.IdRes, "Liste:Dupliquer", "Dupliquer la liste"));
                return;
            }
            _ds_DetailDoc.AcceptChanges();
            _oBaseCliente.UserBaseSettings.Page_Selection[_Id_Page] = row_DetailDoc.id_xmldoc;
            Raise_ListeDocuments_Modifiee(false);
            // Reopening by the new id reloads the model and the data of the copy.
            Action_Ouvrir_Document(row_DetailDoc.id_xmldoc);
        }

        public void Action_Supprimer_Document()
        {
            Saisie_Supprimer();
        }

        /// <summary>Supprimer le document en cours après confirmation.</summary>
        protected virtual void Saisie_Supprimer()
        {
            if (!Model_est_Charge || row_DetailDoc == null) return;
            string v_Titre = _oLocal.GetText(Asy.IdRes, "Liste:Supprimer", "Supprimer la liste");
            if (!Suppression_est_autorisee)
            {
                MessageBox_Show_Stop(_oLocal.GetText(Asy.IdRes, "Liste:Supprimer_Refus", "Vous n'êtes pas autorisé à supprimer cette liste."), v_Titre);
                return;
            }
            // An unsaved new document is dropped with no question and no database call, and
            // creation mode ends.
            if (row_DetailDoc.RowState != DataRowState.Added)
            {
                string v_Message = _oLocal.GetText(Asy.IdRes, "Liste:Supprimer_Question", "Voulez-vous supprimer la liste ''{0}'' ?", _Model.Nom_liste);
                if (MessageBox_Show(v_Message, v_Titre, MessageBoxImage.Question, MessageBoxButton.YesNo, MessageBoxResult.No) == MessageBoxResult.No)
                    return;
                if (!_App_Doc.Remove_Document(row_DetailDoc.id_xmldoc))
                {
                    MessageBox_Show_Error(_App_Doc.ErrorMsg, v_Titre);
                    return;
                }
            }
            else
            {
                Raise_ModeCreation_Change(false);
            }
            // The document state is cleared; true asks listeners to select the first list again.
            Model_est_Charge = false;
            row_DetailDoc = null;
            _ds_DetailDoc.Clear();
            Raise_ListeDocuments_Modifiee(true);
        }

        /// <summary>Nouveau nom de la liste saisi dans la barre.</summary>
        public void Action_MAJ_Nom_Liste()
        {
            // Saves only when the name differs from the accepted value.
            if (!Model_est_Charge || !_Model.HasChanges("Nom_liste")) return;
            if (Saisie_Enregistrer(false) && _flag_Sauvegarde_Base_effectuee)
                Raise_ListeDocuments_Modifiee(false);
        }

        /// <summary>Nouveau partage de la liste.</summary>
        public void Action_MAJ_Partage(eNiveauPartageDoc p_niveau_part, List<Tuple<short, int>> p_list_users_partage)
        {
            // Model, document row and sharing table are all updated before saving, so
            // Saisie_Enregistrer finds data set changes; a document must be open, since
            // row_DetailDoc is not checked.
            _Model.niveau_part = p_niveau_part;
            _Model.list_users_partage = p_list_users_partage;
            row_DetailDoc.niveau_part = (int)p_niveau_part;
            _App_Doc.Update_Datatable_Detail_Partage(_ds_DetailDoc, p_list_users_partage);
            if (Saisie_Enregistrer(false) && _flag_Sauvegarde_Base_effectuee)
                Raise_ListeDocuments_Modifiee(false);
        }

        #endregion

        #region Données de la liste

        /// <summary>Lit les données de la liste (liste vide en création).</summary>
        private bool Liste_Charger()
        {
            // A document not yet saved is read with an empty result.
            bool v_Ok = Liste_Heritage_Charger_Donnees(row_DetailDoc.RowState == DataRowState.Added, eDemandeRequeteSQL.Execution);
            _Liste_est_chargee = v_Ok;
            _Liste_doit_etre_raffraichie = false;
            return v_Ok;
        }

        public void Action_Recharger_Liste()
        {
            if (!Model_est_Charge) return;
            // The view first stores its grid columns in the configuration, so the request uses the
            // columns as currently shown.
            Raise_Demande_Liste_Colonnes(EventArgs.Empty);
            Liste_Charger();
        }

        /// <summary>Réafficher la liste déjà lue, ou la relire si on l'a demandé.</summary>
        protected void Liste_Reafficher()
        {
            if (_Liste_doit_etre_raffraichie)
            {
                Action_Recharger_Liste();
                return;
            }
            Raise_Model_ReAffiche(EventArgs.Empty);
            ListeDonnees_Raffraichie?.Invoke(this, EventArgs.Empty);
        }

        /// <summary>
        /// Construit les filtres de la liste et lit ses données. Les listes qui ont leurs propres
        /// filtres le remplacent.
        /// </summary>
        public virtual bool Liste_Heritage_Charger_Donnees(bool p_ChargerListeVide, eDemandeRequeteSQL p_Demande_Requete)
        {
            // The previous test message, filter, unique id and required marks are reset before the
            // new filter is built.
            _Msg_Test_Syntaxe = "";
            _iAppListeParam.Filtre_DataBase = "";
            _iAppListeParam.Id_Unique = -1;
            _dt_ChampRef.ClearRequired();

            string v_Filtre = "";
            // 1=0 makes the query return no row.
            if (p_ChargerListeVide) SqlTools.addAnd(ref v_Filtre, "1=0");
            SqlTools.addAnd(ref v_Filtre, Construire_Filtre_Specifique(_Model.chk_filtre1, _Model.chk_filtre2));
            // The advanced filter is added only when enabled, with its lines that are comments
            // starting with -- removed.
            if (_Model.ConfigBase.activer_filtre_avance)
                SqlTools.addAnd(ref v_Filtre, StringTools.Retirer_Lignes_Commentaire(_Model.ConfigBase.filtre_avance, "--"));
            _iAppListeParam.Filtre_DataBase = v_Filtre;

            return Liste_Remplir_Dataset(p_Demande_Requete);
        }

        /// <summary>
        /// Lance la requête de la liste. Une demande autre que l'exécution (comptage, test) ne lit pas
        /// de données : _Msg_Test_Syntaxe reçoit la requête ou l'erreur. Au-delà du nombre de lignes
        /// accepté, l'utilisateur confirme.
        /// </summary>
        protected bool Liste_Remplir_Dataset(eDemandeRequeteSQL p_Demande_Requete)
        {
            // A count or test request reads no rows: Fill_Liste gets a null data set, and
            // _Msg_Test_Syntaxe gets either the request or the exception message.
            if (p_Demande_Requete != eDemandeRequeteSQL.Execution)
            {
                try
                {
                    _iAppListeParam.Fill_Liste(null, _dt_ChampRef, p_Demande_Requete);
                }
                catch (Exception ex)
                {
                    _Msg_Test_Syntaxe = ex.Message;
                    return false;
                }
                _Msg_Test_Syntaxe = _iAppListeParam.LastRequest;
                return true;
            }

            string v_Titre = _oLocal.GetText(Asy.IdRes, "Liste:Extraction", "Extraction des données");
            int v_NbLignes;
            try
            {
                // A failed count is taken as 0, so no question is asked and the read is still
                // tried.
                v_NbLignes = _iAppListeParam.Get_RowCount(_dt_ChampRef);
            }
            catch
            {
                v_NbLignes = 0;
            }
            if (v_NbLignes > _Max_Rows_Accepte && !ModeSilencieux)
            {
                string v_Message = _oLocal.GetText(Asy.IdRes, "Liste:Trop_Lignes", "%1 lignes seront extraites, continuer ?", v_NbLignes.ToString("#,###"));
                if (MessageBox_Show(v_Message, v_Titre, MessageBoxImage.Question, MessageBoxButton.OKCancel, MessageBoxResult.Cancel) == MessageBoxResult.Cancel)
                    return false;
                // After a confirmation, the threshold rises 10% above the accepted count, so a
                // similar count is not asked about again.
                _Max_Rows_Accepte = (int)(v_NbLignes * 1.1);
            }

            ListeDonnees_Actualisation?.Invoke(this, EventArgs.Empty);
            // The view is detached before the data set is replaced, and reattached only if a table
            // came back; after a failed read it stays with no table.
            _dv_Liste.Table = null;
            _ds_Liste = new DataSet();
            bool v_Ok = true;
            try
            {
                _iAppListeParam.Fill_Liste(_ds_Liste, _dt_ChampRef, eDemandeRequeteSQL.Execution);
            }
            catch (Exception ex)
            {
                MessageBox_Show_Error(_oLocal.GetText(Asy.IdRes, "Liste:Echec_Lecture", "Echec de la lecture des données : ") + Environment.NewLine + ex.Message, v_Titre);
                v_Ok = false;
            }
            _ds_Liste.AcceptChanges();
            if (_ds_Liste.Tables.Count > 0) _dv_Liste.Table = _ds_Liste.Tables[0];
            ListeDonnees_Actualisee?.Invoke(this, EventArgs.Empty);
            return v_Ok;
        }

        /// <summary>Message de la barre d'état sur la sélection : le nombre de lignes choisies.</summary>
        public string Construire_Message_Statut(List<DataRow> p_Selection)
        {
            // A null selection, or fewer than two rows, gives an empty message; otherwise the
            // localized text is given the count, e.g. 3.
            if (p_Selection == null || p_Selection.Count < 2) return "";
            return _oLocal.GetText(Asy.IdRes, "Liste:Selection", "%1 lignes sélectionnées", p_Selection.Count.ToString());
        }

        #endregion
    }
}
