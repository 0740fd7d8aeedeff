/*
 * Drives a list of absences on top of the shared list base class, keeping the list settings in an
 * XML document and a companion config view model. The first call to Charger_vue only initializes,
 * and later calls redisplay the list. Opening or creating a document commits pending input,
 * replaces the model and rebinds the config view model to the new model's Config. Loading
 * deserializes the stored settings into Model.Config. Saving copies them back, serializes them
 * into the detail row and stamps version 4.
 */
using ReflexClient.Models;
using System;
using CalreVo.Kernel;
using MahApps.Metro.IconPacks;
using ReflexClient.Common;

namespace ReflexClient.ViewModels
{
    public class VM_ListeAbsences : VM_ListeDonneesBase
    {
        /// <summary>
        /// Filled by Model_Heritage_Charger and reused by Model_Heritage_Decharger, which writes
        /// into it, so a document must be loaded before it is saved.
        /// </summary>
        private claXMLListeParamAbsences _oXmlListeParam;
        private VM_ListeAbsencesConfig _oVM_Config;

        #region Constructeurs
        public VM_ListeAbsences(claBag p_oBag, AppLayer.ClaAppLayer p_oBaseCliente) : base(p_oBag, p_oBaseCliente, ePage.Absences, eSchemaTable.Absence)
        {
            // The config view model gets this instance as its parent and is exposed through
            // SubVM_Config.
            _oVM_Config = new VM_ListeAbsencesConfig(_oBag, p_oBaseCliente, this);

            _Lib_Watermark_Recherche = _oLocal.GetText(Asy.IdRes, "7-10", GetType().Name);

            _Titre_Domaine_Liste = _oLocal.GetText(Asy.IdRes, "7-2", GetType().Name);
            _Nom_colonne_Soundex = "es_name";
        }
        #endregion

        public override void Charger_vue()
        {
            // Nothing is done while either this view or its config view is already active.
            if (_Vue_est_active || SubVM_Config.Vue_est_active) return;

            // The first call only initializes and returns. The list is redisplayed on a later
            // call, once the model is loaded and the list is not.
            if (!_ViewModel_est_Initialise)
            {
                Initialiser();
                return;
            }

            if (Model_est_Charge && !_Liste_est_chargee) Liste_Reafficher();
        }
        #region Initialisation

        protected override void Initialiser()
        {
            base.Initialiser();

            // Document access is scoped to the absence domain, with the page id narrowed to a
            // byte.
            _App_Doc = new AppLayer.claAppXmldoc(_oBag, eDomaineDoc.Absence, (byte)_Id_Page);

            _iAppListeParam = new AppLayer.claAppAbsence(_oBag, _oBaseCliente);

            _App_ListeParam = new AppLayer.claAppListeParamAbsences(_oBag, _oBaseCliente);

            // Initialiser runs before the groups table is read from the same object.
            _App_ListeParam.Initialiser();

            _dt_Groupe = _App_ListeParam.Get_table_Groupes();

            // The flag is set before the event so that handlers already see an initialized view
            // model.
            _ViewModel_est_Initialise = true;

            Raise_ViewModel_Initialise(new EventArgs());
        }

        #endregion

        public override void Terminer()
        {
            // The base class finishes first, then the config view model, and the current document
            // is saved last.
            base.Terminer();
            _oVM_Config.Terminer();
            Action_Enregistrer_Document(true);
        }

        /// <summary>
        /// Changes are judged from Model.Config's own tracking, whose baseline is reset by
        /// Model.AcceptChanges when a document loads.
        /// </summary>
        public override bool Configuration_est_Modifiee => Model.Config.HasChanges();

        public modelListeAbsences Model
        {
            // The cast relies on _Model holding a modelListeAbsences, which both document actions
            // assign.
            get { return (modelListeAbsences)_Model; }
            set { SetProperty(ref _Model, value); }
        }

        public VM_ListeAbsencesConfig SubVM_Config
        {
            get { return _oVM_Config; }
            set { SetProperty(ref _oVM_Config, value); }
        }

        public override bool Action_Nouveau_Document()
        {
            // If pending input cannot be committed, the current model is left untouched.
            if (!Saisie_Enregistrer(true)) return false;
            if (_flag_Sauvegarde_Base_effectuee) Raise_ListeDocuments_Modifiee(false);

            Model = new modelListeAbsences();
            // Both view models share the same Config object from here on. The layout runs only if
            // Document_Nouveau succeeds.
            _oVM_Config.Model = Model.Config;

            if ((!Document_Nouveau())) return false;

            _oVM_Config.Agencer_vue();
            return true;
        }
        public override bool Action_Ouvrir_Document(int p_Id_Xmldoc)
        {
            if (!Saisie_Enregistrer(true)) return false;

            Model = new modelListeAbsences();

            _oVM_Config.Model = Model.Config;

            if (!Document_Ouvrir(p_Id_Xmldoc)) return false;
            // Unlike a new document, the list-of-documents event is raised here only after the
            // document opened successfully.
            if (_flag_Sauvegarde_Base_effectuee) Raise_ListeDocuments_Modifiee(false);

            _oVM_Config.Agencer_vue();
            return true;
        }

        public override void Action_Basculer_Vue_Config(bool p_voir_config)
        {
            if (p_voir_config) //Entrée en vue config
            {
                // This snapshot is the reference that leaving the config view compares against to
                // decide whether to reload.
                _OriginalValues_Config = Model.Config.GetActualValues();
            }
            else //Sortie de la vue config
            {
                Model_Initialiser_Filtres_Selection();
                // The config view writes its values into the model before the comparison, so edits
                // made in the view are counted.
                _oVM_Config.Model_Decharger();

                if (Model.Config.HasChanges(_OriginalValues_Config))
                {
                    Action_Recharger_Liste();
                }
            }
        }

        public override claXMLListeParamRoot Creer_Document_Debug()
        {
            return new claXMLListeParamAbsences();
        }

        /// <summary>Charge le XMLdoc dans le Model.</summary>
        protected override void Model_Heritage_Charger()
        {
            //DESERIALISATION DES PARAMETRES
            if (string.IsNullOrWhiteSpace(row_DetailDoc.serial))
            {
                // A blank serial yields fresh default parameters from the application layer.
                _oXmlListeParam = (claXMLListeParamAbsences)_App_ListeParam.Get_New_ListeParam();
            }
            else
            {
                CalreVo.Kernel.claXmlStream oXMLDoc = new CalreVo.Kernel.claXmlStream();
                object o = new claXMLListeParamAbsences();
                try
                {
                    // Deserialiser fills o through the reference, and the result is then cast to
                    // the absence parameter type.
                    oXMLDoc.Deserialiser(row_DetailDoc.serial, ref o);
                    _oXmlListeParam = (claXMLListeParamAbsences)o;
                }
                catch (Exception ex)
                {
                    // On failure, loading continues with default parameters after the error is
                    // shown.
                    _oXmlListeParam = new claXMLListeParamAbsences();
                    MessageBox_Show_Error(ex.Message, "Lecture des paramètres du document");
                }
            }

            Model_Charger_elements_commun(Model.Config, _oXmlListeParam);
            Model.Config.id_user_agenda = _oXmlListeParam.Selection.id_user_agenda;
            Model.Config.chk_init_filtre1 = _oXmlListeParam.Initialisation.chk_mes; //Affichage des enregistrements créés par l'utilisateur
            Model.Config.id_motif_absence = _oXmlListeParam.Selection.id_motif_absence;
            // This flag is always reset, whatever the document holds.
            Model.Config.chk_init_filtre2 = false; //Affichage des enregistrements associés à mes sociétés
            Model.Config.chk_init_nouveaux = _oXmlListeParam.Initialisation.chk_nouveaux; //Affichage des enregistrements enregistrés à ne pas traiter (maintenance)
            Model.Config.chk_passe = _oXmlListeParam.Selection.chk_passe;

            // Cancelled records can be shown only for users allowed to see them. Otherwise the
            // stored choice is ignored.
            if (_oBag.UserInfo.Voir_Enregistrements_Annules)
                Model.Config.chk_annules = _oXmlListeParam.Selection.chk_annules;
            else
                Model.Config.chk_annules = false;

            Model.Config.chk_init_recents = _oXmlListeParam.Initialisation.chk_recents; //Affichage des enregistrements récents

            Model.Config.filtre_avance = _oXmlListeParam.Selection.filtreavance;
            Model.Config.activer_filtre_avance = _oXmlListeParam.Selection.activerfiltreavance;

            _oVM_Config.Model_Charger();

            // The snapshot and AcceptChanges come after the config view model loads, so a freshly
            // opened document reports no changes.
            _OriginalValues_Config = Model.Config.GetActualValues();

            Model.AcceptChanges();
        }
        /// <summary>Décharge le Model dans le détail du datatable.</summary>
        protected override void Model_Heritage_Decharger()
        {
            // Columns are requested before Liste_Recuperer_Champs reads them into the parameters.
            Raise_Demande_Liste_Colonnes(new EventArgs());

            _oVM_Config.Model_Decharger();

            _oXmlListeParam.Header.Version = 4;

            _oXmlListeParam.Initialisation.chk_mes = Model.Config.chk_init_filtre1; //Affichage des enregistrements créés par l'utilisateur
            _oXmlListeParam.Initialisation.chk_mes_societes = Model.Config.chk_init_filtre2; //Affichage des enregistrements associés à mes sociétés
            _oXmlListeParam.Initialisation.chk_recents = Model.Config.chk_init_recents; //Affichage des enregistrements récents
            _oXmlListeParam.Initialisation.chk_nouveaux = Model.Config.chk_init_nouveaux; //Affichage des enregistrements enregistrés à ne pas traiter (maintenance)

            // In an unchecked context the cast keeps only the low 16 bits, so for example 40000
            // would be stored as -25536.
            _oXmlListeParam.Selection.id_user_agenda = (short)Model.Config.id_user_agenda;
            _oXmlListeParam.Selection.id_motif_absence = Model.Config.id_motif_absence;

            _oXmlListeParam.Selection.chk_passe = Model.Config.chk_passe; //Afficher les absences passées

            _oXmlListeParam.Selection.chk_annules = Model.Config.chk_annules;

            _oXmlListeParam.Selection.activerfiltreavance = Model.Config.activer_filtre_avance;
            _oXmlListeParam.Selection.filtreavance = Model.Config.filtre_avance;

            // The return value records whether the column layout differs from the stored one.
            _Colonnes_sont_Modifiees = _App_ListeParam.Liste_Recuperer_Champs(dt_ChampRef, _oXmlListeParam.Tableau_Champs);

            Model_Decharger_elements_commun(Model.Config, _oXmlListeParam);

            CalreVo.Kernel.claXmlStream oXmlDoc = new CalreVo.Kernel.claXmlStream();
            // The serialized parameters replace the row's serial, which Model_Heritage_Charger
            // reads back.
            row_DetailDoc.serial = oXmlDoc.Serialiser_brut(_oXmlListeParam);

            row_DetailDoc.version = (byte)4;

            // Sharing users from the model are written into the detail dataset.
            _App_Doc.Update_Datatable_Detail_Partage(_ds_DetailDoc, Model.list_users_partage);
        }

        protected override bool Model_Controler_version()
        {
            // Every document version is accepted.
            return true;
        }

        public override ConvXmldocRoot Get_New_Convertisseur_XmlDoc()
        {
            return new ConvXmldocListeAbsences(dt_ChampRef);
        }

        public override string Construire_Filtre_Specifique(bool p_filtre1_IsChecked, bool p_filtre2_IsChecked)
        {
            string strWhere = string.Empty;

            // With filtre1 unchecked, the condition abs_etat<>-1 is added. With it checked, an
            // empty string is returned.
            if (!p_filtre1_IsChecked)// pas "Mes dossiers" séléctionné (filtre1) => retrait du filtre pour ces TR
                SqlTools.addAnd(ref strWhere, " abs_etat<>-1");

            return strWhere;
        }

        public override string Construire_SQL_Tri()
        {
            // Sort order is built entirely by the config view model.
            return _oVM_Config.Construire_SQL_Tri();
        }

        public override void Agencer_vue_Config()
        {
            _oVM_Config.Agencer_vue();
        }
    }
}
